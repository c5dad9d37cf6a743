using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using System.Xml.Serialization;
using MilaBex.FileFormats.FMTank;
using Xunit;

/// <summary>
/// An inspection in the Inspections\&lt;name&gt;\&lt;name&gt;.fm3insp layout, with three rectangular
/// plates and an annular one, exported once as a whole tank.
/// </summary>
public class Inspection : IDisposable
{
    public const string Name = "2024-05-01-Acme-T1";
    public readonly string Root = Path.Combine(Path.GetTempPath(), "fm3x-" + Guid.NewGuid().ToString("N"));
    public readonly string Folder;
    public readonly string TankOutput;
    public readonly Tank Tank = new Tank
    {
        Company = "Acme", Client = "Oilco", Location = "Dock 4", TankId = "T1", InspectionDate = new DateTime(2024, 5, 1),
        EquipmentSerial = "FM3-0042", Operator = "J Smith", NumberOfAnnulars = 8, AnnularWidth = 750, Diameter = 30000
    };
    public readonly List<Plate> Plates = new List<Plate>();

    public Inspection()
    {
        Folder = Path.Combine(Root, "Inspections", Name);
        Directory.CreateDirectory(Folder);
        Save(Tank, Path.Combine(Folder, Name + ".fm3insp"));
        AddPlate("R1-P1.fm3rectangular", new RectangularPlate { Row = 1, Number = 1, Length = 6000, Width = 2000 }, 2, 0);
        AddPlate("R1-P2.fm3rectangular", new RectangularPlate { Row = 1, Number = 2, Length = 6000, Width = 2000, Landscape = false, Reference = Plate.PlateReference.BottomRight }, 2, 1);
        AddPlate("R2-P1.fm3rectangular", new RectangularPlate { Row = 2, Number = 1, Length = 4000, Width = 1800, Raster = false }, 3, 0);
        AddPlate("A1.fm3annular", new AnnularPlate { Number = 1, Length = 3000, Width = 750, Radius = 15000, Height = 700, Theta = 22.5 }, 2, 0);
        TankOutput = Path.Combine(Root, "tank-out");
        Assert.Equal(0, ExporterTests.Run(Path.Combine(Folder, Name + ".fm3insp"), TankOutput, "T"));
    }

    public void Dispose()
    {
        Directory.Delete(Root, true);
    }

    public string PlateFile(string name)
    {
        return Path.Combine(Folder, "Plates", Path.GetFileNameWithoutExtension(name), name);
    }

    void AddPlate(string file, Plate plate, int tracks, int transverse)
    {
        // Transverse tracks are stored first, so the export has to put them after the normal ones.
        for (var i = 0; i < transverse; i++) plate.Tracks.Add(MakeTrack(plate, tracks + i + 1, true));
        for (var i = 0; i < tracks; i++) plate.Tracks.Add(MakeTrack(plate, i + 1, false));
        var path = PlateFile(file);
        Directory.CreateDirectory(Path.GetDirectoryName(path));
        Save(plate, path);
        Plates.Add(plate);
    }

    /// <summary>
    /// 12 rows 2 mm apart; each surface has a few losses that differ per plate, track and surface.
    /// </summary>
    static Track MakeTrack(Plate plate, int number, bool transverse)
    {
        var seed = plate.Number * 7 + plate.Length / 1000 + number * 3;
        var floats = new List<float>();
        for (var row = 0; row < 12; row++)
        {
            floats.Add(transverse ? 900 - row * 2 : 160 + row * 2.1f);
            for (var surface = 0; surface < 2; surface++)
                for (var sensor = 0; sensor < 64; sensor++)
                    floats.Add((row + sensor + surface * 5 + seed) % 17 == 0 ? 20 + (seed + row + surface * 30) % 60 : 0);
        }
        return new Track
        {
            Number = number, Transverse = transverse, FromDatum = !transverse,
            Start = new Point(transverse ? 3000 : 160, (int) plate.GetTrackY(number)), Finish = new Point(transverse ? 3000 : 183, (int) plate.GetTrackY(number)),
            Data = Convert.ToBase64String(floats.SelectMany(BitConverter.GetBytes).ToArray())
        };
    }

    static void Save(object value, string path)
    {
        using (var writer = new StreamWriter(path)) new XmlSerializer(value.GetType()).Serialize(writer, value);
    }
}

/// <summary>
/// The reading rules of FloormapVS's Import3D (GetNewData.vb and its parts), used to read the
/// exported files back as it does.
/// </summary>
static class Import
{
    /// <summary>ReadData: every line, trailing spaces trimmed.</summary>
    public static string[] Lines(string file) => File.ReadAllLines(file).Select(l => l.TrimEnd(' ')).ToArray();

