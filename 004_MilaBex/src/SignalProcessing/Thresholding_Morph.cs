/*
 * Turns chosen 64-column bands of a stored signal array into shape masks. Each band is treated as
 * a grayscale image and run through an AForge chain of thresholding, edge detection and
 * morphology, then written back into a 256-column result. SetCalibrationPeaks has to run first;
 * without peaks the input is stored unchanged under the output name. Per-band thresholds come from
 * the calibration peaks scaled by ThresholdAdjust. DataToImage and ImageToData move one band
 * between the double array and a Bitmap. A separate GPU path renders the input texture through the
 * Thresholding shader into a new render target stored under the same output key.
 */
using AForge.Imaging;
using AForge.Imaging.Filters;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using MilaBex.AForgeHelper;
using MilaBex.FileFormats.FMTank;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Linq;
using System.Runtime.InteropServices;

namespace MilaBex.SignalProcessing
{
    public class Thresholding_Morph : IFilter, INeedsCalibrationFilter, IGpuFilter
    {
        private string _inputName;
        private string _output;
        /// <summary>
        /// Holds one multiplier per band, indexed by batch number, so it needs at least `batches`
        /// entries.
        /// </summary>
        private double[] _ThresholdAdjust;
        /// <summary>
        /// Stays null until SetCalibrationPeaks runs, and ApplyFilter passes the input through
        /// while it is null.
        /// </summary>
        private ConfigDetails _calibrationPeaks;
        /// <summary>
        /// Working result with the input's row count and 256 columns, which is four bands of 64. It
        /// is set back to null after each CPU run.
        /// </summary>
        private double[,] data;
        private TopBottomSetting TBSettings;

        public Thresholding_Morph(string filteredDataSet, string outputData, double[] ThresholdAdjust)
        {
            _inputName = filteredDataSet;
            _output = outputData;
            _ThresholdAdjust = ThresholdAdjust;
        }

        public void ApplyFilter(ref Dictionary<string, double[,]> previousData, int batches)
        {
            if (_calibrationPeaks == null)
            {
                // Stores the same array reference, not a copy, so any later in-place change under
                // either key shows under both.
                previousData.Add(_output, previousData[_inputName]);
                return;
            }

            if (_calibrationPeaks.PeaksList == null)
            {
                previousData.Add(_output, previousData[_inputName]);
                return;
            }

            // When the input key is absent, no output entry is added at all.
            if (!previousData.ContainsKey(_inputName))
                return;

            // Columns of bands that the loop below never writes stay zero in the output.
            data = new double[previousData[_inputName].GetLength(0), 256];

            int[] thresholds = new int[batches];
            for (int i = 0; i < batches; i++)
            {
                int min = int.MaxValue;
                // The threshold is the smaller of the peaks at positions 0 and 4 that lie in
                // 1..255, scaled by the band's multiplier. For example, peaks 120 and 90 with a
                // multiplier of 0.8 give min 90 and a threshold of 72.
                for (int k = 0; k < 2; k++)
                {
                    // Get the peak of the interest response
                    if (_calibrationPeaks.PeaksList[i][k * 4] > 0 && _calibrationPeaks.PeaksList[i][k * 4] < 256)
                        min = Math.Min(min, _calibrationPeaks.PeaksList[i][k * 4]);
                }

                thresholds[i] = (int)(min * _ThresholdAdjust[i]);
            }

            // Works on a clone, so the stored input array is not touched by the conversions.
            double[,] cloned = (double[,])previousData[_inputName].Clone();
            Bitmap image = DataToImage(ref cloned, 1);

            string dateTimeStr = DateTime.Now.ToString("yyyy-MM-dd-HH-mm-ss.000");

            // Runs only for bands 2 up to batches-1. Of those, only bands 2 and 3 are copied back
            // into data below.
            for (int batch = 2; batch < batches; batch++)
            {
                string baseFilename = $"{dateTimeStr}-b{batch}-";

                image = DataToImage(ref cloned, batch);

                byte CEDLower = 0;
                // The band threshold doubles as Canny's high threshold, and the low threshold is
                // 0.
                byte CEDUpper = (byte)thresholds[batch];

                Mirror mirror = new Mirror(true, true);
                // Flips the band on both axes. The same Mirror is applied to the result before
                // write-back, which restores the source orientation.
                mirror.ApplyInPlace(image);

                // create grayscale filter (BT709)
                Grayscale grayscaleFilter = new Grayscale(0.2125, 0.7154, 0.0721);
                // apply the filter
                Bitmap grayImage = grayscaleFilter.Apply(image);

                // Threshold needs an 8bpp grayscale image, which is why Grayscale runs first.
                // Pixels at or above the band threshold become 255 and the rest become 0.
                Threshold tfilter = new Threshold(thresholds[batch]);
                // Apply returns a new bitmap, which replaces grayImage for the later steps.
                grayImage = tfilter.Apply(grayImage);

                WatershedGrayscale watershedFilter = new WatershedGrayscale();
                watershedFilter.NumberOfNeighbours = 4;

                Invert InvTfilter = new Invert();
                Bitmap WSFiltered = InvTfilter.Apply(grayImage);

                watershedFilter.Apply(WSFiltered);

                CannyEdgeDetector CEDfilter = new CannyEdgeDetector(CEDLower, CEDUpper);
                // Edges are found on the thresholded image, not on the watershed output.
                Bitmap edgeImage = CEDfilter.Apply(grayImage);

                Invert InvertFilter = new Invert();
                // Invert, threshold at 200 and invert again turn strong edges solid. An edge value
                // of 100 inverts to 155, falls below 200 to 0, and ends at 255. An edge value of
                // 40 inverts to 215, rises to 255, and ends at 0.
                InvertFilter.ApplyInPlace(edgeImage);

                Threshold EinvFilter = new Threshold(200);
                Bitmap EdgeAndThresh = EinvFilter.Apply(edgeImage);
                InvertFilter.ApplyInPlace(EdgeAndThresh);

                Closing CloseFilter = new Closing();
                // Closing is a dilation followed by an erosion, which bridges small gaps between
                // edge fragments before blobs are filtered.
                CloseFilter.ApplyInPlace(EdgeAndThresh);

                // With coupled filtering, a blob is removed only when both its width and its
                // height are under 2 pixels.
                BlobsFiltering BlobFilter = new BlobsFiltering() { CoupledSizeFiltering = true, MinWidth = 2, MinHeight = 2 };
                BlobFilter.ApplyInPlace(EdgeAndThresh);

                Dilatation DilFilter = new Dilatation();
                // Thickens the remaining outlines before enclosed holes are filled.
                Bitmap dilatedImage = DilFilter.Apply(EdgeAndThresh);

               
                FillHoles fillFilter = new FillHoles();
                // A 100-pixel limit is wider than the 64-pixel band.
                fillFilter.MaxHoleHeight = 100;
                fillFilter.MaxHoleWidth = 100;
                fillFilter.CoupledSizeFiltering = false;

                Bitmap Filled = fillFilter.Apply(dilatedImage);

                if (batch == 1)
                {
                    mirror.ApplyInPlace(Filled);
                    ImageToData(Filled, ref data, 1);
                }
                else if (batch == 2)
                {
                    // The second mirror undoes the first, so rows and columns line up with the
                    // source data again.
                    mirror.ApplyInPlace(Filled);
                    ImageToData(Filled, ref data, 2);
                }
                else if (batch == 3)
                {
                    mirror.ApplyInPlace(Filled);
                    ImageToData(Filled, ref data, 3);
                }
            }


            // Setting the field to null stops this filter from holding the array between runs,
            // while the dictionary keeps its own reference.
            previousData.Add(_output, data);
            data = null;
            GC.Collect();
        }

