/*
 * Serializable bag of four double settings with no logic; each defaults to zero.
 */
using System;

namespace MilaBex.AForgeHelper
{
    [Serializable]
    public class ModulatingFilterParam
    {
        public double Compress { get; set; }
        public double Gain { get; set; }
        public double Shift { get; set; }
        public double Log { get; set; }
    }
}
