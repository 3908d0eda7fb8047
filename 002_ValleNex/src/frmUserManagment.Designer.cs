namespace ValleNex {
	partial class frmUserManagment {
		private System.ComponentModel.IContainer components = null;

		public frmUserManagment() {
			InitializeComponent();
		}

		protected override void Dispose(bool disposing) {
			if (disposing && (components != null)) {
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent() {
			this.components = new System.ComponentModel.Container();
			Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("UltraToolbar1");
			Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool1 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("kAutofit");
			this.grdDetails = new Infragistics.Win.UltraWinGrid.UltraGrid();
			this.grdSummary = new Infragistics.Win.UltraWinGrid.UltraGrid();
			this.pnlFilter = new System.Windows.Forms.Panel();
			this.lblViewBy = new System.Windows.Forms.Label();
			this.cmbViewBy = new Infragistics.Win.UltraWinGrid.UltraCombo();
			this.lblFrom = new System.Windows.Forms.Label();
			this.cmbEmpfrom = new Infragistics.Win.UltraWinGrid.UltraCombo();
			this.lblTo = new System.Windows.Forms.Label();
			this.cmbTo = new Infragistics.Win.UltraWinGrid.UltraCombo();
			this.chkActiveOnly = new System.Windows.Forms.CheckBox();
			this.sbfrmMain = new System.Windows.Forms.StatusStrip();
			this.sbPanel1 = new System.Windows.Forms.ToolStripStatusLabel();
			this.TB = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
			this.pnlFilter.SuspendLayout();
			this.sbfrmMain.SuspendLayout();
			this.SuspendLayout();
			//
			// grdDetails
			//
			this.grdDetails.Dock = System.Windows.Forms.DockStyle.Fill;
			this.grdDetails.DisplayLayout.Override.RowSelectorHeaderStyle = Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.ColumnChooserButton;
			this.grdDetails.Name = "grdDetails";
			this.grdDetails.TabIndex = 5;
			this.grdDetails.CellChange += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.grdDetails_CellChange);
			this.grdDetails.BeforeColumnChooserDisplayed += new Infragistics.Win.UltraWinGrid.BeforeColumnChooserDisplayedEventHandler(this.grdDetails_BeforeColumnChooserDisplayed);
			//
			// grdSummary
			//
			this.grdSummary.Dock = System.Windows.Forms.DockStyle.Top;
			this.grdSummary.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False;
			this.grdSummary.DisplayLayout.Override.RowSelectorHeaderStyle = Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.ColumnChooserButton;
			this.grdSummary.Name = "grdSummary";
			this.grdSummary.Size = new System.Drawing.Size(880, 100);
			this.grdSummary.TabIndex = 4;
			this.grdSummary.BeforeColumnChooserDisplayed += new Infragistics.Win.UltraWinGrid.BeforeColumnChooserDisplayedEventHandler(this.grdSummary_BeforeColumnChooserDisplayed);
			//
			// pnlFilter
			//
			this.pnlFilter.Controls.Add(this.lblViewBy);
			this.pnlFilter.Controls.Add(this.cmbViewBy);
			this.pnlFilter.Controls.Add(this.lblFrom);
			this.pnlFilter.Controls.Add(this.cmbEmpfrom);
			this.pnlFilter.Controls.Add(this.lblTo);
			this.pnlFilter.Controls.Add(this.cmbTo);
			this.pnlFilter.Controls.Add(this.chkActiveOnly);
			this.pnlFilter.Dock = System.Windows.Forms.DockStyle.Top;
			this.pnlFilter.Name = "pnlFilter";
			this.pnlFilter.Size = new System.Drawing.Size(880, 36);
			//
			// lblViewBy
			//
			this.lblViewBy.Location = new System.Drawing.Point(8, 10);
			this.lblViewBy.Name = "lblViewBy";
			this.lblViewBy.Size = new System.Drawing.Size(52, 18);
			this.lblViewBy.Text = "View By";
			//
			// cmbViewBy
			//
			this.cmbViewBy.Location = new System.Drawing.Point(62, 7);
			this.cmbViewBy.Name = "cmbViewBy";
			this.cmbViewBy.Size = new System.Drawing.Size(250, 21);
			this.cmbViewBy.TabIndex = 0;
			this.cmbViewBy.InitializeLayout += new Infragistics.Win.UltraWinGrid.InitializeLayoutEventHandler(this.cmbViewBy_InitializeLayout);
			this.cmbViewBy.RowSelected += new Infragistics.Win.UltraWinGrid.RowSelectedEventHandler(this.cmbViewBy_RowSelected);
			//
			// lblFrom
			//
			this.lblFrom.Location = new System.Drawing.Point(322, 10);
			this.lblFrom.Name = "lblFrom";
			this.lblFrom.Size = new System.Drawing.Size(38, 18);
			this.lblFrom.Text = "From";
			//
			// cmbEmpfrom
			//
			this.cmbEmpfrom.Location = new System.Drawing.Point(362, 7);
			this.cmbEmpfrom.Name = "cmbEmpfrom";
			this.cmbEmpfrom.Size = new System.Drawing.Size(120, 21);
			this.cmbEmpfrom.TabIndex = 1;
			//
			// lblTo
			//
			this.lblTo.Location = new System.Drawing.Point(490, 10);
			this.lblTo.Name = "lblTo";
			this.lblTo.Size = new System.Drawing.Size(24, 18);
			this.lblTo.Text = "To";
			//
			// cmbTo
			//
			this.cmbTo.Location = new System.Drawing.Point(516, 7);
			this.cmbTo.Name = "cmbTo";
			this.cmbTo.Size = new System.Drawing.Size(120, 21);
			this.cmbTo.TabIndex = 2;
			//
			// chkActiveOnly
			//
			this.chkActiveOnly.Location = new System.Drawing.Point(648, 8);
			this.chkActiveOnly.Name = "chkActiveOnly";
			this.chkActiveOnly.Size = new System.Drawing.Size(100, 20);
			this.chkActiveOnly.TabIndex = 3;
			this.chkActiveOnly.Text = "Active only";
			this.chkActiveOnly.CheckedChanged += new System.EventHandler(this.chkActiveOnly_CheckedChanged);
			//
			// sbfrmMain
			//
			this.sbfrmMain.Items.AddRange(new System.Windows.Forms.ToolStripItem[] { this.sbPanel1 });
			this.sbfrmMain.Name = "sbfrmMain";
			//
			// sbPanel1
			//
			this.sbPanel1.Name = "sbPanel1";
			this.sbPanel1.Spring = true;
			this.sbPanel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			//
			// frmUserManagment
			//
			this.ClientSize = new System.Drawing.Size(880, 560);
			this.Controls.Add(this.grdDetails);
			this.Controls.Add(this.grdSummary);
			this.Controls.Add(this.pnlFilter);
			this.Controls.Add(this.sbfrmMain);
			this.Name = "frmUserManagment";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "User Management";
			this.Load += new System.EventHandler(this.frmUserManagment_Load);
			this.Closed += new System.EventHandler(this.frmUserManagment_Closed);
			//
			// TB
			//
			this.TB.DockWithinContainer = this;
			stateButtonTool1.Caption = "Autofit Columns";
			this.TB.Tools.Add(stateButtonTool1);
			this.TB.Toolbars.Add(ultraToolbar1);
			ultraToolbar1.Tools.AddTool("kAutofit");
			this.pnlFilter.ResumeLayout(false);
			this.sbfrmMain.ResumeLayout(false);
			this.sbfrmMain.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		private Infragistics.Win.UltraWinGrid.UltraGrid grdDetails;
		private Infragistics.Win.UltraWinGrid.UltraGrid grdSummary;
		private System.Windows.Forms.Panel pnlFilter;
		private System.Windows.Forms.Label lblViewBy;
		private Infragistics.Win.UltraWinGrid.UltraCombo cmbViewBy;
		private System.Windows.Forms.Label lblFrom;
		private Infragistics.Win.UltraWinGrid.UltraCombo cmbEmpfrom;
		private System.Windows.Forms.Label lblTo;
		private Infragistics.Win.UltraWinGrid.UltraCombo cmbTo;
		private System.Windows.Forms.CheckBox chkActiveOnly;
		private System.Windows.Forms.StatusStrip sbfrmMain;
		private System.Windows.Forms.ToolStripStatusLabel sbPanel1;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager TB;
	}
}
