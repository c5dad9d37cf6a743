using System;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.Graphics;

namespace MilaBex.SignalProcessing
{
    /// <summary>
    /// The environment the filters are evaluated in. GPU filters draw with the shared graphics
    /// device and load their effects through the shared content manager.
    /// </summary>
    [Serializable]
    public class FilterSandbox
    {
        public static GraphicsDevice GraphicsDevice;
        public static ContentManager ContentMgr;
    }
}
