/*
 * Copies the stored array that StoredDataIndexer finds for Index into a new entry called Name.
 * When Consuming is set, it then removes the entry that StoredDataIndexer.GetKey names for Index.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace MilaBex.SignalProcessing
{
    [Serializable()]
    class CloneFilter : IFilter
    {
        private int Index;
        private bool Consuming;
        private string Name;

        public CloneFilter(int Index, string Name, bool Consuming)
        {
            this.Name = Name;
            this.Index = Index;
            this.Consuming = Consuming;
        }

        public void ApplyFilter(ref Dictionary<string, double[,]> previousData, int batches)
        {
            // Clone gives the new entry its own array, so in-place changes to one entry leave the
            // other as it was. Add throws if Name is already a key.
            previousData.Add(Name, (double[,])previousData.ElementAt<KeyValuePair<string, double[,]>>(StoredDataIndexer.GetIndex(Index, ref previousData)).Value.Clone());
            if (Consuming)
                previousData.Remove(StoredDataIndexer.GetKey(Index, ref previousData));
        }

        public void GenerateStructure() { }
        public void GenerateStructure(int sourceLength, int sourceWidth) { }
    }
}
