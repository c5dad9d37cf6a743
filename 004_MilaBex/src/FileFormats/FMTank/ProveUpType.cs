/*
 * Lists seven prove-up kinds, ranging from rescans and top-surface pits to percentage adjustment.
 */
using System.Diagnostics.CodeAnalysis;

namespace MilaBex.FileFormats.FMTank
{
    [SuppressMessage("ReSharper", "InconsistentNaming")]
    public enum ProveUpType
    {
        ReScan,
        TopSurfacePits,
        Dents,
        SmallPatchPlates,
        Weldments,
        CorrosionUnderHandScan,
        PercentageAdjustment
    }
}
