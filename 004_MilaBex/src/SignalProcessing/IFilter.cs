using System.Collections.Generic;

namespace MilaBex.SignalProcessing
{
    /// <summary>
    /// Interface for filters that change a dictionary of named two-dimensional arrays over a given
    /// number of batches; they build their structure with or without source dimensions.
    /// </summary>
    public interface IFilter
    {
        void ApplyFilter(ref Dictionary<string, double[,]> previousData, int batches);

        /// <summary>
        /// Generates the structure.
        /// </summary>
        void GenerateStructure();
        void GenerateStructure(int sourceLength, int sourceWidth);
    }
}
