/*
 * Form showing a MonthCalendar inside a table layout, with sizes and placement taken from the
 * form's resources. It has no behaviour of its own.
 */
using System.ComponentModel;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace MilaBex.Controls
{
	public class FrmCalendar : Form
	{
		private IContainer components;

		private MonthCalendar monthCalendar1;

		private TableLayoutPanel tableLayoutPanel1;

		public FrmCalendar()
		{
			this.InitializeComponent();
			base.DoubleBuffered = true;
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
			ComponentResourceManager componentResourceManager = new ComponentResourceManager(typeof(FrmCalendar));
			this.monthCalendar1 = new MonthCalendar();
			this.tableLayoutPanel1 = new TableLayoutPanel();
			this.tableLayoutPanel1.SuspendLayout();
			base.SuspendLayout();
			componentResourceManager.ApplyResources(this.monthCalendar1, "monthCalendar1");
			this.monthCalendar1.Name = "monthCalendar1";
			componentResourceManager.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
			this.tableLayoutPanel1.Controls.Add(this.monthCalendar1, 0, 1);
			this.tableLayoutPanel1.Name = "tableLayoutPanel1";
			componentResourceManager.ApplyResources(this, "$this");
			base.AutoScaleMode = AutoScaleMode.Font;
			base.Controls.Add(this.tableLayoutPanel1);
			base.Name = "FrmCalendar";
			this.tableLayoutPanel1.ResumeLayout(false);
			base.ResumeLayout(false);
		}
	}
}