    /// <summary>SplitData and SplitInfo: Words(line)(field), split on ':' or '='.</summary>
    public static string Word(string[] lines, int line, int field, char separator = ':') => lines[line].Split(separator)[field];

    /// <summary>
    /// GetTrackData3D: each track's TrackData, from its "Current Track : " line (the first matched
    /// whole) to the line two before the next marker, split on white space.
    /// </summary>
    public static List<string[][]> Tracks(string[] lines, int count)
    {
        var tracks = new List<string[][]>();
        var end = 0;
        for (var n = 1; n <= count; n++)
        {
            var start = n == 1 ? Array.IndexOf(lines, "Current Track : 1") : Array.FindIndex(lines, end, l => l.StartsWith("Current Track : "));
            end = Array.FindIndex(lines, start, l => l.StartsWith(TankFileHelper.TrackDataMarker));
            tracks.Add(lines.Skip(start).Take(end - start - 1).Select(l => l.Split()).ToArray());
        }
        return tracks;
    }
}

public class ExporterTests : IClassFixture<Inspection>
{
    readonly Inspection _inspection;

    public ExporterTests(Inspection inspection)
    {
        _inspection = inspection;
    }

    public static int Run(params string[] args)
    {
        var exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Floormap3DExporter.exe");
        var info = new ProcessStartInfo("mono", "\"" + exe + "\" " + string.Join(" ", args.Select(a => "\"" + a + "\""))) { UseShellExecute = false };
        using (var process = Process.Start(info))
        {
            if (!process.WaitForExit(120000)) process.Kill();
            return process.ExitCode;
        }
    }

    string Output(string name) => Path.Combine(_inspection.TankOutput, name);

    [Fact]
    public void WholeTankWritesTheHeaderAndBothSurfacesOfEveryPlate()
    {
        var expected = new[] { Inspection.Name + ".ivs", "r1p1.FM3top", "r1p1.FM3bot", "r1p2.FM3top", "r1p2.FM3bot", "r2p1.FM3top", "r2p1.FM3bot", "A1.FM3Atop", "A1.FM3Abot" };
        Assert.Equal(expected.OrderBy(n => n), Directory.GetFiles(_inspection.TankOutput).Select(Path.GetFileName).OrderBy(n => n));
    }

    [Fact]
    public void SinglePlateWritesBothSurfacesNamedWithoutDashes()
    {
        var output = Path.Combine(_inspection.Root, "plate-out");
        Assert.Equal(0, Run(_inspection.PlateFile("R1-P2.fm3rectangular"), output, "T", "T"));

        Assert.Equal(new[] { "R1P2.FM3bot", "R1P2.FM3top" }, Directory.GetFiles(output).Select(Path.GetFileName).OrderBy(n => n));
        Assert.Equal(File.ReadAllLines(Output("r1p2.FM3top")), File.ReadAllLines(Path.Combine(output, "R1P2.FM3top")));
    }

    [Fact]
    public void PlateFileWithAnotherEndingExportsNothing()
    {
        var plate = _inspection.PlateFile("R1-P2.fm3rectangular") + ".bak";
        File.Copy(_inspection.PlateFile("R1-P2.fm3rectangular"), plate);
        var output = Path.Combine(_inspection.Root, "bak-out");
        Directory.CreateDirectory(output);

        Assert.Equal(0, Run(plate, output, "T", "T"));

        Assert.Empty(Directory.GetFiles(output));
    }

    [Fact]
    public void PlateWithoutInspectionTwoLevelsUpShowsTheError()
    {
        var plate = Path.Combine(_inspection.Root, "Loose", "R1-P2", "R1-P2.fm3rectangular");
        Directory.CreateDirectory(Path.GetDirectoryName(plate));
        File.Copy(_inspection.PlateFile("R1-P2.fm3rectangular"), plate);
        var output = Path.Combine(_inspection.Root, "loose-out");
        var main = Assembly.LoadFrom(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Floormap3DExporter.exe")).EntryPoint;
        var program = new Thread(() => main.Invoke(null, new object[] { new[] { plate, output, "F", "T" } })) { IsBackground = true };
        program.SetApartmentState(ApartmentState.STA);
        program.Start();

        // The message box blocks Main until it is closed.
        Form message = null;
        for (var i = 0; i < 300 && message == null; i++)
        {
            Thread.Sleep(100);
            message = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Text == "Error");
        }
        Assert.NotNull(message);
        var texts = message.GetType().GetFields(BindingFlags.Instance | BindingFlags.NonPublic).Select(f => f.GetValue(message) as string).ToList();
        message.Invoke(new Action(message.Close));
        Assert.Contains("Error locating inspection", texts);
        Assert.True(program.Join(10000));
        Assert.False(Directory.Exists(output));
    }

