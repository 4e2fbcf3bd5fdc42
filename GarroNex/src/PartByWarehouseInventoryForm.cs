/*
 * A Windows Forms dialog that shows a caller-supplied PartByWarehouseInventories collection in a
 * grid and saves edits for users with read-write rights. The caller sets PartInventoriesToEdit and
 * PartNameToDisplay before the form loads, because Load binds the grid to that object and puts the
 * name in the title; after closing, ChangesMade reports whether a save was run. Toolbar clicks and
 * the Closing handler both go through Save_Data, whose boolean result decides whether the form may
 * close. _ForceClose lets the save-and-exit path skip the save prompt in the Closing handler. The
 * grid layout and form customization are loaded under the key "iv" and saved under it again on
 * every close that is not cancelled.
 */
namespace GarroNex
{
using System;
using System.Drawing;
using System.Windows.Forms;

using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using ColumnStyle = Infragistics.Win.UltraWinGrid.ColumnStyle;
using Infragistics.Win.UltraWinToolbars;

using GARRATO.GarroNex.BLL;

public class PartByWarehouseInventoryForm : System.Windows.Forms.Form
{

    
#region constants - public
#endregion

#region constatns - private
#endregion

#region accessor
#endregion

#region member variables - private
    private System.Windows.Forms.CheckBox _checkBox;
    private System.Windows.Forms.ErrorProvider _errorProvider;
    private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager _toolbars;
    private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _PartByWarehouseInventoryForm_Toolbars_Dock_Area_Left;
    private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _PartByWarehouseInventoryForm_Toolbars_Dock_Area_Right;
    private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _PartByWarehouseInventoryForm_Toolbars_Dock_Area_Top;
    private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _PartByWarehouseInventoryForm_Toolbars_Dock_Area_Bottom;
    private Infragistics.Win.UltraWinGrid.UltraGrid _grid;
    private System.ComponentModel.IContainer components;

