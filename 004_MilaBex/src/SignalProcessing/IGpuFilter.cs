/*
 * Interface for filters that work on a dictionary of named Texture2D objects, passed by reference.
 */
using System.Collections.Generic;
using Microsoft.Xna.Framework.Graphics;

namespace MilaBex.SignalProcessing
{
    public interface IGpuFilter
    {
        void ApplyFilter(ref Dictionary<string, Texture2D> previousDataGpu);
    }
}
