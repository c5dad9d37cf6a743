namespace MilaBex.FileFormats.CalibrationDB
{
	/// <summary>
	/// Marked serializable so that whole records, including the peak and sample arrays, can be
	/// saved and reloaded.
	/// </summary>
	[System.Serializable]
	public class CalibrationTrace
	{
		public double Thickness { get; set; }
		public double Coating { get; set; }
		public System.DateTime Generated { get; set; }
		public MilaBex.Devices.MFL.MFLCalibrationPeaks[] CalibrationPeaksList { get; set; }
		public int[] Top { get; set; }
		public int[] Bottom { get; set; }
		public int[] Stars { get; set; }
	}
}
namespace MilaBex.Devices.PIC32Programmer
{
	
	public class Pic32
	{
		public uint Id;
		public string DevName;
		public uint RowSize;
		public uint BootFlashSize;
		public uint ProgramFlashSize;
	}
}
namespace MilaBex.Devices.PIC32Programmer
{
	public static class Pic32EjtagStatus
	{
	    /// <summary>
	    /// Shared by every caller and only read by the flags below, so it must be set from a fresh
	    /// status read before they are checked.
	    /// </summary>
	    public static uint StatusVal;

	    public static bool PrACC
	    {
	      get
	      {
	        // Tests bit 18 alone; for example, 0x40000 gives true and 0x20000 gives false.
	        return ((int) (MilaBex.Devices.PIC32Programmer.Pic32EjtagStatus.StatusVal >> 18) & 1) == 1;
	      }
	    }

	    public static bool ProbEn
	    {
	      get
	      {
	        return ((int) (MilaBex.Devices.PIC32Programmer.Pic32EjtagStatus.StatusVal >> 15) & 1) == 1;
	      }
	    }

	    public static bool ProbTrap
	    {
	      get
	      {
	        return ((int) (MilaBex.Devices.PIC32Programmer.Pic32EjtagStatus.StatusVal >> 14) & 1) == 1;
	      }
	    }

	    public static bool EjtagBrk
	    {
	      get
	      {
	        return ((int) (MilaBex.Devices.PIC32Programmer.Pic32EjtagStatus.StatusVal >> 12) & 1) == 1;
	      }
	    }
	}
}
