/*
 * Exposes four single-bit flags decoded from one shared 32-bit status word; callers store a value
 * in StatusVal first, and each getter only shifts and masks whatever is stored at that moment.
 */
namespace MilaBex.Devices.PIC32Programmer
{
	public static class Pic32EjtagStatus
	{
	    public static uint StatusVal;

	    public static bool PrACC
	    {
	      get
	      {
	        // For example, StatusVal 0x40000 shifted right by 18 leaves 1, so PrACC is true.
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
