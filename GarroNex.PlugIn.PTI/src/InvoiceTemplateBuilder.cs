/*
 * Presents a dialog for editing eight invoice template strings held on a PTIDataEx object, one
 * multiline editor per section. Load copies each template property into its editor, and OK copies
 * every editor back; Cancel closes without writing. Entering an editor makes it the insertion
 * target in mCurrentEditor and leaves only that section's tag menu visible on the toolbar.
 * Clicking a tag tool inserts its key text at the caret of that editor, while the Defaults and
 * Clear tools overwrite the editors' text.
 */
using System;
using System.Windows.Forms;

namespace GarroNex.PlugIn.PTI
{
    /// <summary>
    /// Summary description for InvoiceTemplateBuilder.
    /// </summary>
    public class InvoiceTemplateBuilder : System.Windows.Forms.Form
    {
        /// <summary>
        /// Owns every toolbar and menu tool. UItem_Enter looks tools up here by key string, such as
        /// Tools["popupMenuTool6"], and ToolClick reads the clicked tool's Key to decide what to
        /// do.
        /// </summary>
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager ultraToolbarsManager1;
        private System.Windows.Forms.Panel leftdock;
        /// <summary>
        /// The four dock areas host the toolbar at the form's edges. Only the top one has height
        /// (23), which is why leftdock starts at y 23 and fills the rest.
        /// </summary>
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _leftdock_Toolbars_Dock_Area_Left;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _leftdock_Toolbars_Dock_Area_Right;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _leftdock_Toolbars_Dock_Area_Top;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _leftdock_Toolbars_Dock_Area_Bottom;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor edInvoiceHeaderTemplate;
        private Infragistics.Win.Misc.UltraLabel ultraLabel1;
        private Label Label5;
        private Infragistics.Win.Misc.UltraLabel ultraLabel3;
        private Button cmdOK;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor edInvoiceFooterTemplate;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor edInvoiceUnitTemplate;
        private Infragistics.Win.Misc.UltraLabel ultraLabel5;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor edInvoiceServiceTemplate;
        private Infragistics.Win.Misc.UltraLabel ultraLabel6;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor edInvoiceTravelTemplate;
        private Infragistics.Win.Misc.UltraLabel ultraLabel7;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor edInvoiceOutsideServiceTemplate;
        private Infragistics.Win.Misc.UltraLabel ultraLabel9;
        private Infragistics.Win.Misc.UltraLabel ultraLabel8;
        private Infragistics.Win.Misc.UltraLabel lblLoanItem;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor edInvoiceLoanItemTemplate;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor edInvoiceMiscExpenseTemplate;
        private Button btnCancel;
        // Required designer variable.
        private System.ComponentModel.IContainer components;
        #region Main  
        /// <summary>
        /// The data object is passed in by the caller and edited in place. Changes are visible to
        /// the caller only after OK.
        /// </summary>
        private PTIDataEx mQDat;
        /// <summary>
        /// Keeps a reference to QDat rather than a copy, so the writes in cmdOk_Click land on the
        /// caller's object.
        /// </summary>
        public InvoiceTemplateBuilder(PTIDataEx QDat)
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();
            // Nothing reads the reference until Load, so a null argument fails there, not here.
            mQDat=QDat;
            btnCancel.Image = Util.AyaImage("Cancel");
            // The images are set after InitializeComponent because the buttons do not exist before
            // it runs.
            cmdOK.Image = Util.AyaImage("OK");	

        }
        #endregion Main  