        public void GenerateStructure() { }
        public void GenerateStructure(int sourceLength, int sourceWidth) { }

        /// <summary>
        /// Must be called before ApplyFilter for any thresholding to happen. Passing null peaks
        /// makes ApplyFilter copy the input reference through.
        /// </summary>
        public void SetCalibrationPeaks(ConfigDetails peaks, TopBottomSetting TB)
        {
            _calibrationPeaks = peaks;
            TBSettings = TB;
        }


        /// <summary>
        /// Needs FilterSandbox.GraphicsDevice and ContentMgr to be ready, and the input must be
        /// present as a texture under _inputName.
        /// </summary>
        public void ApplyFilter(ref Dictionary<string, Texture2D> previousDataGpu)
        {
            Texture2D sourceTexture = previousDataGpu[_inputName];
            // A Vector4 surface holds four floats per texel, which is why the readbacks below
            // allocate 4 floats per pixel.
            RenderTarget2D RT = new RenderTarget2D(FilterSandbox.GraphicsDevice, sourceTexture.Width, sourceTexture.Height, false, SurfaceFormat.Vector4, DepthFormat.None);

            // Set the render target
            FilterSandbox.GraphicsDevice.SetRenderTarget(RT);

            //The effect file
            Effect selectedEffect = FilterSandbox.ContentMgr.Load<Effect>("Thresholding");

            //Create a vertex buffer
            VertexBuffer vertexBuffer = new VertexBuffer(FilterSandbox.GraphicsDevice, typeof(VertexPositionTexture), 6, BufferUsage.WriteOnly);

            //Populate the vertex buffer with coordinates and texture coordinates
            List<VertexPositionTexture> vertices = new List<VertexPositionTexture>();
            // The two triangles cover clip space from -1 to 1 and form a full-target quad. Texture
            // v runs from 0 at the top to 1 at the bottom, so the image is not flipped vertically.
            vertices.AddRange(new[] {
                            new VertexPositionTexture(new Vector3(-1, 1, 0),  new Vector2(0f, 0f)),
                            new VertexPositionTexture(new Vector3(1, 1, 0),   new Vector2(1f, 0f)),
                            new VertexPositionTexture(new Vector3(-1, -1, 0), new Vector2(0f, 1f)),
                            new VertexPositionTexture(new Vector3(-1, -1, 0), new Vector2(0f, 1f)),
                            new VertexPositionTexture(new Vector3(1, 1, 0),   new Vector2(1f, 0f)),
                            new VertexPositionTexture(new Vector3(1, -1, 0),  new Vector2(1f, 1f)),
                        });
            vertexBuffer.SetData<VertexPositionTexture>(vertices.ToArray());

            // Gives the shader the step to neighbouring texels. A 64x1000 source, for example,
            // gives (0.015625, 0.001).
            Vector2 texelSize = new Vector2(1.0f / sourceTexture.Width, 1.0f / sourceTexture.Height);

            //set all parameters
            selectedEffect.Parameters["SourceTexture"].SetValue(sourceTexture);
            selectedEffect.Parameters["texelSize"].SetValue(texelSize);

            FilterSandbox.GraphicsDevice.RasterizerState = RasterizerState.CullNone;

            //Set the BlendState.
            FilterSandbox.GraphicsDevice.BlendState = BlendState.Opaque;

            // Set the vertex buffer
            FilterSandbox.GraphicsDevice.SetVertexBuffer(vertexBuffer);

            // Draw the source texture into the rendert target (this should also now be the source for the next filters)
            foreach (EffectPass pass in selectedEffect.Techniques[0].Passes)
            {
                pass.Apply();
                // Each pass draws two triangles from the six vertices.
                FilterSandbox.GraphicsDevice.DrawPrimitives(PrimitiveType.TriangleList, 0, 2);
            }


            float[] dataTestx = new float[4 * sourceTexture.Width * sourceTexture.Height];
            sourceTexture.GetData<float>(dataTestx);

            // can't just copy the texture, because its already set as render target in the previousdatagpu dict.
            FilterSandbox.GraphicsDevice.SetRenderTarget(null);
            // The render target itself becomes the output texture, so no pixel copy is made.
            sourceTexture = RT;

            float[] dataTesty = new float[4 * sourceTexture.Width * sourceTexture.Height];
            sourceTexture.GetData<float>(dataTesty);
            // Add throws if _output is already a key in the GPU dictionary.
            previousDataGpu.Add(_output, sourceTexture);
        }

