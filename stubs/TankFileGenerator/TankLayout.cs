// Stand-in for the tank layout and file writer of TankFileGenerator.exe, the separate program FloormapVS runs to
// create a new tank. Writes, as FloormapVS's GetNewData reads them: a .ivs tank header, per plate r<row>p<plate>.fm2
// and per annular plate A<n>.fma, each plate empty (tracks of zero readings along the plate, so no defects).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;

namespace TankFileGenerator
{
    public class TankLayout
    {
        /// <summary>
        /// Width in mm one VS2 track covers (FillTankData's track width); plates get one track per strip.
        /// </summary>
        public const int TrackPitch = 250;

        /// <summary>
        /// Distance in mm between a track's readings.
        /// </summary>
        public const int ReadingPitch = 10;

        /// <summary>
        /// Option name, label on the form and default value, in the order the form shows them.
        /// </summary>
        public static readonly string[,] Options =
        {
            { "tank-id", "Tank ID", "New tank" },
            { "company", "Company", "" },
            { "client", "Client", "" },
            { "location", "Location", "" },
            { "operator", "Operator", "" },
            { "rows", "Rows", "2" },
            { "plates", "Plates per row (one count, or one per row: 3,5,3)", "3" },
            { "length", "Plate length (mm)", "6000" },
            { "width", "Plate width (mm)", "2000" },
            { "diameter", "Tank diameter (mm)", "20000" },
            { "annulars", "Annular plates", "0" },
            { "annular-width", "Annular width (mm)", "700" },
        };

        public Dictionary<string, string> Text = new Dictionary<string, string>();
        public int[] PlatesPerRow;
        public int PlateLength, PlateWidth, Diameter, Annulars, AnnularWidth;

        /// <summary>
        /// The folder CreateNewTank imports from: %USERPROFILE%\TankFileGenerator\Generated_Tank.
        /// </summary>
        public static string OutputFolder
        {
            get { return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "TankFileGenerator", "Generated_Tank"); }
        }

        /// <summary>
        /// Reads "--name value" pairs over the defaults; throws FormatException naming a bad option or value.
        /// </summary>
        public static TankLayout Parse(IList<string> args)
        {
            var layout = new TankLayout();
            for (var i = 0; i < Options.GetLength(0); i++) layout.Text[Options[i, 0]] = Options[i, 2];
            for (var i = 0; i < args.Count; i += 2)
            {
                var name = args[i].StartsWith("--") ? args[i].Substring(2) : "";
                if (!layout.Text.ContainsKey(name) || i + 1 >= args.Count) throw new FormatException("Unknown option or missing value: " + args[i]);
                layout.Text[name] = args[i + 1];
            }
            var rows = layout.Number("rows", 1);
            layout.PlatesPerRow = layout.Text["plates"].Split(',').Select(p => Number("plates", p, 1)).ToArray();
            if (layout.PlatesPerRow.Length == 1) layout.PlatesPerRow = Enumerable.Repeat(layout.PlatesPerRow[0], rows).ToArray();
            if (layout.PlatesPerRow.Length != rows) throw new FormatException("plates: give one count, or one for each of the " + rows + " rows.");
            layout.PlateLength = layout.Number("length", 1);
            layout.PlateWidth = layout.Number("width", 1);
            layout.Diameter = layout.Number("diameter", 1);
            layout.Annulars = layout.Number("annulars", 0);
            layout.AnnularWidth = layout.Number("annular-width", 1);
            return layout;
        }

        private int Number(string name, int min)
        {
            return Number(name, Text[name], min);
        }

        private static int Number(string name, string text, int min)
        {
            int value;
            if (!int.TryParse(text.Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture, out value) || value < min)
                throw new FormatException(name + ": '" + text + "' is not a whole number of at least " + min + ".");
            return value;
        }