    [Fact]
    public void TankHeaderHoldsTheTankValuesByPosition()
    {
        var lines = Import.Lines(Output(Inspection.Name + ".ivs"));
        var tank = _inspection.Tank;

        Assert.Equal("[INSPECTIONS]", lines[0].Split('=')[0].ToUpper());
        var values = Enumerable.Range(1, 10).Select(i => Import.Word(lines, i, 1, '='));
        Assert.Equal(new[] { tank.Company, tank.Client, tank.Location, tank.TankId, "2024-05-01", tank.EquipmentSerial, tank.Operator, "8", "750", "30000" }, values);
    }

    [Fact]
    public void RectangularHeaderHoldsThePlateByPosition()
    {
        var lines = Import.Lines(Output("r1p2.FM3top"));

        Assert.Equal("ROW", Import.Word(lines, 0, 0).ToUpper());
        // Row, plate, length, width, side offset, orientation, scan mode, datum, tracks, transverse.
        var fields = new[] { 0, 1, 2, 3, 5, 8, 9, 10, 11, 12 }.Select(i => Import.Word(lines, i, 1));
        Assert.Equal(new[] { "1", "2", "6000", "2000", "10", "False", "1", "3", "2", "1" }, fields);
        // Line 24 starting with "90" would shift every later line; line 29 carries the data width.
        Assert.NotEqual("90", Import.Word(lines, 24, 0));
        Assert.Equal("250", Import.Word(lines, 29, 2));
    }

    [Fact]
    public void AnnularHeaderHoldsThePlateByPosition()
    {
        var lines = Import.Lines(Output("A1.FM3Abot"));

        Assert.Equal("NUMBER", Import.Word(lines, 0, 0).ToUpper());
        // Number, length, width, radius, height, theta, start corner, tracks.
        Assert.Equal(new[] { "1", "3000", "750", "15000", "700", "22.5", "2", "2" }, Enumerable.Range(0, 8).Select(i => Import.Word(lines, i, 1)));
        // Line 24 carries the data width and its offset.
        Assert.Equal(new[] { "250", "25" }, new[] { Import.Word(lines, 24, 2), Import.Word(lines, 24, 4) });
    }

    [Fact]
    public void TracksHoldTheirPositionsFlagsAndTheLossesOfTheirSurface()
    {
        foreach (var plate in _inspection.Plates)
        {
            var rectangular = plate as RectangularPlate;
            var name = rectangular != null ? "r" + rectangular.Row + "p" + plate.Number + ".FM3" : "A" + plate.Number + ".FM3A";
            var sources = plate.Tracks.OrderBy(t => t.Transverse).ThenBy(t => t.Number).ToList();
            foreach (var top in new[] { true, false })
            {
                var tracks = Import.Tracks(Import.Lines(Output(name + (top ? "top" : "bot"))), sources.Count);
                for (var n = 0; n < sources.Count; n++)
                {
                    var data = tracks[n];
                    var source = sources[n];
                    Assert.Equal((n + 1).ToString(), data[0][3]);
                    Assert.Equal(new[] { source.Start.X, source.Start.Y, source.Finish.X, source.Finish.Y }, new[] { 1, 2, 3, 4 }.Select(i => int.Parse(data[i][2])));
                    Assert.Equal(source.Transverse, bool.Parse(data[13][1]));
                    Assert.Equal(source.FromDatum, bool.Parse(data[14][1]));
                    Assert.Equal(new[] { "250", "25" }, new[] { data[15][1].Split(':')[1], data[15][1].Split(':')[3] });

                    // Rows from 16 on are readings: the distance, then a channel value per column
                    // from 131. Rows shorter than 18 words would be taken as padding.
                    var rows = source.GetRows();
                    Assert.Equal(rows.Count, data.Length - 16);
                    for (var r = 0; r < rows.Count; r++)
                    {
                        var words = data[16 + r];
                        Assert.True(words.Length >= 18);
                        Assert.Equal((int) Math.Round(rows[r][0]), Convert.ToInt32(words[0]));
                        Assert.All(words.Skip(3).Take(128), w => Assert.Equal("000", w));
                        var losses = rows[r].Skip(top ? 1 : 65).Take(64).Select(v => (int) Math.Round(v));
                        Assert.Equal(losses, words.Skip(131).Select(w => Convert.ToInt32(w)));
                    }
                }
            }
        }
    }
}