        private Bitmap DataToImage(ref double[,] data, int batch)
        {
            // The band index picks columns 64*batch through 64*batch+63, so batch 2 reads columns
            // 128–191. Each value is clamped to 0..255 and written to all three colour bytes.
            Bitmap image = new Bitmap(64, data.GetLength(0), PixelFormat.Format24bppRgb);

            System.Drawing.Rectangle lockArea = new System.Drawing.Rectangle(0, 0, image.Width, image.Height);
            BitmapData dataImg = image.LockBits(lockArea, ImageLockMode.ReadWrite, image.PixelFormat);

            IntPtr pointerToFirstPixel = dataImg.Scan0;
            int bytes = Math.Abs(dataImg.Stride) * image.Height;
            // Rows are packed with no padding. This matches the bitmap because a 64-pixel 24bpp
            // row is 192 bytes, already a multiple of 4, so the stride is 192.
            byte[] imageData = new byte[dataImg.Stride * dataImg.Height];
            int arrayIndex = 0;
            int startIndex = 64 * batch;
            for (int h = 0; h < data.GetLength(0); h++)
            {
                for (int w = 0; w < 64; w++)
                {
                    byte value = (byte)Math.Min(Math.Max(0, data[h, w + startIndex]), 255);
                    imageData[arrayIndex++] = value;
                    imageData[arrayIndex++] = value;
                    imageData[arrayIndex++] = value;
                }
            }

            Marshal.Copy(imageData, 0, dataImg.Scan0, imageData.Length);

            image.UnlockBits(dataImg);

            return image;
        }

        private void ImageToData(Bitmap image, ref double[,] data, int batch)
        {
            if (image.PixelFormat != PixelFormat.Format8bppIndexed)
            {
                // ExtractChannel gives an 8bpp image, whose 64-pixel rows have a stride of 64.
                image = new ExtractChannel(2).Apply(image); // switch to 8bppIndex
            }
            System.Drawing.Rectangle lockArea = new System.Drawing.Rectangle(0, 0, 64, image.Height);
            BitmapData dataImg = image.LockBits(lockArea, ImageLockMode.ReadWrite, image.PixelFormat);

            IntPtr pointerToFirstPixel = dataImg.Scan0;
            int bytes = Math.Abs(dataImg.Stride) * image.Height;
            byte[] imageData = new byte[dataImg.Stride * dataImg.Height];

            Marshal.Copy(pointerToFirstPixel, imageData, 0, imageData.Length);

            for (int i = 0; i < imageData.Length; i++)
            {
                // With a stride of 64, index i maps to row i/64 and column i%64 of the band. For
                // example, i=130 in batch 3 is stored at data[2, 194].
                int y = i / dataImg.Stride;
                int x = i % dataImg.Stride;
                data[y, x + 64 * batch] = imageData[i];
            }

            image.UnlockBits(dataImg);
        }
    }
}
