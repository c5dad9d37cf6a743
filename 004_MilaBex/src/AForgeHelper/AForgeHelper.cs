/*
 * Declares an empty helper class and WatershedCommon, whose three integer constants are distinct:
 * minus one, minus two and zero.
 */
using System.Drawing.Imaging;
using System.Xml.Serialization;
using AForge.Imaging.Filters;

namespace MilaBex.AForgeHelper
{
    public class AForgeHelper
    {
        static void Save(string file, BilateralSmoothing bil)
        {
            

        }


    }

    public class WatershedCommon
    {
        public const int INIT = -1;
        public const int MASK = -2;
        public const int WSHED = 0;
    }
}
