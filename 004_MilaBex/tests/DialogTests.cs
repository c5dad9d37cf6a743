/*
 * Drives the app's dialogs from inside their own message loops. Each test queues its reads and
 * clicks with Ui.Soon, then makes the blocking Show or ShowDialog call. About 300 ms later the
 * queued action runs from the dialog's loop, stores values in locals and presses a button that
 * closes the dialog, so the call returns and the locals can be asserted. The file dialogs point at
 * a scratch folder that the constructor fills and Dispose removes.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using MilaBex.Controls;
using MilaBex.Controls.Forms;
using Xunit;

namespace MilaBex.Tests
{
    public class DialogTests : IDisposable
    {
        /// <summary>
        /// The "N" format gives 32 hex digits with no hyphens. xUnit builds a new instance per
        /// test, so each test gets its own folder.
        /// </summary>
        private readonly string folder = Path.Combine(Path.GetTempPath(), "milabex-" + Guid.NewGuid().ToString("N"));

        public DialogTests()
        {
            // The listing asserts depend on exactly this set: Tank1 holds an inspection file,
            // Empty holds nothing, and the .fm3cal and .txt files sit at the top level.
            Directory.CreateDirectory(Path.Combine(folder, "Tank1"));
            File.WriteAllText(Path.Combine(folder, "Tank1", "Tank1.fm3insp"), "");
            Directory.CreateDirectory(Path.Combine(folder, "Empty"));
            File.WriteAllText(Path.Combine(folder, "probe.fm3cal"), "");
            File.WriteAllText(Path.Combine(folder, "notes.txt"), "");
        }

        public void Dispose() => Directory.Delete(folder, true);

        [Fact]
        public void MessageBoxReturnsTheAnswerOfTheButtonPressed()
        {
            var box = new FrmMessageBox();
            string title = null;
            // This is queued before Show because Show does not return until a button closes the
            // box. Ui.Find throws if a name has no match.
            Ui.Soon(() =>
            {
                title = Ui.Find<Label>(box, "scrTYesNo").Text;
                // With YesNo the middle button is expected to be hidden, and Btn3 is the button
                // expected to answer No.
                Assert.False(Ui.Find<Button>(box, "Btn2").Visible);
                Ui.Find<Button>(box, "Btn3").PerformClick();
            });

            Assert.Equal(DialogResult.No, box.Show("Delete the plate?", "Question", MessageBoxButtons.YesNo, MessageBoxIcon.Question));
            Assert.Equal("Question", title);
        }

        [Fact]
        public void MessageBoxReportsTheTypedAnswer()
        {
            var box = new FrmMessageBox();
            string answer = null;
            box.UserFeedback += value => answer = value;
            // Nothing is typed, so the preset "Tank 7" is expected back unchanged through
            // UserFeedback once Btn1 (OK) is pressed.
            box.EnableDataEntry("Name", "Tank 7", false);
            Ui.Soon(() => Ui.Find<Button>(box, "Btn1").PerformClick());

            Assert.Equal(DialogResult.OK, box.Show("Name the tank", "Input", MessageBoxButtons.OKCancel, MessageBoxIcon.None));
            Assert.Equal("Tank 7", answer);
        }

        [Fact]
        public void LoadFileListsInspectionFoldersAndOpensTheInspectionFile()
        {
            // Without ShowFiles the list holds folders, and only Tank1 qualifies because Empty has
            // no .fm3insp file. Opening it is expected to give the inspection file named after the
            // folder, inside it.
            var dialog = new FrmLoadFile { Filter = "Inspections|*.fm3insp", InitialDirectory = folder, Text = "Load Inspection" };
            string[] listed = null;
            Ui.Soon(() =>
            {
                var list = Ui.Find<ListBox>(dialog, "FolderList");
                listed = list.Items.Cast<string>().ToArray();
                list.SelectedIndex = 0;
                Ui.Find<Button>(dialog, "BtnOpen").PerformClick();
            });

            Assert.Equal(DialogResult.OK, dialog.ShowDialog());
            Assert.Equal(new[] { "Tank1" }, listed);
            Assert.Equal(Path.Combine(folder, "Tank1", "Tank1.fm3insp"), dialog.FileName);
        }

        [Fact]
        public void LoadFileListsCalibrationFiles()
        {
            // ShowFiles lists matching files in the folder itself, so both subfolders and
            // notes.txt are left out.
            var dialog = new FrmLoadFile { Filter = "Calibrations|*.fm3cal", InitialDirectory = folder, ShowFiles = true };
            string[] listed = null;
            Ui.Soon(() =>
            {
                var list = Ui.Find<ListBox>(dialog, "FolderList");
                listed = list.Items.Cast<string>().ToArray();
                list.SelectedIndex = 0;
                Ui.Find<Button>(dialog, "BtnOpen").PerformClick();
            });

            Assert.Equal(DialogResult.OK, dialog.ShowDialog());
            Assert.Equal(new[] { "probe.fm3cal" }, listed);
            Assert.Equal(Path.Combine(folder, "probe.fm3cal"), dialog.FileName);
        }

        [Fact]
        public void SelectFolderListsSubfoldersAndReturnsTheChosenOne()
        {
            var dialog = new FrmSelectFolder();
            // The start directory is set before ShowDialog so the list is filled from the scratch
            // folder. The expected order is Empty, then Tank1, so index 1 picks Tank1.
            dialog.SetStartDirectory(folder);
            string[] listed = null;
            Ui.Soon(() =>
            {
                var list = Ui.Find<ListBox>(dialog, "FolderList");
                listed = list.Items.Cast<string>().ToArray();
                list.SelectedIndex = 1;
                Ui.Find<Button>(dialog, "BtnOpen").PerformClick();
            });

            Assert.Equal(DialogResult.OK, dialog.ShowDialog());
            Assert.Equal(new[] { "Empty", "Tank1" }, listed);
            Assert.Equal(Path.Combine(folder, "Tank1"), dialog.PathName);
        }

        [Fact]
        public void CalendarShows()
        {
            // The calendar is shown without blocking, so no Soon callback is needed. Pump runs the
            // loop for 300 ms before the form is checked.
            using (var calendar = new FrmCalendar())
            {
                calendar.Show();
                Ui.Pump();
                Assert.True(calendar.Visible);
                Assert.Single(calendar.Controls.Find("monthCalendar1", true));
            }
        }
    }
}
