using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinToolbars;

namespace GarroNex.PlugIn.QBOI {

	public class InvoiceTemplateBuilder : Form {

		private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager UltraToolbarsManager1;
		private System.Windows.Forms.Panel pnlMain;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea UltraToolbarsDockArea3;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea UltraToolbarsDockArea1;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea UltraToolbarsDockArea2;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea UltraToolbarsDockArea4;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor txtInvoiceHeader;
		private Infragistics.Win.Misc.UltraLabel ultraLabel10;
		private System.Windows.Forms.Label Label2;
		private Infragistics.Win.Misc.UltraLabel ultraLabel5;
		private System.Windows.Forms.Button cmdOk;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor txtInvoiceFooter;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor txtInvoiceUnit;
		private Infragistics.Win.Misc.UltraLabel ultraLabel6;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor txtInvoiceService;
		private Infragistics.Win.Misc.UltraLabel ultraLabel8;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor txtInvoiceTravel;
		private Infragistics.Win.Misc.UltraLabel ultraLabel1;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor txtInvoiceOutsideService;
		private Infragistics.Win.Misc.UltraLabel ultraLabel2;
		private Infragistics.Win.Misc.UltraLabel ultraLabel3;
		private Infragistics.Win.Misc.UltraLabel ultraLabel4;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor txtInvoiceLoanItem;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor txtInvoiceMiscExpense;
		private System.Windows.Forms.Button cmdCancel;
		private System.ComponentModel.IContainer components;
		private QBIDataEx _QDat;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor _activeTextBox;

		public InvoiceTemplateBuilder(QBIDataEx QDat) {
            InitializeComponent();
            _QDat = QDat;

            cmdCancel.Image = Util.AyaImage("Cancel");
            cmdOk.Image = Util.AyaImage("OK");
        }

		protected override void Dispose(bool disposing) {
			
			if (disposing && this.components != null)
				this.components.Dispose();
			base.Dispose(disposing);
		}

