/*
 * Borderless picker that lists entries of InitialDirectory and returns a chosen path in FileName
 * with DialogResult OK, or closes with Cancel. The caller sets Filter and the other public fields
 * before showing the form. Load and the order checkbox fill FolderList, Open joins the selected
 * item into a path, and the browse button falls back to a standard open-file dialog with the same
 * Filter.
 */
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using MilaBex.Controls.Universal;

namespace MilaBex.Controls.Forms
{
    public partial class FrmLoadFile : Form
    {
        public string FileName;
        public string Extension = ".fm3insp";
        /// <summary>
        /// Must be set before Load, since ToLower is called on it; if it contains fm3insp, the list
        /// shows inspection folders instead of calibration files.
        /// </summary>
        public string Filter;
        public string InitialDirectory = ".";
        /// <summary>
        /// True: items are file names used as they are; false: each item is a folder holding a file
        /// of its own name plus Extension.
        /// </summary>
        public bool ShowFiles;

        private bool OrderByName = true;

        public FrmLoadFile()
        {
            InitializeComponent();

            FormBorderStyle = FormBorderStyle.None;
            OrderByName = true;
        }

        protected override void OnShown(EventArgs e)
        {
            base.OnShown(e);
            scrTitleLoadInspection.Text = Text;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);

            // Replaces the removed window border with a black outline.
            ControlPaint.DrawBorder(e.Graphics,
                ClientRectangle,
                Color.Black,
                ButtonBorderStyle.Solid);
        }

        private void FrmLoadInspection_Load(object sender, EventArgs e)
        {
            DisplayFilesInFolder();
        }

        private void DisplayFilesInFolder()
        {
            var di = new DirectoryInfo(InitialDirectory);
            var infos = di.GetFileSystemInfos();
            // Name sorts ascending; creation time sorts newest first.
            var query = OrderByName
                ? from fileInfo in infos orderby fileInfo.Name select fileInfo
                : from fileInfo in infos orderby fileInfo.CreationTime descending select fileInfo;

            FolderList.Items.Clear();
            // An inspection filter lists only folders that hold a file named after the folder, so
            // folder Run1 appears only if Run1\Run1.fm3insp exists; otherwise only entries whose
            // extension is .fm3cal, in any letter case, are listed.
            if (Filter.ToLower().Contains("fm3insp"))
            {
                foreach (FileSystemInfo fsi in query)
                {
                    if ((fsi.Attributes & FileAttributes.Directory) == FileAttributes.Directory)
                    {
                        if (!File.Exists(Path.Combine(fsi.FullName, fsi.Name + ".fm3insp"))) continue;

                        var name = Path.GetFileName(fsi.Name);
                        FolderList.Items.Add(name);
                    }
                }
            }
            else
            {
                foreach (FileSystemInfo fsi in query)
                {
                    if (fsi.Extension.ToLower().Equals(".fm3cal"))
                    {
                        var name = Path.GetFileName(fsi.Name);
                        FolderList.Items.Add(name);
                    }
                }
            }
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
                if (ShowFiles)
                {
                    FileName = Path.Combine(InitialDirectory, (string) FolderList.SelectedItem);
                }
                else
                {
                    // Example: InitialDirectory ".", item "Run1" and the default Extension give
                    // .\Run1\Run1.fm3insp.
                    FileName = Path.Combine(InitialDirectory,(string) FolderList.SelectedItem, (string)FolderList.SelectedItem + Extension);
                }
                Close();
            }
            else
            {
                var msg = new FrmMessageBox();
                // TopMost is cleared while the message is shown and set again afterwards so the
                // message is not held beneath this form.
                TopMost = false;
                msg.Show(Icons.FrmLoadFile_BtnOpen_Click_Please_select_file, Icons.FrmLoadFile_BtnOpen_Click_Information,
                    MessageBoxButtons.OK, MessageBoxIcon.Information);
                TopMost = true;
            }
        }

        private void BtnFileBrowser_Click(object sender, EventArgs e)
        {
            var dialog = new OpenFileDialog();
            dialog.InitialDirectory = InitialDirectory;
            dialog.Filter = Filter;
            if (dialog.ShowDialog() == DialogResult.OK)
            {
                FileName = dialog.FileName;
                DialogResult = DialogResult.OK;
                Close();
            }
        }

        private void cbOrder_CheckedChanged(object sender, EventArgs e)
        {
            // Flips the flag rather than reading Checked, so the box and the sort order stay
            // paired only as they started.
            OrderByName = !OrderByName;
            DisplayFilesInFolder();
        }

        private void FolderList_DrawItem(object sender, DrawItemEventArgs e)
        {
            if (e.Index < 0) return;

            Brush textColor = Brushes.Black;
            if ((e.State & DrawItemState.Selected) == DrawItemState.Selected)
            {
                textColor = Brushes.White;
                // Clearing Selected and passing a purple back colour makes DrawBackground paint
                // that colour instead of the system highlight, with white text drawn on top.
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
