// Plain stand-in for Microsoft.Xna.Framework(.Graphics/.Content), the GPU renderer MilaBex's GPU
// filters draw with. No GPU is used: textures are byte buffers, state is kept and draw calls render
// nothing. Only the members MilaBex calls, so that its GPU filter path runs.
using System;
using System.Collections.Generic;
using Microsoft.Xna.Framework.Graphics;

namespace Microsoft.Xna.Framework
{
    public struct Vector2
    {
        public float X, Y;

        public Vector2(float x, float y)
        {
            X = x;
            Y = y;
        }
    }

    public struct Vector3
    {
        public float X, Y, Z;

        public Vector3(float x, float y, float z)
        {
            X = x;
            Y = y;
            Z = z;
        }
    }
}

namespace Microsoft.Xna.Framework.Content
{
    public class ContentManager
    {
        /// <summary>
        /// Creates a fresh asset of the asked type; no content files are read.
        /// </summary>
        public virtual T Load<T>(string assetName)
        {
            return (T)Activator.CreateInstance(typeof(T), true);
        }
    }
}

namespace Microsoft.Xna.Framework.Graphics
{
    public enum SurfaceFormat { Color, Vector4 }

    public enum DepthFormat { None }

    public enum BufferUsage { None, WriteOnly }

    public enum PrimitiveType { TriangleList }

    public class GraphicsDevice
    {
        public RasterizerState RasterizerState { get; set; }
        public BlendState BlendState { get; set; }
        public RenderTarget2D RenderTarget { get; private set; }
        public VertexBuffer VertexBuffer { get; private set; }

        public void SetRenderTarget(RenderTarget2D renderTarget) => RenderTarget = renderTarget;

        public void SetVertexBuffer(VertexBuffer vertexBuffer) => VertexBuffer = vertexBuffer;

        /// <summary>
        /// Renders nothing: there is no GPU behind this stand-in.
        /// </summary>
        public void DrawPrimitives(PrimitiveType primitiveType, int vertexStart, int primitiveCount) { }
    }

    public class Texture2D
    {
        private readonly byte[] data;

        public Texture2D(GraphicsDevice graphicsDevice, int width, int height, bool mipMap, SurfaceFormat format)
        {
            Width = width;
            Height = height;
            data = new byte[width * height * (format == SurfaceFormat.Vector4 ? 16 : 4)];
        }

        public int Width { get; }
        public int Height { get; }

        public void GetData<T>(T[] values) where T : struct
        {
            Buffer.BlockCopy(data, 0, values, 0, Math.Min(data.Length, Buffer.ByteLength(values)));
        }
    }

    public class RenderTarget2D : Texture2D
    {
        public RenderTarget2D(GraphicsDevice graphicsDevice, int width, int height, bool mipMap, SurfaceFormat format, DepthFormat depthFormat)
            : base(graphicsDevice, width, height, mipMap, format)
        {
        }
    }

    public struct VertexPositionTexture
    {
        public Vector3 Position;
        public Vector2 TextureCoordinate;

        public VertexPositionTexture(Vector3 position, Vector2 textureCoordinate)
        {
            Position = position;
            TextureCoordinate = textureCoordinate;
        }
    }

    public class VertexBuffer
    {
        private Array vertices;

        public VertexBuffer(GraphicsDevice graphicsDevice, Type vertexType, int vertexCount, BufferUsage usage)
        {
        }

        public void SetData<T>(T[] data) where T : struct => vertices = (T[])data.Clone();
    }

    public class RasterizerState
    {
        public static readonly RasterizerState CullNone = new RasterizerState();
    }

    public class BlendState
    {
        public static readonly BlendState Opaque = new BlendState();
    }

    public class Effect
    {
        protected Effect()
        {
            Techniques.Add(new EffectTechnique());
        }

        public EffectParameterCollection Parameters { get; } = new EffectParameterCollection();

        public List<EffectTechnique> Techniques { get; } = new List<EffectTechnique>();
    }

    public class EffectParameterCollection
    {
        private readonly Dictionary<string, EffectParameter> parameters = new Dictionary<string, EffectParameter>();

        /// <summary>
        /// Parameters are made on first use, since no compiled effect lists them.
        /// </summary>
        public EffectParameter this[string name]
        {
            get
            {
                if (!parameters.TryGetValue(name, out EffectParameter p)) parameters[name] = p = new EffectParameter();
                return p;
            }
        }
    }

    public class EffectTechnique
    {
        public List<EffectPass> Passes { get; } = new List<EffectPass> { new EffectPass() };
    }

    public class EffectPass
    {
        public void Apply() { }
    }

    public class EffectParameter
    {
        public object Value { get; private set; }

        public void SetValue(Texture2D value) => Value = value;

        public void SetValue(Vector2 value) => Value = value;
    }
}
