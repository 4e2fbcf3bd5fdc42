/*
 * Shows one memo's header and body read-only and lets the user reply to it, forward it, delete it
 * or run a report on it from a toolbar. The caller sets MemoToRead before showing the form. On
 * Load, the user's memo rights are checked, the text is filled in and the memo is flagged as read.
 * Load then adds the saved toolbar layout, plugin commands and report list. Toolbar clicks go to
 * one handler by tool key, and reply, forward and delete each close the form; Closing saves the
 * layout, and ChangesMade tells the caller whether the memo was deleted.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;
using Infragistics.Win.UltraWinToolbars;
namespace GarroNex{
/// <summary>
///dialog for reading and responding to memo's
/// </summary>
public class MemoReaderForm : System.Windows.Forms.Form {
    /// <summary>
    ///Initialize and layout GUI
    /// </summary>
    public MemoReaderForm(){InitializeComponent();}
    private System.Windows.Forms.CheckBox uCheckBox1;
    private System.Windows.Forms.ErrorProvider uErrorProvider;
    /// <summary>
    ///dispose of resources
    /// </summary>
    protected override void Dispose( bool disposing ){if(disposing&&components!=null)components.Dispose();base.Dispose(disposing);}
    private System.Windows.Forms.Panel MiddlePanel;
    private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager UltraToolbarsManager1;
    private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _ReaderForm_Toolbars_Dock_Area_Left;
    private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _ReaderForm_Toolbars_Dock_Area_Right;
    private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _ReaderForm_Toolbars_Dock_Area_Top;
    private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _ReaderForm_Toolbars_Dock_Area_Bottom;
    private Infragistics.Win.UltraWinEditors.UltraTextEditor uMemo;
    private Infragistics.Win.UltraWinEditors.UltraTextEditor uHeader;
    private System.ComponentModel.IContainer components=null;
    /// <summary>
    /// The memo shown and acted on; getMemo and the toolbar handler read its Header, Message,
    /// Viewed and ID.
    /// </summary>
    private MemoFetcher memoToRead;
    private bool _wasDeleted;
    /// <summary>
    /// Builds the layout: the header box sits above the body box in a panel that fills the area
    /// under the toolbar, and only the body is anchored to grow downward with the form. The toolbar
    /// holds the reply, forward and delete buttons and a popup menu whose list tool gets its
    /// entries from Load. Their keys are the strings matched in ToolbarEvent_Click and Load, so
    /// renaming one breaks those lookups.
    /// </summary>
    private void InitializeComponent(){
      this.components=new System.ComponentModel.Container();
      Infragistics.Win.Appearance appearance5=new Infragistics.Win.Appearance();
      Infragistics.Win.UltraWinToolbars.UltraToolbar _ReaderForm_Toolbars_0=new Infragistics.Win.UltraWinToolbars.UltraToolbar("ApplicationMenu");
      Infragistics.Win.UltraWinToolbars.PopupMenuTool _ReaderForm_Toolbars_Tool_0=new Infragistics.Win.UltraWinToolbars.PopupMenuTool("PopupMenuTool1");
      Infragistics.Win.UltraWinToolbars.ButtonTool _ReaderForm_Toolbars_Tool_1=new Infragistics.Win.UltraWinToolbars.ButtonTool("ReplyButton");
      Infragistics.Win.UltraWinToolbars.ButtonTool _ReaderForm_Toolbars_Tool_2=new Infragistics.Win.UltraWinToolbars.ButtonTool("ForwardButton");
      Infragistics.Win.UltraWinToolbars.ButtonTool _ReaderForm_Toolbars_Tool_3=new Infragistics.Win.UltraWinToolbars.ButtonTool("DeleteButton");
      Infragistics.Win.UltraWinToolbars.ButtonTool _ReaderForm_Toolbars_Tool_4=new Infragistics.Win.UltraWinToolbars.ButtonTool("ReplyButton");
      Infragistics.Win.Appearance appearance6=new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance7=new Infragistics.Win.Appearance();
      Infragistics.Win.UltraWinToolbars.ButtonTool _ReaderForm_Toolbars_Tool_5=new Infragistics.Win.UltraWinToolbars.ButtonTool("ForwardButton");
      Infragistics.Win.Appearance appearance8=new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance9=new Infragistics.Win.Appearance();
      Infragistics.Win.UltraWinToolbars.ButtonTool _ReaderForm_Toolbars_Tool_10=new Infragistics.Win.UltraWinToolbars.ButtonTool("DeleteButton");
      Infragistics.Win.Appearance appearance10=new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance11=new Infragistics.Win.Appearance();
      Infragistics.Win.UltraWinToolbars.PopupMenuTool _ReaderForm_Toolbars_Tool_11=new Infragistics.Win.UltraWinToolbars.PopupMenuTool("PopupMenuTool1");
      Infragistics.Win.Appearance appearance12=new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance13=new Infragistics.Win.Appearance();
      Infragistics.Win.UltraWinToolbars.ListTool _ReaderForm_Toolbars_Tool_12=new Infragistics.Win.UltraWinToolbars.ListTool("ReportListTool");
      Infragistics.Win.UltraWinToolbars.ListTool _ReaderForm_Toolbars_Tool_13=new Infragistics.Win.UltraWinToolbars.ListTool("ReportListTool");
      this.uCheckBox1=new System.Windows.Forms.CheckBox();
      this.MiddlePanel=new System.Windows.Forms.Panel();
      this.uHeader=new Infragistics.Win.UltraWinEditors.UltraTextEditor();
      this.uMemo=new Infragistics.Win.UltraWinEditors.UltraTextEditor();
      this.uErrorProvider=new System.Windows.Forms.ErrorProvider(this.components);
      this._ReaderForm_Toolbars_Dock_Area_Left=new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
      this.UltraToolbarsManager1=new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
      this._ReaderForm_Toolbars_Dock_Area_Right=new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
      this._ReaderForm_Toolbars_Dock_Area_Top=new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
      this._ReaderForm_Toolbars_Dock_Area_Bottom=new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();			
      this.MiddlePanel.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize) (this.uHeader)).BeginInit();
      ((System.ComponentModel.ISupportInitialize) (this.uMemo)).BeginInit();
      ((System.ComponentModel.ISupportInitialize) (this.uErrorProvider)).BeginInit();
      ((System.ComponentModel.ISupportInitialize) (this.UltraToolbarsManager1)).BeginInit();
      this.SuspendLayout();
      this.uCheckBox1.Location=new System.Drawing.Point(-336, 28);
      this.uCheckBox1.Name="uCheckBox1";
      this.uCheckBox1.Size=new System.Drawing.Size(196, 27);
      this.uCheckBox1.TabIndex=5;
      this.MiddlePanel.Controls.Add(this.uHeader);
      this.MiddlePanel.Controls.Add(this.uMemo);
      this.MiddlePanel.Dock=System.Windows.Forms.DockStyle.Fill;
      this.MiddlePanel.Location=new System.Drawing.Point(0, 43);
      this.MiddlePanel.Name="MiddlePanel";
      this.MiddlePanel.Size=new System.Drawing.Size(294, 214);
      this.MiddlePanel.TabIndex = 96;
      //
      // uHeader
      //
      this.uHeader.Anchor=((System.Windows.Forms.AnchorStyles) ((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)|System.Windows.Forms.AnchorStyles.Right));
      this.uHeader.BorderStyle=Infragistics.Win.UIElementBorderStyle.None;
      this.uHeader.Font=new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte) (0)));
      this.uHeader.Location=new System.Drawing.Point(10, 18);
      this.uHeader.Multiline=true;
      this.uHeader.Name="uHeader";
      this.uHeader.ReadOnly=true;
      this.uHeader.Scrollbars=System.Windows.Forms.ScrollBars.Vertical;
      this.uHeader.Size=new System.Drawing.Size(275, 74);
      this.uHeader.TabIndex=148;
      //
      // uMemo
      //
      this.uMemo.AlwaysInEditMode=true;
      this.uMemo.Anchor=((System.Windows.Forms.AnchorStyles) ((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)|System.Windows.Forms.AnchorStyles.Left)|System.Windows.Forms.AnchorStyles.Right)));
      appearance5.BackColor=System.Drawing.SystemColors.Window;
      appearance5.ForeColor=System.Drawing.SystemColors.WindowText;
      this.uMemo.Appearance=appearance5;
      this.uMemo.BackColor=System.Drawing.SystemColors.Window;
      this.uMemo.BorderStyle=Infragistics.Win.UIElementBorderStyle.None;
      this.uMemo.Location=new System.Drawing.Point(10, 92);
      this.uMemo.Multiline=true;
      this.uMemo.Name="uMemo";
      this.uMemo.ReadOnly=true;
      this.uMemo.Scrollbars=System.Windows.Forms.ScrollBars.Vertical;
      this.uMemo.Size=new System.Drawing.Size(275, 65);
      this.uMemo.TabIndex=93;
      //
      // uErrorProvider
      //
      this.uErrorProvider.ContainerControl=this;
      //
      // _ReaderForm_Toolbars_Dock_Area_Left
      //
      this._ReaderForm_Toolbars_Dock_Area_Left.AccessibleRole=System.Windows.Forms.AccessibleRole.Grouping;
      this._ReaderForm_Toolbars_Dock_Area_Left.BackColor=System.Drawing.SystemColors.Control;
      this._ReaderForm_Toolbars_Dock_Area_Left.DockedPosition=Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
      this._ReaderForm_Toolbars_Dock_Area_Left.ForeColor=System.Drawing.SystemColors.ControlText;
      this._ReaderForm_Toolbars_Dock_Area_Left.Location=new System.Drawing.Point(0, 43);
      this._ReaderForm_Toolbars_Dock_Area_Left.Name="_ReaderForm_Toolbars_Dock_Area_Left";
      this._ReaderForm_Toolbars_Dock_Area_Left.Size=new System.Drawing.Size(0, 214);
      this._ReaderForm_Toolbars_Dock_Area_Left.ToolbarsManager=this.UltraToolbarsManager1;
      //
      // UltraToolbarsManager1
      //
      this.UltraToolbarsManager1.DesignerFlags=1;
      this.UltraToolbarsManager1.DockWithinContainer=this;
      this.UltraToolbarsManager1.DockWithinContainerBaseType=typeof(System.Windows.Forms.Form);
      this.UltraToolbarsManager1.ShowFullMenusDelay=500;
      _ReaderForm_Toolbars_0.DockedColumn=0;
      _ReaderForm_Toolbars_0.DockedRow=0;
      _ReaderForm_Toolbars_0.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
                                                                                                           _ReaderForm_Toolbars_Tool_0,
                                                                                                           _ReaderForm_Toolbars_Tool_1,
                                                                                                           _ReaderForm_Toolbars_Tool_2,
                                                                                                           _ReaderForm_Toolbars_Tool_3});
      this.UltraToolbarsManager1.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
                                                                                                           _ReaderForm_Toolbars_0});
      this.UltraToolbarsManager1.ToolbarSettings.AllowCustomize=Infragistics.Win.DefaultableBoolean.False;
      this.UltraToolbarsManager1.ToolbarSettings.AllowFloating=Infragistics.Win.DefaultableBoolean.False;
      this.UltraToolbarsManager1.ToolbarSettings.AllowHiding=Infragistics.Win.DefaultableBoolean.False;
      appearance6.Image=Resource1.MemoRepliedTo32;
      _ReaderForm_Toolbars_Tool_4.SharedPropsInternal.AppearancesLarge.Appearance=appearance6;
      appearance7.Image=Resource1.MemoRepliedTo16;
      _ReaderForm_Toolbars_Tool_4.SharedPropsInternal.AppearancesSmall.Appearance=appearance7;
      _ReaderForm_Toolbars_Tool_4.SharedPropsInternal.Caption="ReplyButton";
      appearance8.Image=Resource1.MemoForwarded32;
      _ReaderForm_Toolbars_Tool_5.SharedPropsInternal.AppearancesLarge.Appearance=appearance8;
      appearance9.Image=Resource1.MemoForwarded16;
      _ReaderForm_Toolbars_Tool_5.SharedPropsInternal.AppearancesSmall.Appearance=appearance9;
      _ReaderForm_Toolbars_Tool_5.SharedPropsInternal.Caption="ForwardButton";
      appearance10.Image=Resource1.Delete32;
      _ReaderForm_Toolbars_Tool_10.SharedPropsInternal.AppearancesLarge.Appearance=appearance10;
      appearance11.Image=Resource1.Delete16;
      _ReaderForm_Toolbars_Tool_10.SharedPropsInternal.AppearancesSmall.Appearance=appearance11;
      _ReaderForm_Toolbars_Tool_10.SharedPropsInternal.Caption="DeleteButton";
      _ReaderForm_Toolbars_Tool_11.Settings.ToolDisplayStyle=Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
      appearance12.Image=Resource1.Print32;
      _ReaderForm_Toolbars_Tool_11.SharedPropsInternal.AppearancesLarge.Appearance=appearance12;
      appearance13.Image=Resource1.Print16;
      _ReaderForm_Toolbars_Tool_11.SharedPropsInternal.AppearancesSmall.Appearance=appearance13;
      _ReaderForm_Toolbars_Tool_11.SharedPropsInternal.Caption="PopupMenuTool1";
      _ReaderForm_Toolbars_Tool_11.SharedPropsInternal.DisplayStyle=Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.DefaultForToolType;
      _ReaderForm_Toolbars_Tool_11.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
                                                                                                      _ReaderForm_Toolbars_Tool_12});
      _ReaderForm_Toolbars_Tool_13.DisplayCheckmark=false;
      _ReaderForm_Toolbars_Tool_13.SharedPropsInternal.Caption="ReportListTool";
      this.UltraToolbarsManager1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
                                                                                                  _ReaderForm_Toolbars_Tool_4,
                                                                                                  _ReaderForm_Toolbars_Tool_5,
                                                                                                  _ReaderForm_Toolbars_Tool_10,
                                                                                                  _ReaderForm_Toolbars_Tool_11,
                                                                                                  _ReaderForm_Toolbars_Tool_13});
      this.UltraToolbarsManager1.UseLargeImagesOnToolbar=true;
      this.UltraToolbarsManager1.ToolClick+=new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.ToolbarEvent_Click);
      //
      // _ReaderForm_Toolbars_Dock_Area_Right
      //
      this._ReaderForm_Toolbars_Dock_Area_Right.AccessibleRole=System.Windows.Forms.AccessibleRole.Grouping;
      this._ReaderForm_Toolbars_Dock_Area_Right.BackColor=System.Drawing.SystemColors.Control;
      this._ReaderForm_Toolbars_Dock_Area_Right.DockedPosition=Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
      this._ReaderForm_Toolbars_Dock_Area_Right.ForeColor=System.Drawing.SystemColors.ControlText;
      this._ReaderForm_Toolbars_Dock_Area_Right.Location=new System.Drawing.Point(294, 43);
      this._ReaderForm_Toolbars_Dock_Area_Right.Name="_ReaderForm_Toolbars_Dock_Area_Right";
      this._ReaderForm_Toolbars_Dock_Area_Right.Size=new System.Drawing.Size(0, 214);
      this._ReaderForm_Toolbars_Dock_Area_Right.ToolbarsManager=this.UltraToolbarsManager1;
      //
      // _ReaderForm_Toolbars_Dock_Area_Top
      //
      this._ReaderForm_Toolbars_Dock_Area_Top.AccessibleRole=System.Windows.Forms.AccessibleRole.Grouping;
      this._ReaderForm_Toolbars_Dock_Area_Top.BackColor=System.Drawing.SystemColors.Control;
      this._ReaderForm_Toolbars_Dock_Area_Top.DockedPosition=Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
      this._ReaderForm_Toolbars_Dock_Area_Top.ForeColor=System.Drawing.SystemColors.ControlText;
      this._ReaderForm_Toolbars_Dock_Area_Top.Location=new System.Drawing.Point(0, 0);
      this._ReaderForm_Toolbars_Dock_Area_Top.Name="_ReaderForm_Toolbars_Dock_Area_Top";
      this._ReaderForm_Toolbars_Dock_Area_Top.Size=new System.Drawing.Size(294, 43);
      this._ReaderForm_Toolbars_Dock_Area_Top.ToolbarsManager=this.UltraToolbarsManager1;
      //
      // _ReaderForm_Toolbars_Dock_Area_Bottom
      //
      this._ReaderForm_Toolbars_Dock_Area_Bottom.AccessibleRole=System.Windows.Forms.AccessibleRole.Grouping;
      this._ReaderForm_Toolbars_Dock_Area_Bottom.BackColor=System.Drawing.SystemColors.Control;
      this._ReaderForm_Toolbars_Dock_Area_Bottom.DockedPosition=Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
      this._ReaderForm_Toolbars_Dock_Area_Bottom.ForeColor=System.Drawing.SystemColors.ControlText;
      this._ReaderForm_Toolbars_Dock_Area_Bottom.Location=new System.Drawing.Point(0, 257);
      this._ReaderForm_Toolbars_Dock_Area_Bottom.Name="_ReaderForm_Toolbars_Dock_Area_Bottom";
      this._ReaderForm_Toolbars_Dock_Area_Bottom.Size=new System.Drawing.Size(294, 0);
      this._ReaderForm_Toolbars_Dock_Area_Bottom.ToolbarsManager=this.UltraToolbarsManager1;
      //
      // MemoReaderForm
      //
      this.AutoScaleBaseSize=new System.Drawing.Size(6, 15);
      this.ClientSize=new System.Drawing.Size(294, 257);
      this.Controls.Add(this.MiddlePanel);
      this.Controls.Add(this.uCheckBox1);
      this.Controls.Add(this._ReaderForm_Toolbars_Dock_Area_Left);
      this.Controls.Add(this._ReaderForm_Toolbars_Dock_Area_Right);
      this.Controls.Add(this._ReaderForm_Toolbars_Dock_Area_Bottom);
      this.Controls.Add(this._ReaderForm_Toolbars_Dock_Area_Top);
      this.MinimumSize=new System.Drawing.Size(306, 294);
      this.Name="MemoReaderForm";
      this.ShowInTaskbar=false;
      this.SizeGripStyle=System.Windows.Forms.SizeGripStyle.Show;
      this.Closing += new System.ComponentModel.CancelEventHandler(this.MemoReaderForm_Closing);
      this.Load += new System.EventHandler(this.MemoReaderForm_Load);
      this.MiddlePanel.ResumeLayout(false);
      this.MiddlePanel.PerformLayout();
      ((System.ComponentModel.ISupportInitialize) (this.uHeader)).EndInit();
      ((System.ComponentModel.ISupportInitialize) (this.uMemo)).EndInit();
      ((System.ComponentModel.ISupportInitialize) (this.uErrorProvider)).EndInit();
      ((System.ComponentModel.ISupportInitialize) (this.UltraToolbarsManager1)).EndInit();
      this.ResumeLayout(false);

    }

    //loading / closing
    private void MemoReaderForm_Load(object sender, System.EventArgs e){
      // The wait cursor is not reset on the refusal path, which returns early.
      Cursor.Current=Cursors.WaitCursor;
      // The form stays hidden while rights are checked and the toolbar is built, and is shown
      // again at the end of Load.
      Visible=false;
      Icon=Resource1.Memo16icon;

      // Runs before getMemo, so a user without read rights never marks the memo as read; Close
      // here still lets Closing save the layout.
      if(AyaBizUtils.Right("Object.Memo")<(int)SecurityLevelTypes.ReadOnly){
        // The denial text is a localized format string, with the localized memo title put into its
        // placeholder.
        DialogResult t=MessageBox.Show(
          string.Format(Util._ControlText.GetLocalizedText("AccessDenyMsg1"),
          Util._ControlText.GetLocalizedText("TitleMemo")));
        Close();
        return;
      }else{
        getMemo();
      }

      // Saved customization is applied before the plugin and report tools are added.
      Util.LoadFormCustomization("MemoReaderForm",this, UltraToolbarsManager1, false );
      //Add any plugin commands to the tools menu
      Util.PluginInsertMenu(this.UltraToolbarsManager1,new Util.PluginMenuOptionData(true,
        RootObjectTypes.Memo,
        this.memoToRead,null));

      //Get the reports
      if(AyaBizUtils.Right("Object.Report")<(int)SecurityLevelTypes.ReadOnly)
        UltraToolbarsManager1.Tools["PopupMenuTool1"].SharedProps.Visible=false;
      else{
        UltraToolbarsManager1.Tools["PopupMenuTool1"].SharedProps.Visible=true;
        // Both the summary and the detailed report keys are listed, but ToolbarEvent_Click acts
        // only on summary entries.
        Util.ReportFillList(UltraToolbarsManager1.Tools["ReportListTool"],MemoList.ReportKey,MemoList.DetailedReportKey);
      }
      // Localization runs after the plugin and report tools are in the toolbar.
      Util.LocalizeHelperInsertMenu(UltraToolbarsManager1,this);
      Util.Localize(this);

      Cursor.Current=Cursors.Default;
      Visible=true;
    }
    private void MemoReaderForm_Closing(object sender, System.ComponentModel.CancelEventArgs e){
      // Saves the toolbar layout under the same form key that Load restores from.
      Util.SaveFormCustomization("MemoReaderForm",this,UltraToolbarsManager1,false);
    }
    //business logic
    private void getMemo(){
      uHeader.Text=memoToRead.Header;
      uMemo.Text=memoToRead.Message;
      // The read flag is only written when the memo is not yet viewed, so reopening a read memo
      // makes no extra call.
      if(!memoToRead.Viewed)  //flag as viewed/read
        Memo.FlagMessageRead(memoToRead.ID);
    }
    /// <summary>
    /// Dispatches on the clicked tool's key; keys not listed here, such as the popup menu itself,
    /// do nothing in this handler.
    /// </summary>
    private void ToolbarEvent_Click( object sender, ToolClickEventArgs e ) {
      switch(e.Tool.Key){
        case "ReplyButton":
          MemoComposerForm mcf;
          mcf=new MemoComposerForm();
          mcf.MemoToEdit=memoToRead.ReplyForward(false); //reply
          mcf.Visible=false;
          mcf.ShowDialog();
          if(mcf.ChangesMade)//if send, mark as replied to
            Memo.FlagMessageReplied(memoToRead.ID);
          // The reader closes after the composer whether or not anything was sent.
          Close();
          break;
        case "ForwardButton":
          MemoComposerForm mcf1;
          mcf1=new MemoComposerForm();
          mcf1.MemoToEdit=memoToRead.ReplyForward(true); //forward
          mcf1.Visible=false;
          DialogResult r=mcf1.ShowDialog();
          // A forwarded memo is recorded with the same replied flag as a reply; nothing is flagged
          // if the composer closes without changes.
          if(mcf1.ChangesMade)//if send, mark as replied to
            Memo.FlagMessageReplied(memoToRead.ID);
          Close();
          break;
        case "DeleteButton":
          // The memo is deleted at once, with no confirmation, and the form closes.
          Memo.DeleteItem(memoToRead.ID);
          // Set before Close, so ChangesMade already reads true when the caller checks it after
          // the form closes.
          _wasDeleted=true;
          Close();
          break;
        case "ReportListTool":
          // Only summary reports are run here with a one-item list of this memo.
          if(Util.ReportHandleToolClickIsSummary(e.Tool))
            Util.ReportHandleToolClick(e.Tool,MemoList.ReportKey,
              MemoList.GetListForSingleItem(memoToRead.ID));
          //refresh list in case an edit or delete report
          Util.ReportFillList(UltraToolbarsManager1.Tools["ReportListTool"],MemoList.ReportKey,MemoList.DetailedReportKey);
        break;//end report handling
      }//switch
    }//void
    //props
    /// <summary>
    /// The Memo fetcher to read
    /// </summary>
    public MemoFetcher MemoToRead{
      // Must be set before the form is shown: getMemo and every toolbar action dereference
      // memoToRead.
      set {memoToRead=value;}
    }
    /// <summary>
    /// Return Changes made flag
    /// </summary>
    public bool ChangesMade{
      // True only after a delete from this form; replies and forwards leave it false.
      get {return _wasDeleted;}
    }
  }
}
