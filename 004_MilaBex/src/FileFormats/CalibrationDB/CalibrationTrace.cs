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
