/*
 * Label that rescales its font whenever its text changes, so the text fills the label without
 * overflowing either dimension.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace MilaBex.Controls
{
	public class ExpandoLabel : Label
	{
		private IContainer components;

		public ExpandoLabel()
		{
			base.DoubleBuffered = true;
		}

		protected override void OnTextChanged(EventArgs e)
		{
			base.OnTextChanged(e);
			if (base.Text.Length == 0)
			{
				return;
			}
			Graphics graphics = base.CreateGraphics();
			SizeF textSize = graphics.MeasureString(base.Text, base.Font);
			graphics.Dispose();
			// Example: a 200×30 label with text measuring 100×20 gives ratios 2 and 1.5. The
			// smaller one, 1.5, turns a 10 pt font into 15 pt.
			float widthRatio = base.Width / textSize.Width;
			float heightRatio = base.Height / textSize.Height;
			float scale = (widthRatio <= heightRatio) ? widthRatio : heightRatio;
			Font font = base.Font;
			base.Font = new Font(font.Name, font.SizeInPoints * scale, font.Style);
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
			this.Name = "ExpandoLabel";
			base.ResumeLayout(false);
		}
	}
}
