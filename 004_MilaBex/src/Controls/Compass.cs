/*
 * Draws a compass dial whose needle and centred readout show an integer heading, with 0 at the top
 * and values rising clockwise. The heading can be set in several ways: through direction, through
 * Text as a parsed string, by pressing or dragging with the left mouse button, or by
 * double-clicking and typing on an on-screen keypad. Each change rebuilds a bitmap with
 * MakeBackground, which calls DrawCompass, and installs it as BackgroundImage. The control then
 * only invalidates, so painting reuses that bitmap.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using MilaBex.Controls.NumericKeyboard;

namespace MilaBex.Controls
{
	public class Compass : UserControl
	{
		/// <summary>
		/// Current heading in degrees, read by the drawing code and written by every input path.
		/// </summary>
		private int _direction;

		/// <summary>
		/// Dial size in pixels, 90% of the smaller side. GetNeedle and GetNeedleHalf read it, so it
		/// must be set before they run.
		/// </summary>
		public int diameter;

		private Font myFont;

		private IContainer components;

		private Label lblN;

		private Label lblW;

		private Label lblS;

		private Label lblE;

		public override string Text
		{
			get
			{
				return this._direction.ToString();
			}
			set
			{
				try
				{
					// The text is parsed as a double and truncated, so "45.7" gives 45. Any parse
					// failure gives 0.
					this._direction = (int)double.Parse(value);
				}
				catch
				{
					this._direction = 0;
				}
				// Setting base.Text raises OnTextChanged, which rebuilds the bitmap as well.
				base.Text = this._direction.ToString();
				this.MakeBackground();
				base.Invalidate();
			}
		}

		public Compass()
		{
			this.InitializeComponent();
			// The four labels are never shown. Only their resource-supplied Text is used, as the
			// letters drawn on the dial.
			this.lblN.Visible = false;
			this.lblS.Visible = false;
			this.lblW.Visible = false;
			this.lblE.Visible = false;
			base.DoubleBuffered = true;
		}

		protected override void OnDoubleClick(EventArgs e)
		{
			base.OnDoubleClick(e);
			if (!base.Enabled)
			{
				return;
			}
			// The keypad is bounded to 0–360, and its decimal result is truncated to an int.
			FrmNumericKeyboard numericKeyboard = new FrmNumericKeyboard(this)
			{
				Minimum = 0m,
				Maximum = 360m,
				CheckBounds = true
			};
			if (numericKeyboard.ShowDialog() == DialogResult.OK)
			{
				this.direction = (int)numericKeyboard.Value;
				this.MakeBackground();
				base.Invalidate();
			}
		}

		public int direction
		{
			get
			{
				return this._direction;
			}
			// Stores the value as given, with no wrapping into 0–359, then rebuilds the bitmap and
			// repaints.
			set
			{
				this._direction = value;
				this.MakeBackground();
				base.Invalidate();
			}
		}

		protected override void OnResize(EventArgs e)
		{
			base.OnResize(e);
			this.MakeBackground();
		}

		protected override void OnTextChanged(EventArgs e)
		{
			base.OnTextChanged(e);
			this.MakeBackground();
			base.Invalidate();
		}

		private void MakeBackground()
		{
			// Example: a 200×150 control gives a diameter of (int)(0.9 × 150) = 135.
			this.diameter = (int)(0.9 * Math.Min(base.Size.Width, base.Size.Height));
			// A zero or negative size would make the Bitmap constructor throw, so the old
			// background is kept.
			if (base.Size.Width <= 0 || base.Size.Height <= 0)
			{
				return;
			}
			Bitmap result = new Bitmap(base.Size.Width, base.Size.Height);
			using (Graphics g = Graphics.FromImage(result))
			{
				this.DrawCompass(g, new Point(base.Size.Width / 2, base.Size.Height / 2), this.diameter);
			}
			// The new image is installed before the old one is disposed, so BackgroundImage never
			// refers to a disposed bitmap.
			Image old = base.BackgroundImage;
			base.BackgroundImage = result;
			if (old != null)
			{
				old.Dispose();
			}
		}

		protected override void OnMouseMove(MouseEventArgs e)
		{
			if (e.Button == MouseButtons.Left)
			{
				int dx = e.Location.X - base.Size.Width / 2;
				int dy = e.Location.Y - base.Size.Height / 2;
				// Atan2 measures from the positive x axis with y growing downward, and adding 90
				// makes up equal 0. Directly above gives −90 + 90 = 0, right gives 90, below 180
				// and left 270. Up-left gives −135 + 90 = −45, which the check below lifts to 315.
				double degrees = 180.0 * Math.Atan2(dy, dx) / Math.PI;
				this.direction = ((int)degrees + 90) % 360;
				if (this.direction < 0)
				{
					this.direction += 360;
				}
				this.MakeBackground();
				base.Invalidate();
			}
		}

		protected override void OnBackColorChanged(EventArgs e)
		{
			base.OnBackColorChanged(e);
			this.MakeBackground();
			base.Invalidate();
		}

		protected override void OnMouseDown(MouseEventArgs e)
		{
			// Forwarding lets a single left click set the heading without any dragging.
			this.OnMouseMove(e);
		}

		public void DrawCompass(Graphics g, Point Center, int Diameter)
		{
			base.DoubleBuffered = true;
			g.FillRectangle(new SolidBrush(Color.White), 0, 0, this.Width, this.Height);
			if (Diameter <= 0)
			{
				return;
			}
			this.diameter = Diameter;
			// Letter and readout size follows the dial, so a 135 px dial gets a 20.25-unit font.
			this.myFont = new Font(FontFamily.GenericSansSerif, 0.15f * Diameter, FontStyle.Regular);
			SizeF sizeN = g.MeasureString(this.lblN.Text, this.myFont);
			SizeF sizeS = g.MeasureString(this.lblS.Text, this.myFont);
			SizeF sizeW = g.MeasureString(this.lblW.Text, this.myFont);
			SizeF sizeE = g.MeasureString(this.lblE.Text, this.myFont);
			// All dial coordinates below are relative to the centre.
			g.TranslateTransform(Center.X, Center.Y);
			RectangleF rect = new RectangleF(new PointF(-0.5f * Diameter, -0.5f * Diameter), new SizeF(Diameter, Diameter));
			LinearGradientBrush brush = new LinearGradientBrush(new Point(0, -Diameter / 2), new Point(0, Diameter / 2), this.ForeColor, this.ForeColor);
			g.FillEllipse(brush, rect);
			GraphicsState gstate = g.Save();
			g.RotateTransform(this.direction);
			Pen pen = new Pen(Color.Black, 2f);
			pen.DashStyle = DashStyle.Dot;
			// Undoing the rotation makes the dotted reference line point straight up whatever the
			// heading.
			g.RotateTransform(-(float)this.direction);
			g.DrawLine(pen, 0f, 0f, 0f, -0.5f * Diameter);
			g.RotateTransform(this.direction);
			Brush letterBrush = Brushes.White;
			float labelScale = 0.35f;
			// The letters are drawn in the rotated frame, so N, S, W and E turn with the heading.
			g.DrawString(this.lblN.Text, this.myFont, letterBrush, new PointF(-sizeN.Width, -labelScale * (Diameter + sizeN.Height)));
			g.DrawString(this.lblS.Text, this.myFont, letterBrush, new PointF(-sizeS.Width, labelScale * (Diameter - sizeS.Height)));
			g.DrawString(this.lblW.Text, this.myFont, letterBrush, new PointF(-labelScale * (sizeW.Width + Diameter), -labelScale * sizeW.Height));
			g.DrawString(this.lblE.Text, this.myFont, letterBrush, new PointF(labelScale * (Diameter - sizeE.Width), -labelScale * sizeE.Height));
			// GetNeedle's tip lies at +y, so the grey needle points away from the heading. After
			// the 180° turn, the red needle points toward it.
			g.FillPath(Brushes.DarkGray, this.GetNeedle());
			g.FillPath(Brushes.LightGray, this.GetNeedleHalf());
			g.RotateTransform(180f);
			g.FillPath(Brushes.Red, this.GetNeedle());
			g.FillPath(Brushes.LightPink, this.GetNeedleHalf());
			// Returns to the centred, unrotated frame for the readout box.
			g.Restore(gstate);
			string readout = this.direction.ToString();
			SizeF readoutSize = g.MeasureString(readout, this.myFont);
			RectangleF[] readoutBox = new RectangleF[1];
			// The box is half the dial wide and a fifth tall, centred, and filled with BackColor
			// behind the heading text.
			readoutBox[0] = new RectangleF(-0.25f * Diameter, -0.1f * Diameter, 0.5f * Diameter, 0.2f * Diameter);
			Brush readoutBrush = new SolidBrush(this.BackColor);
			g.FillRectangle(readoutBrush, readoutBox[0]);
			g.DrawRectangles(Pens.Black, readoutBox);
			g.DrawString(readout, this.myFont, Brushes.Black, -0.5f * readoutSize.Width, -0.5f * readoutSize.Height);
			pen = new Pen(Color.Red, 2f);
			Point[] points = new Point[3];
			AdjustableArrowCap adjustableArrowCap = new AdjustableArrowCap(4f, 5f);
			pen.CustomEndCap = adjustableArrowCap;
			pen.CustomStartCap = adjustableArrowCap;
			// A red L with arrow caps at both ends is drawn in the bottom-left corner after the
			// transform is reset, then labelled "TD".
			points[0] = new Point(5, this.Height - 30);
			points[1] = new Point(5, this.Height - 5);
			points[2] = new Point(30, this.Height - 5);
			g.ResetTransform();
			g.DrawLines(pen, points);
			this.myFont = new Font(FontFamily.GenericSansSerif, 8f, FontStyle.Regular);
			g.ResetTransform();
			g.DrawString("TD", this.myFont, Brushes.Red, new PointF(10f, this.Height - 20));
		}

		/// <summary>
		/// Triangle from the tip to one end of the needle's base and back to the centre, shading
		/// one half of GetNeedle's shape.
		/// </summary>
		private GraphicsPath GetNeedleHalf()
		{
			GraphicsPath graphicsPath = new GraphicsPath();
			PointF[] pts = new PointF[]
			{
				new PointF(0f, this.diameter / 2f),
				new PointF(this.diameter / 10f, 0f),
				new PointF(0f, 0f)
			};
			graphicsPath.StartFigure();
			graphicsPath.AddLines(pts);
			graphicsPath.CloseFigure();
			return graphicsPath;
		}

		/// <summary>
		/// Triangle with its tip at half the diameter along +y and a base one fifth of the diameter
		/// wide through the centre.
		/// </summary>
		private GraphicsPath GetNeedle()
		{
			GraphicsPath graphicsPath = new GraphicsPath();
			PointF[] pts = new PointF[]
			{
				new PointF(0f, this.diameter / 2f),
				new PointF(this.diameter / 10f, 0f),
				new PointF(-(float)this.diameter / 10f, 0f)
			};
			graphicsPath.StartFigure();
			graphicsPath.AddLines(pts);
			graphicsPath.CloseFigure();
			return graphicsPath;
		}

		private void SetDirectionFromLocation(Point location)
		{
			int dx = location.X - base.Size.Width / 2;
			int dy = location.Y - base.Size.Height / 2;
			double degrees = 180.0 * Math.Atan2(dy, dx) / Math.PI;
			this.direction = ((int)degrees + 90) % 360;
			if (this.direction < 0)
			{
				this.direction += 360;
			}
			this.MakeBackground();
			base.Invalidate();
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
			ComponentResourceManager componentResourceManager = new ComponentResourceManager(typeof(Compass));
			this.lblN = new Label();
			this.lblW = new Label();
			this.lblS = new Label();
			this.lblE = new Label();
			base.SuspendLayout();
			componentResourceManager.ApplyResources(this.lblN, "lblN");
			this.lblN.Name = "lblN";
			componentResourceManager.ApplyResources(this.lblW, "lblW");
			this.lblW.Name = "lblW";
			componentResourceManager.ApplyResources(this.lblS, "lblS");
			this.lblS.Name = "lblS";
			componentResourceManager.ApplyResources(this.lblE, "lblE");
			this.lblE.Name = "lblE";
			componentResourceManager.ApplyResources(this, "$this");
			base.AutoScaleMode = AutoScaleMode.Font;
			base.Controls.Add(this.lblE);
			base.Controls.Add(this.lblS);
			base.Controls.Add(this.lblW);
			base.Controls.Add(this.lblN);
			base.Name = "Compass";
			base.ResumeLayout(false);
			base.PerformLayout();
		}
	}
}
