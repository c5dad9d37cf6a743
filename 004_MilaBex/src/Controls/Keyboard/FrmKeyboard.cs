using System;
using System.Drawing;
using System.Windows.Forms;

namespace MilaBex.Controls.Keyboard
{
    /// <summary>
    /// On-screen keyboard for touch screens. It edits a copy of the target control's text and
    /// writes it back into the control when OK is pressed.
    /// </summary>
    public class FrmKeyboard : Form
    {
        private readonly Control target;
        private readonly TextBox tbValue = new TextBox();

        public FrmKeyboard(Control target) : this(target, "1234567890QWERTYUIOPASDFGHJKLZXCVBNM -_.", 10)
        {
        }

        protected FrmKeyboard(Control target, string keys, int columns)
        {
            this.target = target;
            FormBorderStyle = FormBorderStyle.FixedToolWindow;
            StartPosition = FormStartPosition.CenterScreen;
            TopMost = true;
            Font = new Font(FontFamily.GenericSansSerif, 14f);

            var keyPanel = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = columns };
            for (int i = 0; i < columns; i++)
                keyPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100f / columns));
            foreach (char key in keys)
                AddKey(keyPanel, key == ' ' ? "Space" : key.ToString(), () => tbValue.SelectedText = key.ToString());
            AddKey(keyPanel, "Del", () =>
            {
                if (tbValue.SelectionLength == 0 && tbValue.SelectionStart > 0)
                    tbValue.Select(tbValue.SelectionStart - 1, 1);
                tbValue.SelectedText = string.Empty;
            });
            AddKey(keyPanel, "OK", Confirm);
            AddKey(keyPanel, "Cancel", () => DialogResult = DialogResult.Cancel);

            tbValue.Dock = DockStyle.Top;
            tbValue.Text = target.Text;
            tbValue.SelectionStart = tbValue.Text.Length;
            Controls.Add(keyPanel);
            Controls.Add(tbValue);
            int rows = (keys.Length + 3 + columns - 1) / columns;
            ClientSize = new Size(columns * 90, tbValue.Height + rows * 56);
        }

        /// <summary>
        /// Checks the typed text before it is written back; false keeps the keyboard open.
        /// </summary>
        protected virtual bool Accept(string text)
        {
            return true;
        }

        private void Confirm()
        {
            if (!Accept(tbValue.Text)) return;
            target.Text = tbValue.Text;
            DialogResult = DialogResult.OK;
        }

        private static void AddKey(TableLayoutPanel panel, string text, Action press)
        {
            var key = new Button { Text = text, Dock = DockStyle.Fill, Height = 50 };
            key.Click += (s, e) => press();
            panel.Controls.Add(key);
        }
    }
}
