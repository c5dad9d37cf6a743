using System;
using System.Collections.Generic;
using System.Linq;

namespace MilaBex.SignalProcessing
{
    /// <summary>
    /// Finds the data sets stored by filters by their position in the dictionary's order.
    /// </summary>
    public static class StoredDataIndexer
    {
        public static int GetIndex(int index, ref Dictionary<string, double[,]> storedData)
        {
            if (index < 0 || index >= storedData.Count)
                throw new ArgumentOutOfRangeException(nameof(index), index, "No stored data set at this position.");
            return index;
        }

        public static string GetKey(int index, ref Dictionary<string, double[,]> storedData)
        {
            return storedData.ElementAt(GetIndex(index, ref storedData)).Key;
        }
    }
}
