using MilaBex.Controls.Keyboard;
using MilaBex.Controls.NumericKeyboard;
using MilaBex.Controls.Universal;
using System;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace MilaBex.Controls
{
	public class FrmMessageBox : Form
	{
		/// <summary>
		/// Result that the matching button assigns when clicked, set by Show.
		/// </summary>
		protected DialogResult Btn1Result;

		protected DialogResult Btn2Result;

		protected DialogResult Btn3Result;

		/// <summary>
		/// Selects the numeric keypad instead of the full keyboard for tbResponse.
		/// </summary>
		protected bool numericKeyboard;

		protected TableLayoutPanel tableLayoutPanel1;

		protected LocalisedButton Btn1;

		protected LocalisedButton Btn2;

		protected LocalisedButton Btn3;

		protected ScreenTitle scrTYesNo;

		protected ImageLabel LblText;

		protected TableLayoutPanel tableLayoutPanel2;

		protected PictureBox pBIcon;

		private TableLayoutPanel tableLayoutPanel3;

		private Label lblQuestion;

		private TextBox tbResponse;

		private IContainer components;

		public FrmMessageBox()
		{
			this.InitializeComponent();
			base.FormBorderStyle = FormBorderStyle.None;
			base.UseWaitCursor = false;
			base.DoubleBuffered = true;
			// Clears any designer image, so the message shows no picture until SetLabelImage is
			// called.
			this.LblText.Image = null;
		}

		public event MessageBoxResponse UserFeedback;

		[DllImport("user32.dll", EntryPoint = "SetForegroundWindow")]
		public static extern bool SetForegroundWindow(nint hWnd);

		protected override void OnPaint(PaintEventArgs e)
		{
			base.OnPaint(e);
			// Draws a one-pixel black frame, since the form has no window border.
			ControlPaint.DrawBorder(e.Graphics, base.ClientRectangle, Color.Black, ButtonBorderStyle.Solid);
		}

		public void SetLabelImage(Image image)
		{
			this.LblText.Image = image;
		}

		public DialogResult Show(string Text, string Title, MessageBoxButtons Buttons, MessageBoxIcon icon)
		{
			this.scrTYesNo.Text = Title;
			this.LblText.Text = Text;
			base.UseWaitCursor = false;
			Cursor.Current = Cursors.Default;
			this.Btn1.Visible = true;
			this.Btn2.Visible = true;
			this.Btn3.Visible = true;
			// OK shows only Btn1. OKCancel and YesNo use Btn1 and Btn3 and hide Btn2, and
			// YesNoCancel uses all three. Any other value leaves all three visible with their
			// previous text and results.
			switch (Buttons)
			{
			case MessageBoxButtons.OK:
				this.Btn1Result = DialogResult.OK;
				this.Btn1.Text = Icons.FrmMessageBox_Show_OK;
				this.Btn2.Visible = false;
				this.Btn3.Visible = false;
				break;
			case MessageBoxButtons.OKCancel:
				this.Btn1Result = DialogResult.OK;
				this.Btn1.Text = Icons.FrmMessageBox_Show_OK;
				this.Btn3Result = DialogResult.Cancel;
				this.Btn3.Text = Icons.FrmMessageBox_Show_Cancel;
				this.Btn2.Visible = false;
				break;
			case MessageBoxButtons.YesNo:
				this.Btn1Result = DialogResult.Yes;
				this.Btn1.Text = Icons.FrmMessageBox_Show_Yes;
				this.Btn2.Visible = false;
				this.Btn3Result = DialogResult.No;
				this.Btn3.Text = Icons.FrmMessageBox_Show_No;
				break;
			case MessageBoxButtons.YesNoCancel:
				this.Btn1Result = DialogResult.Yes;
				this.Btn1.Text = Icons.FrmMessageBox_Show_Yes;
				this.Btn2Result = DialogResult.No;
				this.Btn2.Text = Icons.FrmMessageBox_Show_No;
				this.Btn3Result = DialogResult.Cancel;
				this.Btn3.Text = Icons.FrmMessageBox_Show_Cancel;
				break;
			}
			switch (icon)
			{
			case MessageBoxIcon.Hand:
				this.pBIcon.Image = Icons.error;
				break;
			case MessageBoxIcon.Question:
				this.pBIcon.Image = Icons.help;
				break;
			case MessageBoxIcon.Exclamation:
				this.pBIcon.Image = Icons.exclamation;
				break;
			case MessageBoxIcon.Asterisk:
				this.pBIcon.Image = Icons.information;
				break;
			case MessageBoxIcon.None:
				this.pBIcon.Image = null;
				break;
			}
			if (this.pBIcon.Image != null)
			{
				// The chosen image is copied to a bitmap and turned into the window icon. With no
				// image, the previous icon stays.
				using (var bitmap = new Bitmap(this.pBIcon.Image))
				{
					var hIcon = bitmap.GetHicon();
					base.Icon = Icon.FromHandle(hIcon);
				}
			}
			return base.ShowDialog();
		}

		protected void Btn3_Click(object sender, EventArgs e)
		{
			base.DialogResult = this.Btn3Result;
		}

		protected void Btn2_Click(object sender, EventArgs e)
		{
			base.DialogResult = this.Btn2Result;
		}

		protected void Btn1_Click(object sender, EventArgs e)
		{
			base.DialogResult = this.Btn1Result;
			// UserFeedback fires only while data entry is shown and only from the first button, so
			// Cancel or No never report the text.
			if (this.lblQuestion.Visible)
			{
				this.UserFeedback?.Invoke(this.tbResponse.Text);
			}
		}

		public void EnableDataEntry(string label, string defaultValue, bool numeric)
		{
			this.lblQuestion.Visible = true;
			this.lblQuestion.Text = label;
			this.tbResponse.Visible = true;
			this.tbResponse.Text = defaultValue;
			this.numericKeyboard = numeric;
		}

		/// <summary>
		/// Hides and clears the question and response, while numericKeyboard keeps its last value.
		/// </summary>
		public void HideDataEntry()
		{
			this.lblQuestion.Visible = false;
			this.lblQuestion.Text = string.Empty;
			this.tbResponse.Visible = false;
			this.tbResponse.Text = string.Empty;
		}

		protected void tbResponse_Click(object sender, EventArgs e)
		{
			if (this.numericKeyboard)
			{
				// The clicked text box is handed to the keyboard form, and that dialog's result is
				// not checked.
				new FrmNumericKeyboard((Control)sender).ShowDialog();
				return;
			}
			new FrmKeyboard((Control)sender).ShowDialog();
		}

		private void FrmMessageBox_Load(object sender, EventArgs e)
		{
			// Makes the form topmost and asks Windows through user32 to bring it to the foreground
			// as soon as it loads.
			base.TopMost = true;
			FrmMessageBox.SetForegroundWindow(base.Handle);
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && this.components != null)
			{
				this.components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Designer layout: the title spans three columns in row 0, and the icon, message and
		/// data-entry panel sit in row 1. The three buttons are in row 2, and the click and Load
		/// handlers are wired here.
		/// </summary>
		private void InitializeComponent()
		{
			components = new Container();
			ComponentResourceManager resources = new ComponentResourceManager(typeof(FrmMessageBox));
			this.tableLayoutPanel1 = new TableLayoutPanel();
			this.Btn1 = new LocalisedButton();
			this.Btn2 = new LocalisedButton();
			this.Btn3 = new LocalisedButton();
			this.scrTYesNo = new ScreenTitle(components);
			this.tableLayoutPanel2 = new TableLayoutPanel();
			this.LblText = new ImageLabel();
			this.pBIcon = new PictureBox();
			this.tableLayoutPanel3 = new TableLayoutPanel();
			this.tbResponse = new TextBox();
			this.lblQuestion = new Label();
			this.tableLayoutPanel1.SuspendLayout();
			this.tableLayoutPanel2.SuspendLayout();
			((ISupportInitialize)this.pBIcon).BeginInit();
			this.tableLayoutPanel3.SuspendLayout();
			base.SuspendLayout();
			this.tableLayoutPanel1.BackColor = Color.Transparent;
			resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
			this.tableLayoutPanel1.Controls.Add(this.Btn1, 0, 2);
			this.tableLayoutPanel1.Controls.Add(this.Btn2, 1, 2);
			this.tableLayoutPanel1.Controls.Add(this.Btn3, 2, 2);
			this.tableLayoutPanel1.Controls.Add(this.scrTYesNo, 0, 0);
			this.tableLayoutPanel1.Controls.Add(this.tableLayoutPanel2, 0, 1);
			this.tableLayoutPanel1.Name = "tableLayoutPanel1";
			this.Btn1.BackColor = Color.FromArgb(84, 22, 110);
			resources.ApplyResources(this.Btn1, "Btn1");
			this.Btn1.ForeColor = Color.White;
			this.Btn1.Name = "Btn1";
			this.Btn1.UseVisualStyleBackColor = false;
			this.Btn1.Click += Btn1_Click;
			this.Btn2.BackColor = Color.FromArgb(84, 22, 110);
			resources.ApplyResources(this.Btn2, "Btn2");
			this.Btn2.ForeColor = Color.White;
			this.Btn2.Name = "Btn2";
			this.Btn2.UseVisualStyleBackColor = false;
			this.Btn2.Click += Btn2_Click;
			this.Btn3.BackColor = Color.FromArgb(84, 22, 110);
			resources.ApplyResources(this.Btn3, "Btn3");
			this.Btn3.ForeColor = Color.White;
			this.Btn3.Name = "Btn3";
			this.Btn3.UseVisualStyleBackColor = false;
			this.Btn3.Click += Btn3_Click;
			resources.ApplyResources(this.scrTYesNo, "scrTYesNo");
			this.scrTYesNo.BackColor = Color.Purple;
			this.tableLayoutPanel1.SetColumnSpan(this.scrTYesNo, 3);
			this.scrTYesNo.ForeColor = Color.White;
			this.scrTYesNo.Name = "scrTYesNo";
			resources.ApplyResources(this.tableLayoutPanel2, "tableLayoutPanel2");
			this.tableLayoutPanel1.SetColumnSpan(this.tableLayoutPanel2, 3);
			this.tableLayoutPanel2.Controls.Add(this.LblText, 1, 0);
			this.tableLayoutPanel2.Controls.Add(this.pBIcon, 0, 0);
			this.tableLayoutPanel2.Controls.Add(this.tableLayoutPanel3, 1, 1);
			this.tableLayoutPanel2.Name = "tableLayoutPanel2";
			resources.ApplyResources(this.LblText, "LblText");
			this.LblText.Gap = 0;
			this.LblText.Name = "LblText";
			resources.ApplyResources(this.pBIcon, "pBIcon");
			this.pBIcon.Name = "pBIcon";
			this.pBIcon.TabStop = false;
			resources.ApplyResources(this.tableLayoutPanel3, "tableLayoutPanel3");
			this.tableLayoutPanel3.Controls.Add(this.tbResponse, 1, 0);
			this.tableLayoutPanel3.Controls.Add(this.lblQuestion, 0, 0);
			this.tableLayoutPanel3.Name = "tableLayoutPanel3";
			resources.ApplyResources(this.tbResponse, "tbResponse");
			this.tbResponse.Name = "tbResponse";
			this.tbResponse.Click += tbResponse_Click;
			resources.ApplyResources(this.lblQuestion, "lblQuestion");
			this.lblQuestion.Name = "lblQuestion";
			resources.ApplyResources(this, "$this");
			base.AutoScaleMode = AutoScaleMode.Font;
			base.Controls.Add(this.tableLayoutPanel1);
			base.Name = "FrmMessageBox";
			base.TopMost = true;
			base.Load += FrmMessageBox_Load;
			this.tableLayoutPanel1.ResumeLayout(false);
			this.tableLayoutPanel1.PerformLayout();
			this.tableLayoutPanel2.ResumeLayout(false);
			this.tableLayoutPanel2.PerformLayout();
			((ISupportInitialize)this.pBIcon).EndInit();
			this.tableLayoutPanel3.ResumeLayout(false);
			this.tableLayoutPanel3.PerformLayout();
			base.ResumeLayout(false);
		}
	}
}
