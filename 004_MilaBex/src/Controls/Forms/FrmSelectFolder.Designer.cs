using MilaBex.Controls.Universal;

namespace MilaBex.Controls.Forms
{
    partial class FrmSelectFolder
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
            this.FolderList = new System.Windows.Forms.ListBox();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.BtnOpen = new MilaBex.Controls.Universal.LocalisedButton();
            this.BtnCancel = new MilaBex.Controls.Universal.LocalisedButton();
            this.scrTitleLoadInspection = new ScreenTitle(this.components);
            this.cbOrder = new System.Windows.Forms.CheckBox();
            this.LblCurrentLocation = new MilaBex.Controls.Universal.LocalisedLabel();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // FolderList
            // 
            this.FolderList.Dock = System.Windows.Forms.DockStyle.Fill;
            this.FolderList.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.FolderList.Font = new System.Drawing.Font("Microsoft Sans Serif", 16F);
            this.FolderList.FormattingEnabled = true;
            this.FolderList.ItemHeight = 25;
            this.FolderList.Location = new System.Drawing.Point(3, 53);
            this.FolderList.Name = "FolderList";
            this.tableLayoutPanel1.SetRowSpan(this.FolderList, 5);
            this.FolderList.Size = new System.Drawing.Size(470, 319);
            this.FolderList.TabIndex = 2;
            this.FolderList.Click += new System.EventHandler(this.BtnFileBrowser_Click);
            this.FolderList.DrawItem += new System.Windows.Forms.DrawItemEventHandler(this.FolderList_DrawItem);
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.BackColor = System.Drawing.Color.Transparent;
            this.tableLayoutPanel1.ColumnCount = 2;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 73.17073F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 26.82927F));
            this.tableLayoutPanel1.Controls.Add(this.BtnOpen, 1, 6);
            this.tableLayoutPanel1.Controls.Add(this.FolderList, 0, 2);
            this.tableLayoutPanel1.Controls.Add(this.BtnCancel, 1, 2);
            this.tableLayoutPanel1.Controls.Add(this.scrTitleLoadInspection, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.cbOrder, 1, 3);
            this.tableLayoutPanel1.Controls.Add(this.LblCurrentLocation, 0, 1);
            this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 7;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 70F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 70F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 70F));
            this.tableLayoutPanel1.Size = new System.Drawing.Size(651, 375);
            this.tableLayoutPanel1.TabIndex = 5;
            // 
            // BtnOpen
            // 
            this.BtnOpen.BackColor = System.Drawing.Color.FromArgb(84, 22, 110);
            this.BtnOpen.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.BtnOpen.Dock = System.Windows.Forms.DockStyle.Fill;
            this.BtnOpen.Font = new System.Drawing.Font("Microsoft Sans Serif", 18F);
            this.BtnOpen.ForeColor = System.Drawing.Color.White;
            this.BtnOpen.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.BtnOpen.Location = new System.Drawing.Point(479, 307);
            this.BtnOpen.Name = "BtnOpen";
            this.BtnOpen.Size = new System.Drawing.Size(169, 65);
            this.BtnOpen.TabIndex = 0;
            this.BtnOpen.Text = "Select";
            this.BtnOpen.UseVisualStyleBackColor = false;
            this.BtnOpen.Click += new System.EventHandler(this.BtnOpen_Click);
            // 
            // BtnCancel
            // 
            this.BtnCancel.BackColor = System.Drawing.Color.FromArgb(84, 22, 110);
            this.BtnCancel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.BtnCancel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.BtnCancel.Font = new System.Drawing.Font("Microsoft Sans Serif", 18F);
            this.BtnCancel.ForeColor = System.Drawing.Color.White;
            this.BtnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.BtnCancel.Location = new System.Drawing.Point(479, 53);
            this.BtnCancel.Name = "BtnCancel";
            this.BtnCancel.Size = new System.Drawing.Size(169, 64);
            this.BtnCancel.TabIndex = 1;
            this.BtnCancel.Text = "Cancel";
            this.BtnCancel.UseVisualStyleBackColor = false;
            this.BtnCancel.Click += new System.EventHandler(this.BtnCancel_Click);
            // 
            // scrTitleLoadInspection
            // 
            this.scrTitleLoadInspection.AutoSize = true;
            this.scrTitleLoadInspection.BackColor = System.Drawing.Color.Transparent;
            this.tableLayoutPanel1.SetColumnSpan(this.scrTitleLoadInspection, 2);
            this.scrTitleLoadInspection.Dock = System.Windows.Forms.DockStyle.Fill;
            this.scrTitleLoadInspection.Font = new System.Drawing.Font("Microsoft Sans Serif", 15.75F, System.Drawing.FontStyle.Bold);
            this.scrTitleLoadInspection.ForeColor = System.Drawing.Color.White;
            this.scrTitleLoadInspection.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.scrTitleLoadInspection.Location = new System.Drawing.Point(1, 1);
            this.scrTitleLoadInspection.Margin = new System.Windows.Forms.Padding(1);
            this.scrTitleLoadInspection.Name = "scrTitleLoadInspection";
            this.scrTitleLoadInspection.Size = new System.Drawing.Size(649, 28);
            this.scrTitleLoadInspection.TabIndex = 4;
            this.scrTitleLoadInspection.Text = "Select Folder";
            this.scrTitleLoadInspection.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // cbOrder
            // 
            this.cbOrder.AutoSize = true;
            this.cbOrder.Dock = System.Windows.Forms.DockStyle.Fill;
            this.cbOrder.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F);
            this.cbOrder.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.cbOrder.Location = new System.Drawing.Point(479, 123);
            this.cbOrder.Name = "cbOrder";
            this.cbOrder.Size = new System.Drawing.Size(169, 51);
            this.cbOrder.TabIndex = 5;
            this.cbOrder.Text = "Order By Date";
            this.cbOrder.UseVisualStyleBackColor = true;
            this.cbOrder.CheckedChanged += new System.EventHandler(this.cbOrder_CheckedChanged);
            // 
            // LblCurrentLocation
            // 
            this.LblCurrentLocation.AutoSize = true;
            this.LblCurrentLocation.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.LblCurrentLocation.Dock = System.Windows.Forms.DockStyle.Fill;
            this.LblCurrentLocation.Location = new System.Drawing.Point(3, 30);
            this.LblCurrentLocation.Name = "LblCurrentLocation";
            this.LblCurrentLocation.Size = new System.Drawing.Size(470, 20);
            this.LblCurrentLocation.TabIndex = 6;
            this.LblCurrentLocation.Text = "Current Location";
            this.LblCurrentLocation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // FrmSelectFolder
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(651, 375);
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "FrmSelectFolder";
            this.Text = "FrmSelectFolder";
            this.Load += new System.EventHandler(this.FrmSelectFolder_Load);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
        }

        private MilaBex.Controls.Universal.LocalisedButton BtnOpen;
        private System.Windows.Forms.ListBox FolderList;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private MilaBex.Controls.Universal.LocalisedButton BtnCancel;
        private ScreenTitle scrTitleLoadInspection;
        private System.Windows.Forms.CheckBox cbOrder;
        private MilaBex.Controls.Universal.LocalisedLabel LblCurrentLocation;
    }
}
