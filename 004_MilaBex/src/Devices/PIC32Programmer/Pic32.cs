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
