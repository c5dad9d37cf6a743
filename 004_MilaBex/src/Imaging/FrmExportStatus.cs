/*
 * A small fixed tool window, centred and kept on top, with a caption label above a progress bar.
 * Progress updates are posted to the window's own thread instead of being set directly.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace MilaBex.Imaging
{
    /// <summary>
    /// Shows how far an export has come. It runs on its own thread, so other threads report
    /// through ShowProgress.
    /// </summary>
    public class FrmExportStatus : Form
    {
        private readonly Label _label = new Label { Dock = DockStyle.Top, Height = 30, TextAlign = ContentAlignment.MiddleLeft };
        private readonly ProgressBar _bar = new ProgressBar { Dock = DockStyle.Bottom, Height = 24 };

        public FrmExportStatus()
        {
            Text = "Floormap 3D export";
            ClientSize = new Size(360, 64);
            FormBorderStyle = FormBorderStyle.FixedToolWindow;
            StartPosition = FormStartPosition.CenterScreen;
            TopMost = true;
            Controls.Add(_label);
            Controls.Add(_bar);
        }

        public void ShowProgress(int done, int total, string text)
        {
            // BeginInvoke returns at once, so the export worker is not held up by the window. It
            // needs the window handle to exist, which StartStatusThread ensures by waiting for
            // Shown.
            BeginInvoke(new Action(() =>
            {
                // ProgressBar rejects a Value above Maximum, so Maximum is kept at least 1 and
                // Value is clamped to it. For example, total 0 and done 1 give Maximum 1 and Value
                // 1.
                _bar.Maximum = Math.Max(total, 1);
                _bar.Value = Math.Min(done, _bar.Maximum);
                _label.Text = text;
            }));
        }
    }
}
