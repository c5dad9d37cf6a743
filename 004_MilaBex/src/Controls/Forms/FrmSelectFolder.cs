/*
 * Borderless folder picker that lists the subdirectories of InitialDirectory and returns the
 * choice in PathName. SetStartDirectory or the Load handler fill the list and the location label.
 * Select closes with OK and the joined path, and Cancel closes with Cancel. Clicks on the list
 * itself are wired to BtnFileBrowser_Click, which records a selection or, with none, falls back to
 * a system folder dialog.
 */
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;

namespace MilaBex.Controls.Forms
{
    public partial class FrmSelectFolder : Form
    {
        public string InitialDirectory = ".";
        public string PathName;

        private bool OrderByName = true;

        public FrmSelectFolder()
        {
            InitializeComponent();

            FormBorderStyle = FormBorderStyle.None;
            OrderByName = true;
            // Shows the default "." until a refresh replaces it with the current directory.
            LblCurrentLocation.Text = InitialDirectory;
        }

        protected override void OnShown(EventArgs e)
        {
            base.OnShown(e);
            scrTitleLoadInspection.Text = Text;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);

            ControlPaint.DrawBorder(e.Graphics,
                ClientRectangle,
                Color.Black,
                ButtonBorderStyle.Solid);
        }

        private void FrmSelectFolder_Load(object sender, EventArgs e)
        {
            DisplayDirectoriesInFolder();
        }

        /// <summary>
        /// Refreshes at once, so the list matches the new directory even before the form is shown;
        /// Load refreshes again.
        /// </summary>
        public void SetStartDirectory(String start)
        {
            InitialDirectory = start;
            DisplayDirectoriesInFolder();
        }

        private void DisplayDirectoriesInFolder()
        {
            var di = new DirectoryInfo(InitialDirectory);
            var infos = di.GetDirectories();
            // Name sorts ascending; creation time sorts oldest first.
            var query = OrderByName
                ? from fileInfo in infos orderby fileInfo.Name select fileInfo
                : from fileInfo in infos orderby fileInfo.CreationTime select fileInfo;

            FolderList.Items.Clear();
            foreach (FileSystemInfo fsi in query)
            {
                FolderList.Items.Add(fsi.Name);
            }
            LblCurrentLocation.Text = InitialDirectory;
        }

        private void BtnCancel_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            Close();
        }

        private void BtnOpen_Click(object sender, EventArgs e)
        {
            if (FolderList.SelectedIndex >= 0)
            {
                DialogResult = DialogResult.OK;
                PathName = Path.Combine(InitialDirectory, (string)FolderList.SelectedItem);
                Close();
            }
            else
            {
                // With nothing selected, PathName falls back to InitialDirectory, but the form
                // stays open and DialogResult is unchanged.
                PathName = InitialDirectory;
            }
        }

        private void BtnFileBrowser_Click(object sender, EventArgs e)
        {
            // A click on a listed folder only records its path and leaves the form open; a click
            // with no selection opens the folder browser.
            if (FolderList.SelectedIndex >= 0)
            {
                PathName = Path.Combine(InitialDirectory, (string)FolderList.SelectedItem);
                return;
            }

            var dialog = new FolderBrowserDialog();
            if (dialog.ShowDialog() == DialogResult.OK)
            {
                PathName = dialog.SelectedPath;
                DialogResult = DialogResult.OK;
                Close();
            }
        }

        private void cbOrder_CheckedChanged(object sender, EventArgs e)
        {
            // Toggles the flag instead of reading Checked, so the box and the sort order stay
            // paired only as they started.
            OrderByName = !OrderByName;
            DisplayDirectoriesInFolder();
        }

        private void FolderList_DrawItem(object sender, DrawItemEventArgs e)
        {
            if (e.Index < 0) return;

            Brush textColor = Brushes.Black;
            if ((e.State & DrawItemState.Selected) == DrawItemState.Selected)
            {
                textColor = Brushes.White;
                // Swaps the system highlight for a purple background and white text.
                e = new DrawItemEventArgs(e.Graphics,
                    e.Font,
                    e.Bounds,
                    e.Index,
                    e.State ^ DrawItemState.Selected,
                    Color.White,
                    Color.FromArgb(84, 22, 110));
            }

            e.DrawBackground();
            e.Graphics.DrawString(FolderList.Items[e.Index].ToString(), e.Font, textColor, e.Bounds,
                StringFormat.GenericDefault);
            e.DrawFocusRectangle();
        }
    }
}