		private void InitializeComponent() {

            this.components = new System.ComponentModel.Container();
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("MainMenu");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("InvoiceHeaderContextMenu");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool2 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("InvoiceFooterContextMenu");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool3 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("InvoiceUnitContextMenu");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool4 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("InvoiceServiceContextMenu");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool5 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("InvoiceTravelContextMenu");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool6 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("InvoiceOutsideServiceContextMenu");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool7 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("InvoiceMiscExpenseContextMenu");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool8 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("InvoiceLoanItemContextMenu");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("DefaultLayout");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Reset");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool9 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("InvoiceHeaderContextMenu");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**HEADER_FIELD_1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool4 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**HEADER_FIELD_2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool5 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**HEADER_FIELD_3");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool6 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**HEADER_FIELD_4");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool7 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**HEADER_FIELD_5");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool8 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**HEADER_FIELD_6");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool9 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**HEADER_FIELD_7");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool10 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**HEADER_FIELD_8");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool11 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**HEADER_FIELD_9");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool10 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("InvoiceFooterContextMenu");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool12 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**FOOTER_FIELD_1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool13 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**FOOTER_FIELD_2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool14 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**FOOTER_FIELD_3");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool15 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**FOOTER_FIELD_4");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool16 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**FOOTER_FIELD_5");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool17 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**HEADER_FIELD_6");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool18 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**HEADER_FIELD_2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool19 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**HEADER_FIELD_1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool20 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**HEADER_FIELD_8");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool21 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**HEADER_FIELD_4");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool22 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**HEADER_FIELD_3");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool23 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**HEADER_FIELD_9");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool24 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**HEADER_FIELD_5");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool25 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**HEADER_FIELD_7");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool11 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("InvoiceUnitContextMenu");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool26 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**UNIT_FIELD_1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool27 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**UNIT_FIELD_2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool28 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**UNIT_FIELD_3");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool29 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**UNIT_FIELD_4");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool30 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**UNIT_FIELD_5");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool31 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**UNIT_FIELD_6");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool32 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**UNIT_FIELD_1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool33 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**UNIT_FIELD_2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool34 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**UNIT_FIELD_3");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool35 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**UNIT_FIELD_4");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool36 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**UNIT_FIELD_5");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool37 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**UNIT_FIELD_6");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool38 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**FOOTER_FIELD_1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool39 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**FOOTER_FIELD_2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool40 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**FOOTER_FIELD_3");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool41 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**FOOTER_FIELD_4");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool42 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**FOOTER_FIELD_5");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool12 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("InvoiceServiceContextMenu");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool43 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**SERVICE_FIELD_1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool44 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**SERVICE_FIELD_2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool45 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**SERVICE_FIELD_3");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool46 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**SERVICE_FIELD_4");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool47 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**SERVICE_FIELD_5");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool48 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**SERVICE_FIELD_6");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool49 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**SERVICE_FIELD_7");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool13 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("InvoiceTravelContextMenu");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool50 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**TRAVEL_FIELD_1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool51 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**TRAVEL_FIELD_2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool52 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**TRAVEL_FIELD_3");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool53 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**TRAVEL_FIELD_4");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool54 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**TRAVEL_FIELD_5");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool55 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**TRAVEL_FIELD_6");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool56 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**TRAVEL_FIELD_7");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool57 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**TRAVEL_FIELD_8");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool14 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("InvoiceOutsideServiceContextMenu");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool58 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**OUTSIDE_SERVICE_FIELD_1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool59 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**OUTSIDE_SERVICE_FIELD_2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool60 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**OUTSIDE_SERVICE_FIELD_3");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool61 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**OUTSIDE_SERVICE_FIELD_4");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool62 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**OUTSIDE_SERVICE_FIELD_5");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool15 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("InvoiceMiscExpenseContextMenu");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool63 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**MISC_EXPENSE_FIELD_1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool64 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**MISC_EXPENSE_FIELD_2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool65 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**MISC_EXPENSE_FIELD_3");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool66 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**MISC_EXPENSE_FIELD_4");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool16 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("InvoiceLoanItemContextMenu");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool67 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**LOAN_ITEM_FIELD_1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool68 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**LOAN_ITEM_FIELD_2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool69 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**LOAN_ITEM_FIELD_3");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool70 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**LOAN_ITEM_FIELD_4");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool71 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**LOAN_ITEM_FIELD_5");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool72 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**SERVICE_FIELD_1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool73 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**SERVICE_FIELD_2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool74 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**SERVICE_FIELD_3");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool75 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**SERVICE_FIELD_4");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool76 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**SERVICE_FIELD_5");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool77 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**SERVICE_FIELD_6");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool78 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**SERVICE_FIELD_7");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool79 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**TRAVEL_FIELD_1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool80 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**TRAVEL_FIELD_2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool81 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**TRAVEL_FIELD_3");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool82 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**TRAVEL_FIELD_4");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool83 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**TRAVEL_FIELD_5");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool84 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**TRAVEL_FIELD_6");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool85 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**TRAVEL_FIELD_7");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool86 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**TRAVEL_FIELD_8");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool87 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**OUTSIDE_SERVICE_FIELD_1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool88 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**OUTSIDE_SERVICE_FIELD_2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool89 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**OUTSIDE_SERVICE_FIELD_3");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool90 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**OUTSIDE_SERVICE_FIELD_4");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool91 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**OUTSIDE_SERVICE_FIELD_5");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool92 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**MISC_EXPENSE_FIELD_1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool93 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**MISC_EXPENSE_FIELD_2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool94 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**MISC_EXPENSE_FIELD_3");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool95 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**MISC_EXPENSE_FIELD_4");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool96 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**LOAN_ITEM_FIELD_1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool97 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**LOAN_ITEM_FIELD_2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool98 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**LOAN_ITEM_FIELD_3");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool99 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**LOAN_ITEM_FIELD_4");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool100 = new Infragistics.Win.UltraWinToolbars.ButtonTool("**LOAN_ITEM_FIELD_5");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool101 = new Infragistics.Win.UltraWinToolbars.ButtonTool("DefaultLayout");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool102 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Reset");
			Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();

            this.UltraToolbarsManager1 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this.txtInvoiceFooter = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.txtInvoiceHeader = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.txtInvoiceUnit = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.txtInvoiceService = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.txtInvoiceTravel = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.txtInvoiceOutsideService = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.txtInvoiceMiscExpense = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.txtInvoiceLoanItem = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.pnlMain = new System.Windows.Forms.Panel();
            this.cmdCancel = new System.Windows.Forms.Button();
            this.ultraLabel4 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel3 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel2 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel1 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel8 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel6 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel5 = new Infragistics.Win.Misc.UltraLabel();
            this.Label2 = new System.Windows.Forms.Label();
            this.ultraLabel10 = new Infragistics.Win.Misc.UltraLabel();
            this.cmdOk = new System.Windows.Forms.Button();
            this.UltraToolbarsDockArea3 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.UltraToolbarsDockArea1 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.UltraToolbarsDockArea2 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.UltraToolbarsDockArea4 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            ((System.ComponentModel.ISupportInitialize)(this.UltraToolbarsManager1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtInvoiceFooter)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtInvoiceHeader)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtInvoiceUnit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtInvoiceService)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtInvoiceTravel)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtInvoiceOutsideService)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtInvoiceMiscExpense)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtInvoiceLoanItem)).BeginInit();
            this.pnlMain.SuspendLayout();
            this.SuspendLayout();
            // 
            // UltraToolbarsManager1
            // 
            this.UltraToolbarsManager1.DesignerFlags = 1;
            this.UltraToolbarsManager1.DockWithinContainer = this;
            this.UltraToolbarsManager1.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            this.UltraToolbarsManager1.ShowFullMenusDelay = 500;
            ultraToolbar1.DockedColumn = 0;
            ultraToolbar1.DockedRow = 0;
            ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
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
            ultraToolbar1.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            ultraToolbar1.Settings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
            ultraToolbar1.Text = "MainMenu";
            this.UltraToolbarsManager1.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar1});

            popupMenuTool9.SharedPropsInternal.Caption = "Header";
            popupMenuTool9.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool3,
            buttonTool4,
            buttonTool5,
            buttonTool6,
            buttonTool7,
            buttonTool8,
            buttonTool9,
            buttonTool10,
            buttonTool11});

            popupMenuTool10.SharedPropsInternal.Caption = "Footer";
            popupMenuTool10.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool12,
            buttonTool13,
            buttonTool14,
            buttonTool15,
            buttonTool16});

            buttonTool17.SharedPropsInternal.Caption = "Header field 6";
            buttonTool18.SharedPropsInternal.Caption = "Header field 2";
            buttonTool19.SharedPropsInternal.Caption = "Header field 1";
            buttonTool20.SharedPropsInternal.Caption = "Header field 8";
            buttonTool21.SharedPropsInternal.Caption = "Header field 4";
            buttonTool22.SharedPropsInternal.Caption = "Header field 3";
            buttonTool23.SharedPropsInternal.Caption = "Header field 9";
            buttonTool24.SharedPropsInternal.Caption = "Header field 5";
            buttonTool25.SharedPropsInternal.Caption = "Header field 7";

            popupMenuTool11.SharedPropsInternal.Caption = "Unit";
            popupMenuTool11.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool26,
            buttonTool27,
            buttonTool28,
            buttonTool29,
            buttonTool30,
            buttonTool31});

            buttonTool32.SharedPropsInternal.Caption = "Unit field 1";
            buttonTool33.SharedPropsInternal.Caption = "Unit field 2";
            buttonTool34.SharedPropsInternal.Caption = "Unit field 3";
            buttonTool35.SharedPropsInternal.Caption = "Unit field 4";
            buttonTool36.SharedPropsInternal.Caption = "Unit field 5";
            buttonTool37.SharedPropsInternal.Caption = "Unit field 6";

            buttonTool38.SharedPropsInternal.Caption = "Footer field 1";
            buttonTool39.SharedPropsInternal.Caption = "Footer field 2";
            buttonTool40.SharedPropsInternal.Caption = "Footer field 3";
            buttonTool41.SharedPropsInternal.Caption = "Footer field 4";
            buttonTool42.SharedPropsInternal.Caption = "Footer field 5";

            popupMenuTool12.SharedPropsInternal.Caption = "Service";
            popupMenuTool12.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool43,
            buttonTool44,
            buttonTool45,
            buttonTool46,
            buttonTool47,
            buttonTool48,
            buttonTool49});

            popupMenuTool13.SharedPropsInternal.Caption = "Travel";
            popupMenuTool13.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool50,
            buttonTool51,
            buttonTool52,
            buttonTool53,
            buttonTool54,
            buttonTool55,
            buttonTool56,
            buttonTool57});

            popupMenuTool14.SharedPropsInternal.Caption = "Outside Service";
            popupMenuTool14.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool58,
            buttonTool59,
            buttonTool60,
            buttonTool61,
            buttonTool62});

            popupMenuTool15.SharedPropsInternal.Caption = "Misc. Expense";
            popupMenuTool15.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool63,
            buttonTool64,
            buttonTool65,
            buttonTool66});

            popupMenuTool16.SharedPropsInternal.Caption = "Loan Item";
            popupMenuTool16.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool67,
            buttonTool68,
            buttonTool69,
            buttonTool70,
            buttonTool71});

            buttonTool72.SharedPropsInternal.Caption = "Detail field 1";
            buttonTool73.SharedPropsInternal.Caption = "Detail field 2";
            buttonTool74.SharedPropsInternal.Caption = "Detail field 3";
            buttonTool75.SharedPropsInternal.Caption = "Detail field 4";
            buttonTool76.SharedPropsInternal.Caption = "Detail field 5";
            buttonTool77.SharedPropsInternal.Caption = "Detail field 6";
            buttonTool78.SharedPropsInternal.Caption = "Detail field 7";

            buttonTool79.SharedPropsInternal.Caption = "Detail field 1";
            buttonTool80.SharedPropsInternal.Caption = "Detail field 2";
            buttonTool81.SharedPropsInternal.Caption = "Detail field 3";
            buttonTool82.SharedPropsInternal.Caption = "Detail field 8";
            buttonTool83.SharedPropsInternal.Caption = "Detail field 5";
            buttonTool84.SharedPropsInternal.Caption = "Detail field 6";
            buttonTool85.SharedPropsInternal.Caption = "Detail field 9";
            buttonTool86.SharedPropsInternal.Caption = "Detail field 7";

            buttonTool87.SharedPropsInternal.Caption = "Detail field 10";
            buttonTool88.SharedPropsInternal.Caption = "Detail field 11";
            buttonTool89.SharedPropsInternal.Caption = "Detail field 12";
            buttonTool90.SharedPropsInternal.Caption = "Detail field 13";
            buttonTool91.SharedPropsInternal.Caption = "Detail field 14";

            buttonTool92.SharedPropsInternal.Caption = "Detail field 15";
            buttonTool93.SharedPropsInternal.Caption = "Detail field 16";
            buttonTool94.SharedPropsInternal.Caption = "Detail field 17";
            buttonTool95.SharedPropsInternal.Caption = "Detail field 5";

            buttonTool96.SharedPropsInternal.Caption = "Detail field 18";
            buttonTool97.SharedPropsInternal.Caption = "Detail field 15";
            buttonTool98.SharedPropsInternal.Caption = "Detail field 19";
            buttonTool99.SharedPropsInternal.Caption = "Detail field 20";
            buttonTool100.SharedPropsInternal.Caption = "Detail field 14";

            buttonTool101.SharedPropsInternal.Caption = "Default layout";
            buttonTool101.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            buttonTool102.SharedPropsInternal.Caption = "Reset";
            buttonTool102.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;

            this.UltraToolbarsManager1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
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

            this.UltraToolbarsManager1.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.UltraToolbarsManager1_ToolClick);
            this.txtInvoiceFooter.AcceptsReturn = true;

            this.txtInvoiceFooter.AcceptsTab = true;
            this.UltraToolbarsManager1.SetContextMenuUltra(this.txtInvoiceFooter, "InvoiceFooterContextMenu");
            this.txtInvoiceFooter.Dock = System.Windows.Forms.DockStyle.Top;
            this.txtInvoiceFooter.Location = new System.Drawing.Point(0, 135);
            this.txtInvoiceFooter.Multiline = true;
            this.txtInvoiceFooter.Name = "txtInvoiceFooter";
            this.txtInvoiceFooter.Scrollbars = System.Windows.Forms.ScrollBars.Vertical;
            this.txtInvoiceFooter.Size = new System.Drawing.Size(762, 42);
            this.txtInvoiceFooter.TabIndex = 4;
            this.txtInvoiceFooter.Text = "Header";
            this.txtInvoiceFooter.Enter += new System.EventHandler(this.txt_Enter);

            this.txtInvoiceHeader.AcceptsReturn = true;
            this.txtInvoiceHeader.AcceptsTab = true;
            this.UltraToolbarsManager1.SetContextMenuUltra(this.txtInvoiceHeader, "InvoiceHeaderContextMenu");
            this.txtInvoiceHeader.Dock = System.Windows.Forms.DockStyle.Top;
            this.txtInvoiceHeader.Location = new System.Drawing.Point(0, 32);
            this.txtInvoiceHeader.Multiline = true;
            this.txtInvoiceHeader.Name = "txtInvoiceHeader";
            this.txtInvoiceHeader.Scrollbars = System.Windows.Forms.ScrollBars.Vertical;
            this.txtInvoiceHeader.Size = new System.Drawing.Size(762, 42);
            this.txtInvoiceHeader.TabIndex = 1;
            this.txtInvoiceHeader.Enter += new System.EventHandler(this.txt_Enter);

            this.txtInvoiceUnit.AcceptsReturn = true;
            this.txtInvoiceUnit.AcceptsTab = true;
            this.UltraToolbarsManager1.SetContextMenuUltra(this.txtInvoiceUnit, "InvoiceUnitContextMenu");
            this.txtInvoiceUnit.Dock = System.Windows.Forms.DockStyle.Top;
            this.txtInvoiceUnit.Location = new System.Drawing.Point(0, 202);
            this.txtInvoiceUnit.Multiline = true;
            this.txtInvoiceUnit.Name = "txtInvoiceUnit";
            this.txtInvoiceUnit.Scrollbars = System.Windows.Forms.ScrollBars.Vertical;
            this.txtInvoiceUnit.Size = new System.Drawing.Size(762, 41);
            this.txtInvoiceUnit.TabIndex = 35;
            this.txtInvoiceUnit.Enter += new System.EventHandler(this.txt_Enter);

            this.txtInvoiceService.AcceptsReturn = true;
            this.txtInvoiceService.AcceptsTab = true;
            this.UltraToolbarsManager1.SetContextMenuUltra(this.txtInvoiceService, "InvoiceServiceContextMenu");
            this.txtInvoiceService.Dock = System.Windows.Forms.DockStyle.Top;
            this.txtInvoiceService.Location = new System.Drawing.Point(0, 269);
            this.txtInvoiceService.Multiline = true;
            this.txtInvoiceService.Name = "txtInvoiceMaster";
            this.txtInvoiceService.Scrollbars = System.Windows.Forms.ScrollBars.Vertical;
            this.txtInvoiceService.Size = new System.Drawing.Size(762, 41);
            this.txtInvoiceService.TabIndex = 37;
            this.txtInvoiceService.Enter += new System.EventHandler(this.txt_Enter);

            this.txtInvoiceTravel.AcceptsReturn = true;
            this.txtInvoiceTravel.AcceptsTab = true;
            this.UltraToolbarsManager1.SetContextMenuUltra(this.txtInvoiceTravel, "InvoiceTravelContextMenu");
            this.txtInvoiceTravel.Dock = System.Windows.Forms.DockStyle.Top;
            this.txtInvoiceTravel.Location = new System.Drawing.Point(0, 336);
            this.txtInvoiceTravel.Multiline = true;
            this.txtInvoiceTravel.Name = "txtInvoiceTime";
            this.txtInvoiceTravel.Scrollbars = System.Windows.Forms.ScrollBars.Vertical;
            this.txtInvoiceTravel.Size = new System.Drawing.Size(762, 41);
            this.txtInvoiceTravel.TabIndex = 39;
            this.txtInvoiceTravel.Enter += new System.EventHandler(this.txt_Enter);

            this.txtInvoiceOutsideService.AcceptsReturn = true;
            this.txtInvoiceOutsideService.AcceptsTab = true;
            this.UltraToolbarsManager1.SetContextMenuUltra(this.txtInvoiceOutsideService, "InvoiceOutsideServiceContextMenu");
            this.txtInvoiceOutsideService.Dock = System.Windows.Forms.DockStyle.Top;
            this.txtInvoiceOutsideService.Location = new System.Drawing.Point(0, 403);
            this.txtInvoiceOutsideService.Multiline = true;
            this.txtInvoiceOutsideService.Name = "txtInvoicePart";
            this.txtInvoiceOutsideService.Scrollbars = System.Windows.Forms.ScrollBars.Vertical;
            this.txtInvoiceOutsideService.Size = new System.Drawing.Size(762, 41);
            this.txtInvoiceOutsideService.TabIndex = 41;
            this.txtInvoiceOutsideService.Enter += new System.EventHandler(this.txt_Enter);

            this.txtInvoiceMiscExpense.AcceptsReturn = true;
            this.txtInvoiceMiscExpense.AcceptsTab = true;
            this.UltraToolbarsManager1.SetContextMenuUltra(this.txtInvoiceMiscExpense, "InvoiceMiscExpenseContextMenu");
            this.txtInvoiceMiscExpense.Dock = System.Windows.Forms.DockStyle.Top;
            this.txtInvoiceMiscExpense.Location = new System.Drawing.Point(0, 470);
            this.txtInvoiceMiscExpense.Multiline = true;
            this.txtInvoiceMiscExpense.Name = "txtInvoiceItem";
            this.txtInvoiceMiscExpense.Scrollbars = System.Windows.Forms.ScrollBars.Vertical;
            this.txtInvoiceMiscExpense.Size = new System.Drawing.Size(762, 41);
            this.txtInvoiceMiscExpense.TabIndex = 43;
            this.txtInvoiceMiscExpense.Enter += new System.EventHandler(this.txt_Enter);

            this.txtInvoiceLoanItem.AcceptsReturn = true;
            this.txtInvoiceLoanItem.AcceptsTab = true;
            this.UltraToolbarsManager1.SetContextMenuUltra(this.txtInvoiceLoanItem, "InvoiceLoanItemContextMenu");
            this.txtInvoiceLoanItem.Dock = System.Windows.Forms.DockStyle.Top;
            this.txtInvoiceLoanItem.Location = new System.Drawing.Point(0, 537);
            this.txtInvoiceLoanItem.Multiline = true;
            this.txtInvoiceLoanItem.Name = "txtInvoiceExpense";
            this.txtInvoiceLoanItem.Scrollbars = System.Windows.Forms.ScrollBars.Vertical;
            this.txtInvoiceLoanItem.Size = new System.Drawing.Size(762, 41);
            this.txtInvoiceLoanItem.TabIndex = 45;
            this.txtInvoiceLoanItem.Enter += new System.EventHandler(this.txt_Enter);

            this.pnlMain.Controls.Add(this.cmdCancel);
            this.pnlMain.Controls.Add(this.txtInvoiceLoanItem);
            this.pnlMain.Controls.Add(this.ultraLabel4);
            this.pnlMain.Controls.Add(this.txtInvoiceMiscExpense);
            this.pnlMain.Controls.Add(this.ultraLabel3);
            this.pnlMain.Controls.Add(this.txtInvoiceOutsideService);
            this.pnlMain.Controls.Add(this.ultraLabel2);
            this.pnlMain.Controls.Add(this.txtInvoiceTravel);
            this.pnlMain.Controls.Add(this.ultraLabel1);
            this.pnlMain.Controls.Add(this.txtInvoiceService);
            this.pnlMain.Controls.Add(this.ultraLabel8);
            this.pnlMain.Controls.Add(this.txtInvoiceUnit);
            this.pnlMain.Controls.Add(this.ultraLabel6);
            this.pnlMain.Controls.Add(this.txtInvoiceFooter);
            this.pnlMain.Controls.Add(this.ultraLabel5);
            this.pnlMain.Controls.Add(this.Label2);
            this.pnlMain.Controls.Add(this.txtInvoiceHeader);
            this.pnlMain.Controls.Add(this.ultraLabel10);
            this.pnlMain.Controls.Add(this.cmdOk);
            this.pnlMain.Cursor = System.Windows.Forms.Cursors.Default;
            this.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlMain.Location = new System.Drawing.Point(0, 23);
            this.pnlMain.Name = "pnlMain";
            this.pnlMain.Size = new System.Drawing.Size(762, 649);
            this.pnlMain.TabIndex = 0;

            this.cmdCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
            this.cmdCancel.BackColor = System.Drawing.SystemColors.Control;
            this.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.cmdCancel.Location = new System.Drawing.Point(11, 603);
            this.cmdCancel.Name = "cmdCancel";
            this.cmdCancel.Size = new System.Drawing.Size(102, 41);
            this.cmdCancel.TabIndex = 47;
            this.cmdCancel.UseVisualStyleBackColor = false;

            appearance1.TextVAlignAsString = "Middle";
            this.ultraLabel4.Appearance = appearance1;
            this.ultraLabel4.Dock = System.Windows.Forms.DockStyle.Top;
            this.ultraLabel4.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ultraLabel4.Location = new System.Drawing.Point(0, 511);
            this.ultraLabel4.Name = "ultraLabel4";
            this.ultraLabel4.Size = new System.Drawing.Size(762, 26);
            this.ultraLabel4.TabIndex = 46;
            this.ultraLabel4.Text = "Loan Item Template";

            appearance3.TextVAlignAsString = "Middle";
            this.ultraLabel3.Appearance = appearance3;
            this.ultraLabel3.Dock = System.Windows.Forms.DockStyle.Top;
            this.ultraLabel3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ultraLabel3.Location = new System.Drawing.Point(0, 444);
            this.ultraLabel3.Name = "ultraLabel3";
            this.ultraLabel3.Size = new System.Drawing.Size(762, 26);
            this.ultraLabel3.TabIndex = 44;
            this.ultraLabel3.Text = "Misc. Expense Template";

            appearance2.TextVAlignAsString = "Middle";
            this.ultraLabel2.Appearance = appearance2;
            this.ultraLabel2.Dock = System.Windows.Forms.DockStyle.Top;
            this.ultraLabel2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ultraLabel2.Location = new System.Drawing.Point(0, 377);
            this.ultraLabel2.Name = "ultraLabel2";
            this.ultraLabel2.Size = new System.Drawing.Size(762, 26);
            this.ultraLabel2.TabIndex = 42;
            this.ultraLabel2.Text = "Outside Service Template";

            appearance4.TextVAlignAsString = "Middle";
            this.ultraLabel1.Appearance = appearance4;
            this.ultraLabel1.Dock = System.Windows.Forms.DockStyle.Top;
            this.ultraLabel1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ultraLabel1.Location = new System.Drawing.Point(0, 310);
            this.ultraLabel1.Name = "ultraLabel1";
            this.ultraLabel1.Size = new System.Drawing.Size(762, 26);
            this.ultraLabel1.TabIndex = 40;
            this.ultraLabel1.Text = "Travel Template";

            appearance5.TextVAlignAsString = "Middle";
            this.ultraLabel8.Appearance = appearance5;
            this.ultraLabel8.Dock = System.Windows.Forms.DockStyle.Top;
            this.ultraLabel8.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ultraLabel8.Location = new System.Drawing.Point(0, 243);
            this.ultraLabel8.Name = "ultraLabel8";
            this.ultraLabel8.Size = new System.Drawing.Size(762, 26);
            this.ultraLabel8.TabIndex = 38;
            this.ultraLabel8.Text = "Service Template";

            appearance6.TextVAlignAsString = "Middle";
            this.ultraLabel6.Appearance = appearance6;
            this.ultraLabel6.Dock = System.Windows.Forms.DockStyle.Top;
            this.ultraLabel6.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ultraLabel6.Location = new System.Drawing.Point(0, 177);
            this.ultraLabel6.Name = "ultraLabel6";
            this.ultraLabel6.Size = new System.Drawing.Size(762, 25);
            this.ultraLabel6.TabIndex = 36;
            this.ultraLabel6.Text = "Unit Template";

            appearance7.TextVAlignAsString = "Middle";
            this.ultraLabel5.Appearance = appearance7;
            this.ultraLabel5.Dock = System.Windows.Forms.DockStyle.Top;
            this.ultraLabel5.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ultraLabel5.Location = new System.Drawing.Point(0, 103);
            this.ultraLabel5.Name = "ultraLabel5";
            this.ultraLabel5.Size = new System.Drawing.Size(762, 32);
            this.ultraLabel5.TabIndex = 5;
            this.ultraLabel5.Text = "Custom Invoice Footer Template (Displayed near bottom)";

            this.Label2.BackColor = System.Drawing.SystemColors.Control;
            this.Label2.Dock = System.Windows.Forms.DockStyle.Top;
            this.Label2.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Label2.Location = new System.Drawing.Point(0, 74);
            this.Label2.Name = "Label2";
            this.Label2.Size = new System.Drawing.Size(762, 29);
            this.Label2.TabIndex = 3;
            this.Label2.Text = "Custom Invoice Header Template";
            this.Label2.TextAlign = System.Drawing.ContentAlignment.BottomCenter;

            appearance8.TextVAlignAsString = "Middle";
            this.ultraLabel10.Appearance = appearance8;
            this.ultraLabel10.Dock = System.Windows.Forms.DockStyle.Top;
            this.ultraLabel10.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ultraLabel10.Location = new System.Drawing.Point(0, 0);
            this.ultraLabel10.Name = "ultraLabel10";
            this.ultraLabel10.Size = new System.Drawing.Size(762, 32);
            this.ultraLabel10.TabIndex = 2;
            this.ultraLabel10.Text = "Each available QuickBooks field has it\'s own unique meta value and a simple poin" +
    "t and click replacement syntax";

            this.cmdOk.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this.cmdOk.BackColor = System.Drawing.SystemColors.Control;
            this.cmdOk.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.cmdOk.Location = new System.Drawing.Point(649, 602);
            this.cmdOk.Name = "cmdOk";
            this.cmdOk.Size = new System.Drawing.Size(102, 40);
            this.cmdOk.TabIndex = 34;
            this.cmdOk.UseVisualStyleBackColor = false;
            this.cmdOk.Click += new System.EventHandler(this.cmdOk_Click);

            this.UltraToolbarsDockArea3.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.UltraToolbarsDockArea3.BackColor = System.Drawing.SystemColors.Control;
            this.UltraToolbarsDockArea3.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this.UltraToolbarsDockArea3.ForeColor = System.Drawing.SystemColors.ControlText;
            this.UltraToolbarsDockArea3.Location = new System.Drawing.Point(0, 23);
            this.UltraToolbarsDockArea3.Name = "UltraToolbarsDockArea3";
            this.UltraToolbarsDockArea3.Size = new System.Drawing.Size(0, 649);
            this.UltraToolbarsDockArea3.ToolbarsManager = this.UltraToolbarsManager1;

            this.UltraToolbarsDockArea1.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.UltraToolbarsDockArea1.BackColor = System.Drawing.SystemColors.Control;
            this.UltraToolbarsDockArea1.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this.UltraToolbarsDockArea1.ForeColor = System.Drawing.SystemColors.ControlText;
            this.UltraToolbarsDockArea1.Location = new System.Drawing.Point(762, 23);
            this.UltraToolbarsDockArea1.Name = "UltraToolbarsDockArea1";
            this.UltraToolbarsDockArea1.Size = new System.Drawing.Size(0, 649);
            this.UltraToolbarsDockArea1.ToolbarsManager = this.UltraToolbarsManager1;

            this.UltraToolbarsDockArea2.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.UltraToolbarsDockArea2.BackColor = System.Drawing.SystemColors.Control;
            this.UltraToolbarsDockArea2.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this.UltraToolbarsDockArea2.ForeColor = System.Drawing.SystemColors.ControlText;
            this.UltraToolbarsDockArea2.Location = new System.Drawing.Point(0, 0);
            this.UltraToolbarsDockArea2.Name = "UltraToolbarsDockArea2";
            this.UltraToolbarsDockArea2.Size = new System.Drawing.Size(762, 23);
            this.UltraToolbarsDockArea2.ToolbarsManager = this.UltraToolbarsManager1;

            this.UltraToolbarsDockArea4.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.UltraToolbarsDockArea4.BackColor = System.Drawing.SystemColors.Control;
            this.UltraToolbarsDockArea4.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this.UltraToolbarsDockArea4.ForeColor = System.Drawing.SystemColors.ControlText;
            this.UltraToolbarsDockArea4.Location = new System.Drawing.Point(0, 672);
            this.UltraToolbarsDockArea4.Name = "UltraToolbarsDockArea4";
            this.UltraToolbarsDockArea4.Size = new System.Drawing.Size(762, 0);
            this.UltraToolbarsDockArea4.ToolbarsManager = this.UltraToolbarsManager1;

            this.AcceptButton = this.cmdOk;
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.CancelButton = this.cmdCancel;
            this.ClientSize = new System.Drawing.Size(762, 672);
            this.Controls.Add(this.pnlMain);
            this.Controls.Add(this.UltraToolbarsDockArea3);
            this.Controls.Add(this.UltraToolbarsDockArea1);
            this.Controls.Add(this.UltraToolbarsDockArea4);
            this.Controls.Add(this.UltraToolbarsDockArea2);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MinimumSize = new System.Drawing.Size(768, 703);
            this.Name = "InvoiceTemplateBuilder";
            this.Text = "Edit Invoice Templates";
            this.Load += new System.EventHandler(this.InvoiceTemplateBuilder_Load);
            ((System.ComponentModel.ISupportInitialize)(this.UltraToolbarsManager1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtInvoiceFooter)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtInvoiceHeader)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtInvoiceUnit)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtInvoiceService)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtInvoiceTravel)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtInvoiceOutsideService)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtInvoiceMiscExpense)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtInvoiceLoanItem)).EndInit();
            this.pnlMain.ResumeLayout(false);
            this.pnlMain.PerformLayout();
            this.ResumeLayout(false);
		}

		void InvoiceTemplateBuilder_Load(object sender, EventArgs e) {
			bool flag;
			Util.SetControlBackQBOIColor(this);
			flag = txtInvoiceHeader.Focus();

			txtInvoiceHeader.Text = _QDat.InvoiceHeaderTemplate;
			txtInvoiceFooter.Text = _QDat.InvoiceFooterTemplate;
			txtInvoiceUnit.Text = _QDat.InvoiceUnitTemplate;
			txtInvoiceLoanItem.Text = _QDat.InvoiceLoanItemTemplate;
			txtInvoiceMiscExpense.Text = _QDat.InvoiceMiscExpenseTemplate;
			txtInvoiceOutsideService.Text = _QDat.InvoiceOutsideServiceTemplate;
			txtInvoiceTravel.Text = _QDat.InvoiceTravelTemplate;
			txtInvoiceService.Text = _QDat.InvoiceServiceTemplate;

            _activeTextBox = txtInvoiceHeader;
		}

		void cmdOk_Click(object sender, EventArgs e) {
			_QDat.InvoiceFooterTemplate = txtInvoiceFooter.Text;
			_QDat.InvoiceHeaderTemplate = txtInvoiceHeader.Text;
			_QDat.InvoiceUnitTemplate = txtInvoiceUnit.Text;
			_QDat.InvoiceLoanItemTemplate = txtInvoiceLoanItem.Text;
			_QDat.InvoiceMiscExpenseTemplate = txtInvoiceMiscExpense.Text;
			_QDat.InvoiceOutsideServiceTemplate = txtInvoiceOutsideService.Text;
			_QDat.InvoiceTravelTemplate = txtInvoiceTravel.Text;
			_QDat.InvoiceServiceTemplate = txtInvoiceService.Text;
		}

		void txt_Enter(object sender, EventArgs e) {

            //SET THE ACTIVE TEXTBOX
            _activeTextBox = (Infragistics.Win.UltraWinEditors.UltraTextEditor)sender;

            //TURN OFF ALL CONTEXT MENUS TOOLS
			UltraToolbarsManager1.BeginUpdate();
			foreach (var tool in UltraToolbarsManager1.Tools)
				if (tool is PopupMenuTool)
					tool.SharedProps.Visible = false;

            //GET THE NAME OF THE ACTIVE CONTROL AND TURN ON THE APPROPRIATE CONTEXT MENU
            switch (_activeTextBox.Name) {
			    case "txtInvoiceHeader":
				    UltraToolbarsManager1.Tools["InvoiceHeaderContextMenu"].SharedProps.Visible = true;
				    break;
                case "txtInvoiceFooter":
				    UltraToolbarsManager1.Tools["InvoiceFooterContextMenu"].SharedProps.Visible = true;
				    break;
			    case "txtInvoiceUnit":
				    UltraToolbarsManager1.Tools["InvoiceUnitContextMenu"].SharedProps.Visible = true;
				    break;
			    case "txtInvoicePart":
				    UltraToolbarsManager1.Tools["InvoiceOutsideServiceContextMenu"].SharedProps.Visible = true;
				    break;
			    case "txtInvoiceExpense":
				    UltraToolbarsManager1.Tools["InvoiceLoanItemContextMenu"].SharedProps.Visible = true;
				    break;
			    case "txtInvoiceItem":
				    UltraToolbarsManager1.Tools["InvoiceMiscExpenseContextMenu"].SharedProps.Visible = true;
				    break;
			    case "txtInvoiceMaster":
				    UltraToolbarsManager1.Tools["InvoiceServiceContextMenu"].SharedProps.Visible = true;
				    break;
			    case "txtInvoiceTime":
				    UltraToolbarsManager1.Tools["InvoiceTravelContextMenu"].SharedProps.Visible = true;
				    break;
			    default:
				    break;
			}
			UltraToolbarsManager1.EndUpdate();
		}

		void UltraToolbarsManager1_ToolClick(object sender, ToolClickEventArgs e) {
            //IF USER CLICKED A FIELD TAG, INSERT THE WHOLE TAG AT THE CURSOR
            if(e.Tool.Key.StartsWith("**"))
                {
                _activeTextBox.Text = _activeTextBox.Text.Insert(_activeTextBox.SelectionStart, e.Tool.Key);
                return;
                }
            //OTHERWISE ITS SOME MENU OPTION AND NEEDS TO BE PROCESSED
            switch (e.Tool.Key) {
			    case "DefaultLayout":
				    txtInvoiceHeader.Text = "Default header template";
				    txtInvoiceFooter.Text = "Default footer template";
				    txtInvoiceUnit.Text = "Default unit template";
				    txtInvoiceService.Text = "Default service template";
				    txtInvoiceTravel.Text = "Default travel template";
				    txtInvoiceOutsideService.Text = "Default outside service template";
                    txtInvoiceMiscExpense.Text = "Default misc. expense template";
                    txtInvoiceLoanItem.Text = "Default loan item template";
				    break;
			    case "Reset":
				    txtInvoiceHeader.Text = "Default header template";
				    txtInvoiceFooter.Text = "";
				    txtInvoiceUnit.Text = "";
				    txtInvoiceService.Text = "";
				    txtInvoiceTravel.Text = "";
				    txtInvoiceOutsideService.Text = "";
                    txtInvoiceMiscExpense.Text = "";
                    txtInvoiceLoanItem.Text = "";
				    break;
			    default:
				    break;
			}
		}
    }
}
