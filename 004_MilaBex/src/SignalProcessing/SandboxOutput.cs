using System;
using FastSerializer;
using FastSerializer.Serialization;
using MilaBex.FileFormats;
using MilaBex.FileFormats.FMTank;
using MilaBex.SignalProcessing;

namespace MilaBex.SignalProcessing
{
	/// <summary>
	/// The output of the running the sandbox, plus other notable information that may be given back by the sandbox after it has evaluated itself.
  /// <para>When serialized into a file format, the latest version of the file format will be embeded within this
  /// class. This version should be used to make sure the SandboxOutput is readable by the caller, otherwise
  /// exceptions may occour.</para>
	/// </summary>
  [Serializable]
	public class SandboxOutput : System.Runtime.Serialization.ISerializable
	{
    /// <summary>
    /// Filter sandbox that was used to instittue an evaluation
    /// </summary>
    public FilterSandbox Sandbox;
    /// <summary>
    /// Max length of data rows required to run the filters on any given data frame or sequence of frames.
    /// </summary>
    /// <remarks>
    /// Used to determine how many data points should be buffered so that the next data frame can run just in time when it arrives.
    /// <para>Note that this is just a minimum requirement to avoid decoding recording frames more than once as new frames arrive.
    /// Sometimes filters require framesets spanning larger time ranges.</para>
    /// </remarks>
    public int MinimumDataLength;
    /// <summary>
    /// Determines if the sandbox evaluated successfully without an exception.
    /// </summary>
    public bool Success;
    /// <summary>
    /// Exception that may have occoured when the sandbox tried to execute its "Open" function.
    /// </summary>
    public Exception RunException;

    /// <summary>
    /// Gets the file format version embedded in this output.
    /// </summary>
    /// <remarks>
    /// If this is different from the latest version, it is recommended that you recreate this class object after
    /// deserialization, or see if you can covert the older format to the newest version. Runtime exceptions may
    /// occour when interpreting data from properties in older and newer versions of this class definition.
    /// </remarks>
    public FileFormatVersion FileFormatVersion = FileFormat.Version;

    /// <summary>
    /// A new instance is tagged with the current FileFormat.Version through the field initializer.
    /// </summary>
    public SandboxOutput()
    {
    }

    /// <summary>
    /// Deserialization constructor used by ISerializable. It expects a single "data" byte array
    /// produced by GetObjectData.
    /// </summary>
    public SandboxOutput(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
    {
      // All fields are packed into one FastSerializer buffer instead of separate SerializationInfo
      // entries.
      SerializationReader reader = new SerializationReader((byte[])info.GetValue("data", typeof(byte[])));

      // File version
      FileFormatVersion = (FileFormatVersion)reader.ReadInt32();

      // Only version 0 is decoded; for any other version number, every field except
      // FileFormatVersion stays at its default (0, false, null).
      if ((int)FileFormatVersion == 0)
      {
        // MinimumDataLength
        MinimumDataLength = reader.ReadInt32();

        // Success
        Success = reader.ReadBoolean();

        // Sandbox
        Sandbox = Success ? (FilterSandbox)reader.ReadObject() : null;

        // RunException
        bool hasException = reader.ReadBoolean();
        // Fields are read back in exactly the order GetObjectData writes them: version,
        // MinimumDataLength, Success, optional sandbox, exception flag, optional exception.
        // Reordering either side breaks existing files.
        RunException = hasException ? (Exception)reader.ReadObject() : null;
      }
    }

    /// <summary>
    /// The version is written first so a reader can decide how to interpret the rest of the buffer
    /// before reading any field.
    /// </summary>
    public void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
    {
      // Serialize all the properties using FastSerializer
      SerializationWriter writer = new SerializationWriter();

      // File version
      writer.Write((int)FileFormatVersion);

      // Version 0
      // ======================================
      // MinimumDataLength
      writer.Write(MinimumDataLength);

      // Success
      writer.Write(Success);

      // Write the sandbox (if any)
      if (Success)
      {
        // The sandbox is stored only when Success is true, so a failed run reloads with Sandbox
        // set to null even if it was set before saving.
        writer.WriteObject(Sandbox);
      }

      // RunException
      writer.Write(RunException != null);

      // Write the run exception (if any)
      if (RunException != null)
        writer.WriteObject(RunException);
      // ======================================

      // Write serialized data
      info.AddValue("data", writer.ToArray());
    }
	}
}
