namespace GarroNex
{
    partial class DashboardForm
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        private System.Windows.Forms.ErrorProvider errorProvider1;
        private System.Windows.Forms.HelpProvider helpProvider1;

        private bool lite = !GARRATO.GarroNex.BLL.AyaBizUtils.Lite;


        private System.Windows.Forms.Panel compPanel;
        private System.Windows.Forms.Panel myPanel;
        private System.Windows.Forms.Panel panel4;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.DataGridView myOverdueDataGridView;
        private System.Windows.Forms.Panel myOverDuePanel;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Panel myScheduledPanel;
        private System.Windows.Forms.DataGridView myScheduledDataGridView;
        private System.Windows.Forms.Label labelscheduled;
        private System.Windows.Forms.Panel myServiceRateSummaryPanel;
        private System.Windows.Forms.DataGridView myServiceRateSummaryDataGridView;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Panel myRemindersPanel;
        private System.Windows.Forms.DataGridView remindersDataGridView;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.Panel newMemosPanel;
        private System.Windows.Forms.DataGridView memosDataGridView;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.Panel compData;
        private System.Windows.Forms.Panel compNewServiceRequestsPanel;
        private System.Windows.Forms.DataGridView compNewServiceRequestsDataGrid;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.Panel compNotAssignedPanel;
        private System.Windows.Forms.DataGridView compNotAssignedGrid;
        private System.Windows.Forms.Label label9;
        private System.Windows.Forms.Label label10;
        private System.Windows.Forms.Panel compScheduled;
        private System.Windows.Forms.DataGridView compScheduledGrid;
        private System.Windows.Forms.Label label11;
        private System.Windows.Forms.Panel compOverdueServicePanel;
        private System.Windows.Forms.DataGridView compOverdueServiceRatesGrid;
        private System.Windows.Forms.Label label12;
        private System.Windows.Forms.TableLayoutPanel panelLayout;
        private System.Windows.Forms.TableLayoutPanel panel7;
        private System.Windows.Forms.Button btnAddWorkorder;
        private System.Windows.Forms.Button btnAddScheduledService;
        private System.Windows.Forms.Button btnRefresh;
        private System.Windows.Forms.Timer timer1;


        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.errorProvider1 = new System.Windows.Forms.ErrorProvider(this.components);
            this.helpProvider1 = new System.Windows.Forms.HelpProvider();
            this.myPanel = new System.Windows.Forms.Panel();
            this.newMemosPanel = new System.Windows.Forms.Panel();
            this.memosDataGridView = new System.Windows.Forms.DataGridView();
            this.label7 = new System.Windows.Forms.Label();
            this.myRemindersPanel = new System.Windows.Forms.Panel();
            this.remindersDataGridView = new System.Windows.Forms.DataGridView();
            this.label5 = new System.Windows.Forms.Label();
            this.myServiceRateSummaryPanel = new System.Windows.Forms.Panel();
            this.myServiceRateSummaryDataGridView = new System.Windows.Forms.DataGridView();
            this.label4 = new System.Windows.Forms.Label();
            this.myScheduledPanel = new System.Windows.Forms.Panel();
            this.myScheduledDataGridView = new System.Windows.Forms.DataGridView();
            this.labelscheduled = new System.Windows.Forms.Label();
            this.myOverDuePanel = new System.Windows.Forms.Panel();
            this.myOverdueDataGridView = new System.Windows.Forms.DataGridView();
            this.label1 = new System.Windows.Forms.Label();
            this.panel4 = new System.Windows.Forms.Panel();
            this.label2 = new System.Windows.Forms.Label();
            this.compPanel = new System.Windows.Forms.Panel();
            this.compNewServiceRequestsPanel = new System.Windows.Forms.Panel();
            this.compNewServiceRequestsDataGrid = new System.Windows.Forms.DataGridView();
            this.label6 = new System.Windows.Forms.Label();
            this.compServiceRatePanel = new System.Windows.Forms.Panel();
            this.compServiceRateGrid = new System.Windows.Forms.DataGridView();
            this.compServiceRateTitle = new System.Windows.Forms.Label();
            this.compScheduled = new System.Windows.Forms.Panel();
            this.compScheduledGrid = new System.Windows.Forms.DataGridView();
            this.label11 = new System.Windows.Forms.Label();
            this.compOverdueServicePanel = new System.Windows.Forms.Panel();
            this.compOverdueServiceRatesGrid = new System.Windows.Forms.DataGridView();
            this.label12 = new System.Windows.Forms.Label();
            this.compNotAssignedPanel = new System.Windows.Forms.Panel();
            this.compNotAssignedGrid = new System.Windows.Forms.DataGridView();
            this.label9 = new System.Windows.Forms.Label();
            this.compData = new System.Windows.Forms.Panel();
            this.label10 = new System.Windows.Forms.Label();
            this.panelLayout = new System.Windows.Forms.TableLayoutPanel();
            this.panel7 = new System.Windows.Forms.TableLayoutPanel();
            this.btnAddWorkorder = new System.Windows.Forms.Button();
            this.btnRefresh = new System.Windows.Forms.Button();
            this.btnAddScheduledService = new System.Windows.Forms.Button();
            this.timer1 = new System.Windows.Forms.Timer(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).BeginInit();
            this.myPanel.SuspendLayout();
            this.newMemosPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.memosDataGridView)).BeginInit();
            this.myRemindersPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.remindersDataGridView)).BeginInit();
            this.myServiceRateSummaryPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.myServiceRateSummaryDataGridView)).BeginInit();
            this.myScheduledPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.myScheduledDataGridView)).BeginInit();
            this.myOverDuePanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.myOverdueDataGridView)).BeginInit();
            this.panel4.SuspendLayout();
            this.compPanel.SuspendLayout();
            this.compNewServiceRequestsPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.compNewServiceRequestsDataGrid)).BeginInit();
            this.compServiceRatePanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.compServiceRateGrid)).BeginInit();
            this.compScheduled.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.compScheduledGrid)).BeginInit();
            this.compOverdueServicePanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.compOverdueServiceRatesGrid)).BeginInit();
            this.compNotAssignedPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.compNotAssignedGrid)).BeginInit();
            this.compData.SuspendLayout();
            this.panelLayout.SuspendLayout();
            this.panel7.SuspendLayout();
            this.SuspendLayout();
            // 
            // errorProvider1
            // 
            this.errorProvider1.ContainerControl = this;
            // 
            // myPanel
            // 
            this.myPanel.BackColor = System.Drawing.SystemColors.Window;
            this.myPanel.Controls.Add(this.newMemosPanel);
            this.myPanel.Controls.Add(this.myRemindersPanel);
            this.myPanel.Controls.Add(this.myServiceRateSummaryPanel);
            this.myPanel.Controls.Add(this.myScheduledPanel);
            this.myPanel.Controls.Add(this.myOverDuePanel);
            this.myPanel.Controls.Add(this.panel4);
            this.myPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.myPanel.Location = new System.Drawing.Point(3, 61);
            this.myPanel.Name = "myPanel";
            this.myPanel.Padding = new System.Windows.Forms.Padding(20);
            this.myPanel.Size = new System.Drawing.Size(394, 1092);
            this.myPanel.TabIndex = 1;
            // 
            // newMemosPanel
            // 
            this.newMemosPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.newMemosPanel.Controls.Add(this.memosDataGridView);
            this.newMemosPanel.Controls.Add(this.label7);
            this.newMemosPanel.Dock = System.Windows.Forms.DockStyle.Top;
            this.newMemosPanel.Location = new System.Drawing.Point(20, 611);
            this.newMemosPanel.Name = "newMemosPanel";
            this.newMemosPanel.Size = new System.Drawing.Size(354, 139);
            this.newMemosPanel.TabIndex = 7;
            this.newMemosPanel.Tag = "panel";
            // 
            // memosDataGridView
            // 
            this.memosDataGridView.AllowUserToAddRows = false;
            this.memosDataGridView.AllowUserToDeleteRows = false;
            this.memosDataGridView.AllowUserToResizeColumns = false;
            this.memosDataGridView.AllowUserToResizeRows = false;
            this.memosDataGridView.BackgroundColor = System.Drawing.Color.White;
            this.memosDataGridView.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.memosDataGridView.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None;
            this.memosDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.memosDataGridView.Dock = System.Windows.Forms.DockStyle.Top;
            this.memosDataGridView.Location = new System.Drawing.Point(0, 17);
            this.memosDataGridView.Name = "memosDataGridView";
            this.memosDataGridView.ReadOnly = true;
            this.memosDataGridView.Size = new System.Drawing.Size(354, 105);
            this.memosDataGridView.TabIndex = 1;
            this.memosDataGridView.Tag = "MyNewMemos";
            // 
            // label7
            // 
            this.label7.AutoSize = true;
            this.label7.Dock = System.Windows.Forms.DockStyle.Top;
            this.label7.Location = new System.Drawing.Point(0, 0);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(132, 17);
            this.label7.TabIndex = 2;
            this.label7.Tag = "label";
            this.label7.Text = "New memos sent to last job role/department";
            // 
            // myRemindersPanel
            // 
            this.myRemindersPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.myRemindersPanel.Controls.Add(this.remindersDataGridView);
            this.myRemindersPanel.Controls.Add(this.label5);
            this.myRemindersPanel.Dock = System.Windows.Forms.DockStyle.Top;
            this.myRemindersPanel.Location = new System.Drawing.Point(20, 471);
            this.myRemindersPanel.Name = "myRemindersPanel";
            this.myRemindersPanel.Size = new System.Drawing.Size(354, 140);
            this.myRemindersPanel.TabIndex = 6;
            this.myRemindersPanel.Tag = "panel";
            // 
            // remindersDataGridView
            // 
            this.remindersDataGridView.AllowUserToAddRows = false;
            this.remindersDataGridView.AllowUserToDeleteRows = false;
            this.remindersDataGridView.AllowUserToResizeColumns = false;
            this.remindersDataGridView.AllowUserToResizeRows = false;
            this.remindersDataGridView.BackgroundColor = System.Drawing.Color.White;
            this.remindersDataGridView.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.remindersDataGridView.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None;
            this.remindersDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.remindersDataGridView.Dock = System.Windows.Forms.DockStyle.Top;
            this.remindersDataGridView.Location = new System.Drawing.Point(0, 17);
            this.remindersDataGridView.Name = "remindersDataGridView";
            this.remindersDataGridView.ReadOnly = true;
            this.remindersDataGridView.Size = new System.Drawing.Size(354, 105);
            this.remindersDataGridView.TabIndex = 1;
            this.remindersDataGridView.Tag = "Reminders";
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Dock = System.Windows.Forms.DockStyle.Top;
            this.label5.Location = new System.Drawing.Point(0, 0);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(210, 17);
            this.label5.TabIndex = 2;
            this.label5.Tag = "label";
            this.label5.Text = "My reminders without dates";
            // 
            // myServiceRateSummaryPanel
            // 
            this.myServiceRateSummaryPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.myServiceRateSummaryPanel.Controls.Add(this.myServiceRateSummaryDataGridView);
            this.myServiceRateSummaryPanel.Controls.Add(this.label4);
            this.myServiceRateSummaryPanel.Dock = System.Windows.Forms.DockStyle.Top;
            this.myServiceRateSummaryPanel.Location = new System.Drawing.Point(20, 332);
            this.myServiceRateSummaryPanel.Name = "myServiceRateSummaryPanel";
            this.myServiceRateSummaryPanel.Size = new System.Drawing.Size(354, 139);
            this.myServiceRateSummaryPanel.TabIndex = 5;
            this.myServiceRateSummaryPanel.Tag = "panel";
            // 
            // myServiceRateSummaryDataGridView
            // 
            this.myServiceRateSummaryDataGridView.AllowUserToAddRows = false;
            this.myServiceRateSummaryDataGridView.AllowUserToDeleteRows = false;
            this.myServiceRateSummaryDataGridView.AllowUserToResizeColumns = false;
            this.myServiceRateSummaryDataGridView.AllowUserToResizeRows = false;
            this.myServiceRateSummaryDataGridView.BackgroundColor = System.Drawing.Color.White;
            this.myServiceRateSummaryDataGridView.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.myServiceRateSummaryDataGridView.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None;
            this.myServiceRateSummaryDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.myServiceRateSummaryDataGridView.Dock = System.Windows.Forms.DockStyle.Top;
            this.myServiceRateSummaryDataGridView.Location = new System.Drawing.Point(0, 17);
            this.myServiceRateSummaryDataGridView.Name = "myServiceRateSummaryDataGridView";
            this.myServiceRateSummaryDataGridView.ReadOnly = true;
            this.myServiceRateSummaryDataGridView.Size = new System.Drawing.Size(354, 105);
            this.myServiceRateSummaryDataGridView.TabIndex = 1;
            this.myServiceRateSummaryDataGridView.Tag = "MyServiceRateSummary";
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Dock = System.Windows.Forms.DockStyle.Top;
            this.label4.Location = new System.Drawing.Point(0, 0);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(332, 17);
            this.label4.TabIndex = 2;
            this.label4.Tag = "label";
            this.label4.Text = "Site service rate summary";
            // 
            // myScheduledPanel
            // 
            this.myScheduledPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.myScheduledPanel.Controls.Add(this.myScheduledDataGridView);
            this.myScheduledPanel.Controls.Add(this.labelscheduled);
            this.myScheduledPanel.Dock = System.Windows.Forms.DockStyle.Top;
            this.myScheduledPanel.Location = new System.Drawing.Point(20, 192);
            this.myScheduledPanel.Name = "myScheduledPanel";
            this.myScheduledPanel.Size = new System.Drawing.Size(354, 140);
            this.myScheduledPanel.TabIndex = 4;
            this.myScheduledPanel.Tag = "panel";
            // 
            // myScheduledDataGridView
            // 
            this.myScheduledDataGridView.AllowUserToAddRows = false;
            this.myScheduledDataGridView.AllowUserToDeleteRows = false;
            this.myScheduledDataGridView.AllowUserToResizeColumns = false;
            this.myScheduledDataGridView.AllowUserToResizeRows = false;
            this.myScheduledDataGridView.BackgroundColor = System.Drawing.Color.White;
            this.myScheduledDataGridView.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.myScheduledDataGridView.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None;
            this.myScheduledDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.myScheduledDataGridView.Dock = System.Windows.Forms.DockStyle.Top;
            this.myScheduledDataGridView.Location = new System.Drawing.Point(0, 17);
            this.myScheduledDataGridView.Name = "myScheduledDataGridView";
            this.myScheduledDataGridView.ReadOnly = true;
            this.myScheduledDataGridView.Size = new System.Drawing.Size(354, 105);
            this.myScheduledDataGridView.TabIndex = 1;
            this.myScheduledDataGridView.Tag = "MyScheduled";
            // 
            // labelscheduled
            // 
            this.labelscheduled.AutoSize = true;
            this.labelscheduled.Dock = System.Windows.Forms.DockStyle.Top;
            this.labelscheduled.Location = new System.Drawing.Point(0, 0);
            this.labelscheduled.Name = "labelscheduled";
            this.labelscheduled.Size = new System.Drawing.Size(209, 17);
            this.labelscheduled.TabIndex = 2;
            this.labelscheduled.Tag = "label";
            this.labelscheduled.Text = "Upcoming scheduled service";
            // 
            // myOverDuePanel
            // 
            this.myOverDuePanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.myOverDuePanel.Controls.Add(this.myOverdueDataGridView);
            this.myOverDuePanel.Controls.Add(this.label1);
            this.myOverDuePanel.Dock = System.Windows.Forms.DockStyle.Top;
            this.myOverDuePanel.Location = new System.Drawing.Point(20, 59);
            this.myOverDuePanel.Name = "myOverDuePanel";
            this.myOverDuePanel.Size = new System.Drawing.Size(354, 133);
            this.myOverDuePanel.TabIndex = 3;
            this.myOverDuePanel.Tag = "panel";
            // 
            // myOverdueDataGridView
            // 
            this.myOverdueDataGridView.AllowUserToAddRows = false;
            this.myOverdueDataGridView.AllowUserToDeleteRows = false;
            this.myOverdueDataGridView.AllowUserToResizeColumns = false;
            this.myOverdueDataGridView.AllowUserToResizeRows = false;
            this.myOverdueDataGridView.BackgroundColor = System.Drawing.Color.White;
            this.myOverdueDataGridView.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.myOverdueDataGridView.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None;
            this.myOverdueDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.myOverdueDataGridView.Cursor = System.Windows.Forms.Cursors.Default;
            this.myOverdueDataGridView.Dock = System.Windows.Forms.DockStyle.Top;
            this.myOverdueDataGridView.Location = new System.Drawing.Point(0, 17);
            this.myOverdueDataGridView.Name = "myOverdueDataGridView";
            this.myOverdueDataGridView.ReadOnly = true;
            this.myOverdueDataGridView.Size = new System.Drawing.Size(354, 98);
            this.myOverdueDataGridView.TabIndex = 1;
            this.myOverdueDataGridView.Tag = "MyOverdue";
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Dock = System.Windows.Forms.DockStyle.Top;
            this.label1.Location = new System.Drawing.Point(0, 0);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(197, 17);
            this.label1.TabIndex = 2;
            this.label1.Tag = "label";
            this.label1.Text = "My workorders overdue";
            // 
            // panel4
            // 
            this.panel4.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.panel4.Controls.Add(this.label2);
            this.panel4.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel4.Location = new System.Drawing.Point(20, 20);
            this.panel4.Name = "panel4";
            this.panel4.Padding = new System.Windows.Forms.Padding(0, 0, 0, 10);
            this.panel4.Size = new System.Drawing.Size(354, 39);
            this.panel4.TabIndex = 2;
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Font = new System.Drawing.Font("Microsoft Sans Serif", 15.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label2.ForeColor = System.Drawing.SystemColors.WindowText;
            this.label2.Location = new System.Drawing.Point(4, 0);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(364, 37);
            this.label2.TabIndex = 0;
            this.label2.Tag = "labelbig";
            this.label2.Text = "My Dashboard";
            // 
            // compPanel
            // 
            this.compPanel.BackColor = System.Drawing.SystemColors.Window;
            this.compPanel.Controls.Add(this.compNewServiceRequestsPanel);
            this.compPanel.Controls.Add(this.compServiceRatePanel);
            this.compPanel.Controls.Add(this.compScheduled);
            this.compPanel.Controls.Add(this.compOverdueServicePanel);
            this.compPanel.Controls.Add(this.compNotAssignedPanel);
            this.compPanel.Controls.Add(this.compData);
            this.compPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.compPanel.Location = new System.Drawing.Point(403, 61);
            this.compPanel.Name = "compPanel";
            this.compPanel.Padding = new System.Windows.Forms.Padding(20);
            this.compPanel.Size = new System.Drawing.Size(394, 1092);
            this.compPanel.TabIndex = 2;
            // 
            // compNewServiceRequestsPanel
            // 
            this.compNewServiceRequestsPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.compNewServiceRequestsPanel.Controls.Add(this.compNewServiceRequestsDataGrid);
            this.compNewServiceRequestsPanel.Controls.Add(this.label6);
            this.compNewServiceRequestsPanel.Dock = System.Windows.Forms.DockStyle.Top;
            this.compNewServiceRequestsPanel.Location = new System.Drawing.Point(20, 597);
            this.compNewServiceRequestsPanel.Name = "compNewServiceRequestsPanel";
            this.compNewServiceRequestsPanel.Size = new System.Drawing.Size(354, 133);
            this.compNewServiceRequestsPanel.TabIndex = 8;
            this.compNewServiceRequestsPanel.Tag = "panel";
            // 
            // compNewServiceRequestsDataGrid
            // 
            this.compNewServiceRequestsDataGrid.AllowUserToAddRows = false;
            this.compNewServiceRequestsDataGrid.AllowUserToDeleteRows = false;
            this.compNewServiceRequestsDataGrid.AllowUserToResizeColumns = false;
            this.compNewServiceRequestsDataGrid.AllowUserToResizeRows = false;
            this.compNewServiceRequestsDataGrid.BackgroundColor = System.Drawing.Color.White;
            this.compNewServiceRequestsDataGrid.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.compNewServiceRequestsDataGrid.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None;
            this.compNewServiceRequestsDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.compNewServiceRequestsDataGrid.Cursor = System.Windows.Forms.Cursors.Default;
            this.compNewServiceRequestsDataGrid.Dock = System.Windows.Forms.DockStyle.Top;
            this.compNewServiceRequestsDataGrid.Location = new System.Drawing.Point(0, 17);
            this.compNewServiceRequestsDataGrid.Name = "compNewServiceRequestsDataGrid";
            this.compNewServiceRequestsDataGrid.ReadOnly = true;
            this.compNewServiceRequestsDataGrid.Size = new System.Drawing.Size(354, 98);
            this.compNewServiceRequestsDataGrid.TabIndex = 1;
            this.compNewServiceRequestsDataGrid.Tag = "CompanyNewServiceRequests";
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Dock = System.Windows.Forms.DockStyle.Top;
            this.label6.Location = new System.Drawing.Point(0, 0);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(229, 17);
            this.label6.TabIndex = 2;
            this.label6.Tag = "label";
            this.label6.Text = "Site new service requests";
            // 
            // compServiceRatePanel
            // 
            this.compServiceRatePanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.compServiceRatePanel.Controls.Add(this.compServiceRateGrid);
            this.compServiceRatePanel.Controls.Add(this.compServiceRateTitle);
            this.compServiceRatePanel.Dock = System.Windows.Forms.DockStyle.Top;
            this.compServiceRatePanel.Location = new System.Drawing.Point(20, 457);
            this.compServiceRatePanel.Name = "compServiceRatePanel";
            this.compServiceRatePanel.Size = new System.Drawing.Size(354, 140);
            this.compServiceRatePanel.TabIndex = 7;
            this.compServiceRatePanel.Tag = "panel";
            // 
            // compServiceRateGrid
            // 
            this.compServiceRateGrid.AllowUserToAddRows = false;
            this.compServiceRateGrid.AllowUserToDeleteRows = false;
            this.compServiceRateGrid.AllowUserToResizeColumns = false;
            this.compServiceRateGrid.AllowUserToResizeRows = false;
            this.compServiceRateGrid.BackgroundColor = System.Drawing.Color.White;
            this.compServiceRateGrid.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.compServiceRateGrid.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None;
            this.compServiceRateGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.compServiceRateGrid.Dock = System.Windows.Forms.DockStyle.Top;
            this.compServiceRateGrid.Location = new System.Drawing.Point(0, 17);
            this.compServiceRateGrid.Name = "compServiceRateGrid";
            this.compServiceRateGrid.ReadOnly = true;
            this.compServiceRateGrid.Size = new System.Drawing.Size(354, 105);
            this.compServiceRateGrid.TabIndex = 1;
            this.compServiceRateGrid.Tag = "CompServiceRate";
            // 
            // compServiceRateTitle
            // 
            this.compServiceRateTitle.AutoSize = true;
            this.compServiceRateTitle.Dock = System.Windows.Forms.DockStyle.Top;
            this.compServiceRateTitle.Location = new System.Drawing.Point(0, 0);
            this.compServiceRateTitle.Name = "compServiceRateTitle";
            this.compServiceRateTitle.Size = new System.Drawing.Size(332, 17);
            this.compServiceRateTitle.TabIndex = 2;
            this.compServiceRateTitle.Tag = "label";
            this.compServiceRateTitle.Text = "Site service rate summary";
            // 
            // compScheduled
            // 
            this.compScheduled.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.compScheduled.Controls.Add(this.compScheduledGrid);
            this.compScheduled.Controls.Add(this.label11);
            this.compScheduled.Dock = System.Windows.Forms.DockStyle.Top;
            this.compScheduled.Location = new System.Drawing.Point(20, 325);
            this.compScheduled.Name = "compScheduled";
            this.compScheduled.Size = new System.Drawing.Size(354, 132);
            this.compScheduled.TabIndex = 6;
            this.compScheduled.Tag = "panel";
            // 
            // compScheduledGrid
            // 
            this.compScheduledGrid.AllowUserToAddRows = false;
            this.compScheduledGrid.AllowUserToDeleteRows = false;
            this.compScheduledGrid.AllowUserToResizeColumns = false;
            this.compScheduledGrid.AllowUserToResizeRows = false;
            this.compScheduledGrid.BackgroundColor = System.Drawing.Color.White;
            this.compScheduledGrid.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.compScheduledGrid.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None;
            this.compScheduledGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.compScheduledGrid.Cursor = System.Windows.Forms.Cursors.Default;
            this.compScheduledGrid.Dock = System.Windows.Forms.DockStyle.Top;
            this.compScheduledGrid.Location = new System.Drawing.Point(0, 17);
            this.compScheduledGrid.Name = "compScheduledGrid";
            this.compScheduledGrid.ReadOnly = true;
            this.compScheduledGrid.Size = new System.Drawing.Size(354, 98);
            this.compScheduledGrid.TabIndex = 1;
            this.compScheduledGrid.Tag = "CompanyNext";
            // 
            // label11
            // 
            this.label11.AutoSize = true;
            this.label11.Dock = System.Windows.Forms.DockStyle.Top;
            this.label11.Location = new System.Drawing.Point(0, 0);
            this.label11.Name = "label11";
            this.label11.Size = new System.Drawing.Size(170, 17);
            this.label11.TabIndex = 2;
            this.label11.Tag = "label";
            this.label11.Text = "Upcoming scheduled service";
            // 
            // compOverdueServicePanel
            // 
            this.compOverdueServicePanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.compOverdueServicePanel.Controls.Add(this.compOverdueServiceRatesGrid);
            this.compOverdueServicePanel.Controls.Add(this.label12);
            this.compOverdueServicePanel.Dock = System.Windows.Forms.DockStyle.Top;
            this.compOverdueServicePanel.Location = new System.Drawing.Point(20, 192);
            this.compOverdueServicePanel.Name = "compOverdueServicePanel";
            this.compOverdueServicePanel.Size = new System.Drawing.Size(354, 133);
            this.compOverdueServicePanel.TabIndex = 5;
            this.compOverdueServicePanel.Tag = "panel";
            // 
            // compOverdueServiceRatesGrid
            // 
            this.compOverdueServiceRatesGrid.AllowUserToAddRows = false;
            this.compOverdueServiceRatesGrid.AllowUserToDeleteRows = false;
            this.compOverdueServiceRatesGrid.AllowUserToResizeColumns = false;
            this.compOverdueServiceRatesGrid.AllowUserToResizeRows = false;
            this.compOverdueServiceRatesGrid.BackgroundColor = System.Drawing.Color.White;
            this.compOverdueServiceRatesGrid.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.compOverdueServiceRatesGrid.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None;
            this.compOverdueServiceRatesGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.compOverdueServiceRatesGrid.Cursor = System.Windows.Forms.Cursors.Default;
            this.compOverdueServiceRatesGrid.Dock = System.Windows.Forms.DockStyle.Top;
            this.compOverdueServiceRatesGrid.Location = new System.Drawing.Point(0, 17);
            this.compOverdueServiceRatesGrid.Name = "compOverdueServiceRatesGrid";
            this.compOverdueServiceRatesGrid.ReadOnly = true;
            this.compOverdueServiceRatesGrid.Size = new System.Drawing.Size(354, 98);
            this.compOverdueServiceRatesGrid.TabIndex = 1;
            this.compOverdueServiceRatesGrid.Tag = "CompanyOverdue";
            // 
            // label12
            // 
            this.label12.AutoSize = true;
            this.label12.Dock = System.Windows.Forms.DockStyle.Top;
            this.label12.Location = new System.Drawing.Point(0, 0);
            this.label12.Name = "label12";
            this.label12.Size = new System.Drawing.Size(197, 17);
            this.label12.TabIndex = 2;
            this.label12.Tag = "label";
            this.label12.Text = "My workorders overdue";
            // 
            // compNotAssignedPanel
            // 
            this.compNotAssignedPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.compNotAssignedPanel.Controls.Add(this.compNotAssignedGrid);
            this.compNotAssignedPanel.Controls.Add(this.label9);
            this.compNotAssignedPanel.Dock = System.Windows.Forms.DockStyle.Top;
            this.compNotAssignedPanel.Location = new System.Drawing.Point(20, 59);
            this.compNotAssignedPanel.Name = "compNotAssignedPanel";
            this.compNotAssignedPanel.Size = new System.Drawing.Size(354, 133);
            this.compNotAssignedPanel.TabIndex = 4;
            this.compNotAssignedPanel.Tag = "panel";
            // 
            // compNotAssignedGrid
            // 
            this.compNotAssignedGrid.AllowUserToAddRows = false;
            this.compNotAssignedGrid.AllowUserToDeleteRows = false;
            this.compNotAssignedGrid.AllowUserToResizeColumns = false;
            this.compNotAssignedGrid.AllowUserToResizeRows = false;
            this.compNotAssignedGrid.BackgroundColor = System.Drawing.Color.White;
            this.compNotAssignedGrid.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.compNotAssignedGrid.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None;
            this.compNotAssignedGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.compNotAssignedGrid.Cursor = System.Windows.Forms.Cursors.Default;
            this.compNotAssignedGrid.Dock = System.Windows.Forms.DockStyle.Top;
            this.compNotAssignedGrid.Location = new System.Drawing.Point(0, 17);
            this.compNotAssignedGrid.Name = "compNotAssignedGrid";
            this.compNotAssignedGrid.ReadOnly = true;
            this.compNotAssignedGrid.Size = new System.Drawing.Size(354, 98);
            this.compNotAssignedGrid.TabIndex = 1;
            this.compNotAssignedGrid.Tag = "CompanyNotAssigned";
            // 
            // label9
            // 
            this.label9.AutoSize = true;
            this.label9.Dock = System.Windows.Forms.DockStyle.Top;
            this.label9.Location = new System.Drawing.Point(0, 0);
            this.label9.Name = "label9";
            this.label9.Size = new System.Drawing.Size(222, 17);
            this.label9.TabIndex = 2;
            this.label9.Tag = "label";
            this.label9.Text = "Site workorders not assigned";
            // 
            // compData
            // 
            this.compData.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.compData.Controls.Add(this.label10);
            this.compData.Dock = System.Windows.Forms.DockStyle.Top;
            this.compData.Location = new System.Drawing.Point(20, 20);
            this.compData.Name = "compData";
            this.compData.Padding = new System.Windows.Forms.Padding(0, 0, 0, 10);
            this.compData.Size = new System.Drawing.Size(354, 39);
            this.compData.TabIndex = 3;
            // 
            // label10
            // 
            this.label10.AutoSize = true;
            this.label10.Font = new System.Drawing.Font("Microsoft Sans Serif", 15.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label10.ForeColor = System.Drawing.SystemColors.WindowText;
            this.label10.Location = new System.Drawing.Point(4, 0);
            this.label10.Name = "label10";
            this.label10.Size = new System.Drawing.Size(0, 37);
            this.label10.TabIndex = 0;
            this.label10.Tag = "labelbig";
            // 
            // panelLayout
            // 
            this.panelLayout.AutoScroll = true;
            this.panelLayout.ColumnCount = 2;
            this.panelLayout.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.panelLayout.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.panelLayout.Controls.Add(this.compPanel, 1, 1);
            this.panelLayout.Controls.Add(this.myPanel, 0, 1);
            this.panelLayout.Controls.Add(this.panel7, 0, 0);
            this.panelLayout.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelLayout.Location = new System.Drawing.Point(30, 30);
            this.panelLayout.Name = "panelLayout";
            this.panelLayout.RowCount = 2;
            this.panelLayout.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 58F));
            this.panelLayout.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.panelLayout.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23F));
            this.panelLayout.Size = new System.Drawing.Size(820, 985);
            this.panelLayout.TabIndex = 5;
            // 
            // panel7
            // 
            this.panel7.ColumnCount = 3;
            this.panelLayout.SetColumnSpan(this.panel7, 2);
            this.panel7.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333F));
            this.panel7.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333F));
            this.panel7.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333F));
            this.panel7.Controls.Add(this.btnAddWorkorder, 0, 0);
            this.panel7.Controls.Add(this.btnRefresh, 2, 0);
            this.panel7.Controls.Add(this.btnAddScheduledService, 1, 0);
            this.panel7.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel7.Location = new System.Drawing.Point(5, 5);
            this.panel7.Margin = new System.Windows.Forms.Padding(5);
            this.panel7.Name = "panel7";
            this.panel7.RowCount = 1;
            this.panel7.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.panel7.Size = new System.Drawing.Size(790, 48);
            this.panel7.TabIndex = 3;
            // 
            // btnAddWorkorder
            // 
            this.btnAddWorkorder.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.btnAddWorkorder.AutoSize = true;
            this.btnAddWorkorder.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.btnAddWorkorder.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnAddWorkorder.Image = global::GarroNex.Properties.Resources.New16;
            this.btnAddWorkorder.Location = new System.Drawing.Point(3, 9);
            this.btnAddWorkorder.Name = "btnAddWorkorder";
            this.btnAddWorkorder.Size = new System.Drawing.Size(139, 29);
            this.btnAddWorkorder.TabIndex = 0;
            this.btnAddWorkorder.Text = "New Workorder";
            this.btnAddWorkorder.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnAddWorkorder.UseVisualStyleBackColor = true;
            this.btnAddWorkorder.Click += new System.EventHandler(this.btnAddWorkorder_Click);
            // 
            // btnRefresh
            // 
            this.btnRefresh.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.btnRefresh.AutoSize = true;
            this.btnRefresh.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.btnRefresh.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnRefresh.Image = global::GarroNex.Properties.Resources.Refresh16;
            this.btnRefresh.Location = new System.Drawing.Point(529, 9);
            this.btnRefresh.Name = "btnRefresh";
            this.btnRefresh.Size = new System.Drawing.Size(177, 29);
            this.btnRefresh.TabIndex = 2;
            this.btnRefresh.Text = "Refresh Dashboard";
            this.btnRefresh.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnRefresh.UseVisualStyleBackColor = true;
            this.btnRefresh.Click += new System.EventHandler(this.btnRefreshDashboard_Click);
            // 
            // btnAddScheduledService
            // 
            this.btnAddScheduledService.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.btnAddScheduledService.AutoSize = true;
            this.btnAddScheduledService.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.btnAddScheduledService.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnAddScheduledService.Image = global::GarroNex.Properties.Resources.New16;
            this.btnAddScheduledService.Location = new System.Drawing.Point(266, 9);
            this.btnAddScheduledService.Name = "btnAddScheduledService";
            this.btnAddScheduledService.Size = new System.Drawing.Size(107, 29);
            this.btnAddScheduledService.TabIndex = 1;
            this.btnAddScheduledService.Text = "New Service";
            this.btnAddScheduledService.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnAddScheduledService.UseVisualStyleBackColor = true;
            this.btnAddScheduledService.Click += new System.EventHandler(this.btnAddScheduledService_Click);
            // 
            // timer1
            // 
            this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
            // 
            // DashboardForm
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.BackColor = System.Drawing.SystemColors.Window;
            this.ClientSize = new System.Drawing.Size(880, 1045);
            this.ControlBox = false;
            this.Controls.Add(this.panelLayout);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.helpProvider1.SetHelpKeyword(this, "");
            this.helpProvider1.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.Name = "DashboardForm";
            this.Padding = new System.Windows.Forms.Padding(30);
            this.helpProvider1.SetShowHelp(this, true);
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.Closing += new System.ComponentModel.CancelEventHandler(this.DashBoard_Closing);
            this.Load += new System.EventHandler(this.DashBoard_Load);
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).EndInit();
            this.myPanel.ResumeLayout(false);
            this.newMemosPanel.ResumeLayout(false);
            this.newMemosPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.memosDataGridView)).EndInit();
            this.myRemindersPanel.ResumeLayout(false);
            this.myRemindersPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.remindersDataGridView)).EndInit();
            this.myServiceRateSummaryPanel.ResumeLayout(false);
            this.myServiceRateSummaryPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.myServiceRateSummaryDataGridView)).EndInit();
            this.myScheduledPanel.ResumeLayout(false);
            this.myScheduledPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.myScheduledDataGridView)).EndInit();
            this.myOverDuePanel.ResumeLayout(false);
            this.myOverDuePanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.myOverdueDataGridView)).EndInit();
            this.panel4.ResumeLayout(false);
            this.panel4.PerformLayout();
            this.compPanel.ResumeLayout(false);
            this.compNewServiceRequestsPanel.ResumeLayout(false);
            this.compNewServiceRequestsPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.compNewServiceRequestsDataGrid)).EndInit();
            this.compServiceRatePanel.ResumeLayout(false);
            this.compServiceRatePanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.compServiceRateGrid)).EndInit();
            this.compScheduled.ResumeLayout(false);
            this.compScheduled.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.compScheduledGrid)).EndInit();
            this.compOverdueServicePanel.ResumeLayout(false);
            this.compOverdueServicePanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.compOverdueServiceRatesGrid)).EndInit();
            this.compNotAssignedPanel.ResumeLayout(false);
            this.compNotAssignedPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.compNotAssignedGrid)).EndInit();
            this.compData.ResumeLayout(false);
            this.compData.PerformLayout();
            this.panelLayout.ResumeLayout(false);
            this.panel7.ResumeLayout(false);
            this.panel7.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion


        private System.Drawing.Font myFont = new System.Drawing.Font("Microsoft Sans Serif", 12);
        private System.Drawing.Color linkColor = System.Drawing.SystemColors.HotTrack;

        /// <summary>
        /// Was used to hilite control buttons but now unused
        /// </summary>
        private System.Drawing.Color helpBackColor = System.Drawing.Color.FromArgb(6, 0, 32, 91);
        private System.Drawing.Font bigFont = new System.Drawing.Font("Microsoft Sans Serif", 17);
        private System.Drawing.Color bigColor = System.Drawing.SystemColors.WindowText;
        private System.Drawing.Font subFont = new System.Drawing.Font("Microsoft Sans Serif", 14);
        private System.Drawing.Color subColor = System.Drawing.SystemColors.WindowText;

        private System.Drawing.Color newTopCardColor = System.Drawing.Color.FromArgb(6, 0, 132, 61);
        private GARRATO.GarroNex.BLL.DashBoardInfo myData = null;
        private System.Windows.Forms.Panel compServiceRatePanel;
        private System.Windows.Forms.DataGridView compServiceRateGrid;
        private System.Windows.Forms.Label compServiceRateTitle;
    }
}
