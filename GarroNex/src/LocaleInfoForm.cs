/*
 * A Windows Forms editor for one locale's set of localized texts. It binds a LocalizedTexts
 * collection to a grid, where only the DisplayText column can be changed, and sends toolbar clicks
 * through CommitRecordAction to save, save and close, delete, or export to XML. The caller must
 * set LocaleToEdit before the form loads: Load checks the user's rights, binds the grid, reads the
 * locale name from the first row and then decides which tools are shown. Closing asks about
 * unsaved edits unless a record action has already set _RecordCheckInBypass, then stores the grid
 * layout and the form customization.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using System.Globalization;

namespace GarroNex
{
	/// <summary>
	/// Summary description for LocaleInfoForm.
	/// </summary>
	public class LocaleInfoForm : System.Windows.Forms.Form
	{//-------------------------------------------------------------------------
		/// <summary>
		/// Placed at x = -336, left of the client area, and not read anywhere in this class.
		/// </summary>
		private System.Windows.Forms.CheckBox updateInvTotals;
		private System.Windows.Forms.ErrorProvider errorProvider;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager ultraToolbarsManager;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _LocalizeFormUToolbarsDockAreaTop;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _LocalizeFormUToolbarsDockAreaLeft;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _LocalizeFormUToolbarsDockAreaRight;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _LocalizeFormUToolbarsDockAreaBottom;
		private Infragistics.Win.UltraWinGrid.UltraGrid UltraGrid;
		private SaveFileDialog saveFileDialog;
		private HelpProvider helpProvider1;
		private System.ComponentModel.IContainer components;
		//-------------------------------------------------------------------------
		//skip the save prompt when closing after an explicit record action
		private bool _RecordCheckInBypass;
		//-------------------------------------------------------------------------
		//specific locale item
		private string _LocaleName=String.Empty;
		//-------------------------------------------------------------------------
		public LocaleInfoForm()
		{
			// InitializeComponent only builds the controls and wires ToolClick, Closing and Load;
			// LocaleToEdit is bound later, in Load.
			InitializeComponent();
		}
		//-------------------------------------------------------------------------
		protected override void Dispose(bool disposing)
		{
			// Only the toolbar manager and the error provider were created with this.components,
			// so they are the ones disposed through it here.
			if(disposing && this.components != null)
			{
                this.components.Dispose();
            }
			base.Dispose(disposing);
		}
		
		#region Windows Form Designer generated code
		//-------------------------------------------------------------------------
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("Toolbar1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Find");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Help");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Save");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool4 = new Infragistics.Win.UltraWinToolbars.ButtonTool("File");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool5 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Delete");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool6 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Close");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool7 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Save");
            Infragistics.Win.Appearance appearance26 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance27 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool8 = new Infragistics.Win.UltraWinToolbars.ButtonTool("File");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool9 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Close");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool10 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Find");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool11 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Delete");
            Infragistics.Win.Appearance appearance28 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance29 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool12 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Help");
            this.updateInvTotals = new System.Windows.Forms.CheckBox();
            this.ultraToolbarsManager = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this.errorProvider = new System.Windows.Forms.ErrorProvider(this.components);
            this._LocalizeFormUToolbarsDockAreaLeft = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._LocalizeFormUToolbarsDockAreaRight = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._LocalizeFormUToolbarsDockAreaTop = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._LocalizeFormUToolbarsDockAreaBottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.UltraGrid = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.saveFileDialog = new System.Windows.Forms.SaveFileDialog();
            this.helpProvider1 = new System.Windows.Forms.HelpProvider();
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.UltraGrid)).BeginInit();
            this.SuspendLayout();
            // 
            // updateInvTotals
            // 
            this.updateInvTotals.Location = new System.Drawing.Point(-336, 28);
            this.updateInvTotals.Name = "updateInvTotals";
            this.updateInvTotals.Size = new System.Drawing.Size(199, 27);
            this.updateInvTotals.TabIndex = 5;
            // 
            // ultraToolbarsManager
            // 
            this.ultraToolbarsManager.DesignerFlags = 1;
            this.ultraToolbarsManager.DockWithinContainer = this;
            this.ultraToolbarsManager.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            this.ultraToolbarsManager.ShowFullMenusDelay = 500;
            ultraToolbar1.DockedColumn = 0;
            ultraToolbar1.DockedRow = 0;
            ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool1,
            buttonTool2,
            buttonTool3,
            buttonTool4,
            buttonTool5,
            buttonTool6});
            ultraToolbar1.Text = "Toolbar1";
            this.ultraToolbarsManager.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar1});
            this.ultraToolbarsManager.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            this.ultraToolbarsManager.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
            this.ultraToolbarsManager.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
            buttonTool7.SharedPropsInternal.AccessibleDescription = "Save";
            appearance26.Image = global::GarroNex.Properties.Resources.SaveExit32;
            buttonTool7.SharedPropsInternal.AppearancesLarge.Appearance = appearance26;
            appearance27.Image = global::GarroNex.Properties.Resources.SaveExit16;
            buttonTool7.SharedPropsInternal.AppearancesSmall.Appearance = appearance27;
            buttonTool7.SharedPropsInternal.Caption = "Save";
            buttonTool8.SharedPropsInternal.Caption = "File";
            buttonTool8.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars;
            buttonTool9.SharedPropsInternal.Caption = "Close";
            buttonTool9.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars;
            buttonTool10.SharedPropsInternal.Caption = "Find";
            buttonTool10.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars;
            appearance28.Image = global::GarroNex.Properties.Resources.Delete32;
            buttonTool11.SharedPropsInternal.AppearancesLarge.Appearance = appearance28;
            appearance29.Image = global::GarroNex.Properties.Resources.Delete16;
            buttonTool11.SharedPropsInternal.AppearancesSmall.Appearance = appearance29;
            buttonTool11.SharedPropsInternal.Caption = "Delete";
            buttonTool12.SharedPropsInternal.Caption = "Help";
            buttonTool12.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars;
            this.ultraToolbarsManager.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool7,
            buttonTool8,
            buttonTool9,
            buttonTool10,
            buttonTool11,
            buttonTool12});
            this.ultraToolbarsManager.UseLargeImagesOnToolbar = true;
            this.ultraToolbarsManager.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.ultraToolbarsManager_ToolClick);
            // 
            // errorProvider
            // 
            this.errorProvider.ContainerControl = this;
            // 
            // _LocalizeFormUToolbarsDockAreaLeft
            // 
            this._LocalizeFormUToolbarsDockAreaLeft.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._LocalizeFormUToolbarsDockAreaLeft.BackColor = System.Drawing.SystemColors.Control;
            this._LocalizeFormUToolbarsDockAreaLeft.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this._LocalizeFormUToolbarsDockAreaLeft.ForeColor = System.Drawing.SystemColors.ControlText;
            this._LocalizeFormUToolbarsDockAreaLeft.Location = new System.Drawing.Point(0, 43);
            this._LocalizeFormUToolbarsDockAreaLeft.Name = "_LocalizeFormUToolbarsDockAreaLeft";
            this._LocalizeFormUToolbarsDockAreaLeft.Size = new System.Drawing.Size(0, 258);
            this._LocalizeFormUToolbarsDockAreaLeft.ToolbarsManager = this.ultraToolbarsManager;
            // 
            // _LocalizeFormUToolbarsDockAreaRight
            // 
            this._LocalizeFormUToolbarsDockAreaRight.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._LocalizeFormUToolbarsDockAreaRight.BackColor = System.Drawing.SystemColors.Control;
            this._LocalizeFormUToolbarsDockAreaRight.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this._LocalizeFormUToolbarsDockAreaRight.ForeColor = System.Drawing.SystemColors.ControlText;
            this._LocalizeFormUToolbarsDockAreaRight.Location = new System.Drawing.Point(632, 43);
            this._LocalizeFormUToolbarsDockAreaRight.Name = "_LocalizeFormUToolbarsDockAreaRight";
            this._LocalizeFormUToolbarsDockAreaRight.Size = new System.Drawing.Size(0, 258);
            this._LocalizeFormUToolbarsDockAreaRight.ToolbarsManager = this.ultraToolbarsManager;
            // 
            // _LocalizeFormUToolbarsDockAreaTop
            // 
            this._LocalizeFormUToolbarsDockAreaTop.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._LocalizeFormUToolbarsDockAreaTop.BackColor = System.Drawing.SystemColors.Control;
            this._LocalizeFormUToolbarsDockAreaTop.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this._LocalizeFormUToolbarsDockAreaTop.ForeColor = System.Drawing.SystemColors.ControlText;
            this._LocalizeFormUToolbarsDockAreaTop.Location = new System.Drawing.Point(0, 0);
            this._LocalizeFormUToolbarsDockAreaTop.Name = "_LocalizeFormUToolbarsDockAreaTop";
            this._LocalizeFormUToolbarsDockAreaTop.Size = new System.Drawing.Size(632, 43);
            this._LocalizeFormUToolbarsDockAreaTop.ToolbarsManager = this.ultraToolbarsManager;
            // 
            // _LocalizeFormUToolbarsDockAreaBottom
            // 
            this._LocalizeFormUToolbarsDockAreaBottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._LocalizeFormUToolbarsDockAreaBottom.BackColor = System.Drawing.SystemColors.Control;
            this._LocalizeFormUToolbarsDockAreaBottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this._LocalizeFormUToolbarsDockAreaBottom.ForeColor = System.Drawing.SystemColors.ControlText;
            this._LocalizeFormUToolbarsDockAreaBottom.Location = new System.Drawing.Point(0, 301);
            this._LocalizeFormUToolbarsDockAreaBottom.Name = "_LocalizeFormUToolbarsDockAreaBottom";
            this._LocalizeFormUToolbarsDockAreaBottom.Size = new System.Drawing.Size(632, 0);
            this._LocalizeFormUToolbarsDockAreaBottom.ToolbarsManager = this.ultraToolbarsManager;
            // 
            // UltraGrid
            // 
            this.UltraGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.UltraGrid.Location = new System.Drawing.Point(0, 43);
            this.UltraGrid.Name = "UltraGrid";
            this.UltraGrid.Size = new System.Drawing.Size(632, 258);
            this.UltraGrid.TabIndex = 101;
            this.UltraGrid.Tag = "";
            this.UltraGrid.Text = "ULTRA LOCALIZER";
            // 
            // LocaleInfoForm
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.ClientSize = new System.Drawing.Size(632, 301);
            this.Controls.Add(this.UltraGrid);
            this.Controls.Add(this.updateInvTotals);
            this.Controls.Add(this._LocalizeFormUToolbarsDockAreaLeft);
            this.Controls.Add(this._LocalizeFormUToolbarsDockAreaRight);
            this.Controls.Add(this._LocalizeFormUToolbarsDockAreaBottom);
            this.Controls.Add(this._LocalizeFormUToolbarsDockAreaTop);
            this.helpProvider1.SetHelpKeyword(this, "");
            this.helpProvider1.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.Name = "LocaleInfoForm";
            this.helpProvider1.SetShowHelp(this, true);
            this.ShowInTaskbar = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show;
            this.Closing += new System.ComponentModel.CancelEventHandler(this.LocaleInfo_Closing);
            this.Load += new System.EventHandler(this.LocaleInfo_Load);
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.UltraGrid)).EndInit();
            this.ResumeLayout(false);

        }
		#endregion
		//-------------------------------------------------------------------------
		private void LocaleInfo_Load(object sender, System.EventArgs e)
		{
			//Extend Help namespace to include base uri
			this.helpProvider1.HelpNamespace=Util.BaseHelpUrl+"GarroNex.chm";
			// The wait cursor covers grid binding and customization loading; it goes back to
			// Default near the end of Load.
			System.Windows.Forms.Cursor.Current=System.Windows.Forms.Cursors.WaitCursor;
			//-----------------------------------------------------------------------------
			//hide form for now
			this.Visible=false;
			// The form stays hidden while it is set up and is shown again only after
			// SetEditingMode and localization have run.
			this.Icon=global::GarroNex.Properties.Resources.Localization16icon;
			//-----------------------------------------------------------------------------
			//check access rights
			if(AyaBizUtils.Right("Object.LocalizedText")<2)
			{
				// Rights levels as this class uses them: below 2 cannot open the editor, below 3
				// is read-only (SetEditingMode), and exactly 4 may also delete.
				System.Windows.Forms.DialogResult nResult=System.Windows.Forms.MessageBox.Show(String.Format(Util._ControlText.GetLocalizedText("NOT AUTHORIZED FOR XXX CONTACT ADMIN"),Util._ControlText.GetLocalizedText("MODULENAME_LOCALIZATION")));
				// Returning right after Close keeps the rest of the setup from running on a form
				// that is closing.
				Close();
				return;
			}

			//-----------------------------------------------------------------------------
			//init form
			
			//set grid bag as source
			this.UltraGrid.DataSource=LocaleToEdit;

			// FormSetup refers to the Locale, Key and DisplayText band columns, which exist only
			// once the DataSource above is assigned.
			FormSetup();

			// Every row carries the same locale, so the first row names it; this requires the
			// collection to have at least one row.
			_LocaleName=UltraGrid.Rows[0].Cells["Locale"].Value.ToString();
			// The title and the grid caption both show the locale name, replacing the designer
			// caption.
			this.Text=Util._ControlText.GetLocalizedText("LOCALIZATION CODE")+": "+_LocaleName;
			this.UltraGrid.Text=this.Text;
		
			//customize form
			Util.LoadFormCustomization("LocalizeForm",this,this.ultraToolbarsManager,false);
			//insert plugin menu options
			Util.PluginInsertMenu(this.ultraToolbarsManager,new Util.PluginMenuOptionData(true,RootObjectTypes.Locale,LocaleToEdit,null));
			// Must run after _LocaleName is set, because it compares the name with "English" to
			// lock that locale.
			SetEditingMode();
			//add localize helper option to images context menu
			Util.LocalizeHelperInsertMenu(this.ultraToolbarsManager,this);			
			Util.Localize(this);
			//re-stow cursor
			System.Windows.Forms.Cursor.Current=System.Windows.Forms.Cursors.Default;
			//show form and attach idle activity
			System.Windows.Forms.Application.Idle+=new System.EventHandler(this.DoAppIdle);
			// Application.Idle is hooked before the form is shown; Closing removes the same
			// handler.
			this.Visible=true;
			
		}
		//-------------------------------------------------------------------------
		private void LocaleInfo_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			//prompt for save if needed or exit without if chosen
			if(!_RecordCheckInBypass)
			{
				// PromptToSave returns false when the user cancels the save prompt or declines to
				// discard texts with broken rules, so the form stays open.
				if(!CommitRecordAction(RecordActionType.PromptToSave))
				{
					// Cancelling here also skips the layout and customization saves below.
					e.Cancel=true;	
					return;
				}
			}
			// A new delegate for the same instance and method compares equal, so this removes the
			// handler added in Load.
			System.Windows.Forms.Application.Idle-=new System.EventHandler(this.DoAppIdle);		
			//save layout to XML 
			Util.SaveGridLayout("Locale","","",this.UltraGrid);
			//save form customization
			Util.SaveFormCustomization("LocalizeForm",this,this.ultraToolbarsManager,false);	
		}
		//-------------------------------------------------------------------------
		private void ultraToolbarsManager_ToolClick(object sender,Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
		{	
			// Tool keys map to actions as follows: "Save" saves and closes, "File" saves and stays
			// open, "Help" exports to XML, "Find" searches or replaces, "Delete" removes the
			// locale.
			switch(e.Tool.Key)
			{
				case "Save":
					CommitRecordAction(RecordActionType.SaveAndExit);
					break;
				case "File":
					CommitRecordAction(RecordActionType.SaveOnly);
					break;
				case "Find":
					// The search dialog is modal; any result other than OK leaves the grid
					// unchanged.
					LocaleInfoFormSearchAndReplace f=new LocaleInfoFormSearchAndReplace();
					System.Windows.Forms.DialogResult nResult = f.ShowDialog();
					if(nResult!=DialogResult.OK)
						break;
					// The dialog's ReplaceText flag chooses between highlighting and rewriting
					// matching cells.
					if(f.ReplaceText)
						this.ReplaceText(f.FindValue,f.ReplaceValue);
					else
						this.FindText(f.FindValue);
					break;
				case "Delete":
					CommitRecordAction(RecordActionType.DeleteAndExit);
					break;
				// ExportXML receives only the locale name and a file path, not the edited
				// collection, so pending edits are offered for saving first; cancelling that
				// prompt skips the export.
				case "Help":
					//Save form
					if(!CommitRecordAction(RecordActionType.PromptToSave))
						break;
						//prompt for file name
						saveFileDialog.FileName = _LocaleName;
						// A single filter entry, so FilterIndex 1 selects it and the default name
						// becomes the locale name plus .xml.
						saveFileDialog.Filter = Util._ControlText.GetLocalizedText("XML FILES") + @" (*.xml)|*.xml";
						saveFileDialog.RestoreDirectory = true;
						saveFileDialog.FilterIndex=1;
						System.Windows.Forms.DialogResult result = saveFileDialog.ShowDialog();
						if(result == System.Windows.Forms.DialogResult.OK)
						{
							System.Windows.Forms.Cursor.Current=System.Windows.Forms.Cursors.WaitCursor;
							LocalizedTexts.ExportXML(_LocaleName,saveFileDialog.FileName);
						}
						break;
				// SetEditingMode always hides this tool, but the key is still handled if it is
				// ever shown.
				case "Close":
					Close();
					break;
				//defaults, do nothing
				default:
					break;
			}
		}
		//-------------------------------------------------------------------------
		private void FindText(string findtxt)
		{
			// CompareInfo.LastIndexOf with an empty search string returns a position, not -1, so
			// an empty search highlights every row.
			System.Globalization.CompareInfo cinfo = System.Globalization.CultureInfo.CurrentCulture.CompareInfo;
			bool bNotFound=false;
			UltraGridCell BodyCell=null;
			foreach(UltraGridRow row in this.UltraGrid.Rows)
			{
				// Only DisplayText is searched; a match in Key alone is not highlighted.
				BodyCell=(UltraGridCell)row.Cells["DisplayText"];
				// Culture-aware, case-sensitive match against the editable DisplayText column only.
				// Non-matching cells are reset to normal colours, so each search clears the
				// previous highlights.
				bNotFound=(cinfo.LastIndexOf(BodyCell.Value.ToString(),findtxt)==-1);
				BodyCell.Appearance.BackColor=bNotFound ? System.Drawing.SystemColors.Window : System.Drawing.SystemColors.Highlight;
				BodyCell.Appearance.ForeColor=bNotFound ? System.Drawing.SystemColors.WindowText : System.Drawing.SystemColors.HighlightText;
			}
		}
		//-------------------------------------------------------------------------
		private void ReplaceText(string findtxt,string replacetxt)
		{
			// Uses the same culture-aware test as FindText to decide which cells to highlight and
			// rewrite.
			System.Globalization.CompareInfo cinfo = System.Globalization.CultureInfo.CurrentCulture.CompareInfo;
			bool bNotFound=false;
			UltraGridCell BodyCell=null;
			foreach(UltraGridRow row in this.UltraGrid.Rows)
			{
				BodyCell=(UltraGridCell)row.Cells["DisplayText"];
				bNotFound=(cinfo.LastIndexOf(BodyCell.Value.ToString(),findtxt)==-1);
				BodyCell.Appearance.BackColor=bNotFound ? System.Drawing.SystemColors.Window : System.Drawing.SystemColors.Highlight;
				BodyCell.Appearance.ForeColor=bNotFound ? System.Drawing.SystemColors.WindowText : System.Drawing.SystemColors.HighlightText;
				// string.Replace rewrites every occurrence in the cell: "Save and Save" with
				// Save→Store becomes "Store and Store". The collection changes only in memory, and
				// a save action is still needed to keep it.
				if(!bNotFound)
					BodyCell.Value=BodyCell.Value.ToString().Replace(findtxt,replacetxt);
			}
		}
		//-------------------------------------------------------------------------
		/// <summary>
		/// Idle time state update
		/// </summary>
		private void UpdateIdleState()
		{
		}
		//-------------------------------------------------------------------------
		private void DoAppIdle(object sender,System.EventArgs e)
		{
			// Called each time the message loop goes idle, from the end of Load until Closing
			// unhooks it.
			UpdateIdleState();
		}
		//-------------------------------------------------------------------------		
		/// <summary>
		/// Configures toolbar and grid based on user rights and the locale being edited
		/// </summary>
		private void SetEditingMode()
		{
			//delete only with full rights and never for the default locale
			((Infragistics.Win.UltraWinToolbars.ButtonTool)(this.ultraToolbarsManager.Tools["Delete"])).SharedProps.Visible=(_LocaleName!="English") ? (AyaBizUtils.Right("Object.LocalizedText")==4) : false;
			//read only without edit rights or for the default locale
			bool bReadOnly=(AyaBizUtils.Right("Object.LocalizedText")<3) ? true : (_LocaleName=="English");
			((Infragistics.Win.UltraWinToolbars.ButtonTool)(this.ultraToolbarsManager.Tools["Save"])).SharedProps.Visible=!bReadOnly;
			((Infragistics.Win.UltraWinToolbars.ButtonTool)(this.ultraToolbarsManager.Tools["Find"])).SharedProps.Visible=!bReadOnly;
			((Infragistics.Win.UltraWinToolbars.ButtonTool)(this.ultraToolbarsManager.Tools["File"])).SharedProps.Visible=!bReadOnly;
			((Infragistics.Win.UltraWinToolbars.ButtonTool)(this.ultraToolbarsManager.Tools["Close"])).SharedProps.Visible=false;
			((Infragistics.Win.UltraWinToolbars.ButtonTool)(this.ultraToolbarsManager.Tools["Help"])).SharedProps.Visible=!bReadOnly;
			// Read-only applies to the whole grid; only DisplayText is editable otherwise, as set in
			// FormSetup.
			this.UltraGrid.DisplayLayout.Override.AllowUpdate=bReadOnly ? DefaultableBoolean.False : DefaultableBoolean.True;
		}
		//-------------------------------------------------------------------------
		/// <summary>
		/// Gets/Sets the Locale To edit
		/// </summary>
		public GARRATO.GarroNex.BLL.LocalizedTexts LocaleToEdit
		{
			get
			{
				return _LocalizedTexts;
			}
			set
			{
				// Assigning after Load does not rebind the grid; DataSource is set only in Load
				// and after a save.
				_LocalizedTexts = value;	
			}
		}
		//-------------------------------------------------------------------------
		/// <summary>
		/// Gets/Sets the Locale To edit
		/// </summary>
		private GARRATO.GarroNex.BLL.LocalizedTexts _LocalizedTexts;
                //-------------------------------------------------------------------------
		/// <summary>
		/// Did changes to or commit of record set?s
		/// </summary>
		private bool _RecordChangesMade=false;
		/// <summary>
		/// True once a save or a delete has run through CommitRecordAction; it stays false after
		/// closing without saving.
		/// </summary>
		public bool ChangesMade
		{
			get{return _RecordChangesMade;}
		}
		//-------------------------------------------------------------------------
		/// <summary>
		/// Handles all actions that can be initiated by the buttons on the
		/// toolbar
		/// returns true if operation concludes without any interrupts
		/// false if an interrupt action occurs like prompt for save and user cancels operation etc
		/// </summary>
		private bool CommitRecordAction(RecordActionType action)
		{
			//first thing we MUST do is refresh bound grids etc so that
			//changes in bound controls are saved to the collection
			UltraGrid.UpdateData();
			
			// Set only on the PromptToSave path.
			DialogResult nResult;
			switch (action)
			{
				case RecordActionType.DeleteAndExit:
					// The locale is deleted by name through a static call, independent of the
					// bound collection.
					if(Util.PromptForDelete() == DialogResult.Yes)
					{			
						LocalizedTexts.DeleteLocale(_LocaleName);
                        // The bypass is set before Close, so Closing does not offer to save texts
                        // that were just deleted.
                        _RecordCheckInBypass=true;
						Close();
						this._RecordChangesMade=true;
						return true;					
					}
					return false;
				case RecordActionType.SaveAndExit:
					// IsSavable is false when rules are broken, and possibly also when nothing has
					// changed; both cases go to the else branch.
					if(LocaleToEdit.IsSavable)
					{
						_LocalizedTexts.ApplyEdit();
						LocalizedTexts dummy;

						// The object returned by Save is discarded because the form closes
						// straight away.
						dummy=(LocalizedTexts)_LocalizedTexts.Save();
                        _RecordCheckInBypass=true;
						_RecordChangesMade=true;
						Close();
						return true;
					}
					else
					{//there are broken rules, ask what to do with record
						if(LocaleToEdit.IsDirty)	
						{
							// Yes discards the edits and closes; any other answer keeps the form
							// open and returns false.
							if(Util.PromptForBrokenRulesCancelSave()==  System.Windows.Forms.DialogResult.Yes)
							{
                                _RecordCheckInBypass=true;
								Close();
								return true;
							}
							else
							{
								return false;
							}
						}
						else
						{//not dirty so just exit without chaange
                            // Nothing was edited, so the form closes without saving or prompting.
                            _RecordCheckInBypass=true;
							Close();
							return true;
						}
					}			
				case RecordActionType.SaveOnly:
					if(LocaleToEdit.IsSavable)	
					{
						_LocalizedTexts.ApplyEdit();						
						// Save returns a new object, so the field and the grid source both switch
						// to it while the form stays open.
						_LocalizedTexts = (LocalizedTexts)_LocalizedTexts.Save();
						this.UltraGrid.DataSource=_LocalizedTexts;
						_RecordChangesMade=true;
						return true;
					} 
					// When the collection is not savable, nothing is saved and no message is
					// shown, but true is still returned.
					return true;
				case RecordActionType.PromptToSave:
					//Put up msg
					if(_LocalizedTexts.IsDirty)
					{
						// Only a dirty collection triggers the prompt; a clean one falls straight
						// through to return true.
						nResult=Util.PromptForSave();	
						if(nResult == System.Windows.Forms.DialogResult.Cancel)
						{
							
							return false;
						}
						// A No answer skips this block and returns true at the end, so a close
						// continues and the edits are dropped.
						if(nResult == System.Windows.Forms.DialogResult.Yes)
						{
							if(LocaleToEdit.IsSavable)
							{
								_LocalizedTexts.ApplyEdit();
								
								// Save returns a new object, so the field and the grid source must
								// both switch to it in case the form stays open.
								_LocalizedTexts=(LocalizedTexts)_LocalizedTexts.Save();
								this.UltraGrid.DataSource=_LocalizedTexts;
								_RecordChangesMade=true;
								return true;
							}
							else
							{//there are broken rules, ask what to do with record
								if(LocaleToEdit.IsDirty)	
								{
									// Yes here lets the caller continue without saving; a close
									// then drops the edits.
									if(Util.PromptForBrokenRulesCancelSave()==  System.Windows.Forms.DialogResult.Yes)
									{
										return true;
									}
									else
									{
										return false;
									}
								}
								else
								{//not dirty so just exit without chaange
									return true;
								}
							}
						}
					}
					return true;//they said no or all good so just report happy to caller
				// Adding a new record does not apply to this form, so the request is refused.
				case RecordActionType.SaveAndNew:
					return false;
				}
			// Reached only for an action value that no case above handles.
			return false;
		}
		//-------------------------------------------------------------------------
		//-------------------------------------------------------------------------
		// FORM STUFF DEPENDENT ON THIS ACTUAL UI IMPLEMENTATION
		//-------------------------------------------------------------------------
		//-------------------------------------------------------------------------
		/// <summary>
		/// Setup form items specific to this implementation after construction/reset
		/// </summary>
		private void FormSetup()
		{				
			//set grid options for option table standard layout
			Util.FetchGridLayout("Locale","",(Infragistics.Win.UltraWinGrid.UltraGrid)UltraGrid);

			//Useful method to hide bizobject internal fields from the grid in case grid is being
			//used in an editable situation
			Util.GridHideEditableBizObjectInternalFields(this.UltraGrid);
			// Locale is hidden because it repeats on every row and is not edited here.
			UltraGrid.DisplayLayout.Bands[0].Columns["Locale"].Hidden=true;
			
			// Clicking a header sorts by that one column only, replacing any earlier sort.
			this.UltraGrid.DisplayLayout.Override.HeaderClickAction=Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle;
			// Rows come only from the bound collection; the grid cannot add new ones.
			this.UltraGrid.DisplayLayout.Override.AllowAddNew=Infragistics.Win.UltraWinGrid.AllowAddNew.No;
			this.UltraGrid.DisplayLayout.Bands[0].Override.RowSelectors=DefaultableBoolean.False;
			this.UltraGrid.DisplayLayout.CaptionAppearance.TextHAlign=Infragistics.Win.HAlign.Left;

			// Key can be focused and copied but not changed; only DisplayText is written back.
			this.UltraGrid.DisplayLayout.Bands[0].Columns["Key"].CellActivation = Activation.ActivateOnly;
			// This gives edit access only when the read-only state set in SetEditingMode has not
			// turned off updates for the whole grid.
			this.UltraGrid.DisplayLayout.Bands[0].Columns["DisplayText"].CellActivation = Activation.AllowEdit;
			// While the grid scrolls, the tip shows the Key of the row at the top.
			this.UltraGrid.DisplayLayout.Bands[0].ScrollTipField="Key";
			// Long texts wrap inside the cell, and the editor grows and scrolls vertically while
			// they are edited.
			this.UltraGrid.DisplayLayout.Bands[0].Columns["DisplayText"].CellMultiLine=DefaultableBoolean.True;
			this.UltraGrid.DisplayLayout.Bands[0].Columns["DisplayText"].AutoSizeEdit=DefaultableBoolean.True;
			this.UltraGrid.DisplayLayout.Bands[0].Columns["DisplayText"].VertScrollBar=true;
			// A cleared cell cannot be stored as null.
			this.UltraGrid.DisplayLayout.Bands[0].Columns["DisplayText"].Nullable=Infragistics.Win.UltraWinGrid.Nullable.Disallow;
			//safe fallback so we don't write something enormous
			this.UltraGrid.DisplayLayout.Bands[0].Columns["DisplayText"].MaxLength=255;
			

			// Key appears under a "description" caption and DisplayText under a "string" caption,
			// both localized.
			UltraGrid.DisplayLayout.Bands[0].Columns["Key"].Header.Caption=Util._ControlText.GetLocalizedText("DESCRIPTION");
			UltraGrid.DisplayLayout.Bands[0].Columns["DisplayText"].Header.Caption=Util._ControlText.GetLocalizedText("STRING");
		
			

		}
		//-------------------------------------------------------------------------
		protected override bool ProcessCmdKey(ref Message msg, System.Windows.Forms.Keys keyData)
		{
			// Keys pressed with no modifier go straight to the base handler; only combinations are
			// checked against the hotkey map.
			if(System.Windows.Forms.Control.ModifierKeys==System.Windows.Forms.Keys.None)
				return base.ProcessCmdKey(ref msg,keyData);
			switch (Util.HotKeys(keyData))
					{		
					case HotKeyAction.CloseForm:
									// Closing this way still goes through LocaleInfo_Closing and
									// its save prompt.
									Close();
										break;
					default:
						return base.ProcessCmdKey(ref msg,keyData);
					}	
			// Returning true marks the key as handled, so it is not passed on to the focused
			// control.
			return true;
		}
		//-------------------------------------------------------------------------

	}//eoc
	//*************************************************************
}//eons
