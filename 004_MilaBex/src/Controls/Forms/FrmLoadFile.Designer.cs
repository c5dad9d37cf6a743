using MilaBex.Controls.Universal;

namespace MilaBex.Controls.Forms
{
    partial class FrmLoadFile
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FrmLoadFile));
            this.FolderList = new System.Windows.Forms.ListBox();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.BtnOpen = new MilaBex.Controls.Universal.LocalisedButton();
            this.BtnCancel = new MilaBex.Controls.Universal.LocalisedButton();
            this.BtnFileBrowser = new MilaBex.Controls.Universal.LocalisedButton();
            this.scrTitleLoadInspection = new ScreenTitle(this.components);
            this.cbOrder = new System.Windows.Forms.CheckBox();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // FolderList
            // 
            resources.ApplyResources(this.FolderList, "FolderList");
            this.FolderList.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.FolderList.FormattingEnabled = true;
            this.FolderList.Name = "FolderList";
            this.tableLayoutPanel1.SetRowSpan(this.FolderList, 5);
            this.FolderList.DrawItem += new System.Windows.Forms.DrawItemEventHandler(this.FolderList_DrawItem);
            // 
            // tableLayoutPanel1
            // 
            resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.BackColor = System.Drawing.Color.Transparent;
            this.tableLayoutPanel1.Controls.Add(this.BtnOpen, 1, 5);
            this.tableLayoutPanel1.Controls.Add(this.FolderList, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.BtnCancel, 1, 1);
            this.tableLayoutPanel1.Controls.Add(this.BtnFileBrowser, 1, 3);
            this.tableLayoutPanel1.Controls.Add(this.scrTitleLoadInspection, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.cbOrder, 1, 2);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            // 
            // BtnOpen
            // 
            resources.ApplyResources(this.BtnOpen, "BtnOpen");
            this.BtnOpen.BackColor = System.Drawing.Color.FromArgb(84, 22, 110);
            this.BtnOpen.ForeColor = System.Drawing.Color.White;
            this.BtnOpen.Name = "BtnOpen";
            this.BtnOpen.UseVisualStyleBackColor = false;
            this.BtnOpen.Click += new System.EventHandler(this.BtnOpen_Click);
            // 
            // BtnCancel
            // 
            resources.ApplyResources(this.BtnCancel, "BtnCancel");
            this.BtnCancel.BackColor = System.Drawing.Color.FromArgb(84, 22, 110);
            this.BtnCancel.ForeColor = System.Drawing.Color.White;
            this.BtnCancel.Name = "BtnCancel";
            this.BtnCancel.UseVisualStyleBackColor = false;
            this.BtnCancel.Click += new System.EventHandler(this.BtnCancel_Click);
            // 
            // BtnFileBrowser
            // 
            resources.ApplyResources(this.BtnFileBrowser, "BtnFileBrowser");
            this.BtnFileBrowser.BackColor = System.Drawing.Color.FromArgb(84, 22, 110);
            this.BtnFileBrowser.ForeColor = System.Drawing.Color.White;
            this.BtnFileBrowser.Name = "BtnFileBrowser";
            this.BtnFileBrowser.UseVisualStyleBackColor = false;
            this.BtnFileBrowser.Click += new System.EventHandler(this.BtnFileBrowser_Click);
            // 
            // scrTitleLoadInspection
            // 
            resources.ApplyResources(this.scrTitleLoadInspection, "scrTitleLoadInspection");
            this.scrTitleLoadInspection.BackColor = System.Drawing.Color.Transparent;
            this.tableLayoutPanel1.SetColumnSpan(this.scrTitleLoadInspection, 2);
            this.scrTitleLoadInspection.ForeColor = System.Drawing.Color.White;
            this.scrTitleLoadInspection.Name = "scrTitleLoadInspection";
            // 
            // cbOrder
            // 
            resources.ApplyResources(this.cbOrder, "cbOrder");
            this.cbOrder.Name = "cbOrder";
            this.cbOrder.UseVisualStyleBackColor = true;
            this.cbOrder.CheckedChanged += new System.EventHandler(this.cbOrder_CheckedChanged);
            // 
            // FrmLoadFile
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "FrmLoadFile";
            this.TopMost = true;
            this.Load += new System.EventHandler(this.FrmLoadInspection_Load);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
        }

        private MilaBex.Controls.Universal.LocalisedButton BtnOpen;
        private MilaBex.Controls.Universal.LocalisedButton BtnCancel;
        private System.Windows.Forms.ListBox FolderList;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private MilaBex.Controls.Universal.LocalisedButton BtnFileBrowser;
        private ScreenTitle scrTitleLoadInspection;
        private System.Windows.Forms.CheckBox cbOrder;
    }
}
