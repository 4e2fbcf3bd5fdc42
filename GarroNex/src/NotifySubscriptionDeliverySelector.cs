/*
 * Lets the user pick one delivery setting to add to a notification subscription, and hands its ID
 * back to the caller. The caller assigns Subscription before showing the form. On Load,
 * RefreshData fills the combo with the current user's delivery settings that the subscription does
 * not hold yet. Picking an item stores its ID in _ID, and the idle handler enables the confirming
 * tool only while _ID is set. Closing turns every close that is not OK into Cancel with an empty
 * ID. The button above the combo opens the settings editor, and any change made there reloads the
 * list and sets ListChanged.
 */
namespace GarroNex
{
    using System;
    using System.Windows.Forms;
    using System.ComponentModel;
    using System.Drawing;
    using Infragistics.Win;
    using Infragistics.Win.UltraWinTabControl;

    public class NotifySubscriptionDeliverySelector : System.Windows.Forms.Form
    {

        private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager utmMain;
        private System.Windows.Forms.Panel panel1;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _UltraToolbarsDockArea_Left;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _UltraToolbarsDockArea_Right;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _UltraToolbarsDockArea_Bottom;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _UltraToolbarsDockArea_Top;
        private Infragistics.Win.Misc.UltraButton _ultraButton1;
        private GARRATO.WinForm.Controls.GZUltraComboEditor _comboSub;
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// RefreshData reads this to leave out settings the subscription already holds. It is set
        /// only through the Subscription property and is never handed back out.
        /// </summary>
        private GARRATO.GarroNex.BLL.NotifySubscription _Subscription;
        /// <summary>
        /// ID of the picked delivery setting, written by _comboSub_ValueChanged. Guid.Empty means
        /// no pick, and it is the value that Closing and the cancel tool force it back to.
        /// </summary>
        private System.Guid _ID = System.Guid.Empty;
        /// <summary>
        /// Set once the settings form reports changes, and never reset while this form lives.
        /// </summary>
        private bool _ListChanged = false;

        public NotifySubscriptionDeliverySelector()
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();
        }