        #region Dispose  

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            // disposing is true when called through Dispose(); only then are the designer
            // components, including the toolbars manager, released.
            if( disposing )
            {
                if(components != null)
                    components.Dispose();
            }
            base.Dispose( disposing );
        }
        #endregion Dispose  
        #region Web Form Designer generated code

        /// <summary>
        /// Dock order is the reverse of the Controls.Add order on leftdock: ultraLabel1, added
        /// second to last, sits at the top at (0,0), with the header editor below it at (0,32). The
        /// Name strings given to the editors, such as "InvoiceHeaderTemplate", are what UItem_Enter
        /// switches on, so renaming one here leaves that section without a tag menu. Each editor's
        /// context menu key matches the key UItem_Enter makes visible for it.
        /// </summary>
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container ();
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar10 = new Infragistics.Win.UltraWinToolbars.UltraToolbar ("Editor");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool ("popupMenuTool1");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool2 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool ("popupMenuTool3");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool3 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool ("popupMenuTool6");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool4 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool ("popupMenuTool13");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool5 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool ("popupMenuTool12");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool6 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool ("popupMenuTool10");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool7 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool ("popupMenuTool11");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool8 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool ("popupMenuTool9");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("DefaultsButtonTool");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("ClearButtonTool");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool9 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool ("popupMenuTool1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool3 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#HEADER_FIELD_1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool4 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#HEADER_FIELD_2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool5 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#HEADER_FIELD_3");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool6 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#HEADER_FIELD_4");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool7 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#HEADER_FIELD_5");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool8 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#HEADER_FIELD_6");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool9 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#HEADER_FIELD_7");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool10 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#HEADER_FIELD_8");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool11 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#HEADER_FIELD_9");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool10 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool ("popupMenuTool3");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool12 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#FOOTER_FIELD_1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool13 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#FOOTER_FIELD_2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool14 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#FOOTER_FIELD_3");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool15 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#FOOTER_FIELD_4");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool16 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#FOOTER_FIELD_5");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool17 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#HEADER_FIELD_6");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool18 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#HEADER_FIELD_2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool19 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#HEADER_FIELD_1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool20 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#HEADER_FIELD_8");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool21 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#HEADER_FIELD_4");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool22 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#HEADER_FIELD_3");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool23 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#HEADER_FIELD_9");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool24 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#HEADER_FIELD_5");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool25 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#HEADER_FIELD_7");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool11 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool ("popupMenuTool6");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool26 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#UNIT_FIELD_1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool27 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#UNIT_FIELD_2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool28 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#UNIT_FIELD_3");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool29 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#UNIT_FIELD_4");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool30 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#UNIT_FIELD_5");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool31 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#UNIT_FIELD_6");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool32 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#UNIT_FIELD_1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool33 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#UNIT_FIELD_2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool34 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#UNIT_FIELD_3");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool35 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#UNIT_FIELD_4");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool36 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#UNIT_FIELD_5");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool37 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#UNIT_FIELD_6");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool38 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#FOOTER_FIELD_1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool39 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#FOOTER_FIELD_2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool40 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#FOOTER_FIELD_3");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool41 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#FOOTER_FIELD_4");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool42 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#FOOTER_FIELD_5");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool12 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool ("popupMenuTool13");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool43 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#SERVICE_FIELD_1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool44 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#SERVICE_FIELD_2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool45 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#SERVICE_FIELD_3");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool46 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#SERVICE_FIELD_4");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool47 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#SERVICE_FIELD_5");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool48 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#SERVICE_FIELD_6");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool49 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#SERVICE_FIELD_7");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool13 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool ("popupMenuTool12");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool50 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#TRAVEL_FIELD_1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool51 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#TRAVEL_FIELD_2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool52 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#TRAVEL_FIELD_3");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool53 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#TRAVEL_FIELD_4");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool54 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#TRAVEL_FIELD_5");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool55 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#TRAVEL_FIELD_6");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool56 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#TRAVEL_FIELD_7");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool57 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#TRAVEL_FIELD_8");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool14 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool ("popupMenuTool10");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool58 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#OUTSIDE_SERVICE_FIELD_1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool59 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#OUTSIDE_SERVICE_FIELD_2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool60 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#OUTSIDE_SERVICE_FIELD_3");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool61 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#OUTSIDE_SERVICE_FIELD_4");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool62 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#OUTSIDE_SERVICE_FIELD_5");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool15 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool ("popupMenuTool11");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool63 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#MISC_EXPENSE_FIELD_1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool64 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#MISC_EXPENSE_FIELD_2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool65 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#MISC_EXPENSE_FIELD_3");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool66 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#MISC_EXPENSE_FIELD_4");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool16 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool ("popupMenuTool9");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool67 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#LOAN_ITEM_FIELD_1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool68 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#LOAN_ITEM_FIELD_2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool69 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#LOAN_ITEM_FIELD_3");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool70 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#LOAN_ITEM_FIELD_4");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool71 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#LOAN_ITEM_FIELD_5");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool72 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#SERVICE_FIELD_1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool73 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#SERVICE_FIELD_2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool74 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#SERVICE_FIELD_3");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool75 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#SERVICE_FIELD_4");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool76 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#SERVICE_FIELD_5");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool77 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#SERVICE_FIELD_6");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool78 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#SERVICE_FIELD_7");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool79 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#TRAVEL_FIELD_1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool80 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#TRAVEL_FIELD_2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool81 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#TRAVEL_FIELD_3");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool82 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#TRAVEL_FIELD_4");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool83 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#TRAVEL_FIELD_5");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool84 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#TRAVEL_FIELD_6");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool85 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#TRAVEL_FIELD_7");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool86 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#TRAVEL_FIELD_8");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool87 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#OUTSIDE_SERVICE_FIELD_1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool88 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#OUTSIDE_SERVICE_FIELD_2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool89 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#OUTSIDE_SERVICE_FIELD_3");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool90 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#OUTSIDE_SERVICE_FIELD_4");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool91 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#OUTSIDE_SERVICE_FIELD_5");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool92 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#MISC_EXPENSE_FIELD_1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool93 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#MISC_EXPENSE_FIELD_2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool94 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#MISC_EXPENSE_FIELD_3");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool95 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#MISC_EXPENSE_FIELD_4");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool96 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#LOAN_ITEM_FIELD_1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool97 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#LOAN_ITEM_FIELD_2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool98 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#LOAN_ITEM_FIELD_3");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool99 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#LOAN_ITEM_FIELD_4");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool100 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("#LOAN_ITEM_FIELD_5");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool101 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("DefaultsButtonTool");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool102 = new Infragistics.Win.UltraWinToolbars.ButtonTool ("ClearButtonTool");
            Infragistics.Win.Appearance appearance35 = new Infragistics.Win.Appearance ();
            Infragistics.Win.Appearance appearance30 = new Infragistics.Win.Appearance ();
            Infragistics.Win.Appearance appearance32 = new Infragistics.Win.Appearance ();
            Infragistics.Win.Appearance appearance33 = new Infragistics.Win.Appearance ();
            Infragistics.Win.Appearance appearance31 = new Infragistics.Win.Appearance ();
            Infragistics.Win.Appearance appearance34 = new Infragistics.Win.Appearance ();
            Infragistics.Win.Appearance appearance37 = new Infragistics.Win.Appearance ();
            Infragistics.Win.Appearance appearance36 = new Infragistics.Win.Appearance ();
            ultraToolbarsManager1 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager (components);
            edInvoiceFooterTemplate = new Infragistics.Win.UltraWinEditors.UltraTextEditor ();
            edInvoiceHeaderTemplate = new Infragistics.Win.UltraWinEditors.UltraTextEditor ();
            edInvoiceUnitTemplate = new Infragistics.Win.UltraWinEditors.UltraTextEditor ();
            edInvoiceServiceTemplate = new Infragistics.Win.UltraWinEditors.UltraTextEditor ();
            edInvoiceTravelTemplate = new Infragistics.Win.UltraWinEditors.UltraTextEditor ();
            edInvoiceOutsideServiceTemplate = new Infragistics.Win.UltraWinEditors.UltraTextEditor ();
            edInvoiceMiscExpenseTemplate = new Infragistics.Win.UltraWinEditors.UltraTextEditor ();
            edInvoiceLoanItemTemplate = new Infragistics.Win.UltraWinEditors.UltraTextEditor ();
            leftdock = new Panel ();
            btnCancel = new Button ();
            lblLoanItem = new Infragistics.Win.Misc.UltraLabel ();
            ultraLabel8 = new Infragistics.Win.Misc.UltraLabel ();
            ultraLabel9 = new Infragistics.Win.Misc.UltraLabel ();
            ultraLabel7 = new Infragistics.Win.Misc.UltraLabel ();
            ultraLabel6 = new Infragistics.Win.Misc.UltraLabel ();
            ultraLabel5 = new Infragistics.Win.Misc.UltraLabel ();
            ultraLabel3 = new Infragistics.Win.Misc.UltraLabel ();
            Label5 = new Label ();
            ultraLabel1 = new Infragistics.Win.Misc.UltraLabel ();
            cmdOK = new Button ();
            _leftdock_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea ();
            _leftdock_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea ();
            _leftdock_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea ();
            _leftdock_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea ();
            ( (System.ComponentModel.ISupportInitialize)(ultraToolbarsManager1) ).BeginInit ();
            ( (System.ComponentModel.ISupportInitialize)(edInvoiceFooterTemplate) ).BeginInit ();
            ( (System.ComponentModel.ISupportInitialize)(edInvoiceHeaderTemplate) ).BeginInit ();
            ( (System.ComponentModel.ISupportInitialize)(edInvoiceUnitTemplate) ).BeginInit ();
            ( (System.ComponentModel.ISupportInitialize)(edInvoiceServiceTemplate) ).BeginInit ();
            ( (System.ComponentModel.ISupportInitialize)(edInvoiceTravelTemplate) ).BeginInit ();
            ( (System.ComponentModel.ISupportInitialize)(edInvoiceOutsideServiceTemplate) ).BeginInit ();
            ( (System.ComponentModel.ISupportInitialize)(edInvoiceMiscExpenseTemplate) ).BeginInit ();
            ( (System.ComponentModel.ISupportInitialize)(edInvoiceLoanItemTemplate) ).BeginInit ();
            leftdock.SuspendLayout ();
            this.SuspendLayout ();
            // 
            // ultraToolbarsManager1
            // 
            this.ultraToolbarsManager1.DesignerFlags = 1;
            this.ultraToolbarsManager1.DockWithinContainer = this;
            this.ultraToolbarsManager1.DockWithinContainerBaseType = typeof (System.Windows.Forms.Form);
            this.ultraToolbarsManager1.ShowFullMenusDelay = 500;
            ultraToolbar10.DockedColumn = 0;
            ultraToolbar10.DockedRow = 0;
            ((Infragistics.Win.UltraWinToolbars.UltraToolbarBase)(ultraToolbar10)).NonInheritedTools.AddRange (new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            popupMenuTool1,
            popupMenuTool2,
            popupMenuTool3,
            popupMenuTool4,
            popupMenuTool5,
            popupMenuTool6,
            popupMenuTool7,
            popupMenuTool8,
            buttonTool1,
            buttonTool2});
            ultraToolbar10.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            ultraToolbar10.Settings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
            ultraToolbar10.Text = "Editor";
            this.ultraToolbarsManager1.Toolbars.AddRange (new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar10});
            popupMenuTool9.SharedPropsInternal.Caption = "Label";
            popupMenuTool9.Tools.AddRange (new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool3,
            buttonTool4,
            buttonTool5,
            buttonTool6,
            buttonTool7,
            buttonTool8,
            buttonTool9,
            buttonTool10,
            buttonTool11});
            popupMenuTool10.SharedPropsInternal.Caption = "Description";
            popupMenuTool10.Tools.AddRange (new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool12,
            buttonTool13,
            buttonTool14,
            buttonTool15,
            buttonTool16});
            buttonTool17.SharedPropsInternal.Caption = "Header Field 6";
            buttonTool18.SharedPropsInternal.Caption = "Header Field 2";
            buttonTool19.SharedPropsInternal.Caption = "Header Field 1";
            buttonTool20.SharedPropsInternal.Caption = "Header Field 8";
            buttonTool21.SharedPropsInternal.Caption = "Header Field 4";
            buttonTool22.SharedPropsInternal.Caption = "Header Field 3";
            buttonTool23.SharedPropsInternal.Caption = "Header Field 9";
            buttonTool24.SharedPropsInternal.Caption = "Header Field 5";
            buttonTool25.SharedPropsInternal.Caption = "Header Field 7";
            popupMenuTool11.SharedPropsInternal.Caption = "Unit";
            popupMenuTool11.Tools.AddRange (new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool26,
            buttonTool27,
            buttonTool28,
            buttonTool29,
            buttonTool30,
            buttonTool31});
            buttonTool32.SharedPropsInternal.Caption = "Unit Field 1";
            buttonTool33.SharedPropsInternal.Caption = "Unit Field 2";
            buttonTool34.SharedPropsInternal.Caption = "Unit Field 3";
            buttonTool35.SharedPropsInternal.Caption = "Unit Field 4";
            buttonTool36.SharedPropsInternal.Caption = "Unit Field 5";
            buttonTool37.SharedPropsInternal.Caption = "Unit Field 6";
            buttonTool38.SharedPropsInternal.Caption = "Footer Field 1";
            buttonTool39.SharedPropsInternal.Caption = "Footer Field 2";
            buttonTool40.SharedPropsInternal.Caption = "Footer Field 3";
            buttonTool41.SharedPropsInternal.Caption = "Footer Field 4";
            buttonTool42.SharedPropsInternal.Caption = "Footer Field 5";
            popupMenuTool12.SharedPropsInternal.Caption = "Service";
            popupMenuTool12.Tools.AddRange (new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool43,
            buttonTool44,
            buttonTool45,
            buttonTool46,
            buttonTool47,
            buttonTool48,
            buttonTool49});
            popupMenuTool13.SharedPropsInternal.Caption = "Travel";
            popupMenuTool13.Tools.AddRange (new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool50,
            buttonTool51,
            buttonTool52,
            buttonTool53,
            buttonTool54,
            buttonTool55,
            buttonTool56,
            buttonTool57});
            popupMenuTool14.SharedPropsInternal.Caption = "Outside Service";
            popupMenuTool14.Tools.AddRange (new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool58,
            buttonTool59,
            buttonTool60,
            buttonTool61,
            buttonTool62});
            popupMenuTool15.SharedPropsInternal.Caption = "Misc Expense";
            popupMenuTool15.Tools.AddRange (new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool63,
            buttonTool64,
            buttonTool65,
            buttonTool66});
            popupMenuTool16.SharedPropsInternal.Caption = "Loan Item";
            popupMenuTool16.Tools.AddRange (new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool67,
            buttonTool68,
            buttonTool69,
            buttonTool70,
            buttonTool71});
            buttonTool72.SharedPropsInternal.Caption = "Item Field 1";
            buttonTool73.SharedPropsInternal.Caption = "Item Field 2";
            buttonTool74.SharedPropsInternal.Caption = "Item Field 3";
            buttonTool75.SharedPropsInternal.Caption = "Service Field 4";
            buttonTool76.SharedPropsInternal.Caption = "Item Field 4";
            buttonTool77.SharedPropsInternal.Caption = "Item Field 5";
            buttonTool78.SharedPropsInternal.Caption = "Item Field 6";
            buttonTool79.SharedPropsInternal.Caption = "Item Field 1";
            buttonTool80.SharedPropsInternal.Caption = "Item Field 2";
            buttonTool81.SharedPropsInternal.Caption = "Item Field 3";
            buttonTool82.SharedPropsInternal.Caption = "Travel Field 4";
            buttonTool83.SharedPropsInternal.Caption = "Item Field 4";
            buttonTool84.SharedPropsInternal.Caption = "Item Field 5";
            buttonTool85.SharedPropsInternal.Caption = "Travel Field 7";
            buttonTool86.SharedPropsInternal.Caption = "Item Field 6";
            buttonTool87.SharedPropsInternal.Caption = "Outside Service Field 1";
            buttonTool88.SharedPropsInternal.Caption = "Outside Service Field 2";
            buttonTool89.SharedPropsInternal.Caption = "Outside Service Field 3";
            buttonTool90.SharedPropsInternal.Caption = "Outside Service Field 4";
            buttonTool91.SharedPropsInternal.Caption = "Item Field 7";
            buttonTool92.SharedPropsInternal.Caption = "Item Field 8";
            buttonTool93.SharedPropsInternal.Caption = "Misc Expense Field 2";
            buttonTool94.SharedPropsInternal.Caption = "Misc Expense Field 3";
            buttonTool95.SharedPropsInternal.Caption = "Item Field 4";
            buttonTool96.SharedPropsInternal.Caption = "Loan Item Field 1";
            buttonTool97.SharedPropsInternal.Caption = "Item Field 8";
            buttonTool98.SharedPropsInternal.Caption = "Loan Item Field 3";
            buttonTool99.SharedPropsInternal.Caption = "Loan Item Field 4";
            buttonTool100.SharedPropsInternal.Caption = "Item Field 7";
            buttonTool101.SharedPropsInternal.Caption = "Defaults";
            buttonTool101.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            buttonTool102.SharedPropsInternal.Caption = "Clear";
            buttonTool102.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            this.ultraToolbarsManager1.Tools.AddRange (new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            popupMenuTool9,
            popupMenuTool10,
            buttonTool17,
            buttonTool18,
            buttonTool19,
            buttonTool20,
            buttonTool21,
            buttonTool22,
            buttonTool23,
            buttonTool24,
            buttonTool25,
            popupMenuTool11,
            buttonTool32,
            buttonTool33,
            buttonTool34,
            buttonTool35,
            buttonTool36,
            buttonTool37,
            buttonTool38,
            buttonTool39,
            buttonTool40,
            buttonTool41,
            buttonTool42,
            popupMenuTool12,
            popupMenuTool13,
            popupMenuTool14,
            popupMenuTool15,
            popupMenuTool16,
            buttonTool72,
            buttonTool73,
            buttonTool74,
            buttonTool75,
            buttonTool76,
            buttonTool77,
            buttonTool78,
            buttonTool79,
            buttonTool80,
            buttonTool81,
            buttonTool82,
            buttonTool83,
            buttonTool84,
            buttonTool85,
            buttonTool86,
            buttonTool87,
            buttonTool88,
            buttonTool89,
            buttonTool90,
            buttonTool91,
            buttonTool92,
            buttonTool93,
            buttonTool94,
            buttonTool95,
            buttonTool96,
            buttonTool97,
            buttonTool98,
            buttonTool99,
            buttonTool100,
            buttonTool101,
            buttonTool102});
            this.ultraToolbarsManager1.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler (this.ultraToolbarsManager1_ToolClick);
            // 
            // edInvoiceFooterTemplate
            // 
            this.edInvoiceFooterTemplate.AcceptsReturn = true;
            this.edInvoiceFooterTemplate.AcceptsTab = true;
            this.ultraToolbarsManager1.SetContextMenuUltra (this.edInvoiceFooterTemplate, "popupMenuTool3");
            this.edInvoiceFooterTemplate.Dock = System.Windows.Forms.DockStyle.Top;
            this.edInvoiceFooterTemplate.Location = new System.Drawing.Point (0, 135);
            this.edInvoiceFooterTemplate.Multiline = true;
            this.edInvoiceFooterTemplate.Name = "InvoiceFooterTemplate";
            this.edInvoiceFooterTemplate.Scrollbars = System.Windows.Forms.ScrollBars.Vertical;
            this.edInvoiceFooterTemplate.Size = new System.Drawing.Size (762, 42);
            this.edInvoiceFooterTemplate.TabIndex = 4;
            this.edInvoiceFooterTemplate.Text = "ultraTextEditor1";
            this.edInvoiceFooterTemplate.Enter += new System.EventHandler (this.UItem_Enter);
            // 
            // edInvoiceHeaderTemplate
            // 
            this.edInvoiceHeaderTemplate.AcceptsReturn = true;
            this.edInvoiceHeaderTemplate.AcceptsTab = true;
            this.ultraToolbarsManager1.SetContextMenuUltra (this.edInvoiceHeaderTemplate, "popupMenuTool1");
            this.edInvoiceHeaderTemplate.Dock = System.Windows.Forms.DockStyle.Top;
            this.edInvoiceHeaderTemplate.Location = new System.Drawing.Point (0, 32);
            this.edInvoiceHeaderTemplate.Multiline = true;
            this.edInvoiceHeaderTemplate.Name = "InvoiceHeaderTemplate";
            this.edInvoiceHeaderTemplate.Scrollbars = System.Windows.Forms.ScrollBars.Vertical;
            this.edInvoiceHeaderTemplate.Size = new System.Drawing.Size (762, 42);
            this.edInvoiceHeaderTemplate.TabIndex = 1;
            this.edInvoiceHeaderTemplate.Enter += new System.EventHandler (this.UItem_Enter);
            // 
            // edInvoiceUnitTemplate
            // 
            this.edInvoiceUnitTemplate.AcceptsReturn = true;
            this.edInvoiceUnitTemplate.AcceptsTab = true;
            this.ultraToolbarsManager1.SetContextMenuUltra (this.edInvoiceUnitTemplate, "popupMenuTool6");
            this.edInvoiceUnitTemplate.Dock = System.Windows.Forms.DockStyle.Top;
            this.edInvoiceUnitTemplate.Location = new System.Drawing.Point (0, 202);
            this.edInvoiceUnitTemplate.Multiline = true;
            this.edInvoiceUnitTemplate.Name = "InvoiceUnitTemplate";
            this.edInvoiceUnitTemplate.Scrollbars = System.Windows.Forms.ScrollBars.Vertical;
            this.edInvoiceUnitTemplate.Size = new System.Drawing.Size (762, 41);
            this.edInvoiceUnitTemplate.TabIndex = 35;
            this.edInvoiceUnitTemplate.Enter += new System.EventHandler (this.UItem_Enter);
            // 
            // edInvoiceServiceTemplate
            // 
            this.edInvoiceServiceTemplate.AcceptsReturn = true;
            this.edInvoiceServiceTemplate.AcceptsTab = true;
            this.ultraToolbarsManager1.SetContextMenuUltra (this.edInvoiceServiceTemplate, "popupMenuTool13");
            this.edInvoiceServiceTemplate.Dock = System.Windows.Forms.DockStyle.Top;
            this.edInvoiceServiceTemplate.Location = new System.Drawing.Point (0, 269);
            this.edInvoiceServiceTemplate.Multiline = true;
            this.edInvoiceServiceTemplate.Name = "InvoiceServiceTemplate";
            this.edInvoiceServiceTemplate.Scrollbars = System.Windows.Forms.ScrollBars.Vertical;
            this.edInvoiceServiceTemplate.Size = new System.Drawing.Size (762, 41);
            this.edInvoiceServiceTemplate.TabIndex = 37;
            this.edInvoiceServiceTemplate.Enter += new System.EventHandler (this.UItem_Enter);
            // 
            // edInvoiceTravelTemplate
            // 
            this.edInvoiceTravelTemplate.AcceptsReturn = true;
            this.edInvoiceTravelTemplate.AcceptsTab = true;
            this.ultraToolbarsManager1.SetContextMenuUltra (this.edInvoiceTravelTemplate, "popupMenuTool12");
            this.edInvoiceTravelTemplate.Dock = System.Windows.Forms.DockStyle.Top;
            this.edInvoiceTravelTemplate.Location = new System.Drawing.Point (0, 336);
            this.edInvoiceTravelTemplate.Multiline = true;
            this.edInvoiceTravelTemplate.Name = "InvoiceTravelTemplate";
            this.edInvoiceTravelTemplate.Scrollbars = System.Windows.Forms.ScrollBars.Vertical;
            this.edInvoiceTravelTemplate.Size = new System.Drawing.Size (762, 41);
            this.edInvoiceTravelTemplate.TabIndex = 39;
            this.edInvoiceTravelTemplate.Enter += new System.EventHandler (this.UItem_Enter);
            // 
            // edInvoiceOutsideServiceTemplate
            // 
            this.edInvoiceOutsideServiceTemplate.AcceptsReturn = true;
            this.edInvoiceOutsideServiceTemplate.AcceptsTab = true;
            this.ultraToolbarsManager1.SetContextMenuUltra (this.edInvoiceOutsideServiceTemplate, "popupMenuTool10");
            this.edInvoiceOutsideServiceTemplate.Dock = System.Windows.Forms.DockStyle.Top;
            this.edInvoiceOutsideServiceTemplate.Location = new System.Drawing.Point (0, 403);
            this.edInvoiceOutsideServiceTemplate.Multiline = true;
            this.edInvoiceOutsideServiceTemplate.Name = "InvoiceOutsideServiceTemplate";
            this.edInvoiceOutsideServiceTemplate.Scrollbars = System.Windows.Forms.ScrollBars.Vertical;
            this.edInvoiceOutsideServiceTemplate.Size = new System.Drawing.Size (762, 41);
            this.edInvoiceOutsideServiceTemplate.TabIndex = 41;
            this.edInvoiceOutsideServiceTemplate.Enter += new System.EventHandler (this.UItem_Enter);
            // 
            // edInvoiceMiscExpenseTemplate
            // 
            this.edInvoiceMiscExpenseTemplate.AcceptsReturn = true;
            this.edInvoiceMiscExpenseTemplate.AcceptsTab = true;
            this.ultraToolbarsManager1.SetContextMenuUltra (this.edInvoiceMiscExpenseTemplate, "popupMenuTool11");
            this.edInvoiceMiscExpenseTemplate.Dock = System.Windows.Forms.DockStyle.Top;
            this.edInvoiceMiscExpenseTemplate.Location = new System.Drawing.Point (0, 470);
            this.edInvoiceMiscExpenseTemplate.Multiline = true;
            this.edInvoiceMiscExpenseTemplate.Name = "InvoiceMiscExpenseTemplate";
            this.edInvoiceMiscExpenseTemplate.Scrollbars = System.Windows.Forms.ScrollBars.Vertical;
            this.edInvoiceMiscExpenseTemplate.Size = new System.Drawing.Size (762, 41);
            this.edInvoiceMiscExpenseTemplate.TabIndex = 43;
            this.edInvoiceMiscExpenseTemplate.Enter += new System.EventHandler (this.UItem_Enter);
            // 
            // edInvoiceLoanItemTemplate
            // 
            this.edInvoiceLoanItemTemplate.AcceptsReturn = true;
            this.edInvoiceLoanItemTemplate.AcceptsTab = true;
            this.ultraToolbarsManager1.SetContextMenuUltra (this.edInvoiceLoanItemTemplate, "popupMenuTool9");
            this.edInvoiceLoanItemTemplate.Dock = System.Windows.Forms.DockStyle.Top;
            this.edInvoiceLoanItemTemplate.Location = new System.Drawing.Point (0, 537);
            this.edInvoiceLoanItemTemplate.Multiline = true;
            this.edInvoiceLoanItemTemplate.Name = "InvoiceLoanItemTemplate";
            this.edInvoiceLoanItemTemplate.Scrollbars = System.Windows.Forms.ScrollBars.Vertical;
            this.edInvoiceLoanItemTemplate.Size = new System.Drawing.Size (762, 41);
            this.edInvoiceLoanItemTemplate.TabIndex = 45;
            this.edInvoiceLoanItemTemplate.Enter += new System.EventHandler (this.UItem_Enter);
            // 
            // leftdock
            // 
            this.leftdock.Controls.Add (this.btnCancel);
            this.leftdock.Controls.Add (this.edInvoiceLoanItemTemplate);
            this.leftdock.Controls.Add (this.lblLoanItem);
            this.leftdock.Controls.Add (this.edInvoiceMiscExpenseTemplate);
            this.leftdock.Controls.Add (this.ultraLabel8);
            this.leftdock.Controls.Add (this.edInvoiceOutsideServiceTemplate);
            this.leftdock.Controls.Add (this.ultraLabel9);
            this.leftdock.Controls.Add (this.edInvoiceTravelTemplate);
            this.leftdock.Controls.Add (this.ultraLabel7);
            this.leftdock.Controls.Add (this.edInvoiceServiceTemplate);
            this.leftdock.Controls.Add (this.ultraLabel6);
            this.leftdock.Controls.Add (this.edInvoiceUnitTemplate);
            this.leftdock.Controls.Add (this.ultraLabel5);
            this.leftdock.Controls.Add (this.edInvoiceFooterTemplate);
            this.leftdock.Controls.Add (this.ultraLabel3);
            this.leftdock.Controls.Add (this.Label5);
            this.leftdock.Controls.Add (this.edInvoiceHeaderTemplate);
            this.leftdock.Controls.Add (this.ultraLabel1);
            this.leftdock.Controls.Add (this.cmdOK);
            this.leftdock.Cursor = System.Windows.Forms.Cursors.Default;
            this.leftdock.Dock = System.Windows.Forms.DockStyle.Fill;
            this.leftdock.Location = new System.Drawing.Point (0, 23);
            this.leftdock.Name = "leftdock";
            this.leftdock.Size = new System.Drawing.Size (762, 649);
            this.leftdock.TabIndex = 0;
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = ( (System.Windows.Forms.AnchorStyles)( (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) ) );
            this.btnCancel.BackColor = System.Drawing.SystemColors.Control;
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point (11, 603);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size (102, 41);
            this.btnCancel.TabIndex = 47;
            this.btnCancel.UseVisualStyleBackColor = false;
            // 
            // lblLoanItem
            // 
            appearance35.TextVAlignAsString = "Middle";
            this.lblLoanItem.Appearance = appearance35;
            this.lblLoanItem.Dock = System.Windows.Forms.DockStyle.Top;
            this.lblLoanItem.Font = new System.Drawing.Font ("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ( (byte)(0) ));
            this.lblLoanItem.Location = new System.Drawing.Point (0, 511);
            this.lblLoanItem.Name = "loan item";
            this.lblLoanItem.Size = new System.Drawing.Size (762, 26);
            this.lblLoanItem.TabIndex = 46;
            this.lblLoanItem.Text = "Loan Item";
            // 
            // ultraLabel8
            // 
            appearance30.TextVAlignAsString = "Middle";
            this.ultraLabel8.Appearance = appearance30;
            this.ultraLabel8.Dock = System.Windows.Forms.DockStyle.Top;
            this.ultraLabel8.Font = new System.Drawing.Font ("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ( (byte)(0) ));
            this.ultraLabel8.Location = new System.Drawing.Point (0, 444);
            this.ultraLabel8.Name = "ultraLabel8";
            this.ultraLabel8.Size = new System.Drawing.Size (762, 26);
            this.ultraLabel8.TabIndex = 44;
            this.ultraLabel8.Text = "Misc. Expense";
            // 
            // ultraLabel9
            // 
            appearance32.TextVAlignAsString = "Middle";
            this.ultraLabel9.Appearance = appearance32;
            this.ultraLabel9.Dock = System.Windows.Forms.DockStyle.Top;
            this.ultraLabel9.Font = new System.Drawing.Font ("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ( (byte)(0) ));
            this.ultraLabel9.Location = new System.Drawing.Point (0, 377);
            this.ultraLabel9.Name = "ultraLabel9";
            this.ultraLabel9.Size = new System.Drawing.Size (762, 26);
            this.ultraLabel9.TabIndex = 42;
            this.ultraLabel9.Text = "Outside Service";
            // 
            // ultraLabel7
            // 
            appearance33.TextVAlignAsString = "Middle";
            this.ultraLabel7.Appearance = appearance33;
            this.ultraLabel7.Dock = System.Windows.Forms.DockStyle.Top;
            this.ultraLabel7.Font = new System.Drawing.Font ("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ( (byte)(0) ));
            this.ultraLabel7.Location = new System.Drawing.Point (0, 310);
            this.ultraLabel7.Name = "ultraLabel7";
            this.ultraLabel7.Size = new System.Drawing.Size (762, 26);
            this.ultraLabel7.TabIndex = 40;
            this.ultraLabel7.Text = "Travel";
            // 
            // ultraLabel6
            // 
            appearance31.TextVAlignAsString = "Middle";
            this.ultraLabel6.Appearance = appearance31;
            this.ultraLabel6.Dock = System.Windows.Forms.DockStyle.Top;
            this.ultraLabel6.Font = new System.Drawing.Font ("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ( (byte)(0) ));
            this.ultraLabel6.Location = new System.Drawing.Point (0, 243);
            this.ultraLabel6.Name = "ultraLabel6";
            this.ultraLabel6.Size = new System.Drawing.Size (762, 26);
            this.ultraLabel6.TabIndex = 38;
            this.ultraLabel6.Text = "Service";
            // 
            // ultraLabel5
            // 
            appearance34.TextVAlignAsString = "Middle";
            this.ultraLabel5.Appearance = appearance34;
            this.ultraLabel5.Dock = System.Windows.Forms.DockStyle.Top;
            this.ultraLabel5.Font = new System.Drawing.Font ("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ( (byte)(0) ));
            this.ultraLabel5.Location = new System.Drawing.Point (0, 177);
            this.ultraLabel5.Name = "ultraLabel5";
            this.ultraLabel5.Size = new System.Drawing.Size (762, 25);
            this.ultraLabel5.TabIndex = 36;
            this.ultraLabel5.Text = "Unit";
            // 
            // ultraLabel3
            // 
            appearance37.TextVAlignAsString = "Middle";
            this.ultraLabel3.Appearance = appearance37;
            this.ultraLabel3.Dock = System.Windows.Forms.DockStyle.Top;
            this.ultraLabel3.Font = new System.Drawing.Font ("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ( (byte)(0) ));
            this.ultraLabel3.Location = new System.Drawing.Point (0, 103);
            this.ultraLabel3.Name = "ultraLabel3";
            this.ultraLabel3.Size = new System.Drawing.Size (762, 32);
            this.ultraLabel3.TabIndex = 5;
            this.ultraLabel3.Text = "Resolution";
            // 
            // Label5
            // 
            this.Label5.BackColor = System.Drawing.SystemColors.Control;
            this.Label5.Dock = System.Windows.Forms.DockStyle.Top;
            this.Label5.Font = new System.Drawing.Font ("Monotype Corsiva", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ( (byte)(0) ));
            this.Label5.Location = new System.Drawing.Point (0, 74);
            this.Label5.Name = "Label5";
            this.Label5.Size = new System.Drawing.Size (762, 29);
            this.Label5.TabIndex = 3;
            this.Label5.Text = "WorkOrder Header";
            this.Label5.TextAlign = System.Drawing.ContentAlignment.BottomCenter;
            // 
            // ultraLabel1
            // 
            appearance36.TextVAlignAsString = "Middle";
            this.ultraLabel1.Appearance = appearance36;
            this.ultraLabel1.Dock = System.Windows.Forms.DockStyle.Top;
            this.ultraLabel1.Font = new System.Drawing.Font ("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ( (byte)(0) ));
            this.ultraLabel1.Location = new System.Drawing.Point (0, 0);
            this.ultraLabel1.Name = "ultraLabel1";
            this.ultraLabel1.Size = new System.Drawing.Size (762, 32);
            this.ultraLabel1.TabIndex = 2;
            this.ultraLabel1.Text = "Description";
            // 
            // cmdOK
            // 
            this.cmdOK.Anchor = ( (System.Windows.Forms.AnchorStyles)( (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right) ) );
            this.cmdOK.BackColor = System.Drawing.SystemColors.Control;
            this.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.cmdOK.Location = new System.Drawing.Point (649, 602);
            this.cmdOK.Name = "cmdOK";
            this.cmdOK.Size = new System.Drawing.Size (102, 40);
            this.cmdOK.TabIndex = 34;
            this.cmdOK.UseVisualStyleBackColor = false;
            this.cmdOK.Click += new System.EventHandler (this.cmdOk_Click);
            // 
            // _leftdock_Toolbars_Dock_Area_Left
            // 
            this._leftdock_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._leftdock_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
            this._leftdock_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this._leftdock_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
            this._leftdock_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point (0, 23);
            this._leftdock_Toolbars_Dock_Area_Left.Name = "_leftdock_Toolbars_Dock_Area_Left";
            this._leftdock_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size (0, 649);
            this._leftdock_Toolbars_Dock_Area_Left.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // _leftdock_Toolbars_Dock_Area_Right
            // 
            this._leftdock_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._leftdock_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
            this._leftdock_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this._leftdock_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
            this._leftdock_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point (762, 23);
            this._leftdock_Toolbars_Dock_Area_Right.Name = "_leftdock_Toolbars_Dock_Area_Right";
            this._leftdock_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size (0, 649);
            this._leftdock_Toolbars_Dock_Area_Right.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // _leftdock_Toolbars_Dock_Area_Top
            // 
            this._leftdock_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._leftdock_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
            this._leftdock_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this._leftdock_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
            this._leftdock_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point (0, 0);
            this._leftdock_Toolbars_Dock_Area_Top.Name = "_leftdock_Toolbars_Dock_Area_Top";
            this._leftdock_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size (762, 23);
            this._leftdock_Toolbars_Dock_Area_Top.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // _leftdock_Toolbars_Dock_Area_Bottom
            // 
            this._leftdock_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._leftdock_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
            this._leftdock_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this._leftdock_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
            this._leftdock_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point (0, 672);
            this._leftdock_Toolbars_Dock_Area_Bottom.Name = "_leftdock_Toolbars_Dock_Area_Bottom";
            this._leftdock_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size (762, 0);
            this._leftdock_Toolbars_Dock_Area_Bottom.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // InvoiceTemplateBuilder
            // 
            this.AcceptButton = this.cmdOK;
            this.AutoScaleBaseSize = new System.Drawing.Size (6, 15);
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size (762, 672);
            this.Controls.Add (this.leftdock);
            this.Controls.Add (this._leftdock_Toolbars_Dock_Area_Left);
            this.Controls.Add (this._leftdock_Toolbars_Dock_Area_Right);
            this.Controls.Add (this._leftdock_Toolbars_Dock_Area_Bottom);
            this.Controls.Add (this._leftdock_Toolbars_Dock_Area_Top);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MinimumSize = new System.Drawing.Size (768, 703);
            this.Name = "InvoiceTemplateEditor";
            this.Text = "Customize Invoice Layout";
            this.Load += new System.EventHandler (this.InvoiceTemplateBuilder_Load);
            ( (System.ComponentModel.ISupportInitialize)(ultraToolbarsManager1) ).EndInit ();
            ( (System.ComponentModel.ISupportInitialize)(edInvoiceFooterTemplate) ).EndInit ();
            ( (System.ComponentModel.ISupportInitialize)(edInvoiceHeaderTemplate) ).EndInit ();
            ( (System.ComponentModel.ISupportInitialize)(edInvoiceUnitTemplate) ).EndInit ();
            ( (System.ComponentModel.ISupportInitialize)(edInvoiceServiceTemplate) ).EndInit ();
            ( (System.ComponentModel.ISupportInitialize)(edInvoiceTravelTemplate) ).EndInit ();
            ( (System.ComponentModel.ISupportInitialize)(edInvoiceOutsideServiceTemplate) ).EndInit ();
            ( (System.ComponentModel.ISupportInitialize)(edInvoiceMiscExpenseTemplate) ).EndInit ();
            ( (System.ComponentModel.ISupportInitialize)(edInvoiceLoanItemTemplate) ).EndInit ();
            leftdock.ResumeLayout (false);
            leftdock.PerformLayout ();
            this.ResumeLayout (false);

        }

        /// <summary>
        /// This is the editor that receives inserted tags. It is set in Load and updated each time
        /// a template editor gains focus.
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraTextEditor mCurrentEditor;
        #endregion Web Form Designer generated code
        #region Event Handlers  

        /// <summary>
        /// Runs once, when the form is first shown, after the constructor has stored mQDat. The
        /// designer placeholder text on the footer editor is overwritten here.
        /// </summary>
        private void InvoiceTemplateBuilder_Load( object sender, EventArgs e )
        {
            // Request focus on the header before the texts are loaded, so it is the editor the
            // user starts in.
            edInvoiceHeaderTemplate.Focus ();
            //load field
            edInvoiceHeaderTemplate.Text=mQDat.InvoiceHeaderTemplate;
            edInvoiceFooterTemplate.Text=mQDat.InvoiceFooterTemplate;
            edInvoiceUnitTemplate.Text=mQDat.InvoiceUnitTemplate;
            edInvoiceLoanItemTemplate.Text=mQDat.InvoiceLoanItemTemplate;


            edInvoiceMiscExpenseTemplate.Text=mQDat.InvoiceMiscExpenseTemplate;
            edInvoiceOutsideServiceTemplate.Text=mQDat.InvoiceOutsideServiceTemplate;
            edInvoiceTravelTemplate.Text=mQDat.InvoiceTravelTemplate;

            edInvoiceServiceTemplate.Text=mQDat.InvoiceServiceTemplate;


            // Point the tag menu at the header before any Enter event fires, so a tool click right
            // after load has a target.
            mCurrentEditor=edInvoiceHeaderTemplate;
        }

        /// <summary>
        /// This is the only place templates are written back. The form is closed by the button's
        /// DialogResult.OK, and the Cancel button has no handler, so nothing is saved on Cancel.
        /// </summary>
        private void cmdOk_Click( object sender, System.EventArgs e )
        {
            //Save work

            mQDat.InvoiceFooterTemplate = edInvoiceFooterTemplate.Text;
            // Each editor's text maps to the matching property on mQDat. A section added to Load
            // must also be added here, or its edits are dropped.
            mQDat.InvoiceHeaderTemplate = edInvoiceHeaderTemplate.Text;
            mQDat.InvoiceUnitTemplate = edInvoiceUnitTemplate.Text;
            mQDat.InvoiceLoanItemTemplate=edInvoiceLoanItemTemplate.Text;

            mQDat.InvoiceMiscExpenseTemplate=edInvoiceMiscExpenseTemplate.Text;
            mQDat.InvoiceOutsideServiceTemplate=edInvoiceOutsideServiceTemplate.Text;
            mQDat.InvoiceTravelTemplate=edInvoiceTravelTemplate.Text;

            mQDat.InvoiceServiceTemplate=edInvoiceServiceTemplate.Text;
        }

        /// <summary>
        /// Shared Enter handler for all eight template editors. It records the sender as the insert
        /// target and shows only the tag menu for that section.
        /// </summary>
        private void UItem_Enter( object sender, System.EventArgs e )
        {
            //turn off all context menus
            mCurrentEditor=( Infragistics.Win.UltraWinEditors.UltraTextEditor )sender;
            // Batch the visibility changes so the toolbar redraws once, at EndUpdate, rather than
            // once for each menu.
            ultraToolbarsManager1.BeginUpdate();
            // Hide every popup menu first, so at most one section's tag menu stays visible.
            foreach (Infragistics.Win.UltraWinToolbars.ToolBase t in ultraToolbarsManager1.Tools)
            {
                // The as cast yields null for ButtonTools, such as the tag buttons and
                // Defaults/Clear, so those stay visible and only popup menus are hidden.
                Infragistics.Win.UltraWinToolbars.PopupMenuTool item = t as Infragistics.Win.UltraWinToolbars.PopupMenuTool;
                // SharedProps is shared by every instance with this key, so the change also
                // applies to the instance placed on the Editor toolbar.
                if (item != null) item.SharedProps.Visible = false;
            }

            //turn ones on for context menus for the appropriate object.
            switch (mCurrentEditor.Name)
            {
                // The cases match the editors' Name properties set in InitializeComponent, not
                // their field names. A name with no case leaves every popup menu hidden.
                case "InvoiceHeaderTemplate":
                    // popupMenuTool1 is the menu captioned "Label" that holds the nine header
                    // field tags.
                    ultraToolbarsManager1.Tools["popupMenuTool1"].SharedProps.Visible=true;
                    break;
                case "InvoiceFooterTemplate":
                    ultraToolbarsManager1.Tools["popupMenuTool3"].SharedProps.Visible=true;
                    break;
                case "InvoiceUnitTemplate":
                    ultraToolbarsManager1.Tools["popupMenuTool6"].SharedProps.Visible=true;
                    break;
                case "InvoiceLoanItemTemplate":
                    ultraToolbarsManager1.Tools["popupMenuTool9"].SharedProps.Visible=true;
                    break;
                case "InvoiceOutsideServiceTemplate":
                    ultraToolbarsManager1.Tools["popupMenuTool10"].SharedProps.Visible=true;
                    break;
                case "InvoiceMiscExpenseTemplate":
                    ultraToolbarsManager1.Tools["popupMenuTool11"].SharedProps.Visible=true;
                    break;
                case "InvoiceTravelTemplate":
                    ultraToolbarsManager1.Tools["popupMenuTool12"].SharedProps.Visible=true;
                    break;
                case "InvoiceServiceTemplate":
                    ultraToolbarsManager1.Tools["popupMenuTool13"].SharedProps.Visible=true;
                    break;

            }
            // Closes the BeginUpdate above, and the toolbar repaints once here with the new
            // visibility.
            ultraToolbarsManager1.EndUpdate();
        }

        /// <summary>
        /// Fires for toolbar buttons and popup menu items alike. The branch depends only on the
        /// tool's Key, never on its caption.
        /// </summary>
        private void ultraToolbarsManager1_ToolClick( object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e )
        {
            //new tags
            if( e.Tool.Key.StartsWith("#") ) {//plain text
             // Tag keys beginning with "#" are inserted verbatim at the caret of the last editor
             // entered. Any selected text stays in place; the tag goes before it. Example: with
             // "AB" and the caret at 1, "#UNIT_FIELD_1" gives "A#UNIT_FIELD_1B".
             mCurrentEditor.Text = mCurrentEditor.Text.Insert( mCurrentEditor.SelectionStart, e.Tool.Key);
                // Returns before the switch, so a tag key never reaches the Defaults or Clear
                // cases.
                return;
            }

            // Defaults and Clear only change the editors. Nothing reaches mQDat until OK is
            // clicked, so Cancel discards them.
            switch( e.Tool.Key )
            {

                // Overwrites all eight editors, discarding any typed text and inserted tags.
                case "DefaultsButtonTool":
                    edInvoiceHeaderTemplate.Text = "ATTEND BEFORE SERVICING";
                    edInvoiceFooterTemplate.Text = "$ worksheet area ...";
                    edInvoiceUnitTemplate.Text = "unit ...";
                    edInvoiceServiceTemplate.Text = "service area ...";
                    edInvoiceTravelTemplate.Text = "$ travel area ....";

                    edInvoiceOutsideServiceTemplate.Text = "outside service area";
                    edInvoiceMiscExpenseTemplate.Text = "misc. expenses area";
                    edInvoiceLoanItemTemplate.Text = "loan area...";
                    break;
                // Clear empties every section except the header, which is reset to its fixed text.
                case "ClearButtonTool":
                    // The header string is the same one Defaults uses.
                    edInvoiceHeaderTemplate.Text = "ATTEND BEFORE SERVICING";
                    edInvoiceFooterTemplate.Text = "";
                    edInvoiceUnitTemplate.Text = "";
                    edInvoiceServiceTemplate.Text = "";
                    edInvoiceTravelTemplate.Text = "";

                    edInvoiceOutsideServiceTemplate.Text = "";
                    edInvoiceMiscExpenseTemplate.Text = "";
                    edInvoiceLoanItemTemplate.Text = "";
                    break;


                // Submenu parents and any unlisted key fall through with no effect.
                default:
                    break;
                    


            }
        }
        #endregion Event Handlers  
    }
}