    /// <summary>
    /// The bound collection; after a save-only action it is replaced by the object Save returns,
    /// and the grid is rebound to it.
    /// </summary>
    private PartByWarehouseInventories _inventories;
    private string _PartNameToDisplay;
    /// <summary>
    /// Set only by the save-and-exit path so that _board_Closing closes without calling the
    /// PromptToSave path again.
    /// </summary>
    private bool _ForceClose;
    /// <summary>
    /// Becomes true when any Save call is made and is never reset; read by the caller through
    /// ChangesMade.
    /// </summary>
    private bool _ChangesMade;
#endregion

#region events
#endregion

#region constructors - public
    public PartByWarehouseInventoryForm()
    {
        //This call is required by the Windows Form Designer.
        InitializeComponent();
    }
#endregion

#region finalize
    /// <summary>
    /// The toolbars manager and error provider were created with the components container, so
    /// disposing it releases them too.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
        if (disposing)
        {
            if (components != null)
            {
                components.Dispose();
            }
        }
        base.Dispose(disposing);
    }
#endregion

#region Windows Form Designer generated code
    /// <summary>
    /// buttonTool1-3 are the toolbar's instances and buttonTool4-6 the shared tool definitions with
    /// the same keys; those keys must match the ones in _toolbars_ToolClick and Set_Security.
    /// </summary>
    private void InitializeComponent()
    {
        this.components = new System.ComponentModel.Container();
        Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("tbMain");
        Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("save-exit");
        Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("save-stay");
        Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("close-form");
        Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool4 = new Infragistics.Win.UltraWinToolbars.ButtonTool("save-exit");
        Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
        Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
        Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool5 = new Infragistics.Win.UltraWinToolbars.ButtonTool("save-stay");
        Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool6 = new Infragistics.Win.UltraWinToolbars.ButtonTool("close-form");
        this._checkBox = new System.Windows.Forms.CheckBox();
        this._toolbars = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
        this._errorProvider = new System.Windows.Forms.ErrorProvider(this.components);
        this._PartByWarehouseInventoryForm_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
        this._PartByWarehouseInventoryForm_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
        this._PartByWarehouseInventoryForm_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
        this._PartByWarehouseInventoryForm_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
        this._grid = new Infragistics.Win.UltraWinGrid.UltraGrid();
        ((System.ComponentModel.ISupportInitialize)(this._toolbars)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this._errorProvider)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this._grid)).BeginInit();
        this.SuspendLayout();
        // 
        // _checkBox
        // 
        this._checkBox.Location = new System.Drawing.Point(-336, 28);
        this._checkBox.Name = "_checkBox";
        this._checkBox.Size = new System.Drawing.Size(190, 27);
        this._checkBox.TabIndex = 5;
        // 
        // _toolbars
        // 
        this._toolbars.DesignerFlags = 1;
        this._toolbars.DockWithinContainer = this;
        this._toolbars.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
        this._toolbars.ShowFullMenusDelay = 500;
        ultraToolbar1.DockedColumn = 0;
        ultraToolbar1.DockedRow = 0;
        ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool1,
            buttonTool2,
            buttonTool3});
        ultraToolbar1.Text = "tbMain";
        this._toolbars.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar1});
        this._toolbars.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
        this._toolbars.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
        this._toolbars.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
        buttonTool4.SharedPropsInternal.AccessibleDescription = "Save and close";
        appearance1.Image = global::GarroNex.Properties.Resources.SaveExit32;
        buttonTool4.SharedPropsInternal.AppearancesLarge.Appearance = appearance1;
        appearance2.Image = global::GarroNex.Properties.Resources.SaveExit16;
        buttonTool4.SharedPropsInternal.AppearancesSmall.Appearance = appearance2;
        buttonTool4.SharedPropsInternal.Caption = "save-exit";
        buttonTool5.SharedPropsInternal.Caption = "save-stay";
        buttonTool5.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
        buttonTool6.SharedPropsInternal.Caption = "close-form";
        buttonTool6.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
        this._toolbars.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool4,
            buttonTool5,
            buttonTool6});
        this._toolbars.UseLargeImagesOnToolbar = true;
        this._toolbars.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this._toolbars_ToolClick);
        // 
        // _errorProvider
        // 
        this._errorProvider.ContainerControl = this;
        // 
        // _PartByWarehouseInventoryForm_Toolbars_Dock_Area_Left
        // 
        this._PartByWarehouseInventoryForm_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
        this._PartByWarehouseInventoryForm_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
        this._PartByWarehouseInventoryForm_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
        this._PartByWarehouseInventoryForm_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
        this._PartByWarehouseInventoryForm_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 43);
        this._PartByWarehouseInventoryForm_Toolbars_Dock_Area_Left.Name = "_PartByWarehouseInventoryForm_Toolbars_Dock_Area_Left";
        this._PartByWarehouseInventoryForm_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 258);
        this._PartByWarehouseInventoryForm_Toolbars_Dock_Area_Left.ToolbarsManager = this._toolbars;
        // 
        // _PartByWarehouseInventoryForm_Toolbars_Dock_Area_Right
        // 
        this._PartByWarehouseInventoryForm_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
        this._PartByWarehouseInventoryForm_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
        this._PartByWarehouseInventoryForm_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
        this._PartByWarehouseInventoryForm_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
        this._PartByWarehouseInventoryForm_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(632, 43);
        this._PartByWarehouseInventoryForm_Toolbars_Dock_Area_Right.Name = "_PartByWarehouseInventoryForm_Toolbars_Dock_Area_Right";
        this._PartByWarehouseInventoryForm_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 258);
        this._PartByWarehouseInventoryForm_Toolbars_Dock_Area_Right.ToolbarsManager = this._toolbars;
        // 
        // _PartByWarehouseInventoryForm_Toolbars_Dock_Area_Top
        // 
        this._PartByWarehouseInventoryForm_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
        this._PartByWarehouseInventoryForm_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
        this._PartByWarehouseInventoryForm_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
        this._PartByWarehouseInventoryForm_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
        this._PartByWarehouseInventoryForm_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
        this._PartByWarehouseInventoryForm_Toolbars_Dock_Area_Top.Name = "_PartByWarehouseInventoryForm_Toolbars_Dock_Area_Top";
        this._PartByWarehouseInventoryForm_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(632, 43);
        this._PartByWarehouseInventoryForm_Toolbars_Dock_Area_Top.ToolbarsManager = this._toolbars;
        // 
        // _PartByWarehouseInventoryForm_Toolbars_Dock_Area_Bottom
        // 
        this._PartByWarehouseInventoryForm_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
        this._PartByWarehouseInventoryForm_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
        this._PartByWarehouseInventoryForm_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
        this._PartByWarehouseInventoryForm_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
        this._PartByWarehouseInventoryForm_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 301);
        this._PartByWarehouseInventoryForm_Toolbars_Dock_Area_Bottom.Name = "_PartByWarehouseInventoryForm_Toolbars_Dock_Area_Bottom";
        this._PartByWarehouseInventoryForm_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(632, 0);
        this._PartByWarehouseInventoryForm_Toolbars_Dock_Area_Bottom.ToolbarsManager = this._toolbars;
        // 
        // _grid
        // 
        this._grid.Dock = System.Windows.Forms.DockStyle.Fill;
        this._grid.Location = new System.Drawing.Point(0, 43);
        this._grid.Name = "_grid";
        this._grid.Size = new System.Drawing.Size(632, 258);
        this._grid.TabIndex = 101;
        this._grid.Tag = "";
        this._grid.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this._grid_InitializeRow);
        // 
        // PartByWarehouseInventoryForm
        // 
        this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
        this.ClientSize = new System.Drawing.Size(632, 301);
        this.Controls.Add(this._grid);
        this.Controls.Add(this._checkBox);
        this.Controls.Add(this._PartByWarehouseInventoryForm_Toolbars_Dock_Area_Left);
        this.Controls.Add(this._PartByWarehouseInventoryForm_Toolbars_Dock_Area_Right);
        this.Controls.Add(this._PartByWarehouseInventoryForm_Toolbars_Dock_Area_Bottom);
        this.Controls.Add(this._PartByWarehouseInventoryForm_Toolbars_Dock_Area_Top);
        this.Name = "PartByWarehouseInventoryForm";
        this.ShowInTaskbar = false;
        this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show;
        this.Closing += new System.ComponentModel.CancelEventHandler(this._board_Closing);
        this.Load += new System.EventHandler(this.PartByWarehouseInventoryForm_Load);
        ((System.ComponentModel.ISupportInitialize)(this._toolbars)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this._errorProvider)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this._grid)).EndInit();
        this.ResumeLayout(false);
    }
