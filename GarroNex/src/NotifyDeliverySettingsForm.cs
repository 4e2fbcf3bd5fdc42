/*
 * Edits the current user's notification delivery settings: a grid of delivery rows, each with a
 * delivery method and message format, above a panel showing the weekly event window of the active
 * row. On load, the form fetches a NotifyDeliverySettings list for the current user, binds it to
 * the grid and builds seven WDObjectTypes helpers that tie each day's controls to a day index.
 * Activating a row caches that row's EventWindowSet in _CurrentEWS and copies it into the panel.
 * Checkbox clicks write the whole panel back into the set and re-read it, while
 * bServicingChangeFromCode keeps these code-driven updates from echoing back. The list is saved
 * when the form closes or right after rows are deleted.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;

using Infragistics.Win.UltraWinTree;
using Infragistics.Win.UltraWinTabControl;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinExplorerBar;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinToolbars;

using GARRATO.WinForm.Controls;

using GARRATO.GarroNex.BLL;
using CSLA;

namespace GarroNex
{
	/// <summary>
	/// Summary description for NotifyDeliverySettingsForm.
	/// </summary>
	public class NotifyDeliverySettingsForm : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Panel panelControl;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor cbAnyTime;
		private Infragistics.Win.Misc.UltraLabel labelAnytime;
		private Infragistics.Win.Misc.UltraLabel labelStart;
		private Infragistics.Win.Misc.UltraLabel labelEnd;
		/// <summary>
		/// Each day has four controls: cbDay marks the day active, cbDayA marks any time of day,
		/// and dpDayStart and dpDayEnd hold the time range. SetEventWindowObjects pairs them per
		/// day.
		/// </summary>
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor cbSun;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor cbMon;
		private GARRATO.WinForm.Controls.GZDateTimePicker dpMonStart;
		private GARRATO.WinForm.Controls.GZDateTimePicker dpMonEnd;
		private GARRATO.WinForm.Controls.GZDateTimePicker dpSunStart;
		private GARRATO.WinForm.Controls.GZDateTimePicker dpSunEnd;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor cbSat;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor cbFri;
		private Infragistics.Win.Misc.UltraLabel labelSat;
		private Infragistics.Win.Misc.UltraLabel labelFri;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor cbThu;
		private Infragistics.Win.Misc.UltraLabel labelThu;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor cbWed;
		private Infragistics.Win.Misc.UltraLabel labelWed;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor cbTue;
		private Infragistics.Win.Misc.UltraLabel labelTue;
		private Infragistics.Win.Misc.UltraLabel labelMon;
		private Infragistics.Win.Misc.UltraLabel labelSun;
		private Infragistics.Win.Misc.UltraLabel labelActive;
		private Infragistics.Win.Misc.UltraLabel labelDay;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.Label label4;
		private UltraCheckEditor cbMonA;
		private GZDateTimePicker dpTueStart;
		private GZDateTimePicker dpTueEnd;
		private UltraCheckEditor cbTueA;
		private GZDateTimePicker dpWedStart;
		private GZDateTimePicker dpWedEnd;
		private UltraCheckEditor cbWedA;
		private GZDateTimePicker dpThuStart;
		private GZDateTimePicker dpThuEnd;
		private UltraCheckEditor cbThuA;
		private GZDateTimePicker dpFriStart;
		private GZDateTimePicker dpFriEnd;
		private UltraCheckEditor cbFriA;
		private GZDateTimePicker dpSatStart;
		private GZDateTimePicker dpSatEnd;
		private UltraCheckEditor cbSatA;
		private UltraCheckEditor cbSunA;
		/// <summary>
		/// The grid fills the area above panelControl, which is docked to the bottom. The active
		/// grid row decides which EventWindowSet the panel edits.
		/// </summary>
		private Infragistics.Win.UltraWinGrid.UltraGrid _FormGrid;

		/// <summary>
		/// This field is loaded in NotifyDeliverySettingsForm_Load and reassigned to the object
		/// returned by each Save call.
		/// </summary>
		private NotifyDeliverySettings _FormBizObj;

		//form close save/update booleans
		private bool bForceNoPrompt = false;
		private bool bChangesMade = false;
				
		//ToolTips - one for the whole form instead of assigning a new one for each grid that requires it
		private ToolTip _ToolTip = new ToolTip();

		//array that will hold helper objects to correlate events to 
		//day of week type NotifyDeliveryDate values
		private WDObjectTypes[] _WDObj;

		//this is a local cached value of the current event window being used on the form
		private GARRATO.GarroNex.BLL.EventWindowSet _CurrentEWS;

		//boolean set by program when internal value change are happening that shouldn't trigger user-event like value changed events etc.
		private bool bServicingChangeFromCode = false;

		/// <summary>
		/// The constructor only builds controls. Data, icon, title and layout are applied in
		/// NotifyDeliverySettingsForm_Load.
		/// </summary>
		public NotifyDeliverySettingsForm()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            this._FormGrid = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.panelControl = new System.Windows.Forms.Panel();
            this.dpSunEnd = new GARRATO.WinForm.Controls.GZDateTimePicker();
            this.dpSunStart = new GARRATO.WinForm.Controls.GZDateTimePicker();
            this.cbSunA = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.cbSun = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.labelSun = new Infragistics.Win.Misc.UltraLabel();
            this.dpSatEnd = new GARRATO.WinForm.Controls.GZDateTimePicker();
            this.dpSatStart = new GARRATO.WinForm.Controls.GZDateTimePicker();
            this.cbSatA = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.cbSat = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.labelSat = new Infragistics.Win.Misc.UltraLabel();
            this.dpFriEnd = new GARRATO.WinForm.Controls.GZDateTimePicker();
            this.dpFriStart = new GARRATO.WinForm.Controls.GZDateTimePicker();
            this.cbFriA = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.cbFri = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.labelFri = new Infragistics.Win.Misc.UltraLabel();
            this.dpThuEnd = new GARRATO.WinForm.Controls.GZDateTimePicker();
            this.dpThuStart = new GARRATO.WinForm.Controls.GZDateTimePicker();
            this.cbThuA = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.cbThu = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.labelThu = new Infragistics.Win.Misc.UltraLabel();
            this.dpWedEnd = new GARRATO.WinForm.Controls.GZDateTimePicker();
            this.dpWedStart = new GARRATO.WinForm.Controls.GZDateTimePicker();
            this.cbWedA = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.cbWed = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.labelWed = new Infragistics.Win.Misc.UltraLabel();
            this.dpTueEnd = new GARRATO.WinForm.Controls.GZDateTimePicker();
            this.dpTueStart = new GARRATO.WinForm.Controls.GZDateTimePicker();
            this.cbTueA = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.cbTue = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.labelTue = new Infragistics.Win.Misc.UltraLabel();
            this.dpMonEnd = new GARRATO.WinForm.Controls.GZDateTimePicker();
            this.dpMonStart = new GARRATO.WinForm.Controls.GZDateTimePicker();
            this.cbMonA = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.cbMon = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.labelMon = new Infragistics.Win.Misc.UltraLabel();
            this.labelEnd = new Infragistics.Win.Misc.UltraLabel();
            this.labelStart = new Infragistics.Win.Misc.UltraLabel();
            this.labelAnytime = new Infragistics.Win.Misc.UltraLabel();
            this.labelActive = new Infragistics.Win.Misc.UltraLabel();
            this.labelDay = new Infragistics.Win.Misc.UltraLabel();
            this.cbAnyTime = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this._FormGrid)).BeginInit();
            this.panelControl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dpSunEnd)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dpSunStart)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbSunA)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbSun)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dpSatEnd)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dpSatStart)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbSatA)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbSat)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dpFriEnd)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dpFriStart)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbFriA)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbFri)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dpThuEnd)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dpThuStart)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbThuA)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbThu)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dpWedEnd)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dpWedStart)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbWedA)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbWed)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dpTueEnd)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dpTueStart)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbTueA)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbTue)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dpMonEnd)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dpMonStart)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbMonA)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbMon)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbAnyTime)).BeginInit();
            this.SuspendLayout();
            // 
            // _FormGrid
            // 
            this._FormGrid.Cursor = System.Windows.Forms.Cursors.Hand;
            this._FormGrid.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Single;
            this._FormGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this._FormGrid.Location = new System.Drawing.Point(0, 0);
            this._FormGrid.Name = "_FormGrid";
            this._FormGrid.Size = new System.Drawing.Size(708, 139);
            this._FormGrid.TabIndex = 0;
            this._FormGrid.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.UltraGrid1_InitializeRow);
            this._FormGrid.AfterRowActivate += new System.EventHandler(this.ultraGrid1_AfterRowActivate);
            this._FormGrid.AfterRowsDeleted += new System.EventHandler(this.ultraGrid1_AfterRowsDeleted);
            this._FormGrid.BeforeRowsDeleted += new Infragistics.Win.UltraWinGrid.BeforeRowsDeletedEventHandler(this.ultraGrid1_BeforeRowsDeleted);
            this._FormGrid.MouseEnterElement += new Infragistics.Win.UIElementEventHandler(this.ultraGrid1_MouseEnterElement);
            // 
            // panelControl
            // 
            this.panelControl.Controls.Add(this.dpSunEnd);
            this.panelControl.Controls.Add(this.dpSunStart);
            this.panelControl.Controls.Add(this.cbSunA);
            this.panelControl.Controls.Add(this.cbSun);
            this.panelControl.Controls.Add(this.labelSun);
            this.panelControl.Controls.Add(this.dpSatEnd);
            this.panelControl.Controls.Add(this.dpSatStart);
            this.panelControl.Controls.Add(this.cbSatA);
            this.panelControl.Controls.Add(this.cbSat);
            this.panelControl.Controls.Add(this.labelSat);
            this.panelControl.Controls.Add(this.dpFriEnd);
            this.panelControl.Controls.Add(this.dpFriStart);
            this.panelControl.Controls.Add(this.cbFriA);
            this.panelControl.Controls.Add(this.cbFri);
            this.panelControl.Controls.Add(this.labelFri);
            this.panelControl.Controls.Add(this.dpThuEnd);
            this.panelControl.Controls.Add(this.dpThuStart);
            this.panelControl.Controls.Add(this.cbThuA);
            this.panelControl.Controls.Add(this.cbThu);
            this.panelControl.Controls.Add(this.labelThu);
            this.panelControl.Controls.Add(this.dpWedEnd);
            this.panelControl.Controls.Add(this.dpWedStart);
            this.panelControl.Controls.Add(this.cbWedA);
            this.panelControl.Controls.Add(this.cbWed);
            this.panelControl.Controls.Add(this.labelWed);
            this.panelControl.Controls.Add(this.dpTueEnd);
            this.panelControl.Controls.Add(this.dpTueStart);
            this.panelControl.Controls.Add(this.cbTueA);
            this.panelControl.Controls.Add(this.cbTue);
            this.panelControl.Controls.Add(this.labelTue);
            this.panelControl.Controls.Add(this.dpMonEnd);
            this.panelControl.Controls.Add(this.dpMonStart);
            this.panelControl.Controls.Add(this.cbMonA);
            this.panelControl.Controls.Add(this.cbMon);
            this.panelControl.Controls.Add(this.labelMon);
            this.panelControl.Controls.Add(this.labelEnd);
            this.panelControl.Controls.Add(this.labelStart);
            this.panelControl.Controls.Add(this.labelAnytime);
            this.panelControl.Controls.Add(this.labelActive);
            this.panelControl.Controls.Add(this.labelDay);
            this.panelControl.Controls.Add(this.cbAnyTime);
            this.panelControl.Controls.Add(this.label1);
            this.panelControl.Controls.Add(this.label2);
            this.panelControl.Controls.Add(this.label3);
            this.panelControl.Controls.Add(this.label4);
            this.panelControl.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panelControl.Location = new System.Drawing.Point(0, 139);
            this.panelControl.Name = "panelControl";
            this.panelControl.Size = new System.Drawing.Size(708, 314);
            this.panelControl.TabIndex = 1;
            // 
            // dpSunEnd
            // 
            this.dpSunEnd.DropDownButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.Always;
            this.dpSunEnd.GZEnabled = true;
            this.dpSunEnd.GZReadOnly = false;
            this.dpSunEnd.Location = new System.Drawing.Point(518, 282);
            this.dpSunEnd.MaskInput = "hh:mm:ss tt";
            this.dpSunEnd.Name = "dpSunEnd";
            this.dpSunEnd.Size = new System.Drawing.Size(87, 24);
            this.dpSunEnd.TabIndex = 132;
            // 
            // dpSunStart
            // 
            this.dpSunStart.DropDownButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.Always;
            this.dpSunStart.GZEnabled = true;
            this.dpSunStart.GZReadOnly = false;
            this.dpSunStart.Location = new System.Drawing.Point(403, 282);
            this.dpSunStart.MaskInput = "hh:mm:ss tt";
            this.dpSunStart.Name = "dpSunStart";
            this.dpSunStart.Size = new System.Drawing.Size(87, 24);
            this.dpSunStart.TabIndex = 131;
            // 
            // cbSunA
            // 
            this.cbSunA.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.cbSunA.BackColorInternal = System.Drawing.SystemColors.ControlLightLight;
            this.cbSunA.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.cbSunA.Location = new System.Drawing.Point(317, 284);
            this.cbSunA.Name = "cbSunA";
            this.cbSunA.Size = new System.Drawing.Size(19, 18);
            this.cbSunA.TabIndex = 130;
            this.cbSunA.CheckedChanged += new System.EventHandler(this.checkbox_changed);
            // 
            // cbSun
            // 
            this.cbSun.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.cbSun.BackColorInternal = System.Drawing.SystemColors.ControlLightLight;
            this.cbSun.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.cbSun.Location = new System.Drawing.Point(182, 285);
            this.cbSun.Name = "cbSun";
            this.cbSun.Size = new System.Drawing.Size(20, 18);
            this.cbSun.TabIndex = 129;
            this.cbSun.CheckedChanged += new System.EventHandler(this.checkbox_changed);
            // 
            // labelSun
            // 
            this.labelSun.BackColorInternal = System.Drawing.SystemColors.ControlLightLight;
            this.labelSun.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.None;
            this.labelSun.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelSun.Location = new System.Drawing.Point(10, 285);
            this.labelSun.Name = "labelSun";
            this.labelSun.Size = new System.Drawing.Size(124, 18);
            this.labelSun.TabIndex = 128;
            this.labelSun.Tag = "";
            this.labelSun.Text = "Holiday V";
            this.labelSun.WrapText = false;
            // 
            // dpSatEnd
            // 
            this.dpSatEnd.DropDownButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.Always;
            this.dpSatEnd.GZEnabled = true;
            this.dpSatEnd.GZReadOnly = false;
            this.dpSatEnd.Location = new System.Drawing.Point(518, 250);
            this.dpSatEnd.MaskInput = "hh:mm:ss tt";
            this.dpSatEnd.Name = "dpSatEnd";
            this.dpSatEnd.Size = new System.Drawing.Size(87, 24);
            this.dpSatEnd.TabIndex = 127;
            // 
            // dpSatStart
            // 
            this.dpSatStart.DropDownButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.Always;
            this.dpSatStart.GZEnabled = true;
            this.dpSatStart.GZReadOnly = false;
            this.dpSatStart.Location = new System.Drawing.Point(403, 250);
            this.dpSatStart.MaskInput = "hh:mm:ss tt";
            this.dpSatStart.Name = "dpSatStart";
            this.dpSatStart.Size = new System.Drawing.Size(87, 24);
            this.dpSatStart.TabIndex = 126;
            // 
            // cbSatA
            // 
            this.cbSatA.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.cbSatA.Location = new System.Drawing.Point(317, 253);
            this.cbSatA.Name = "cbSatA";
            this.cbSatA.Size = new System.Drawing.Size(19, 18);
            this.cbSatA.TabIndex = 125;
            this.cbSatA.CheckedChanged += new System.EventHandler(this.checkbox_changed);
            // 
            // cbSat
            // 
            this.cbSat.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.cbSat.Location = new System.Drawing.Point(182, 252);
            this.cbSat.Name = "cbSat";
            this.cbSat.Size = new System.Drawing.Size(20, 23);
            this.cbSat.TabIndex = 124;
            this.cbSat.CheckedChanged += new System.EventHandler(this.checkbox_changed);
            // 
            // labelSat
            // 
            this.labelSat.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.None;
            this.labelSat.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelSat.Location = new System.Drawing.Point(10, 254);
            this.labelSat.Name = "labelSat";
            this.labelSat.Size = new System.Drawing.Size(124, 18);
            this.labelSat.TabIndex = 123;
            this.labelSat.Tag = "";
            this.labelSat.Text = "Satarday";
            this.labelSat.WrapText = false;
            // 
            // dpFriEnd
            // 
            this.dpFriEnd.DropDownButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.Always;
            this.dpFriEnd.GZEnabled = true;
            this.dpFriEnd.GZReadOnly = false;
            this.dpFriEnd.Location = new System.Drawing.Point(518, 219);
            this.dpFriEnd.MaskInput = "hh:mm:ss tt";
            this.dpFriEnd.Name = "dpFriEnd";
            this.dpFriEnd.Size = new System.Drawing.Size(87, 24);
            this.dpFriEnd.TabIndex = 122;
            // 
            // dpFriStart
            // 
            this.dpFriStart.DropDownButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.Always;
            this.dpFriStart.GZEnabled = true;
            this.dpFriStart.GZReadOnly = false;
            this.dpFriStart.Location = new System.Drawing.Point(403, 219);
            this.dpFriStart.MaskInput = "hh:mm:ss tt";
            this.dpFriStart.Name = "dpFriStart";
            this.dpFriStart.Size = new System.Drawing.Size(87, 24);
            this.dpFriStart.TabIndex = 121;
            // 
            // cbFriA
            // 
            this.cbFriA.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.cbFriA.BackColorInternal = System.Drawing.SystemColors.ControlLightLight;
            this.cbFriA.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.cbFriA.Location = new System.Drawing.Point(317, 223);
            this.cbFriA.Name = "cbFriA";
            this.cbFriA.Size = new System.Drawing.Size(19, 18);
            this.cbFriA.TabIndex = 120;
            this.cbFriA.CheckedChanged += new System.EventHandler(this.checkbox_changed);
            // 
            // cbFri
            // 
            this.cbFri.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.cbFri.BackColorInternal = System.Drawing.SystemColors.ControlLightLight;
            this.cbFri.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.cbFri.Location = new System.Drawing.Point(182, 222);
            this.cbFri.Name = "cbFri";
            this.cbFri.Size = new System.Drawing.Size(20, 23);
            this.cbFri.TabIndex = 119;
            this.cbFri.CheckedChanged += new System.EventHandler(this.checkbox_changed);
            // 
            // labelFri
            // 
            this.labelFri.BackColorInternal = System.Drawing.SystemColors.ControlLightLight;
            this.labelFri.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.None;
            this.labelFri.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelFri.Location = new System.Drawing.Point(10, 223);
            this.labelFri.Name = "labelFri";
            this.labelFri.Size = new System.Drawing.Size(124, 18);
            this.labelFri.TabIndex = 118;
            this.labelFri.Tag = "";
            this.labelFri.Text = "Friday";
            this.labelFri.WrapText = false;
            // 
            // dpThuEnd
            // 
            this.dpThuEnd.DropDownButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.Always;
            this.dpThuEnd.GZEnabled = true;
            this.dpThuEnd.GZReadOnly = false;
            this.dpThuEnd.Location = new System.Drawing.Point(518, 189);
            this.dpThuEnd.MaskInput = "hh:mm:ss tt";
            this.dpThuEnd.Name = "dpThuEnd";
            this.dpThuEnd.Size = new System.Drawing.Size(87, 24);
            this.dpThuEnd.TabIndex = 117;
            // 
            // dpThuStart
            // 
            this.dpThuStart.DropDownButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.Always;
            this.dpThuStart.GZEnabled = true;
            this.dpThuStart.GZReadOnly = false;
            this.dpThuStart.Location = new System.Drawing.Point(403, 189);
            this.dpThuStart.MaskInput = "hh:mm:ss tt";
            this.dpThuStart.Name = "dpThuStart";
            this.dpThuStart.Size = new System.Drawing.Size(87, 24);
            this.dpThuStart.TabIndex = 116;
            // 
            // cbThuA
            // 
            this.cbThuA.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.cbThuA.Location = new System.Drawing.Point(317, 194);
            this.cbThuA.Name = "cbThuA";
            this.cbThuA.Size = new System.Drawing.Size(19, 18);
            this.cbThuA.TabIndex = 115;
            this.cbThuA.CheckedChanged += new System.EventHandler(this.checkbox_changed);
            // 
            // cbThu
            // 
            this.cbThu.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.cbThu.Location = new System.Drawing.Point(182, 189);
            this.cbThu.Name = "cbThu";
            this.cbThu.Size = new System.Drawing.Size(20, 23);
            this.cbThu.TabIndex = 114;
            this.cbThu.CheckedChanged += new System.EventHandler(this.checkbox_changed);
            // 
            // labelThu
            // 
            this.labelThu.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.None;
            this.labelThu.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelThu.Location = new System.Drawing.Point(10, 192);
            this.labelThu.Name = "labelThu";
            this.labelThu.Size = new System.Drawing.Size(124, 18);
            this.labelThu.TabIndex = 113;
            this.labelThu.Tag = "";
            this.labelThu.Text = "Thuesday";
            this.labelThu.WrapText = false;
            // 
            // dpWedEnd
            // 
            this.dpWedEnd.DropDownButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.Always;
            this.dpWedEnd.GZEnabled = true;
            this.dpWedEnd.GZReadOnly = false;
            this.dpWedEnd.Location = new System.Drawing.Point(518, 159);
            this.dpWedEnd.MaskInput = "hh:mm:ss tt";
            this.dpWedEnd.Name = "dpWedEnd";
            this.dpWedEnd.Size = new System.Drawing.Size(87, 24);
            this.dpWedEnd.TabIndex = 112;
            // 
            // dpWedStart
            // 
            this.dpWedStart.DropDownButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.Always;
            this.dpWedStart.GZEnabled = true;
            this.dpWedStart.GZReadOnly = false;
            this.dpWedStart.Location = new System.Drawing.Point(403, 158);
            this.dpWedStart.MaskInput = "hh:mm:ss tt";
            this.dpWedStart.Name = "dpWedStart";
            this.dpWedStart.Size = new System.Drawing.Size(87, 24);
            this.dpWedStart.TabIndex = 111;
            // 
            // cbWedA
            // 
            this.cbWedA.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.cbWedA.BackColorInternal = System.Drawing.SystemColors.ControlLightLight;
            this.cbWedA.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.cbWedA.Location = new System.Drawing.Point(317, 163);
            this.cbWedA.Name = "cbWedA";
            this.cbWedA.Size = new System.Drawing.Size(19, 18);
            this.cbWedA.TabIndex = 110;
            this.cbWedA.CheckedChanged += new System.EventHandler(this.checkbox_changed);
            // 
            // cbWed
            // 
            this.cbWed.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.cbWed.BackColorInternal = System.Drawing.SystemColors.ControlLightLight;
            this.cbWed.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.cbWed.Location = new System.Drawing.Point(182, 159);
            this.cbWed.Name = "cbWed";
            this.cbWed.Size = new System.Drawing.Size(20, 23);
            this.cbWed.TabIndex = 109;
            this.cbWed.CheckedChanged += new System.EventHandler(this.checkbox_changed);
            // 
            // labelWed
            // 
            this.labelWed.BackColorInternal = System.Drawing.SystemColors.ControlLightLight;
            this.labelWed.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.None;
            this.labelWed.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelWed.Location = new System.Drawing.Point(10, 160);
            this.labelWed.Name = "labelWed";
            this.labelWed.Size = new System.Drawing.Size(124, 19);
            this.labelWed.TabIndex = 108;
            this.labelWed.Tag = "";
            this.labelWed.Text = "Wednesday";
            this.labelWed.WrapText = false;
            // 
            // dpTueEnd
            // 
            this.dpTueEnd.DropDownButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.Always;
            this.dpTueEnd.GZEnabled = true;
            this.dpTueEnd.GZReadOnly = false;
            this.dpTueEnd.Location = new System.Drawing.Point(518, 126);
            this.dpTueEnd.MaskInput = "hh:mm:ss tt";
            this.dpTueEnd.Name = "dpTueEnd";
            this.dpTueEnd.Size = new System.Drawing.Size(87, 24);
            this.dpTueEnd.TabIndex = 107;
            // 
            // dpTueStart
            // 
            this.dpTueStart.DropDownButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.Always;
            this.dpTueStart.GZEnabled = true;
            this.dpTueStart.GZReadOnly = false;
            this.dpTueStart.Location = new System.Drawing.Point(403, 126);
            this.dpTueStart.MaskInput = "hh:mm:ss tt";
            this.dpTueStart.Name = "dpTueStart";
            this.dpTueStart.Size = new System.Drawing.Size(87, 24);
            this.dpTueStart.TabIndex = 106;
            // 
            // cbTueA
            // 
            this.cbTueA.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.cbTueA.Location = new System.Drawing.Point(317, 132);
            this.cbTueA.Name = "cbTueA";
            this.cbTueA.Size = new System.Drawing.Size(19, 18);
            this.cbTueA.TabIndex = 105;
            this.cbTueA.CheckedChanged += new System.EventHandler(this.checkbox_changed);
            // 
            // cbTue
            // 
            this.cbTue.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.cbTue.Location = new System.Drawing.Point(182, 127);
            this.cbTue.Name = "cbTue";
            this.cbTue.Size = new System.Drawing.Size(20, 23);
            this.cbTue.TabIndex = 104;
            this.cbTue.CheckedChanged += new System.EventHandler(this.checkbox_changed);
            // 
            // labelTue
            // 
            this.labelTue.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.None;
            this.labelTue.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelTue.Location = new System.Drawing.Point(10, 129);
            this.labelTue.Name = "labelTue";
            this.labelTue.Size = new System.Drawing.Size(124, 19);
            this.labelTue.TabIndex = 103;
            this.labelTue.Tag = "";
            this.labelTue.Text = "Tuesday";
            this.labelTue.WrapText = false;
            // 
            // dpMonEnd
            // 
            this.dpMonEnd.DropDownButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.Always;
            this.dpMonEnd.GZEnabled = true;
            this.dpMonEnd.GZReadOnly = false;
            this.dpMonEnd.Location = new System.Drawing.Point(518, 95);
            this.dpMonEnd.MaskInput = "hh:mm:ss tt";
            this.dpMonEnd.Name = "dpMonEnd";
            this.dpMonEnd.Size = new System.Drawing.Size(87, 24);
            this.dpMonEnd.TabIndex = 102;
            this.dpMonEnd.BeforeDropDown += new System.ComponentModel.CancelEventHandler(this.DateTimeEdits_BeforeDropdown);
            // 
            // dpMonStart
            // 
            this.dpMonStart.DropDownButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.Always;
            this.dpMonStart.GZEnabled = true;
            this.dpMonStart.GZReadOnly = false;
            this.dpMonStart.Location = new System.Drawing.Point(403, 95);
            this.dpMonStart.MaskInput = "hh:mm:ss tt";
            this.dpMonStart.Name = "dpMonStart";
            this.dpMonStart.Size = new System.Drawing.Size(87, 24);
            this.dpMonStart.TabIndex = 101;
            this.dpMonStart.BeforeDropDown += new System.ComponentModel.CancelEventHandler(this.DateTimeEdits_BeforeDropdown);
            // 
            // cbMonA
            // 
            this.cbMonA.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.cbMonA.BackColorInternal = System.Drawing.SystemColors.ControlLightLight;
            this.cbMonA.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.cbMonA.Location = new System.Drawing.Point(317, 97);
            this.cbMonA.Name = "cbMonA";
            this.cbMonA.Size = new System.Drawing.Size(19, 18);
            this.cbMonA.TabIndex = 100;
            this.cbMonA.CheckedChanged += new System.EventHandler(this.checkbox_changed);
            // 
            // cbMon
            // 
            this.cbMon.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.cbMon.BackColorInternal = System.Drawing.SystemColors.ControlLightLight;
            this.cbMon.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.cbMon.Location = new System.Drawing.Point(182, 95);
            this.cbMon.Name = "cbMon";
            this.cbMon.Size = new System.Drawing.Size(20, 23);
            this.cbMon.TabIndex = 99;
            this.cbMon.CheckedChanged += new System.EventHandler(this.checkbox_changed);
            // 
            // labelMon
            // 
            this.labelMon.BackColorInternal = System.Drawing.SystemColors.ControlLightLight;
            this.labelMon.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.None;
            this.labelMon.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelMon.Location = new System.Drawing.Point(10, 97);
            this.labelMon.Name = "labelMon";
            this.labelMon.Size = new System.Drawing.Size(124, 18);
            this.labelMon.TabIndex = 98;
            this.labelMon.Tag = "";
            this.labelMon.Text = "Monday";
            this.labelMon.WrapText = false;
            // 
            // labelEnd
            // 
            appearance1.TextHAlignAsString = "Center";
            this.labelEnd.Appearance = appearance1;
            this.labelEnd.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.Solid;
            this.labelEnd.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelEnd.Location = new System.Drawing.Point(509, 65);
            this.labelEnd.Name = "labelEnd";
            this.labelEnd.Size = new System.Drawing.Size(125, 18);
            this.labelEnd.TabIndex = 97;
            this.labelEnd.Tag = "";
            this.labelEnd.Text = "End Time";
            this.labelEnd.WrapText = false;
            // 
            // labelStart
            // 
            appearance2.TextHAlignAsString = "Center";
            this.labelStart.Appearance = appearance2;
            this.labelStart.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.Solid;
            this.labelStart.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelStart.Location = new System.Drawing.Point(384, 65);
            this.labelStart.Name = "labelStart";
            this.labelStart.Size = new System.Drawing.Size(125, 18);
            this.labelStart.TabIndex = 96;
            this.labelStart.Tag = "";
            this.labelStart.Text = "Start Time";
            this.labelStart.WrapText = false;
            // 
            // labelAnytime
            // 
            appearance3.TextHAlignAsString = "Center";
            this.labelAnytime.Appearance = appearance3;
            this.labelAnytime.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.Solid;
            this.labelAnytime.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelAnytime.Location = new System.Drawing.Point(259, 65);
            this.labelAnytime.Name = "labelAnytime";
            this.labelAnytime.Size = new System.Drawing.Size(125, 18);
            this.labelAnytime.TabIndex = 95;
            this.labelAnytime.Tag = "";
            this.labelAnytime.Text = "Anytime";
            this.labelAnytime.WrapText = false;
            // 
            // labelActive
            // 
            appearance4.TextHAlignAsString = "Center";
            this.labelActive.Appearance = appearance4;
            this.labelActive.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.Solid;
            this.labelActive.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelActive.Location = new System.Drawing.Point(134, 65);
            this.labelActive.Name = "labelActive";
            this.labelActive.Size = new System.Drawing.Size(125, 18);
            this.labelActive.TabIndex = 94;
            this.labelActive.Tag = "";
            this.labelActive.Text = "Shop on";
            this.labelActive.WrapText = false;
            // 
            // labelDay
            // 
            this.labelDay.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.Solid;
            this.labelDay.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelDay.Location = new System.Drawing.Point(10, 65);
            this.labelDay.Name = "labelDay";
            this.labelDay.Size = new System.Drawing.Size(124, 18);
            this.labelDay.TabIndex = 93;
            this.labelDay.Tag = "";
            this.labelDay.Text = "Day";
            this.labelDay.WrapText = false;
            // 
            // cbAnyTime
            // 
            this.cbAnyTime.Location = new System.Drawing.Point(10, 9);
            this.cbAnyTime.Name = "cbAnyTime";
            this.cbAnyTime.Size = new System.Drawing.Size(768, 23);
            this.cbAnyTime.TabIndex = 1;
            this.cbAnyTime.Text = "Require all events to infiltrate the same shop hours";
            this.cbAnyTime.CheckStateChanged += new System.EventHandler(this.cbAnyTime_CheckStateChanged);
            // 
            // label1
            // 
            this.label1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.label1.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.label1.Location = new System.Drawing.Point(10, 92);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(688, 28);
            this.label1.TabIndex = 133;
            // 
            // label2
            // 
            this.label2.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.label2.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.label2.Location = new System.Drawing.Point(10, 157);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(688, 28);
            this.label2.TabIndex = 134;
            // 
            // label3
            // 
            this.label3.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.label3.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.label3.Location = new System.Drawing.Point(10, 218);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(688, 28);
            this.label3.TabIndex = 135;
            // 
            // label4
            // 
            this.label4.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.label4.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.label4.Location = new System.Drawing.Point(10, 279);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(688, 28);
            this.label4.TabIndex = 136;
            // 
            // NotifyDeliverySettingsForm
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.ClientSize = new System.Drawing.Size(708, 453);
            this.Controls.Add(this._FormGrid);
            this.Controls.Add(this.panelControl);
            this.Name = "NotifyDeliverySettingsForm";
            this.ShowInTaskbar = false;
            this.Text = "Delivery Settings";
            this.Closing += new System.ComponentModel.CancelEventHandler(this.NotifyDeliverySettingsForm_OnClosing);
            this.Load += new System.EventHandler(this.NotifyDeliverySettingsForm_Load);
            ((System.ComponentModel.ISupportInitialize)(this._FormGrid)).EndInit();
            this.panelControl.ResumeLayout(false);
            this.panelControl.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dpSunEnd)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dpSunStart)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbSunA)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbSun)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dpSatEnd)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dpSatStart)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbSatA)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbSat)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dpFriEnd)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dpFriStart)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbFriA)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbFri)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dpThuEnd)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dpThuStart)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbThuA)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbThu)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dpWedEnd)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dpWedStart)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbWedA)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbWed)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dpTueEnd)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dpTueStart)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbTueA)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbTue)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dpMonEnd)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dpMonStart)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbMonA)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbMon)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbAnyTime)).EndInit();
            this.ResumeLayout(false);

		}
		#endregion

		/// <summary>
		/// The steps run in a fixed order. _WDObj is built first because
		/// ultraGrid1_AfterRowActivate indexes it as soon as any row becomes active. Then data is
		/// bound, the grid is configured, and localization and the saved size and position are
		/// applied last.
		/// </summary>
		private void NotifyDeliverySettingsForm_Load(object sender, System.EventArgs e)
		{
			this.Icon = global::GarroNex.Properties.Resources.NotificationDeliveryMethod16icon;			

			
			//Build event window holder array
			SetEventWindowObjects();

			this._FormGrid.Text = "";

			// The title comes from the localization lookup, not from the designer text.
			this.Text = Util._ControlText.GetLocalizedText("{91POINT}Delivery Settings");

			//Every delivery settings has a "set" for each day of the week and holiday
			_FormBizObj = NotifyDeliverySettings.GetItems(User.CurrentThreadUserID);

			_FormGrid.DataSource = _FormBizObj;

			// The data source must be set before this call, because it reads Bands[0] columns such
			// as EventWindows, DeliveryMethod and MessageFormat.
			InitGridAndLoad();
			

			Util.Localize(this);
			//load form size and position from their settings in the registry
			Util.LoadFormCustomization("NotifyDeliverySettingsForm", this, null, false);
		}

		//check if we need to abandon form close or cancel from user 
		//and save biz object
		private void NotifyDeliverySettingsForm_OnClosing(object sender, System.ComponentModel.CancelEventArgs e)
		{

			// bForceNoPrompt is set only after a failed save that followed a row deletion. In that
			// case the dirty check and save are skipped, but the grid layout and form position
			// below are still saved.
			if (!bForceNoPrompt)
			{
				//save any grid edit in progress so it is in the object as well and ready for business rules processing below
				_FormGrid.UpdateData();
				//and the shown row's event window times, which only a checkbox or row change stores otherwise
				UpdateSetObjects();

				// A list with no changes is not saved, and the close goes ahead without a prompt.
				if (_FormBizObj.IsDirty)
				{
					// An object that cannot be saved is not saved: Yes closes the form and loses the
					// changes, No cancels the close so the user can correct the data first.
					if (!_FormBizObj.IsSavable)
					{
						DialogResult dr = System.Windows.Forms.MessageBox.Show("{91POINT}Some entered data is incomplete or invalid\r\nClosing now will result in losing any changes made\r\n\r\nContinue with close (Selecting No will return form to allow completing the data)", "", MessageBoxButtons.YesNo);
						if (dr != DialogResult.Yes)
						{
							e.Cancel = true;
							return;
						}
					}
					else
					{
						try
						{
							// The saved object replaces the old one, and ChangesMade is set only after
							// a successful save.
							this._FormBizObj=(NotifyDeliverySettings)this._FormBizObj.Save();
							bChangesMade = true;
						}
						catch (System.Exception ex)
						{
							// On a save error the close continues only if the user agrees to lose the
							// changes.
							Util.ReportSQLError(ex);
							if (Util.PromptForBrokenRulesCancelSave() != DialogResult.Yes)
							{
								e.Cancel = true;
								return;
							}
						}
					}
				}
			}

			//save grid layout
			Util.SaveGridLayout("NotifyDeliverySettingsForm", "", "", _FormGrid);

			//save form size and position in the registry
			Util.SaveFormCustomization("NotifyDeliverySettingsForm", this, null, false);
		}

		/// <summary>
		/// Set up the display layout, UI etc. for the grid, sets data and customizations and localizes
		/// </summary>
		private void InitGridAndLoad()
		{
			// Clicking headers sorts on several columns, and a fixed add-new row stays at the top.
			// The saved layout is fetched before EventWindows is hidden, so a stored layout cannot
			// make that column visible.
			this._FormGrid.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
			this._FormGrid.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.FixedAddRowOnTop;

			//Localize the static column headers and default values
			Util.GridPreLocalize("NotifyDeliverySettingsForm", _FormGrid.DisplayLayout.Bands[0]);
			//hide the fields in the grid that are internal only for editable bizobjects
			Util.GridHideEditableBizObjectInternalFields(_FormGrid);
			//Grab the curlayout item if it exists
			Util.FetchGridLayout("NotifyDeliverySettingsForm", "", _FormGrid);
			//Any grid specific code			
			_FormGrid.DisplayLayout.Bands[0].Columns["EventWindows"].Hidden = true;

			//custom ui
			SetupCustomGridUI();
			
			//Localize the grid
			Util.LocalizeGrid(_FormGrid);
		}

		/// <summary>
		/// Sets up custom grid ui to show the available options
		/// </summary>
		private void SetupCustomGridUI()
		{
			// The lists are cleared first because a saved layout fetched just before may already
			// hold lists with these keys, and Add would otherwise collide.
			_FormGrid.DisplayLayout.ValueLists.Clear();
			// Each item's data value is the NotifyDeliveryMethods member, and its display text is
			// the localized name. The grid stores the value and shows the text.
			ValueList vlDeliveryMethod = _FormGrid.DisplayLayout.ValueLists.Add("DeliveryMethod");
			vlDeliveryMethod.ValueListItems.Add(NotifyDeliveryMethods.SMS, Util._ControlText.GetLocalizedText("NotifyDeliveryMethods.SMS"));
			ValueListItem v1 = vlDeliveryMethod.ValueListItems.Add(NotifyDeliveryMethods.SMTP, Util._ControlText.GetLocalizedText("NotifyDeliveryMethods.SMTP"));
			ValueListItem v2 = vlDeliveryMethod.ValueListItems.Add(NotifyDeliveryMethods.PopUp, Util._ControlText.GetLocalizedText("NotifyDeliveryMethods.PopUp"));
			ValueListItem v3 = vlDeliveryMethod.ValueListItems.Add(NotifyDeliveryMethods.Memo, Util._ControlText.GetLocalizedText("NotifyDeliveryMethods.Memo"));
			// The column is linked to the list by its key in DisplayLayout.ValueLists. The key
			// must match the one used in Add above.
			_FormGrid.DisplayLayout.Bands[0].Columns["DeliveryMethod"].ValueList = _FormGrid.DisplayLayout.ValueLists["DeliveryMethod"];
			// DropDownValidate limits the cell to the listed enum values.
			_FormGrid.DisplayLayout.Bands[0].Columns["DeliveryMethod"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate;
			// SuggestAppend completes typed text to the first matching item.
			_FormGrid.DisplayLayout.Bands[0].Columns["DeliveryMethod"].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;

			
			// The message format list works like the delivery method list but has two entries,
			// Brief and Full.
			ValueList vlMessageFormat = _FormGrid.DisplayLayout.ValueLists.Add("MessageFormat");
			ValueListItem v4 = vlMessageFormat.ValueListItems.Add(NotifyDeliveryMessageFormats.Brief, Util._ControlText.GetLocalizedText("NotifyDeliveryMessageFormats.Brief"));
			ValueListItem v5 = vlMessageFormat.ValueListItems.Add(NotifyDeliveryMessageFormats.Full, Util._ControlText.GetLocalizedText("NotifyDeliveryMessageFormats.Full"));
			_FormGrid.DisplayLayout.Bands[0].Columns["MessageFormat"].ValueList = _FormGrid.DisplayLayout.ValueLists["MessageFormat"];
			_FormGrid.DisplayLayout.Bands[0].Columns["MessageFormat"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate;
			_FormGrid.DisplayLayout.Bands[0].Columns["MessageFormat"].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;			
		}

		#region Properties

	
		/// <summary>
		/// This is true only if at least one save succeeded while the form was open, either on
		/// close or after a row deletion.
		/// </summary>
		public bool ChangesMade
		{
			get
			{
				return bChangesMade;
			}
		}

		
	
		#endregion

		#region Grid Events
		/// <summary>
		/// This runs as each row is initialized so that rows breaking business rules show an error
		/// icon.
		/// </summary>
		private void UltraGrid1_InitializeRow(object sender, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs e)
		{
			Util.GridShowBrokenRulesErrorIcons(e);
		}

		/// <summary>
		/// The single _ToolTip instance is reused for every broken-rule tip shown over grid
		/// elements.
		/// </summary>
		private void ultraGrid1_MouseEnterElement(object sender, UIElementEventArgs e)
		{
			Util.GridShowBrokenRulesToolTip(e, _ToolTip);
		}
		#endregion

		/// <summary>
		/// The DayOfWeek enum value is the array index, so the seven slots cover indexes 0 to 6.
		/// Each helper's dayOfWeek equals its slot.
		/// </summary>
		private void SetEventWindowObjects()
		{
			//Place the UIElements for each day of week and each of the 2 widget values
			//Into an accessible object to be able to set and clear the value in a dynamic way

			//map array index to day of week
			_WDObj = new WDObjectTypes[7];

			// For example, DayOfWeek.Monday is 1, so slot 1 holds cbMon, cbMonA, dpMonStart and
			// dpMonEnd. WriteTo and ReadFrom then use Events[1] of the set.
			_WDObj[(int)DayOfWeek.Monday] = new WDObjectTypes();
			_WDObj[(int)DayOfWeek.Monday].dayOfWeek = (int)DayOfWeek.Monday;
			_WDObj[(int)DayOfWeek.Monday].dwActive = cbMon;
			_WDObj[(int)DayOfWeek.Monday].dwAnyTimeOfDay = cbMonA;
			_WDObj[(int)DayOfWeek.Monday].dwStartTime = dpMonStart;
			_WDObj[(int)DayOfWeek.Monday].dwEndTime = dpMonEnd;

			_WDObj[(int)DayOfWeek.Tuesday] = new WDObjectTypes();
			_WDObj[(int)DayOfWeek.Tuesday].dayOfWeek = (int)DayOfWeek.Tuesday;
			_WDObj[(int)DayOfWeek.Tuesday].dwActive = cbTue;
			_WDObj[(int)DayOfWeek.Tuesday].dwAnyTimeOfDay = cbTueA;
			_WDObj[(int)DayOfWeek.Tuesday].dwStartTime = dpTueStart;
			_WDObj[(int)DayOfWeek.Tuesday].dwEndTime = dpTueEnd;

			_WDObj[(int)DayOfWeek.Wednesday] = new WDObjectTypes();
			_WDObj[(int)DayOfWeek.Wednesday].dayOfWeek = (int)DayOfWeek.Wednesday;
			_WDObj[(int)DayOfWeek.Wednesday].dwActive = cbWed;
			_WDObj[(int)DayOfWeek.Wednesday].dwAnyTimeOfDay = cbWedA;
			_WDObj[(int)DayOfWeek.Wednesday].dwStartTime = dpWedStart;
			_WDObj[(int)DayOfWeek.Wednesday].dwEndTime = dpWedEnd;

			_WDObj[(int)DayOfWeek.Thursday] = new WDObjectTypes();
			_WDObj[(int)DayOfWeek.Thursday].dayOfWeek = (int)DayOfWeek.Thursday;
			_WDObj[(int)DayOfWeek.Thursday].dwActive = cbThu;
			_WDObj[(int)DayOfWeek.Thursday].dwAnyTimeOfDay = cbThuA;
			_WDObj[(int)DayOfWeek.Thursday].dwStartTime = dpThuStart;
			_WDObj[(int)DayOfWeek.Thursday].dwEndTime = dpThuEnd;

			_WDObj[(int)DayOfWeek.Friday] = new WDObjectTypes();
			_WDObj[(int)DayOfWeek.Friday].dayOfWeek = (int)DayOfWeek.Friday;
			_WDObj[(int)DayOfWeek.Friday].dwActive = cbFri;
			_WDObj[(int)DayOfWeek.Friday].dwAnyTimeOfDay = cbFriA;
			_WDObj[(int)DayOfWeek.Friday].dwStartTime = dpFriStart;
			_WDObj[(int)DayOfWeek.Friday].dwEndTime = dpFriEnd;

			_WDObj[(int)DayOfWeek.Saturday] = new WDObjectTypes();
			_WDObj[(int)DayOfWeek.Saturday].dayOfWeek = (int)DayOfWeek.Saturday;
			_WDObj[(int)DayOfWeek.Saturday].dwActive = cbSat;
			_WDObj[(int)DayOfWeek.Saturday].dwAnyTimeOfDay = cbSatA;
			_WDObj[(int)DayOfWeek.Saturday].dwStartTime = dpSatStart;
			_WDObj[(int)DayOfWeek.Saturday].dwEndTime = dpSatEnd;

			// Sunday's enum value is 0, so its controls fill slot 0 even though its row is drawn
			// last in the panel.
			_WDObj[(int)DayOfWeek.Sunday] = new WDObjectTypes();
			_WDObj[(int)DayOfWeek.Sunday].dayOfWeek = (int)DayOfWeek.Sunday;
			_WDObj[(int)DayOfWeek.Sunday].dwActive = cbSun;
			_WDObj[(int)DayOfWeek.Sunday].dwAnyTimeOfDay = cbSunA;
			_WDObj[(int)DayOfWeek.Sunday].dwStartTime = dpSunStart;
			_WDObj[(int)DayOfWeek.Sunday].dwEndTime = dpSunEnd;
		}

		/// <summary>
		/// When a new row is selected sed the the "set" stored with the event window has to be
		/// accessed updated and stored so it is also visibible in the form as the edit
		/// </summary>
		private void ultraGrid1_AfterRowActivate(object sender, System.EventArgs e)
		{
			//store any current edit values
			UpdateSetObjects();


			// The hidden "EventWindows" cell holds the row's EventWindowSet. If it is null (the add
			// row), _CurrentEWS is null too, so the panel edits no set until a row with one is active.
			EventWindowSet ews = (EventWindowSet)_FormGrid.ActiveRow.Cells["EventWindows"].Value;
			// UpdateSetObjects above ran while _CurrentEWS still pointed at the previous row's
			// set, so the panel's values went to the row being left before the cache moves to the
			// new row.
			_CurrentEWS = ews;
			if (ews != null)
			{
				UpdateUiFromSet();
			}

		}

		/// <summary>
		/// All fourteen per-day checkboxes share this handler, and the sender is not checked. Any
		/// click writes all seven days and AnyTime, so pending time picker edits are stored too.
		/// </summary>
		private void checkbox_changed(object sender, System.EventArgs e)
		{
			// This ignores changes made by UpdateUiFromSet itself. Only user clicks are written
			// back.
			if (bServicingChangeFromCode == true) return;

			if (_CurrentEWS == null) return;
			
			// Writing and then re-reading also refreshes the Enabled cascade in ReadFrom. For
			// example, unticking Active greys out that day's time controls at once.
			UpdateSetObjects();

			UpdateUiFromSet();


		}

		/// <summary>
		/// This copies _CurrentEWS into the panel, first the global AnyTime box and then each day
		/// through ReadFrom, which also sets which controls are enabled.
		/// </summary>
		private void UpdateUiFromSet()
		{
			if (_CurrentEWS == null) return;

			// This flag stays raised while ReadFrom sets Checked on the day checkboxes. Without
			// it, each assignment would raise checkbox_changed, which writes half-loaded values
			// back into the set.
			bServicingChangeFromCode = true;
			
			//always update the universal "anytime" value
			cbAnyTime.Checked = _CurrentEWS.AnyTime;


			// This loop assumes that all seven slots were filled by SetEventWindowObjects. A null
			// slot throws here.
			for (int i = 0;i < 7; i++)
			{
				// Setting cbAnyTime.Checked above raises cbAnyTime_CheckStateChanged, but that
				// handler returns early because the flag is already raised.
				_WDObj[i].ReadFrom(_CurrentEWS);
			}

			// This is reset only on normal return. If ReadFrom throws, the flag stays true and
			// every checkbox handler ignores input until the next successful refresh.
			bServicingChangeFromCode = false;
		}

		/// <summary>
		/// This copies the panel into _CurrentEWS: the global AnyTime box, then all seven days
		/// through WriteTo. With no cached set, nothing is written.
		/// </summary>
		private void UpdateSetObjects()
		{
			if (_CurrentEWS == null) return;
			
			// The global AnyTime value is stored before the per-day values. The order of the
			// per-day values does not affect AnyTime.
			_CurrentEWS.AnyTime = cbAnyTime.Checked;


			
			for (int i = 0; i < 7; i++)
			{
				_WDObj[i].WriteTo(_CurrentEWS);
			}

		}

		/// <summary>
		/// Only AnyTime is written before the re-read, unlike checkbox_changed. Afterwards the
		/// panel shows the per-day values the set already held.
		/// </summary>
		private void cbAnyTime_CheckStateChanged(object sender, System.EventArgs e)
		{
			if (_CurrentEWS == null) return;

			// The null check comes first, so ticking before any row is active changes only the
			// checkbox and not a set.
			if (bServicingChangeFromCode == true) return;
			
			//always update the universal "anytime" value
			_CurrentEWS.AnyTime = cbAnyTime.Checked;

			// The panel is re-read so that every day's controls are enabled or disabled to match
			// the new AnyTime value.
			UpdateUiFromSet();
		}

		/// <summary>
		/// The event is cancelled without checking which picker raised it.
		/// </summary>
		private void DateTimeEdits_BeforeDropdown(object sender, System.ComponentModel.CancelEventArgs e)
		{
			// Cancelling the dropdown keeps these time-only pickers from opening a calendar. Only
			// the Monday pickers are wired to this handler.
			e.Cancel = true;
		}

		private void ultraGrid1_BeforeRowsDeleted(object sender, BeforeRowsDeletedEventArgs e)
		{
			
		}

		/// <summary>
		/// UpdateData commits any pending cell edit, so the save after a deletion includes it. On
		/// success the form stays open. On failure it closes without the save prompt.
		/// </summary>
		private void ultraGrid1_AfterRowsDeleted(object sender, System.EventArgs e)
		{
			//must save since pk for event set is based on max pk for sets table
			_FormGrid.UpdateData();
			try
			{
				// Save returns a new object, so the field must be reassigned. Keeping the old
				// reference would leave the form holding a stale, still-dirty object.
				_FormBizObj = (NotifyDeliverySettings)_FormBizObj.Save();
				bChangesMade = true;
			}
			catch (System.Exception ex)
			{
				Util.ReportSQLError(ex);

				// This skips the dirty and save prompt in OnClosing, so the close does not try to
				// save the same failing data again.
				bForceNoPrompt = true;
				this.Close();
			}
		}

		/// <summary>
		/// Helper class to store the Set Control Settings
		/// and allow easy UI manipulation in a for loop
		/// </summary>
		private class WDObjectTypes
		{
			/// <summary>
			/// This is the index into the set's Events array and the day argument given to
			/// SetEvent.
			/// </summary>
			public int dayOfWeek;

			public UltraCheckEditor dwActive;
			public UltraCheckEditor dwAnyTimeOfDay;
			/// <summary>
			/// These fields are typed as UltraDateTimeEditor, but the form assigns its
			/// GZDateTimePicker controls to them.
			/// </summary>
			public UltraDateTimeEditor dwStartTime;
			public UltraDateTimeEditor dwEndTime;


			public WDObjectTypes()
			{

			}

			/// <summary>
			/// SetEvent gets the arguments in this order: day, any time of day, active, start, end.
			/// Both casts need each picker's Value to hold a DateTime, and a null Value makes the
			/// unboxing throw.
			/// </summary>
			public void WriteTo(EventWindowSet ews)
			{
				//this stores the ui values into the object
				ews.SetEvent(dayOfWeek, dwAnyTimeOfDay.Checked, dwActive.Checked, (DateTime)dwStartTime.Value, (DateTime)dwEndTime.Value);
			}

			/// <summary>
			/// The values are assigned before the Enabled flags, so disabled controls still show
			/// the stored values. For example, with AnyTime false and Events[3] active with
			/// AnyTimeOfDay true, Wednesday's two checkboxes stay usable and its two pickers are
			/// greyed out.
			/// </summary>
			public void ReadFrom(EventWindowSet ews)
			{
				//this sets the ui values
				dwActive.Checked = ews.Events[dayOfWeek].Active;
				dwAnyTimeOfDay.Checked = ews.Events[dayOfWeek].AnyTimeOfDay;
				dwStartTime.Value = ews.Events[dayOfWeek].StartTime;
				dwEndTime.Value = ews.Events[dayOfWeek].EndTime;

				// The Enabled cascade has four steps. The global AnyTime setting locks every
				// control of the day. An inactive day leaves only its Active box usable. Any time
				// of day leaves the start and end pickers disabled. Only an active day with a time
				// range enables everything.
				if (ews.AnyTime == true)
				{
					dwActive.Enabled = false;
					dwAnyTimeOfDay.Enabled = false;
					dwStartTime.Enabled = false;
					dwEndTime.Enabled = false;
					return;
				}

				// This branch is reached only when the global AnyTime is false.
				if (ews.Events[dayOfWeek].Active == false)
				{
					dwActive.Enabled = true;
					dwAnyTimeOfDay.Enabled = false;
					dwStartTime.Enabled = false;
					dwEndTime.Enabled = false;
					return;
				}

				if (ews.Events[dayOfWeek].AnyTimeOfDay == true)
				{
					dwActive.Enabled = true;
					dwAnyTimeOfDay.Enabled = true;
					dwStartTime.Enabled = false;
					dwEndTime.Enabled = false;
					return;
				}

				// This is reached only when AnyTime is false, the day is active and AnyTimeOfDay
				// is false, so the start and end times apply.
				dwActive.Enabled = true;
				dwAnyTimeOfDay.Enabled = true;
				dwStartTime.Enabled = true;
				dwEndTime.Enabled = true;
			}
		}





	}
}
