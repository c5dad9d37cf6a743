/*
 * Label that paints its own text and widens itself to fit it. On each paint it measures the text
 * against the client area and sets Width to the text width plus the border and 3 px of padding. It
 * then draws the text at the top-left in ForeColor.
 */
using MilaBex.Controls.Universal;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace MilaBex.Controls
{
	public class CustomDisabledLabel : LocalisedLabel
	{
		private IContainer components;

		public CustomDisabledLabel()
		{
			base.SetStyle(ControlStyles.UserPaint, true);
			this.InitializeComponent();
			base.DoubleBuffered = true;
		}

		/// <summary>
		/// base.OnPaint is not called, so this DrawString is the only text drawn.
		/// </summary>
		protected override void OnPaint(PaintEventArgs e)
		{
			var size = new System.Drawing.Size(base.ClientSize.Width, base.ClientSize.Height);
			TextFormatFlags flags = TextFormatFlags.Default;
			size = TextRenderer.MeasureText(this.Text, base.Font, size, flags);
			var padding = 3;
			var border = base.Width - base.ClientSize.Width;
			base.Width = size.Width + border + padding;
			var brush = new SolidBrush(base.ForeColor);
			e.Graphics.DrawString(this.Text, base.Font, brush, 0f, 0f);
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && this.components != null)
			{
				this.components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			base.SuspendLayout();
			base.ResumeLayout(false);
		}
	}
}
