using System.Diagnostics.CodeAnalysis;
using System.Drawing;
using System.Xml.Serialization;

/// <summary>
/// Fixed element names mean renaming these fields does not change the XML they read and write.
/// </summary>
[SuppressMessage("ReSharper", "ConvertToAutoProperty")]
[SuppressMessage("ReSharper", "InconsistentNaming")]
public struct PitDetail
{
    [XmlElement("Depth")]
    public double Depth;
    [XmlElement("Diameter")]
    public double Diameter;
    /// <summary>
    /// The screen sample location
    /// </summary>
    [XmlElement("Location")]
    public Point Location;
    /// <summary>
    /// The pit percentage depth to diameter ratio
    /// </summary>
    [XmlElement("Percentage")]

    public int Percentage;


}