        /// <summary>
        /// The toolbar manager was created with the components container, so disposing that
        /// container also disposes the manager.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            if( disposing )
            {
                if (components != null) 
                {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }

		#region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.UltraWinToolbars.UltraToolbar utbFormToolbar = new Infragistics.Win.UltraWinToolbars.UltraToolbar(global::A.W.A(100260));
            Infragistics.Win.UltraWinToolbars.ButtonTool btOk = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(1523));
            Infragistics.Win.UltraWinToolbars.ButtonTool btCancel = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(1556));
            Infragistics.Win.UltraWinToolbars.ButtonTool btRefresh = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(19583));
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool3 = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(1556));
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool4 = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(1523));
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool5 = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(19583));
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            utmMain = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(components);
            panel1 = new System.Windows.Forms.Panel();
            _comboSub = new GARRATO.WinForm.Controls.GZUltraComboEditor();
            _ultraButton1 = new Infragistics.Win.Misc.UltraButton();
            _UltraToolbarsDockArea_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            _UltraToolbarsDockArea_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            _UltraToolbarsDockArea_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            _UltraToolbarsDockArea_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            ((System.ComponentModel.ISupportInitialize)(utmMain)).BeginInit();
            panel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(_comboSub)).BeginInit();
            SuspendLayout();
            // 
            // utmMain
            // 
            utmMain.DesignerFlags = 1;
            utmMain.DockWithinContainer = this;
            utmMain.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            utbFormToolbar.DockedColumn = 0;
            utbFormToolbar.DockedRow = 0;
            utbFormToolbar.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            btOk,
            btCancel,
            btRefresh});
            utbFormToolbar.Text = global::A.W.A(105645);
            utmMain.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            utbFormToolbar});
            utmMain.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            utmMain.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
            utmMain.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
            appearance1.Image = global::A.B.Cancel32;
            buttonTool3.SharedPropsInternal.AppearancesLarge.Appearance = appearance1;
            appearance2.Image = global::A.B.Cancel16;
            buttonTool3.SharedPropsInternal.AppearancesSmall.Appearance = appearance2;
            buttonTool3.SharedPropsInternal.Caption = global::A.W.A(1556);
            appearance3.Image = global::A.B.OK32;
            buttonTool4.SharedPropsInternal.AppearancesLarge.Appearance = appearance3;
            appearance4.Image = global::A.B.OK16;
            buttonTool4.SharedPropsInternal.AppearancesSmall.Appearance = appearance4;
            buttonTool4.SharedPropsInternal.Caption = global::A.W.A(1523);
            appearance5.Image = global::A.B.Refresh32;
            buttonTool5.SharedPropsInternal.AppearancesLarge.Appearance = appearance5;
            appearance6.Image = global::A.B.Refresh16;
            buttonTool5.SharedPropsInternal.AppearancesSmall.Appearance = appearance6;
            buttonTool5.SharedPropsInternal.Caption = global::A.W.A(19583);
            utmMain.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool3,
            buttonTool4,
            buttonTool5});
            utmMain.UseLargeImagesOnToolbar = true;
            utmMain.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(utmMain_ToolClick);
            // 
            // panel1
            // 
            panel1.Controls.Add(_comboSub);
            panel1.Controls.Add(_ultraButton1);
            panel1.Cursor = System.Windows.Forms.Cursors.Default;
            panel1.Dock = System.Windows.Forms.DockStyle.Fill;
            panel1.Location = new System.Drawing.Point(0, 43);
            panel1.Name = global::A.W.A(105728);
            panel1.Size = new System.Drawing.Size(424, 60);
            panel1.TabIndex = 0;
            // 
            // _comboSub
            // 
            _comboSub.AllowEmptySelection = false;
            _comboSub.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            _comboSub.Location = new System.Drawing.Point(0, 28);
            _comboSub.Name = global::A.W.A(105819);
            _comboSub.Size = new System.Drawing.Size(424, 24);
            _comboSub.TabIndex = 149;


            this._comboSub.ValueChanged += new System.EventHandler(this._comboSub_ValueChanged);

            // 
            // _ultraButton1
            // 
            _ultraButton1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            appearance7.TextHAlignAsString = global::A.W.A(2655);
            _ultraButton1.Appearance = appearance7;
            _ultraButton1.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsVistaButton;
            _ultraButton1.Location = new System.Drawing.Point(0, 0);
            _ultraButton1.Name = global::A.W.A(105880);
            _ultraButton1.Size = new System.Drawing.Size(424, 28);
            _ultraButton1.TabIndex = 148;
            _ultraButton1.Tag = "";
            _ultraButton1.Text = global::A.W.A(105943);
            _ultraButton1.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;


            this._ultraButton1.Click += new System.EventHandler(this._ultraButton1_Click);

            // 
            // _UltraToolbarsDockArea_Left
            // 
            _UltraToolbarsDockArea_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            _UltraToolbarsDockArea_Left.BackColor = System.Drawing.SystemColors.Control;
            _UltraToolbarsDockArea_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            _UltraToolbarsDockArea_Left.ForeColor = System.Drawing.SystemColors.ControlText;
            _UltraToolbarsDockArea_Left.Location = new System.Drawing.Point(0, 43);
            _UltraToolbarsDockArea_Left.Name = global::A.W.A(106006);
            _UltraToolbarsDockArea_Left.Size = new System.Drawing.Size(0, 60);
            _UltraToolbarsDockArea_Left.ToolbarsManager = utmMain;
            // 
            // _UltraToolbarsDockArea_Right
            // 
            _UltraToolbarsDockArea_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            _UltraToolbarsDockArea_Right.BackColor = System.Drawing.SystemColors.Control;
            _UltraToolbarsDockArea_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            _UltraToolbarsDockArea_Right.ForeColor = System.Drawing.SystemColors.ControlText;
            _UltraToolbarsDockArea_Right.Location = new System.Drawing.Point(424, 43);
            _UltraToolbarsDockArea_Right.Name = global::A.W.A(106125);
            _UltraToolbarsDockArea_Right.Size = new System.Drawing.Size(0, 60);
            _UltraToolbarsDockArea_Right.ToolbarsManager = utmMain;
            // 
            // _UltraToolbarsDockArea_Bottom
            // 
            _UltraToolbarsDockArea_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            _UltraToolbarsDockArea_Bottom.BackColor = System.Drawing.SystemColors.Control;
            _UltraToolbarsDockArea_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            _UltraToolbarsDockArea_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
            _UltraToolbarsDockArea_Bottom.Location = new System.Drawing.Point(0, 0);
            _UltraToolbarsDockArea_Bottom.Name = global::A.W.A(106246);
            _UltraToolbarsDockArea_Bottom.Size = new System.Drawing.Size(424, 43);
            _UltraToolbarsDockArea_Bottom.ToolbarsManager = utmMain;
            // 
            // _UltraToolbarsDockArea_Top
            // 
            _UltraToolbarsDockArea_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            _UltraToolbarsDockArea_Top.BackColor = System.Drawing.SystemColors.Control;
            _UltraToolbarsDockArea_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            _UltraToolbarsDockArea_Top.ForeColor = System.Drawing.SystemColors.ControlText;
            _UltraToolbarsDockArea_Top.Location = new System.Drawing.Point(0, 103);
            _UltraToolbarsDockArea_Top.Name = global::A.W.A(106363);
            _UltraToolbarsDockArea_Top.Size = new System.Drawing.Size(424, 0);
            _UltraToolbarsDockArea_Top.ToolbarsManager = utmMain;
            // 
            // DeliveryMethodSelector
            // 
            AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            ClientSize = new System.Drawing.Size(424, 103);
            Controls.Add(panel1);
            Controls.Add(_UltraToolbarsDockArea_Left);
            Controls.Add(_UltraToolbarsDockArea_Right);
            Controls.Add(_UltraToolbarsDockArea_Top);
            Controls.Add(_UltraToolbarsDockArea_Bottom);
            MaximizeBox = false;
            MinimizeBox = false;
            Name = global::A.W.A(106486);
            ShowInTaskbar = false;

            this.Closing += new System.ComponentModel.CancelEventHandler(this.DeliveryMethodSelector_Closing);
            this.Load += new System.EventHandler(this.DeliveryMethodSelector_Load);
            ((System.ComponentModel.ISupportInitialize)(utmMain)).EndInit();
            panel1.ResumeLayout(false);
            panel1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(_comboSub)).EndInit();
            ResumeLayout(false);
        }
		#endregion

        /// <summary>
        /// Guid.Empty unless the dialog closed with OK after a pick.
        /// </summary>
        public Guid SelectedNotifySubscriptionDeliveryID
        {
            get
            {
                return _ID;
            }
        }

        /// <summary>
        /// This property is write-only. The form keeps the passed subscription and only queries it
        /// through ContainsDelivery.
        /// </summary>
        public GARRATO.GarroNex.BLL.NotifySubscription Subscription
        {
            set
            {
                _Subscription = value;
            }
        }

        /// <summary>
        /// True once the settings form reported changes, so the caller can reload its own lists.
        /// </summary>
        public bool ListChanged
        {
            get
            {
                return _ListChanged;
            }
        }


        private void DeliveryMethodSelector_Load(object sender, System.EventArgs e)
        {
            // Restores the window and toolbar settings under the same name that Closing saves them
            // under.
            Util.LoadFormCustomization(global::A.W.A(106486), this, utmMain, true);

            this.Icon = global::A.B.NotificationDeliveryMethod16icon;
            Util.Localize(this);


            // Application.Idle is a static event. The handler is removed again in Closing so it
            // does not keep this form alive.
            Application.Idle += new EventHandler(Application_Idle);
            // The first fill happens here. RefreshData may close the form at once when the user
            // has no delivery settings and creates none.
            RefreshData();
        }

        private void DeliveryMethodSelector_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            Application.Idle -= new EventHandler(Application_Idle);
            // Closing without a pick always reports Cancel, whichever way the form was closed,
            // including the window's close box.
            if (this.DialogResult != DialogResult.OK)
                _ID = System.Guid.Empty;
            if (_ID == System.Guid.Empty)
                this.DialogResult = DialogResult.Cancel;
            
            Util.SaveFormCustomization(global::A.W.A(106486), this, utmMain, true);
        }

        private void Application_Idle(object sender, EventArgs e)
        {
            // Runs on every idle pass. OK stays disabled until a delivery setting has been picked,
            // so OK never closes with an empty ID.
            this.utmMain.Tools[global::A.W.A(1523)].SharedProps.Enabled = _ID != System.Guid.Empty;
        }

        private void utmMain_ToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
        {
            string key = e.Tool.Key;
            // A tool without a key matches none of the branches below, so it is dropped early.
            if (key == null)
                return;

            if (key == global::A.W.A(1556))
            {
                // Clears the ID so the caller reads Guid.Empty after a cancel, even if an item had
                // been picked.
                _ID = System.Guid.Empty;
                this.DialogResult = DialogResult.Cancel;
                this.Close();
            }
            else if (key == global::A.W.A(1523))
            {
                // _ID is left as picked. The idle handler enables this tool only while _ID is set,
                // so Closing keeps the OK result and the caller reads the picked ID.
                this.DialogResult = DialogResult.OK;
                this.Close();
            }
            else if (key == global::A.W.A(19583))
            {
                // Reloads the combo. The combo's selection is cleared, but _ID keeps its earlier
                // value, so the confirming tool stays enabled with the earlier pick.
                RefreshData();
            }


        }

        private void _ultraButton1_Click(object sender, System.EventArgs e)
        {
            NotifyDeliverySettingsForm f = new NotifyDeliverySettingsForm();

            // Only the settings form's ChangesMade flag is checked here. Its dialog result does
            // not change what happens next.
            DialogResult r = f.ShowDialog();
            if (f.ChangesMade)
            {
                // Tells the caller that delivery settings were edited, even if this dialog is
                // later cancelled.
                _ListChanged = true;
                RefreshData();

                // Clearing the items drops the combo's selection. This puts the earlier pick back,
                // but only if it is still in the refreshed list.
                if (_ID != System.Guid.Empty)
                {
                    foreach (Infragistics.Win.ValueListItem i in _comboSub.Items)
                    {
                        // DataValue holds the setting ID that RefreshData passed as the item
                        // value, so the unboxing cast to Guid matches.
                        if ((System.Guid)i.DataValue == _ID)
                        {
                            _comboSub.SelectedItem = i;
                            break;
                        }

                    }
                }


            }
        }

        private void RefreshData()
        {
            // The items are cleared first, so each later call, from the Refresh tool or after
            // settings edits, rebuilds the list instead of appending duplicates.
            _comboSub.Items.Clear();

            // Only the delivery settings of the current thread user are loaded.
            GARRATO.GarroNex.BLL.NotifyDeliverySettingPickList oList = GARRATO.GarroNex.BLL.NotifyDeliverySettingPickList.GetList(GARRATO.GarroNex.BLL.User.CurrentThreadUserID);
            // With no delivery settings at all, the user is offered to create one. Declining, or
            // creating nothing, closes the dialog. Otherwise the list is loaded again, and this
            // repeats until at least one setting exists or the user gives up.
            if (oList.Count == 0)
            {
                if (Util.PromptYesNoFromLocaleKey(global::A.W.A(106555)) == DialogResult.Yes)
                {
                    //Roll into creation
                    NotifyDeliverySettingsForm f = new NotifyDeliverySettingsForm();
                    DialogResult r = f.ShowDialog();
                    if (!f.ChangesMade)
                    {
                        // Closing here leaves _ID empty, so the Closing handler reports Cancel to
                        // the caller.
                        Close();
                        return;
                    }

                    //Retry
                    RefreshData();
                    return;
                }
                else
                {
                    // Declining the prompt also closes the form, which reports Cancel because no
                    // ID was picked.
                    Close();
                    return;
                }
            }

            // Subscription must be assigned before the form loads, because RefreshData reads it
            // here.
            foreach (GARRATO.GarroNex.BLL.NotifyDeliverySettingPickList.NotifyDeliverySettingPickListInfo i in oList)
            {
                //Add only delivery methods not already in the subscription
                if (!_Subscription.ContainsDelivery(i.ID))
                    _comboSub.Items.Add(i.ID, i.Name);
            }

            // If every setting is already on the subscription, the combo is left empty and
            // disabled, so nothing can be picked.
            if (_comboSub.Items.Count > 0)
            {
                // Example: the user has three settings and the subscription already holds one, so
                // two items are added and the combo is enabled. If the subscription holds all
                // three, no item is added and the else branch disables the combo.
                _comboSub.Enabled = true;
            }
            else
            {
                _comboSub.Enabled = false;
            }


        }

        private void _comboSub_ValueChanged(object sender, EventArgs e)
        {
            // Records the picked delivery setting. This is the value the OK button hands back
            // through SelectedNotifySubscriptionDeliveryID.
            if (_comboSub.SelectedItem == null)
                return;
            // When ValueChanged fires with no selected item, the guard above returns, so _ID keeps
            // its last value rather than being cleared.
            _ID = (System.Guid)_comboSub.SelectedItem.DataValue;
        }


    }



}
