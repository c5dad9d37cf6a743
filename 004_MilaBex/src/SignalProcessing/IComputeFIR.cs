/*
 * Interface for FIR filtering from array x into array y, with both arrays passed by reference.
 */
namespace MilaBex.SignalProcessing
{
	public interface IComputeFIR
	{
		void FilterFIR(ref double[] x, ref double[] y);
	}
}
