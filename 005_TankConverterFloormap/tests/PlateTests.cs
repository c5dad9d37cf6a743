/*
 * Tests plates: setup through CreatePlate, XML save and load through XmlSerializerHelper, the
 * numbering Plate gives its tracks, and Clone against Copy. The asserts pin which fields survive
 * each path. They also check that changes to a clone or copy never reach the plate it came from.
 */
using System;
using System.Drawing;
using System.IO;
using Xunit;

namespace TankConverter.Floormap.Tests
{
    public class PlateTests
    {
        static StandardPlate NewPlate()
        {
            var plate = new StandardPlate();
            // The arguments give length 1200, width 800, BottomLeft as an int, datum (15, 25), row
            // 2 and number 7. The two flags are expected as IsLandscape and RasterFlag, both true.
            plate.CreatePlate(1200, 800, true, (int)DatumLocation.BottomLeft, new Point(15, 25), 2, 7, true);
            return plate;
        }

        [Fact]
        public void CreatePlateSetsSizeDatumAndTakesColumnFromNumber()
        {
            var plate = NewPlate();

            // Column is never passed. It is expected to equal Number (7), and StartCorner is
            // expected to be 4, the int that BottomLeft becomes.
            Assert.Equal(new[] { 1200, 800, 2, 7, 7, 4 },
                new[] { plate.Length, plate.Width, plate.Row, plate.Number, plate.Column, plate.StartCorner });
            Assert.Equal(new[] { 15f, 25f }, new[] { plate.DatumX, plate.DatumY });
            Assert.True(plate.IsLandscape);
            Assert.True(plate.RasterFlag);
        }

        [Fact]
        public void XmlRoundTripKeepsPlateFieldsButNotTracks()
        {
            var plate = NewPlate();
            plate.Metric = Measurement.Imperial;
            plate.Scandate = new DateTime(2020, 5, 6, 7, 8, 9);
            plate.AddTrack(new Track());
            var file = Path.GetTempFileName();

            XmlSerializerHelper.SaveToXml(plate, file);
            var loaded = XmlSerializerHelper.LoadFromXml<StandardPlate>(file);

            // The start corner is written as the number 4. Tracks are not written at all, so the
            // loaded plate has none even though one was added.
            Assert.Contains("<DatumLocation>4</DatumLocation>", File.ReadAllText(file));
            Assert.Equal(new[] { 1200, 800, 2, 7, 7, 4 },
                new[] { loaded.Length, loaded.Width, loaded.Row, loaded.Number, loaded.Column, loaded.StartCorner });
            Assert.Equal(Measurement.Imperial, loaded.Metric);
            Assert.Equal(plate.Scandate, loaded.Scandate);
            Assert.Equal(25f, loaded.DatumY);
            Assert.Equal(0, loaded.TrackCount());
            File.Delete(file);
        }

        [Fact]
        public void LoadFromXmlThrowsForAMissingFile()
        {
            var file = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".xml");
            // A missing file is expected to escape as FileNotFoundException rather than give a
            // default plate.
            Assert.Throws<FileNotFoundException>(() => XmlSerializerHelper.LoadFromXml<StandardPlate>(file));
        }

        [Fact]
        public void TracksAreNumberedInOrderAndDeletingKeepsThem()
        {
            var plate = new Plate();
            // ScanNumber 99 is overwritten, because AddTrack numbers tracks 1, 2, 3 in the order
            // they are added.
            var second = new Track { ScanNumber = 99 };
            plate.AddTrack(new Track());
            plate.AddTrack(second);
            plate.AddTrack(new Track());

            Assert.Same(second, plate.GetTrack(2));
            // Deleting only marks track 2 as Deleted and keeps it in the list. The next track
            // added still becomes number 4, so numbers are never reused.
            plate.DeleteTrack(2);
            plate.AddTrack(new Track());

            Assert.True(plate.GetTrack(2).Deleted);
            Assert.Equal(4, plate.TrackCount());
            Assert.Equal(new[] { 1, 2, 3, 4 }, plate.GetTracks().ConvertAll(t => t.ScanNumber));
            // An unknown number is expected to give null, not an exception.
            Assert.Null(plate.GetTrack(5));
        }

        [Fact]
        public void UpdateTrackReplacesTheTrackWithTheSameNumber()
        {
            var plate = new Plate();
            plate.AddTrack(new Track());
            var replacement = new Track { ScanNumber = 1, Length = 300 };

            // The match is by ScanNumber: track 1 is swapped for this object and the count stays
            // at 1.
            plate.UpdateTrack(replacement);

            Assert.Same(replacement, plate.GetTrack(1));
            Assert.Equal(1, plate.TrackCount());
        }

        [Fact]
        public void UpdatingOrDeletingAnUnknownTrackThrows()
        {
            var plate = new Plate();
            plate.AddTrack(new Track());

            // Unknown numbers fail differently: UpdateTrack throws ArgumentOutOfRangeException and
            // DeleteTrack throws NullReferenceException.
            Assert.Throws<ArgumentOutOfRangeException>(() => plate.UpdateTrack(new Track { ScanNumber = 2 }));
            Assert.Throws<NullReferenceException>(() => plate.DeleteTrack(2));
        }

        [Fact]
        public void CloneKeepsValuesAndTracksAndChangingItLeavesThePlate()
        {
            var plate = NewPlate();
            plate.Scandate = new DateTime(2020, 5, 6);
            for (var i = 0; i < 3; i++) plate.AddTrack(new Track { Length = 100 + i });

            var clone = (StandardPlate)plate.Clone();
            clone.Length = 5;
            // These changes touch only the clone. The added track gets number 4 and the default
            // Length of 0.
            clone.UpdateTrack(new Track { ScanNumber = 2, Length = 999 });
            clone.AddTrack(new Track());

            Assert.Equal(new[] { 5, 800, 2, 7, 7, 4 },
                new[] { clone.Length, clone.Width, clone.Row, clone.Number, clone.Column, clone.StartCorner });
            Assert.Equal(new[] { 15f, 25f }, new[] { clone.DatumX, clone.DatumY });
            Assert.Equal(plate.Scandate, clone.Scandate);
            Assert.True(clone.IsLandscape && clone.RasterFlag);
            Assert.Equal(new[] { 100, 999, 102, 0 }, clone.GetTracks().ConvertAll(t => t.Length));
            Assert.Equal(4, clone.GetTrack(4).ScanNumber);
            Assert.Equal(1200, plate.Length);
            // The plate keeps its length and its lengths 100, 101, 102, so the clone has its own
            // track list.
            Assert.Equal(new[] { 100, 101, 102 }, plate.GetTracks().ConvertAll(t => t.Length));
        }

        [Fact]
        public void CopyIsDeepAndKeepsTracksAndNumbering()
        {
            var plate = NewPlate();
            var track = new Track();
            track.AddDataRow(new uint[] { 1, 2 });
            plate.AddTrack(track);

            var copy = (StandardPlate)plate.Copy();
            // Writing into the copy's data row leaves the original row at {1, 2}, so Copy also
            // duplicates the row arrays.
            copy.GetTrack(1).GetDataRow(0)[0] = 50;
            copy.AddTrack(new Track());

            Assert.Equal(1200, copy.Length);
            Assert.Equal(7, copy.Column);
            Assert.Equal(new uint[] { 50, 2 }, copy.GetTrack(1).GetDataRow(0));
            Assert.Equal(new uint[] { 1, 2 }, track.GetDataRow(0));
            Assert.NotNull(copy.GetTrack(2));
            // The track added to the copy leaves the plate with only one track.
            Assert.Equal(1, plate.TrackCount());
        }
    }
}
