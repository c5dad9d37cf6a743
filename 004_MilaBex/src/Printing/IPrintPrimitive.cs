using System.Drawing;

namespace MilaBex.Printing
{
    /// <summary>
    /// Exposes method definitions for supported print primitives
    /// </summary>
    public interface IPrintPrimitive
    {
        /// <summary>
        /// Calculates the height of a print primitive.
        /// </summary>
        /// <param name="engine">The engine.</param>
        /// <param name="graphics">The graphics context onto which to measure.</param>
        /// <returns></returns>
        float CalculateHeight(PrintEngine engine, Graphics graphics);
        /// <summary>
        /// Draws the specified print primitive onto a device context
        /// </summary>
        /// <param name="engine">The engine.</param>
        /// <param name="graphics">The graphics context onto which to draw.</param>
        void Draw(PrintEngine engine, Graphics graphics);
    }
}
