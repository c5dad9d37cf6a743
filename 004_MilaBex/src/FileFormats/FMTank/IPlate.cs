/*
 * Interface for a plate shape. It exposes a drawing path, a transform matrix and a normal path,
 * plus track positions and count, a reference point, a datum flag and transverse position limits.
 */
using System.Drawing;
using System.Drawing.Drawing2D;

namespace MilaBex.FileFormats.FMTank
{
    public interface IPlate
    {
        GraphicsPath GetPath();

        Matrix GetMatrix();

        GraphicsPath GetNormalPath();

        float GetTrackY(int trackNumber);

        int GetTracksRequired();

        Point GetReferencePoint();

        bool IsReferenceSupported(Plate.PlateReference Reference);

        bool UseTankDatum();

        bool IsTransverseSupported();

        PointF GetMinTransversePos();

        PointF GetMaxTransversePos();
    }
}