#endregion
    
#region methods - private

    /// <summary>
    /// The order matters: the grid must be bound before Populate_Grid, because band 0 and its
    /// columns only exist once data binding has happened.
    /// </summary>
    private void PartByWarehouseInventoryForm_Load(object sender, EventArgs e)
    {
        Cursor.Current = Cursors.WaitCursor;


        //Hide the form until it's loaded and ready
        this.Visible = false;

        this.Icon = global::GarroNex.Properties.Resources.Part16icon;

        // check user rights.
        if (AyaBizUtils.Right("Object.PartByWarehouseInventory") < (int)GARRATO.GarroNex.BLL.SecurityLevelTypes.ReadOnly)
        {
            // Close raises the Closing event, so _board_Closing runs even though the form was
            // never shown.
            DialogResult dr = MessageBox.Show(String.Format(Util._ControlText.GetLocalizedText("@9326"),Util._ControlText.GetLocalizedText("@9347")));
            this.Close();
            return;
        }

        _grid.DataSource = _inventories;

        //assign our grid layout(s) from the user profile
        Populate_Grid();

        this.Text = Util._ControlText.GetLocalizedText("@9571") + "  " + _PartNameToDisplay;

        //load this form's (header part of edit) ui customization
        Util.LoadFormCustomization("iv", this, _toolbars, false);

        Set_Security();

        //INSERT TOOLBARS HELP MENU - ALL (This always is done after the toolbar is defined via Util.LoadFormCustomization)
        Util.LocalizeHelperInsertMenu(_toolbars, this);

        //Localize the form and it's controls
        Util.Localize(this);

        Cursor.Current = Cursors.Default;

        //Show the form now that it's setup
        this.Visible = true;
        return;

    }

    /// <summary>
    /// Each case is a tool key; a click on any other key does nothing.
    /// </summary>
    private void _toolbars_ToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
    {
        switch (e.Tool.Key)
        {
            case "save-exit":
                Save_Data(RecordActionType.SaveAndExit);
                break;
            case "save-stay":
                Save_Data(RecordActionType.SaveOnly);
                break;
            case "close-form":
                this.Close();
                break;
        }
    }

    /// <summary>
    /// A right of ReadWrite or higher shows both save buttons, and the close button stays visible
    /// for every user.
    /// </summary>
    private void Set_Security()
    {
        // get the current create right to determine what the 
        // save and new button will be
        bool bCanCreate = AyaBizUtils.Right("Object.PartByWarehouseInventory") >= (int)GARRATO.GarroNex.BLL.SecurityLevelTypes.ReadWrite;

        //Se save buttons
        _toolbars.Tools["save-exit"].SharedProps.Visible = bCanCreate;
        _toolbars.Tools["save-stay"].SharedProps.Visible = bCanCreate;
        _toolbars.Tools["close-form"].SharedProps.Visible = true;

    }


    /// <summary>
    /// Do all the actions required for save or save and close.  Returns true if the form can be closed.
    /// </summary>
    private bool Save_Data(RecordActionType RecordAction)
    {
        // Commits the active cell's pending edit to the data source so that IsSavable and IsDirty
        // take that edit into account.
        _grid.UpdateData();

        switch (RecordAction)
        {
            case RecordActionType.SaveAndExit:
                // On the savable path the return value of Save is discarded and the grid is not
                // rebound, because the form closes right away.
                if (_inventories.IsSavable)
                {
                    _inventories.ApplyEdit();
                    _inventories.Save();
                    _ForceClose = true;
                    _ChangesMade = true;
                    Close();
                    return true;

                }

                // The data is not savable but is edited: a Yes answer closes and discards the
                // edits, and any other answer keeps the form open and returns false.
                if (_inventories.IsDirty)
                {
                    DialogResult dr = Util.PromptForBrokenRulesCancelSave();
                    if (dr == DialogResult.Yes)
                    {
                        _ForceClose = true; //lets us close even though there's unsavable data
                        Close();
                        return true;
                    }
                    else return false;
                }

                _ForceClose = true; // lets us close even though form not dirty
                Close();
                return true;

            // The grid must be rebound to the object Save returns. When the data is not savable,
            // this returns true without saving and without any message.
            case RecordActionType.SaveOnly:
                if (_inventories.IsSavable)
                {
                    _inventories.ApplyEdit();
                    _inventories = (PartByWarehouseInventories)_inventories.Save();

                    //refresh the grid by assigning it the new object (early binding of grid requires this)
                    _grid.DataSource = _inventories;
                    _ChangesMade = true;
                    return true;
                }
                //cannot save but allow form to close without complaining
                return true;


            // Called from _board_Closing. A Cancel answer keeps the form open, a No answer falls
            // through to true and closes without saving, and a Yes answer saves when possible or
            // shows the broken-rules prompt.
            case RecordActionType.PromptToSave:
                if (_inventories.IsDirty)
                {
                    DialogResult dr = Util.PromptForSave();
                    if (dr == DialogResult.Cancel)
                    {
                        return false;
                    }
                    if (dr == DialogResult.Yes)
                    {
                        if (_inventories.IsSavable)
                        {
                            _inventories.ApplyEdit();
                            _inventories.Save();
                            _ChangesMade = true;
                            return true;
                        }
                        if (_inventories.IsDirty)
                        {

                            DialogResult dr2 = Util.PromptForBrokenRulesCancelSave();
                            if (dr2 == DialogResult.Yes)
                            {
                                return true;
                            }
                            return false;
                        }
                    }
                }
                return true;
        }
        // Reached only for a RecordActionType value that no case above handles.
        return false;
    }

    /// <summary>
    /// Must run after the grid's DataSource is set. The user layout is fetched first, and the
    /// overrides below are applied on top of it.
    /// </summary>
    private void Populate_Grid()
    {
        //do early bound addition stuff here since early bound grids recreate all UI elements on databinding and so can't be done before databind
        //except the user layouts after that's done
        //Also do remaining design time early bound grid editor customizations here (prior to final user prefs being applied)



        //Send in the readonly band[0] as a preLocalize hack since the XML isn't localized by layout prep
        Util.GridPreLocalize("iv", _grid.DisplayLayout.Bands[0]);

        //LOCALIZE and MANIPULATE GRID STRUCTURE here
        Util.FetchGridLayout("iv", "", _grid);


        //hide common grid columns that don't need to be seen
        //(eg. ID, CreatedOn, ModifiedOn)
        Util.GridHideEditableBizObjectInternalFields(_grid);

        Util.LocalizeGrid(_grid);

        // Headers sort one column at a time, and rows can't be added or deleted, so the grid edits
        // only the existing warehouse rows.
        _grid.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.SortSingle;
        _grid.DisplayLayout.Override.AllowAddNew = AllowAddNew.No;
        _grid.DisplayLayout.Override.AllowDelete = DefaultableBoolean.False;
        _grid.DisplayLayout.Bands[0].Override.RowSelectors = DefaultableBoolean.False;
        _grid.DisplayLayout.CaptionAppearance.TextHAlign = Infragistics.Win.HAlign.Left;


         //DYNAMIC columns captions
        _grid.DisplayLayout.Bands[0].Columns["PartWarehouseID"].Header.Caption = Util._ControlText.GetLocalizedText("@8952"); //Warehouse

             
        //SetField which user can change/set 
         _grid.DisplayLayout.Bands[0].Columns["PartWarehouseID"].CellActivation = Activation.NoEdit;
         // These three columns are read-only for every user. Other columns stay updatable unless
         // the rights check below turns off updates for the whole band.
         _grid.DisplayLayout.Bands[0].Columns["QuantityOnHand"].CellActivation = Activation.NoEdit;
         _grid.DisplayLayout.Bands[0].Columns["MinStockLevel"].CellActivation = Activation.NoEdit;



        //Filter all out but the fields that the user can edit.
        if (AyaBizUtils.Right("Object.PartByWarehouseInventory") < (int)GARRATO.GarroNex.BLL.SecurityLevelTypes.ReadWrite)
            _grid.DisplayLayout.Bands[0].Override.AllowUpdate = DefaultableBoolean.False;




         
    }

    #endregion

    #region properties
    /// <summary></summary>
    public PartByWarehouseInventories PartInventoriesToEdit
    {
        // Must be set before the form loads; after a save-only action the getter returns the newly
        // saved object.
        get { return _inventories; }
        set { _inventories = value; }
    }

    /// <summary></summary>
    public string PartNameToDisplay
    {
        // Write-only; it is used only when the window title is built in Load.
        set { _PartNameToDisplay = value; }
    }

    /// <summary></summary>
    public bool ChangesMade
    {
        // True once any Save call has been made from this form, including one followed by a close.
        get { return _ChangesMade; }
    }

    private void _grid_InitializeRow(object sender, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs e)
    {
    }

    #endregion

    #region closing
    /// <summary>
    /// When _ForceClose is not set, a false result from the prompt cancels the close and also skips
    /// saving the layout.
    /// </summary>
    private void _board_Closing(object sender, System.ComponentModel.CancelEventArgs e)
    {
        if (!_ForceClose)
        {
            if (!Save_Data(RecordActionType.PromptToSave))
            {
                e.Cancel = true;
                return;
            }
        }

        // Saved under the same "iv" key that Load uses, so the next opening restores this layout.
        Util.SaveGridLayout("iv", "", "", _grid);
        Util.SaveFormCustomization("iv", this, _toolbars, false);
    }
    #endregion

    #region keystoke handling
    /// <summary>
    /// Keys without modifiers pass straight to the base class. When Util.HotKeys maps a combination
    /// to CloseForm, the form closes through the usual Closing prompt, and returning true stops the
    /// key from going on.
    /// </summary>
    protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
    {
        if (Control.ModifierKeys == 0)
            return base.ProcessCmdKey(ref msg, keyData);

        switch (Util.HotKeys(keyData))
        {
            case HotKeyAction.CloseForm:
                this.Close();
                return true;
        }

        return base.ProcessCmdKey(ref msg, keyData);
    }
}

    #endregion




}