        /// <summary>
        /// Replaces the folder's files with the tank's: the header, the plates and the annular plates.
        /// </summary>
        public void Write(string folder)
        {
            if (Directory.Exists(folder)) Directory.Delete(folder, true);
            Directory.CreateDirectory(folder);

            // SplitInfo/FillTankInfo read the values after "=" by line: company 1, client 2, location 3, tank ID 4,
            // date 5, equipment serial 6, operator 7, annular count 8, annular width 9, diameter 10.
            File.WriteAllLines(Path.Combine(folder, "Generated_Tank.ivs"), new[]
            {
                "[INSPECTIONS]",
                "Company=" + Text["company"],
                "Client=" + Text["client"],
                "Location=" + Text["location"],
                "TankID=" + Text["tank-id"],
                "Date=" + DateTime.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture),
                "EquipmentSerial=TankFileGenerator",
                "Operator=" + Text["operator"],
                "NumberOfAnnulars=" + Annulars,
                "AnnularWidth=" + AnnularWidth,
                "Diameter=" + Diameter
            });

            // SplitData reads the plate header by line: row 0, plate 1, length 2, width 3, width offset 5,
            // orientation 8 (True: H), scan mode 9 (2: Fixed), datum 10 (1: TL), tracks 11, transverse tracks 12.
            for (var row = 1; row <= PlatesPerRow.Length; row++)
            {
                for (var plate = 1; plate <= PlatesPerRow[row - 1]; plate++)
                {
                    var lines = new List<string>
                    {
                        "Row:" + row, "Plate:" + plate, "Length:" + PlateLength, "Width:" + PlateWidth, "TrackWidth:300",
                        "WidthOffset:0", "DatumX:0", "DatumY:0", "Orientation:True", "ScanMode:2", "Datum:1",
                        "Tracks:" + Tracks(PlateWidth), "Transverse:0", "Surface:Both"
                    };
                    AddTracks(lines, PlateLength, PlateWidth);
                    File.WriteAllLines(Path.Combine(folder, "r" + row + "p" + plate + ".fm2"), lines);
                }
            }

            // SplitData_annular_tracks and FillAnnularData: number 0, length 1 (along the shell), width 2, radius 3,
            // height 4, theta 5 (the plate's start angle), start corner 6 (2: bottom left, as FloormapVS draws it), tracks 7.
            for (var n = 1; n <= Annulars; n++)
            {
                var length = (int) Math.Round(Math.PI * Diameter / Annulars);
                var lines = new List<string>
                {
                    "Number:" + n, "Length:" + length, "Width:" + AnnularWidth, "Radius:" + Diameter / 2, "Height:" + AnnularWidth,
                    "Theta:" + (360.0 * (n - 1) / Annulars).ToString(CultureInfo.InvariantCulture), "StartCorner:2",
                    "Tracks:" + Tracks(AnnularWidth), "Surface:Both"
                };
                AddTracks(lines, length, AnnularWidth);
                File.WriteAllLines(Path.Combine(folder, "A" + n + ".fma"), lines);
            }
        }

        private static int Tracks(int width)
        {
            return (width + TrackPitch - 1) / TrackPitch;
        }

        /// <summary>
        /// One block per track along the length, as GetTrackData reads it: "Current Track : n", 15 lines read by
        /// position (X1, Y1, X2, Y2 at 1 to 4, transverse and from-datum flags at 13 and 14, data width at 15, which
        /// is also the plate header's line 29 and the annular header's line 24), reading rows "distance 0 0 ch1..ch16"
        /// of zero loss every ReadingPitch mm from 0 to the track's end (the last distance is its length; a step over
        /// 15 mm would be a discontinuity), the end line and the marker.
        /// </summary>
        private static void AddTracks(List<string> lines, int length, int width)
        {
            for (var t = 0; t < Tracks(width); t++)
            {
                var y = Math.Max(0, Math.Min(t * TrackPitch, width - TrackPitch));
                var readings = (length + ReadingPitch - 1) / ReadingPitch + 1;
                lines.AddRange(new[]
                {
                    "Current Track : " + (t + 1), "X1 : 0", "Y1 : " + y, "X2 : " + length, "Y2 : " + y,
                    "Surface : Both", "Readings : " + readings, "Sensors : 16", "StartDistance : 0", "EndDistance : " + length,
                    "ScanWidth : 250", "TrackWidth : 300", "Direction : Forward", "Transverse: False", "FromDatum: True",
                    "DataWidth: W:250:O:25"
                });
                for (var r = 0; r < readings; r++)
                    lines.Add(Math.Min(r * ReadingPitch, length) + " 0 0" + string.Concat(Enumerable.Repeat(" 000", 16)));
                lines.AddRange(new[] { "End Track : " + (t + 1), "************ TrackData ************" });
            }
        }
    }
}
