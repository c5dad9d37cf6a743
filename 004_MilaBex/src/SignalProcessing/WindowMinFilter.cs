/*
 * Replaces each value in the chosen bands of a stored array with the minimum over a forward window
 * of _windowLength columns. The result is stored under a new key, and the source is removed when
 * consuming. The array is split by column into `batches` equal bands, and bands the bitmask leaves
 * out stay zero in the new array.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace MilaBex.SignalProcessing
{
    public class WindowMinFilter : IFilter
    {
        private string _source;
        private string _output;
        private bool _consuming;
        private int _workOnBatches;
        private int _windowLength;

        

        public WindowMinFilter(string sourceData, string outputData, int workOnBatches, int windowLength, bool consuming)
        {
            _source = sourceData;
            _output = outputData;
            _workOnBatches = workOnBatches;
            _windowLength = windowLength;
            _consuming = consuming;
        }

        public void ApplyFilter(ref Dictionary<string, double[,]> previousData, int batches)
        {
            double[,] sourceData = previousData[_source];
            double[,] dest = new double[sourceData.GetLength(0), sourceData.GetLength(1)];
            // 256 columns with 4 batches gives bands of 64. Leftover columns from an uneven split
            // stay zero.
            int batchLength = sourceData.GetLength(1) / batches;
            for (int b = 0; b < batches; b++)
            {
                // _workOnBatches is a bitmask: bit b selects band b, e.g. 5 selects bands 0 and 2.
                if (((_workOnBatches >> b) & 1) != 0)
                {
                    int bandStart = b * batchLength;
                    for (int i = 0; i < sourceData.GetLength(0); i++)
                    {
                        int j;
                        double windowMin;
                        for (j = 0; j < batchLength; j++)
                        {
                            // With a window length of 0 or less, the result stays double.MaxValue.
                            windowMin = double.MaxValue;
                            int column;
                            for (int r = 0; r < _windowLength; r++)
                            {
                                column = r + j;
                                // The window stops at column 64 of the band, so it shrinks near
                                // the end. A window of 3 at j=62 covers only columns 62 and 63.
                                if (column >= 64) break;

                                windowMin = Math.Min(windowMin, sourceData[i, column + bandStart]);
                            }

                            dest[i, j + bandStart] = windowMin;
                        }
                    }
                }
            }
        
            // Removing before adding lets the output reuse the source key when consuming.
            // Otherwise Add throws on a duplicate key.
            if (_consuming)
            {
                previousData.Remove(_source);
            }

            previousData.Add(_output, dest);
        }

        public void GenerateStructure() { }
        public void GenerateStructure(int sourceLength, int sourceWidth) { }
    }
}
