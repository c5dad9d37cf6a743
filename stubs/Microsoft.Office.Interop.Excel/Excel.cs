// Stand-in for Microsoft.Office.Interop.Excel, the COM interop to Excel, which cannot run here.
// Only the members FloormapVS calls: a workbook keeps the cells written to its active sheet, and
// SaveAs writes them to the named file as comma-separated text, row 1 first. Application carries
// Excel's ProgId, which Visual Basic's CreateObject on Mono finds among the program's assemblies.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;

namespace Microsoft.Office.Interop.Excel
{
    [System.Runtime.InteropServices.ProgId("Excel.Application")]
    public class Application
    {
        public Application()
        {
            Workbooks = new Workbooks();
        }

        public Workbooks Workbooks { get; }

        /// <summary>Excel's prompts on Quit; this stand-in shows none.</summary>
        public bool DisplayAlerts { get; set; }

        /// <summary>The cells of the active sheet of the workbook added last.</summary>
        public Range Cells
        {
            get
            {
                if (Workbooks.Last == null) throw new InvalidOperationException("No workbook is open.");
                return Workbooks.Last.ActiveSheet.Cells;
            }
        }

        public void Quit()
        {
            Workbooks.Clear();
        }
    }

    public class Workbooks
    {
        private readonly List<Workbook> open = new List<Workbook>();

        internal Workbook Last => open.LastOrDefault();

        public Workbook Add()
        {
            var book = new Workbook(this);
            open.Add(book);
            return book;
        }

        internal void Remove(Workbook book) => open.Remove(book);

        internal void Clear() => open.Clear();
    }

    public class Workbook
    {
        private readonly Workbooks owner;

        internal Workbook(Workbooks owner)
        {
            this.owner = owner;
            ActiveSheet = new Worksheet();
        }

        public Worksheet ActiveSheet { get; }

        public void SaveAs(string Filename)
        {
            File.WriteAllText(Filename, ActiveSheet.Cells.ToCsv());
        }

        public void Close()
        {
            owner.Remove(this);
        }
    }

    public class Worksheet
    {
        public Worksheet()
        {
            Cells = new Range();
            Columns = Cells;
        }

        public Range Cells { get; }

        public Range Columns { get; }
    }

    public class Range
    {
        private readonly Dictionary<(int Row, int Column), object> values = new Dictionary<(int Row, int Column), object>();

        /// <summary>Cell at a 1-based row and column.</summary>
        public object this[object Row, object Column]
        {
            get
            {
                values.TryGetValue((Convert.ToInt32(Row), Convert.ToInt32(Column)), out var value);
                return value;
            }
            set
            {
                int row = Convert.ToInt32(Row), column = Convert.ToInt32(Column);
                if (row < 1 || column < 1) throw new ArgumentOutOfRangeException(row < 1 ? nameof(Row) : nameof(Column));
                values[(row, column)] = value;
            }
        }

        /// <summary>Column widths have no meaning in a text file, so nothing changes.</summary>
        public void AutoFit()
        {
        }

        internal string ToCsv()
        {
            int rows = values.Count == 0 ? 0 : values.Keys.Max(k => k.Row);
            int columns = values.Count == 0 ? 0 : values.Keys.Max(k => k.Column);
            var text = new StringBuilder();
            for (int r = 1; r <= rows; r++)
            {
                for (int c = 1; c <= columns; c++)
                {
                    if (c > 1) text.Append(',');
                    text.Append(Field(this[r, c]));
                }
                text.Append("\r\n");
            }
            return text.ToString();
        }

        private static string Field(object value)
        {
            string s = Convert.ToString(value, CultureInfo.InvariantCulture) ?? "";
            if (s.IndexOfAny(new[] { ',', '"', '\r', '\n' }) < 0) return s;
            return "\"" + s.Replace("\"", "\"\"") + "\"";
        }
    }
}
