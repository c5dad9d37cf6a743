/*
 * Copies the seven settings of an AForge BilateralSmoothing filter into a plain settings object,
 * and builds a new filter from those settings. The parameterless constructor and the public
 * read/write properties let serializers such as XmlSerializer create and fill the object. After
 * that, GetFilter returns a filter whose seven settings match the ones captured.
 */
using System;
using AForge.Imaging.Filters;

namespace MilaBex.AForgeHelper
{
    [Serializable]
    public class BilateralSmoothingParam
    {
        public BilateralSmoothingParam()
        {
        }
        
        public BilateralSmoothingParam(BilateralSmoothing bil)
        {
            ColorFactor = bil.ColorFactor;
            ColorPower = bil.ColorPower;
            EnableParallelProcessing = bil.EnableParallelProcessing;
            KernelSize = bil.KernelSize;
            LimitKernelSize = bil.LimitKernelSize;
            SpatialFactor = bil.SpatialFactor;
            SpatialPower = bil.SpatialPower;
        }
        
        /// <summary>
        /// Each call returns a new filter instance, so changing the returned filter leaves this
        /// object's stored values as they were.
        /// </summary>
        public BilateralSmoothing GetFilter()
        {
            return new BilateralSmoothing
            {
                ColorFactor = ColorFactor,
                ColorPower = ColorPower,
                EnableParallelProcessing = EnableParallelProcessing,
                KernelSize = KernelSize,
                LimitKernelSize = LimitKernelSize,
                SpatialFactor = SpatialFactor,
                SpatialPower = SpatialPower
            };
        }
        
        public double ColorFactor { get; set; }
        
        public double ColorPower { get; set; }
        
        public int KernelSize { get; set; }
        
        public bool LimitKernelSize { get; set; }
        
        public bool EnableParallelProcessing { get; set; }
        
        public double SpatialFactor { get; set; }
        
        public double SpatialPower { get; set; }
    }
}
