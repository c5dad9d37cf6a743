/*
 * Keeps a list of PointLR entries that together form a step profile: each entry has a position and
 * separate left and right values. Add puts in a pair of edge points, removes every point between
 * them, and copies the outer values from the neighbouring points. Min and Max read the values
 * within a position range. GetPath sorts the list and draws it as a polyline that steps from L to
 * R at each position.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Linq;

namespace MilaBex
{
    public class PointWaveFront
    {
        private List<PointLR> points = new List<PointLR>();

        public void Add(PointLR pointL, PointLR pointR)
        {
            // The removal includes both ends, so any points already at exactly pointL.Pos or
            // pointR.Pos are replaced by the new pair.
            points.RemoveAll(p => p.Pos >= pointL.Pos && p.Pos <= pointR.Pos);

            var before = points
                .Where(pt => pt.Pos <= pointL.Pos)
                .OrderBy(pt => pt.Pos)
                .Select(pt => pt);

            var after = points
                .Where(pt => pt.Pos >= pointR.Pos)
                .OrderBy(pt => pt.Pos)
                .Select(pt => pt);

            // After the removal no point remains inside [pointL.Pos, pointR.Pos], so 'before'
            // holds only points strictly to the left. Its last entry is the nearest one, and the
            // new left edge continues from that point's R.
            if (before.Count() > 0)
            {
                pointL.L = before.Last().R;
            }

            if (after.Count() > 0)
            {
                // The right edge takes its R from the nearest point at or after it.
                pointR.R = after.First().L;
            }

            points.Add(pointL);
            points.Add(pointR);
        }

        public float Min(float left, float right)
        {
            // LINQ Min throws InvalidOperationException when no point lies in [left, right].
            return points
                    .Where(pt => pt.Pos >= left && pt.Pos <= right)
                    .Select(pt => Math.Min(pt.L, pt.R))
                    .Min();
        }

        public float Max(float left, float right)
        {
            // Both bounds are exclusive here, while Min uses inclusive bounds. When no point lies
            // strictly inside the range, the method returns 0.
            var inside = points
                .Where(pt => pt.Pos > left && pt.Pos < right)
                .Select(pt => Math.Max(pt.L, pt.R));

            if (inside.Count() > 0)
            {
                return inside.Max();
            }

            var prevs = points
                .Where(pt => pt.Pos < left)
                .Select(pt => pt)
                .OrderBy(pt => pt.Pos)
                ;

            var nexts = points
                .Where(pt => pt.Pos > right)
                .Select(pt => pt)
                .OrderBy(pt => pt.Pos)
                ;

            return 0;
        }

        public GraphicsPath GetPath(float left, float right)
        {
            // Sorting is done in place, so the stored list stays ordered after the first call.
            // points[0] throws ArgumentOutOfRangeException when the list is empty.
            points.Sort();

            GraphicsPath path = new GraphicsPath();
            var pathPoints = new List<PointF>();

            // The path starts at 'left' at the first point's L and ends at 'right' at the last
            // point's R. Each point adds a vertical segment from L to R.
            pathPoints.Add(new PointF(left, points[0].L));
            foreach (var p in points)
            {
                pathPoints.Add(new PointF(p.Pos, p.L));
                pathPoints.Add(new PointF(p.Pos, p.R));
            }
            pathPoints.Add(new PointF(right, points[points.Count - 1].R));

            path.AddLines(pathPoints.ToArray());

            return path;
        }
    }
}
