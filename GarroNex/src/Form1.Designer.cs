using System;
namespace GarroNex
{
    public partial class Form1 : System.Windows.Forms.Form
    {
        private void InitializeComponent() { this.components = new System.ComponentModel.Container();
            Infragistics.Win.UltraWinTree.UltraTreeNode ultraTreeNode1 = new Infragistics.Win.UltraWinTree.UltraTreeNode();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Form1));
            Infragistics.Win.UltraWinTree.UltraTreeNode ultraTreeNode2 = new Infragistics.Win.UltraWinTree.UltraTreeNode();
            Infragistics.Win.UltraWinTree.UltraTreeNode ultraTreeNode3 = new Infragistics.Win.UltraWinTree.UltraTreeNode();
            Infragistics.Win.UltraWinTree.UltraTreeNode ultraTreeNode4 = new Infragistics.Win.UltraWinTree.UltraTreeNode();
            Infragistics.Win.UltraWinTree.UltraTreeNode ultraTreeNode5 = new Infragistics.Win.UltraWinTree.UltraTreeNode();
            Infragistics.Win.UltraWinTree.UltraTreeNode ultraTreeNode6 = new Infragistics.Win.UltraWinTree.UltraTreeNode();
            Infragistics.Win.UltraWinTree.UltraTreeNode ultraTreeNode7 = new Infragistics.Win.UltraWinTree.UltraTreeNode();
            Infragistics.Win.UltraWinTree.UltraTreeNode ultraTreeNode8 = new Infragistics.Win.UltraWinTree.UltraTreeNode();
            Infragistics.Win.UltraWinTree.UltraTreeNode ultraTreeNode9 = new Infragistics.Win.UltraWinTree.UltraTreeNode();
            Infragistics.Win.UltraWinTree.UltraTreeNode ultraTreeNode10 = new Infragistics.Win.UltraWinTree.UltraTreeNode();
            Infragistics.Win.UltraWinTree.Override override1 = new Infragistics.Win.UltraWinTree.Override();
            Infragistics.Win.UltraWinTree.UltraTreeNode ultraTreeNode11 = new Infragistics.Win.UltraWinTree.UltraTreeNode();
            Infragistics.Win.UltraWinTree.UltraTreeNode ultraTreeNode12 = new Infragistics.Win.UltraWinTree.UltraTreeNode();
            Infragistics.Win.UltraWinTree.UltraTreeNode ultraTreeNode13 = new Infragistics.Win.UltraWinTree.UltraTreeNode();
            Infragistics.Win.UltraWinTree.UltraTreeNode ultraTreeNode14 = new Infragistics.Win.UltraWinTree.UltraTreeNode();
            Infragistics.Win.UltraWinTree.UltraTreeNode ultraTreeNode15 = new Infragistics.Win.UltraWinTree.UltraTreeNode();
            Infragistics.Win.UltraWinTree.UltraTreeNode ultraTreeNode16 = new Infragistics.Win.UltraWinTree.UltraTreeNode();
            Infragistics.Win.UltraWinTree.UltraTreeNode ultraTreeNode17 = new Infragistics.Win.UltraWinTree.UltraTreeNode();
            Infragistics.Win.UltraWinTree.UltraTreeNode ultraTreeNode18 = new Infragistics.Win.UltraWinTree.UltraTreeNode();
            Infragistics.Win.UltraWinTree.Override override2 = new Infragistics.Win.UltraWinTree.Override();
            Infragistics.Win.UltraWinTree.UltraTreeNode ultraTreeNode19 = new Infragistics.Win.UltraWinTree.UltraTreeNode();
            Infragistics.Win.UltraWinTree.UltraTreeNode ultraTreeNode20 = new Infragistics.Win.UltraWinTree.UltraTreeNode();
            Infragistics.Win.UltraWinTree.UltraTreeNode ultraTreeNode21 = new Infragistics.Win.UltraWinTree.UltraTreeNode();
            Infragistics.Win.UltraWinTree.UltraTreeNode ultraTreeNode22 = new Infragistics.Win.UltraWinTree.UltraTreeNode();
            Infragistics.Win.UltraWinTree.UltraTreeNode ultraTreeNode23 = new Infragistics.Win.UltraWinTree.UltraTreeNode();
            Infragistics.Win.UltraWinTree.UltraTreeNode ultraTreeNode24 = new Infragistics.Win.UltraWinTree.UltraTreeNode();
            Infragistics.Win.UltraWinTree.UltraTreeNode ultraTreeNode25 = new Infragistics.Win.UltraWinTree.UltraTreeNode();
            Infragistics.Win.UltraWinTree.UltraTreeNode ultraTreeNode26 = new Infragistics.Win.UltraWinTree.UltraTreeNode();
            Infragistics.Win.UltraWinTree.Override override3 = new Infragistics.Win.UltraWinTree.Override();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup ultraExplorerBarGroup1 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup();
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup ultraExplorerBarGroup2 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup ultraExplorerBarGroup3 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup ultraExplorerBarGroup4 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup ultraExplorerBarGroup5 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup();
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup ultraExplorerBarGroup6 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem ultraExplorerBarItem1 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem();
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem ultraExplorerBarItem2 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem();
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem ultraExplorerBarItem3 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem ultraExplorerBarItem4 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem();
            Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem ultraExplorerBarItem5 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem ultraExplorerBarItem6 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem();
            Infragistics.Win.Appearance appearance14 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem ultraExplorerBarItem7 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem ultraExplorerBarItem8 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem();
            Infragistics.Win.Appearance appearance15 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem ultraExplorerBarItem9 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem();
            Infragistics.Win.Appearance appearance16 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance17 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance18 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup ultraExplorerBarGroup7 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem ultraExplorerBarItem10 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem();
            Infragistics.Win.Appearance appearance19 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem ultraExplorerBarItem11 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem();
            Infragistics.Win.Appearance appearance20 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem ultraExplorerBarItem12 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem();
            Infragistics.Win.Appearance appearance21 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem ultraExplorerBarItem13 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem();
            Infragistics.Win.Appearance appearance22 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem ultraExplorerBarItem14 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem();
            Infragistics.Win.Appearance appearance23 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance24 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance25 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup ultraExplorerBarGroup8 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem ultraExplorerBarItem15 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem();
            Infragistics.Win.Appearance appearance26 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem ultraExplorerBarItem16 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem();
            Infragistics.Win.Appearance appearance27 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem ultraExplorerBarItem17 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem();
            Infragistics.Win.Appearance appearance28 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance29 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance30 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup ultraExplorerBarGroup9 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem ultraExplorerBarItem18 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem();
            Infragistics.Win.Appearance appearance31 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance32 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance33 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup ultraExplorerBarGroup10 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem ultraExplorerBarItem19 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem();
            Infragistics.Win.Appearance appearance34 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem ultraExplorerBarItem20 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem();
            Infragistics.Win.Appearance appearance35 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem ultraExplorerBarItem21 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem();
            Infragistics.Win.Appearance appearance36 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem ultraExplorerBarItem22 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem();
            Infragistics.Win.Appearance appearance37 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem ultraExplorerBarItem23 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem();
            Infragistics.Win.Appearance appearance38 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance39 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance40 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance41 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup ultraExplorerBarGroup11 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup();
            Infragistics.Win.Appearance appearance42 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance43 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup ultraExplorerBarGroup12 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem ultraExplorerBarItem24 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem();
            Infragistics.Win.Appearance appearance44 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem ultraExplorerBarItem25 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem();
            Infragistics.Win.Appearance appearance45 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem ultraExplorerBarItem26 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem();
            Infragistics.Win.Appearance appearance46 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem ultraExplorerBarItem27 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem();
            Infragistics.Win.Appearance appearance47 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem ultraExplorerBarItem28 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem();
            Infragistics.Win.Appearance appearance48 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem ultraExplorerBarItem29 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem();
            Infragistics.Win.Appearance appearance49 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem ultraExplorerBarItem30 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem();
            Infragistics.Win.Appearance appearance50 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem ultraExplorerBarItem31 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem();
            Infragistics.Win.Appearance appearance51 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem ultraExplorerBarItem32 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem();
            Infragistics.Win.Appearance appearance52 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem ultraExplorerBarItem33 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem();
            Infragistics.Win.Appearance appearance53 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance54 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance55 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinEditors.EditorButton editorButtonClear = new Infragistics.Win.UltraWinEditors.EditorButton("Clear");
            Infragistics.Win.Appearance appearance56 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinEditors.EditorButton editorButtonOK = new Infragistics.Win.UltraWinEditors.EditorButton("OK");
            Infragistics.Win.Appearance appearance57 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinEditors.EditorButton editorButtonCancel = new Infragistics.Win.UltraWinEditors.EditorButton("Cancel");
            Infragistics.Win.Appearance appearance58 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinDock.DockAreaPane dockAreaPane1 = new Infragistics.Win.UltraWinDock.DockAreaPane(Infragistics.Win.UltraWinDock.DockedLocation.DockedLeft, new System.Guid("1382bb1a-e503-414b-9e2b-0c171e190737"));
            Infragistics.Win.UltraWinDock.DockableControlPane dockableControlPane1 = new Infragistics.Win.UltraWinDock.DockableControlPane(new System.Guid("46379fb7-ae6d-4910-80ab-8f9c7df1d47c"), new System.Guid("2e9a26ab-b058-4e94-a1ca-d01d18d97de1"), -1, new System.Guid("1382bb1a-e503-414b-9e2b-0c171e190737"), -1);
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("MainMenu");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("File");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ExitGarroNex");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Undo");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool2 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("Window");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool3 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("Windows");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("CloseAllWindows");
            Infragistics.Win.UltraWinToolbars.ControlContainerTool controlContainerTool1 = new Infragistics.Win.UltraWinToolbars.ControlContainerTool("cnf_filter");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool4 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("Help");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool4 = new Infragistics.Win.UltraWinToolbars.ButtonTool("About");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool5 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("Window");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool1 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("Shortcuts", "");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool2 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("Customers", "");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool3 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("Vendors", "");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool4 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("Inventory", "");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool5 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("Employees", "");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool6 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("Schedule", "");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool7 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("Reports", "");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool8 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("Database", "");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool9 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("Admin", "");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool6 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("Windows");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool5 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewWorkOrder");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool6 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewPartRequest");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool7 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewTimeTicket");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool8 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewTaskItem");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool9 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewUoM");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool10 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewTaxGroup");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool11 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewQuote");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool12 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewPurchaseInvoice");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool13 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewAsset");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool14 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewCustomer");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool15 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewVendor");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool16 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewInventory");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool17 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewPricingPolicy");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool18 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewEmployee");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool19 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewUser");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool20 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewPreventMaintTemplate");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool7 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("Help");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool21 = new Infragistics.Win.UltraWinToolbars.ButtonTool("SoftwareOnlineForum");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool22 = new Infragistics.Win.UltraWinToolbars.ButtonTool("UserGuide");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool23 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewReport");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool24 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewMsgTemplate");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool25 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewPartWarehouse");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool26 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewRegion");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool27 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewWorkOrderStatus");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool28 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewServiceType");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool10 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("Schedule", "");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool11 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("Shortcuts", "");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool12 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("Employees", "");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool13 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("Inventory", "");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool14 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("Reports", "");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool15 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("Database", "");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool16 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("Admin", "");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool29 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewPartRequest");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool30 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewWorkOrder");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool31 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewUser");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool32 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewEmployee");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool33 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewPreventMaintTemplate");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool34 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewTaxGroup");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool35 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewCustomer");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool36 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewTaskItem");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool37 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewTimeTicket");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool38 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewQuote");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool39 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewPurchaseInvoice");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool40 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewInventory");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool41 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewPricingPolicy");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool42 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Undo");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool43 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewVendor");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool44 = new Infragistics.Win.UltraWinToolbars.ButtonTool("CloseAllWindows");
            Infragistics.Win.Appearance appearance59 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance60 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool45 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewUoM");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool46 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewAsset");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool47 = new Infragistics.Win.UltraWinToolbars.ButtonTool("About");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool17 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("Customers", "");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool18 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("Vendors", "");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool48 = new Infragistics.Win.UltraWinToolbars.ButtonTool("UserGuide");
            Infragistics.Win.UltraWinToolbars.ControlContainerTool controlContainerTool2 = new Infragistics.Win.UltraWinToolbars.ControlContainerTool("cnf_filter");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool49 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewWorkOrderStatus");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool8 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("File");
            Infragistics.Win.Appearance appearance61 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance62 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ListTool listTool1 = new Infragistics.Win.UltraWinToolbars.ListTool("ToolbarLayout");
            Infragistics.Win.UltraWinToolbars.ListTool listTool2 = new Infragistics.Win.UltraWinToolbars.ListTool("ToolbarLayout");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool50 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ExitGarroNex");
            Infragistics.Win.Appearance appearance63 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance64 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool51 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewServiceType");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool52 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewRegion");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool53 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewReport");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool54 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewMsgTemplate");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool55 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewPartWarehouse");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool56 = new Infragistics.Win.UltraWinToolbars.ButtonTool("SoftwareOnlineForum");
            Infragistics.Win.Appearance appearance65 = new Infragistics.Win.Appearance();
            this.explorerContainer1 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl();
            this.explorerTree1 = new Infragistics.Win.UltraWinTree.UltraTree();
            this.explorerContainer2 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl();
            this.explorerTree2 = new Infragistics.Win.UltraWinTree.UltraTree();
            this.explorerContainer3 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl();
            this.explorerTree3 = new Infragistics.Win.UltraWinTree.UltraTree();
            this.calendarContainer = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl();
            this.calendarSplitter = new System.Windows.Forms.Splitter();
            this.calendarFillPanel = new System.Windows.Forms.Panel();
            this.calendarPanel = new System.Windows.Forms.Panel();
            this.dateNavigator = new MyDateNavigator();
            this.explorerBar = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar();
            this.filterEditor = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.clientAreaPanel = new System.Windows.Forms.Panel();
            this.clientFillPanel = new System.Windows.Forms.Panel();
            this.smallIcons = new System.Windows.Forms.ImageList(this.components);
            this.startupTimer = new System.Timers.Timer();
            this.dockManager = new Infragistics.Win.UltraWinDock.UltraDockManager(this.components);
            this.unpinnedTabAreaLeft = new Infragistics.Win.UltraWinDock.UnpinnedTabArea();
            this.unpinnedTabAreaRight = new Infragistics.Win.UltraWinDock.UnpinnedTabArea();
            this.unpinnedTabAreaTop = new Infragistics.Win.UltraWinDock.UnpinnedTabArea();
            this.unpinnedTabAreaBottom = new Infragistics.Win.UltraWinDock.UnpinnedTabArea();
            this.autoHideControl = new Infragistics.Win.UltraWinDock.AutoHideControl();
            this.dockableWindow = new Infragistics.Win.UltraWinDock.DockableWindow();
            this.windowDockingArea = new Infragistics.Win.UltraWinDock.WindowDockingArea();
            this.helpProvider = new System.Windows.Forms.HelpProvider();
            this.toolbarsDockAreaLeft = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.toolbarsManager = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this.toolbarsDockAreaRight = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.toolbarsDockAreaTop = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.toolbarsDockAreaBottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.statusStrip = new System.Windows.Forms.StatusStrip();
            this.statusLeftLabel = new System.Windows.Forms.ToolStripStatusLabel();
            this.statusMiddleLabel = new System.Windows.Forms.ToolStripStatusLabel();
            this.statusRightLabel = new System.Windows.Forms.ToolStripStatusLabel();
            this.titleBarTimer = new System.Windows.Forms.Timer(this.components);
            this.desktopAlert = new Infragistics.Win.Misc.UltraDesktopAlert(this.components);
            this.explorerContainer1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.explorerTree1)).BeginInit();
            this.explorerContainer2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.explorerTree2)).BeginInit();
            this.explorerContainer3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.explorerTree3)).BeginInit();
            this.calendarContainer.SuspendLayout();
            this.calendarPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dateNavigator)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.explorerBar)).BeginInit();
            this.explorerBar.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.filterEditor)).BeginInit();
            this.clientAreaPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.startupTimer)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dockManager)).BeginInit();
            this.dockableWindow.SuspendLayout();
            this.windowDockingArea.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.toolbarsManager)).BeginInit();
            this.statusStrip.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.desktopAlert)).BeginInit();
            this.SuspendLayout();
            // 
            // explorerContainer1
            // 
            this.explorerContainer1.Controls.Add(this.explorerTree1);
            this.explorerContainer1.Location = new System.Drawing.Point(-12000, -11538);
            this.explorerContainer1.Name = "_UltraExplorerBarContainerControl0";
            this.explorerContainer1.Size = new System.Drawing.Size(232, 108);
            this.explorerContainer1.TabIndex = 1;
            this.explorerContainer1.Visible = false;
            // 
            // explorerTree1
            // 
            this.explorerTree1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.explorerTree1.HideSelection = false;
            this.explorerTree1.ImageTransparentColor = System.Drawing.Color.Transparent;
            this.explorerTree1.Indent = 15;
            this.explorerTree1.Location = new System.Drawing.Point(0, 0);
            this.explorerTree1.Name = "utv_stTree";
            this.explorerTree1.NodeConnectorColor = System.Drawing.SystemColors.ControlDark;
            this.explorerTree1.NodeConnectorStyle = Infragistics.Win.UltraWinTree.NodeConnectorStyle.Solid;
            ultraTreeNode1.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.NotAllowed;
            ultraTreeNode1.CheckedState = System.Windows.Forms.CheckState.Checked;
            ultraTreeNode1.Key = "ShortCutGroup";
            ultraTreeNode1.LeftImages.Add(((System.Drawing.Image)(resources.GetObject("resource"))));
            ultraTreeNode2.Key = "ShortCuts";
            ultraTreeNode2.LeftImages.Add(((System.Drawing.Image)(resources.GetObject("resource1"))));
            ultraTreeNode3.Key = "WorkOrders";
            ultraTreeNode3.LeftImages.Add(((System.Drawing.Image)(resources.GetObject("resource2"))));
            ultraTreeNode3.Text = "WorkOrders";
            ultraTreeNode4.Key = "SearchWorkOrders";
            ultraTreeNode4.LeftImages.Add(((System.Drawing.Image)(resources.GetObject("resource3"))));
            ultraTreeNode4.Text = "SearchWorkOrders";
            ultraTreeNode5.Key = "TimeTicket";
            ultraTreeNode5.LeftImages.Add(((System.Drawing.Image)(resources.GetObject("resource4"))));
            ultraTreeNode5.Text = "TimeTicket";
            ultraTreeNode6.Key = "PartRequests";
            ultraTreeNode6.LeftImages.Add(((System.Drawing.Image)(resources.GetObject("resource5"))));
            ultraTreeNode6.Text = "PartRequests";
            ultraTreeNode7.Key = "Database";
            ultraTreeNode7.LeftImages.Add(((System.Drawing.Image)(resources.GetObject("resource6"))));
            ultraTreeNode7.Text = "Database";
            ultraTreeNode8.Key = "Utilities";
            ultraTreeNode8.LeftImages.Add(((System.Drawing.Image)(resources.GetObject("resource7"))));
            ultraTreeNode8.Text = "Utilities";
            ultraTreeNode9.Key = "Schedule";
            ultraTreeNode9.LeftImages.Add(((System.Drawing.Image)(resources.GetObject("resource8"))));
            ultraTreeNode9.Text = "Schedule";
            ultraTreeNode2.Nodes.AddRange(new Infragistics.Win.UltraWinTree.UltraTreeNode[] {
            ultraTreeNode3,
            ultraTreeNode4,
            ultraTreeNode5,
            ultraTreeNode6,
            ultraTreeNode7,
            ultraTreeNode8,
            ultraTreeNode9});
            ultraTreeNode2.Text = "ShortCuts";
            ultraTreeNode1.Nodes.AddRange(new Infragistics.Win.UltraWinTree.UltraTreeNode[] {
            ultraTreeNode2});
            ultraTreeNode1.Text = "ShortCutGroup";
            ultraTreeNode10.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.NotAllowed;
            ultraTreeNode10.CheckedState = System.Windows.Forms.CheckState.Checked;
            ultraTreeNode10.Key = "";
            ultraTreeNode10.LeftImages.Add(((System.Drawing.Image)(resources.GetObject("resource9"))));
            ultraTreeNode10.Text = "";
            this.explorerTree1.Nodes.AddRange(new Infragistics.Win.UltraWinTree.UltraTreeNode[] {
            ultraTreeNode1,
            ultraTreeNode10});
            override1.AllowAutoDragExpand = Infragistics.Win.UltraWinTree.AllowAutoDragExpand.ExpandOnDragHoverWhenExpansionIndicatorVisible;
            override1.AllowCopy = Infragistics.Win.DefaultableBoolean.False;
            override1.AllowCut = Infragistics.Win.DefaultableBoolean.False;
            override1.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            override1.AllowPaste = Infragistics.Win.DefaultableBoolean.False;
            override1.BorderStyleNode = Infragistics.Win.UIElementBorderStyle.None;
            override1.CellClickAction = Infragistics.Win.UltraWinTree.CellClickAction.SelectNodeOnly;
            override1.HotTracking = Infragistics.Win.DefaultableBoolean.True;
            override1.ReserveCheckBoxSpace = Infragistics.Win.DefaultableBoolean.False;
            override1.SelectionType = Infragistics.Win.UltraWinTree.SelectType.Single;
            override1.ShowExpansionIndicator = Infragistics.Win.UltraWinTree.ShowExpansionIndicator.CheckOnExpand;
            override1.Sort = Infragistics.Win.UltraWinTree.SortType.Descending;
            this.explorerTree1.Override = override1;
            this.explorerTree1.ShowLines = false;
            this.explorerTree1.ShowRootLines = false;
            this.explorerTree1.Size = new System.Drawing.Size(232, 108);
            this.explorerTree1.TabIndex = 0;
            this.explorerTree1.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
            this.explorerTree1.AfterSelect += new Infragistics.Win.UltraWinTree.AfterNodeSelectEventHandler(this.OnFirstNavTreeAfterSelect);
            // 
            // explorerContainer2
            // 
            this.explorerContainer2.Controls.Add(this.explorerTree2);
            this.explorerContainer2.Location = new System.Drawing.Point(-12000, -11538);
            this.explorerContainer2.Name = "_UltraExplorerBarContainerControl2";
            this.explorerContainer2.Size = new System.Drawing.Size(232, 108);
            this.explorerContainer2.TabIndex = 2;
            this.explorerContainer2.Visible = false;
            // 
            // explorerTree2
            // 
            this.explorerTree2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.explorerTree2.HideSelection = false;
            this.explorerTree2.ImageTransparentColor = System.Drawing.Color.Transparent;
            this.explorerTree2.Indent = 15;
            this.explorerTree2.Location = new System.Drawing.Point(0, 0);
            this.explorerTree2.Name = "utv_acqContainer";
            this.explorerTree2.NodeConnectorColor = System.Drawing.SystemColors.ControlDark;
            this.explorerTree2.NodeConnectorStyle = Infragistics.Win.UltraWinTree.NodeConnectorStyle.Solid;
            ultraTreeNode11.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.NotAllowed;
            ultraTreeNode11.CheckedState = System.Windows.Forms.CheckState.Checked;
            ultraTreeNode11.Key = "NewItemsGroup";
            ultraTreeNode11.LeftImages.Add(((System.Drawing.Image)(resources.GetObject("resource10"))));
            ultraTreeNode12.Key = "Workorder";
            ultraTreeNode12.LeftImages.Add(((System.Drawing.Image)(resources.GetObject("resource11"))));
            ultraTreeNode13.Key = "TimeTicket";
            ultraTreeNode13.LeftImages.Add(((System.Drawing.Image)(resources.GetObject("resource12"))));
            ultraTreeNode13.Text = "WorkOrders";
            ultraTreeNode14.Key = "PartsRequest";
            ultraTreeNode14.LeftImages.Add(((System.Drawing.Image)(resources.GetObject("resource13"))));
            ultraTreeNode14.Text = "SearchWorkOrders";
            ultraTreeNode15.Key = "Database";
            ultraTreeNode15.LeftImages.Add(((System.Drawing.Image)(resources.GetObject("resource14"))));
            ultraTreeNode15.Text = "TimeTicket";
            ultraTreeNode16.Key = "Utilities";
            ultraTreeNode16.LeftImages.Add(((System.Drawing.Image)(resources.GetObject("resource15"))));
            ultraTreeNode16.Text = "PartRequests";
            ultraTreeNode17.Key = "Schedule";
            ultraTreeNode17.LeftImages.Add(((System.Drawing.Image)(resources.GetObject("resource16"))));
            ultraTreeNode17.Text = "Schedule";
            ultraTreeNode12.Nodes.AddRange(new Infragistics.Win.UltraWinTree.UltraTreeNode[] {
            ultraTreeNode13,
            ultraTreeNode14,
            ultraTreeNode15,
            ultraTreeNode16,
            ultraTreeNode17});
            ultraTreeNode12.Text = "ShortCuts";
            ultraTreeNode11.Nodes.AddRange(new Infragistics.Win.UltraWinTree.UltraTreeNode[] {
            ultraTreeNode12});
            ultraTreeNode11.Text = "NewItemsGroup";
            ultraTreeNode18.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.NotAllowed;
            ultraTreeNode18.CheckedState = System.Windows.Forms.CheckState.Checked;
            ultraTreeNode18.Key = "";
            ultraTreeNode18.LeftImages.Add(((System.Drawing.Image)(resources.GetObject("resource17"))));
            ultraTreeNode18.Text = "";
            this.explorerTree2.Nodes.AddRange(new Infragistics.Win.UltraWinTree.UltraTreeNode[] {
            ultraTreeNode11,
            ultraTreeNode18});
            override2.AllowAutoDragExpand = Infragistics.Win.UltraWinTree.AllowAutoDragExpand.ExpandOnDragHoverWhenExpansionIndicatorVisible;
            override2.AllowCopy = Infragistics.Win.DefaultableBoolean.False;
            override2.AllowCut = Infragistics.Win.DefaultableBoolean.False;
            override2.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            override2.AllowPaste = Infragistics.Win.DefaultableBoolean.False;
            override2.BorderStyleNode = Infragistics.Win.UIElementBorderStyle.None;
            override2.CellClickAction = Infragistics.Win.UltraWinTree.CellClickAction.SelectNodeOnly;
            override2.HotTracking = Infragistics.Win.DefaultableBoolean.True;
            override2.ReserveCheckBoxSpace = Infragistics.Win.DefaultableBoolean.False;
            override2.SelectionType = Infragistics.Win.UltraWinTree.SelectType.Single;
            override2.ShowExpansionIndicator = Infragistics.Win.UltraWinTree.ShowExpansionIndicator.CheckOnExpand;
            override2.Sort = Infragistics.Win.UltraWinTree.SortType.Descending;
            this.explorerTree2.Override = override2;
            this.explorerTree2.ShowLines = false;
            this.explorerTree2.ShowRootLines = false;
            this.explorerTree2.Size = new System.Drawing.Size(232, 108);
            this.explorerTree2.TabIndex = 1;
            this.explorerTree2.AfterSelect += new Infragistics.Win.UltraWinTree.AfterNodeSelectEventHandler(this.OnSecondNavTreeAfterSelect);
            // 
            // explorerContainer3
            // 
            this.explorerContainer3.Controls.Add(this.explorerTree3);
            this.explorerContainer3.Location = new System.Drawing.Point(-12000, -11538);
            this.explorerContainer3.Name = "_UltraExplorerBarContainerControl4";
            this.explorerContainer3.Size = new System.Drawing.Size(232, 107);
            this.explorerContainer3.TabIndex = 3;
            this.explorerContainer3.Visible = false;
            // 
            // explorerTree3
            // 
            this.explorerTree3.Dock = System.Windows.Forms.DockStyle.Fill;
            this.explorerTree3.HideSelection = false;
            this.explorerTree3.ImageTransparentColor = System.Drawing.Color.Transparent;
            this.explorerTree3.Indent = 15;
            this.explorerTree3.Location = new System.Drawing.Point(0, 0);
            this.explorerTree3.Name = "utv_pmContainer";
            this.explorerTree3.NodeConnectorColor = System.Drawing.SystemColors.ControlDark;
            this.explorerTree3.NodeConnectorStyle = Infragistics.Win.UltraWinTree.NodeConnectorStyle.Solid;
            ultraTreeNode19.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.NotAllowed;
            ultraTreeNode19.CheckedState = System.Windows.Forms.CheckState.Checked;
            ultraTreeNode19.Key = "NewItem";
            ultraTreeNode19.LeftImages.Add(((System.Drawing.Image)(resources.GetObject("resource18"))));
            ultraTreeNode20.Key = "Workorder";
            ultraTreeNode20.LeftImages.Add(((System.Drawing.Image)(resources.GetObject("resource19"))));
            ultraTreeNode21.Key = "TimeTicket";
            ultraTreeNode21.LeftImages.Add(((System.Drawing.Image)(resources.GetObject("resource20"))));
            ultraTreeNode21.Text = "WorkOrders";
            ultraTreeNode22.Key = "PartsRequest";
            ultraTreeNode22.LeftImages.Add(((System.Drawing.Image)(resources.GetObject("resource21"))));
            ultraTreeNode22.Text = "SearchWorkOrders";
            ultraTreeNode23.Key = "Database";
            ultraTreeNode23.LeftImages.Add(((System.Drawing.Image)(resources.GetObject("resource22"))));
            ultraTreeNode23.Text = "TimeTicket";
            ultraTreeNode24.Key = "Utilities";
            ultraTreeNode24.LeftImages.Add(((System.Drawing.Image)(resources.GetObject("resource23"))));
            ultraTreeNode24.Text = "PartRequests";
            ultraTreeNode25.Key = "Schedule";
            ultraTreeNode25.LeftImages.Add(((System.Drawing.Image)(resources.GetObject("resource24"))));
            ultraTreeNode25.Text = "Schedule";
            ultraTreeNode20.Nodes.AddRange(new Infragistics.Win.UltraWinTree.UltraTreeNode[] {
            ultraTreeNode21,
            ultraTreeNode22,
            ultraTreeNode23,
            ultraTreeNode24,
            ultraTreeNode25});
            ultraTreeNode20.Text = "ShortCuts";
            ultraTreeNode19.Nodes.AddRange(new Infragistics.Win.UltraWinTree.UltraTreeNode[] {
            ultraTreeNode20});
            ultraTreeNode19.Text = "NewItem";
            ultraTreeNode26.Key = "";
            ultraTreeNode26.LeftImages.Add(((System.Drawing.Image)(resources.GetObject("resource25"))));
            ultraTreeNode26.Text = "";
            this.explorerTree3.Nodes.AddRange(new Infragistics.Win.UltraWinTree.UltraTreeNode[] {
            ultraTreeNode19,
            ultraTreeNode26});
            override3.AllowAutoDragExpand = Infragistics.Win.UltraWinTree.AllowAutoDragExpand.ExpandOnDragHoverWhenExpansionIndicatorVisible;
            override3.AllowCopy = Infragistics.Win.DefaultableBoolean.False;
            override3.AllowCut = Infragistics.Win.DefaultableBoolean.False;
            override3.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            override3.AllowPaste = Infragistics.Win.DefaultableBoolean.False;
            override3.BorderStyleNode = Infragistics.Win.UIElementBorderStyle.None;
            override3.CellClickAction = Infragistics.Win.UltraWinTree.CellClickAction.SelectNodeOnly;
            override3.HotTracking = Infragistics.Win.DefaultableBoolean.True;
            override3.ReserveCheckBoxSpace = Infragistics.Win.DefaultableBoolean.False;
            override3.SelectionType = Infragistics.Win.UltraWinTree.SelectType.Single;
            override3.ShowExpansionIndicator = Infragistics.Win.UltraWinTree.ShowExpansionIndicator.CheckOnExpand;
            override3.Sort = Infragistics.Win.UltraWinTree.SortType.Descending;
            this.explorerTree3.Override = override3;
            this.explorerTree3.ShowLines = false;
            this.explorerTree3.ShowRootLines = false;
            this.explorerTree3.Size = new System.Drawing.Size(232, 107);
            this.explorerTree3.TabIndex = 1;
            this.explorerTree3.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
            this.explorerTree3.AfterSelect += new Infragistics.Win.UltraWinTree.AfterNodeSelectEventHandler(this.OnThirdNavTreeAfterSelect);
            // 
            // calendarContainer
            // 
            this.calendarContainer.Controls.Add(this.calendarSplitter);
            this.calendarContainer.Controls.Add(this.calendarFillPanel);
            this.calendarContainer.Controls.Add(this.calendarPanel);
            this.calendarContainer.Location = new System.Drawing.Point(-12000, -11538);
            this.calendarContainer.Name = "_UltraExplorerBarContainerControl3";
            this.calendarContainer.Size = new System.Drawing.Size(232, 108);
            this.calendarContainer.TabIndex = 0;
            this.calendarContainer.Visible = false;
            // 
            // calendarSplitter
            // 
            this.calendarSplitter.BackColor = System.Drawing.SystemColors.Control;
            this.calendarSplitter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.calendarSplitter.Dock = System.Windows.Forms.DockStyle.Top;
            this.calendarSplitter.Location = new System.Drawing.Point(0, 157);
            this.calendarSplitter.Name = "_Splitter2_0";
            this.calendarSplitter.Size = new System.Drawing.Size(232, 9);
            this.calendarSplitter.TabIndex = 2;
            this.calendarSplitter.TabStop = false;
            // 
            // calendarFillPanel
            // 
            this.calendarFillPanel.BackColor = System.Drawing.SystemColors.Control;
            this.calendarFillPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.calendarFillPanel.Location = new System.Drawing.Point(0, 157);
            this.calendarFillPanel.Name = "acc";
            this.calendarFillPanel.Size = new System.Drawing.Size(232, 0);
            this.calendarFillPanel.TabIndex = 1;
            // 
            // calendarPanel
            // 
            this.calendarPanel.BackColor = System.Drawing.SystemColors.Control;
            this.calendarPanel.Controls.Add(this.dateNavigator);
            this.calendarPanel.Dock = System.Windows.Forms.DockStyle.Top;
            this.calendarPanel.Location = new System.Drawing.Point(0, 0);
            this.calendarPanel.Name = "acb";
            this.calendarPanel.Size = new System.Drawing.Size(232, 157);
            this.calendarPanel.TabIndex = 0;
            // 
            // dateNavigator
            // 
            this.dateNavigator.BoldAppointmentDates = false;
            this.dateNavigator.DateTime = new System.DateTime(2007, 10, 11, 0, 0, 0, 0);
            this.dateNavigator.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dateNavigator.HighlightHolidays = false;
            this.dateNavigator.HotDate = null;
            this.dateNavigator.Location = new System.Drawing.Point(0, 0);
            this.dateNavigator.LookAndFeel.SkinName = "Blue";
            this.dateNavigator.LookAndFeel.UseDefaultLookAndFeel = false;
            this.dateNavigator.Name = "myDateNavigator1";
            this.dateNavigator.ShowWeekNumbers = false;
            this.dateNavigator.Size = new System.Drawing.Size(232, 157);
            this.dateNavigator.TabIndex = 0;
            // 
            // explorerBar
            // 
            this.explorerBar.Controls.Add(this.calendarContainer);
            this.explorerBar.Controls.Add(this.explorerContainer1);
            this.explorerBar.Controls.Add(this.explorerContainer2);
            this.explorerBar.Controls.Add(this.explorerContainer3);
            this.explorerBar.Cursor = System.Windows.Forms.Cursors.Hand;
            this.explorerBar.Dock = System.Windows.Forms.DockStyle.Fill;
            ultraExplorerBarGroup1.ItemSettings.Style = Infragistics.Win.UltraWinExplorerBar.ItemStyle.StateButton;
            ultraExplorerBarGroup1.Key = "_ShortcutBarTool1";
            appearance1.Image = global::GarroNex.Properties.Resources.dashboard32;
            ultraExplorerBarGroup1.Settings.AppearancesLarge.HeaderAppearance = appearance1;
            appearance2.Image = global::GarroNex.Properties.Resources.dashboard16;
            ultraExplorerBarGroup1.Settings.AppearancesSmall.HeaderAppearance = appearance2;
            ultraExplorerBarGroup1.Text = "_ShortcutBarTool1";
            ultraExplorerBarGroup2.Container = this.explorerContainer1;
            ultraExplorerBarGroup2.Key = "Shortcuts";
            appearance3.Image = ((object)(resources.GetObject("appearance3.Image")));
            ultraExplorerBarGroup2.Settings.AppearancesLarge.HeaderAppearance = appearance3;
            appearance4.Image = ((object)(resources.GetObject("appearance4.Image")));
            ultraExplorerBarGroup2.Settings.AppearancesSmall.HeaderAppearance = appearance4;
            ultraExplorerBarGroup2.Settings.Style = Infragistics.Win.UltraWinExplorerBar.GroupStyle.ControlContainer;
            ultraExplorerBarGroup2.Text = "Shortcuts";
            ultraExplorerBarGroup3.Container = this.explorerContainer2;
            ultraExplorerBarGroup3.Key = "Customers";
            appearance5.Image = ((object)(resources.GetObject("appearance5.Image")));
            ultraExplorerBarGroup3.Settings.AppearancesLarge.HeaderAppearance = appearance5;
            appearance6.Image = ((object)(resources.GetObject("appearance6.Image")));
            ultraExplorerBarGroup3.Settings.AppearancesSmall.HeaderAppearance = appearance6;
            ultraExplorerBarGroup3.Settings.Style = Infragistics.Win.UltraWinExplorerBar.GroupStyle.ControlContainer;
            ultraExplorerBarGroup3.Text = "Customers";
            ultraExplorerBarGroup4.Container = this.explorerContainer3;
            ultraExplorerBarGroup4.Key = "Vendors";
            appearance7.Image = ((object)(resources.GetObject("appearance7.Image")));
            ultraExplorerBarGroup4.Settings.AppearancesLarge.HeaderAppearance = appearance7;
            appearance8.Image = ((object)(resources.GetObject("appearance8.Image")));
            ultraExplorerBarGroup4.Settings.AppearancesSmall.HeaderAppearance = appearance8;
            ultraExplorerBarGroup4.Settings.Style = Infragistics.Win.UltraWinExplorerBar.GroupStyle.ControlContainer;
            ultraExplorerBarGroup4.Text = "Vendors";
            ultraExplorerBarGroup5.Container = this.calendarContainer;
            ultraExplorerBarGroup5.Key = "Inventory";
            appearance9.Image = ((object)(resources.GetObject("appearance9.Image")));
            ultraExplorerBarGroup5.Settings.AppearancesLarge.HeaderAppearance = appearance9;
            appearance10.Image = ((object)(resources.GetObject("appearance10.Image")));
            ultraExplorerBarGroup5.Settings.AppearancesSmall.HeaderAppearance = appearance10;
            ultraExplorerBarGroup5.Settings.Style = Infragistics.Win.UltraWinExplorerBar.GroupStyle.ControlContainer;
            ultraExplorerBarGroup5.Text = "Inventory";
            ultraExplorerBarItem1.Key = "DataSource";
            appearance11.Image = ((object)(resources.GetObject("appearance11.Image")));
            ultraExplorerBarItem1.Settings.AppearancesSmall.Appearance = appearance11;
            ultraExplorerBarItem1.Text = "DataSource";
            ultraExplorerBarItem2.Key = "ServerAdmin";
            appearance12.Image = ((object)(resources.GetObject("appearance12.Image")));
            ultraExplorerBarItem2.Settings.AppearancesSmall.Appearance = appearance12;
            ultraExplorerBarItem2.Text = "ServerAdmin";
            ultraExplorerBarItem3.Key = "BackupMaint";
            ultraExplorerBarItem3.Settings.Indent = 24;
            ultraExplorerBarItem3.Settings.ReserveImageSpace = Infragistics.Win.DefaultableBoolean.False;
            ultraExplorerBarItem3.Settings.UseDefaultImage = Infragistics.Win.DefaultableBoolean.False;
            ultraExplorerBarItem3.Text = "BackupMaint";
            ultraExplorerBarItem4.Key = "RestoreMaint";
            appearance13.Image = ((object)(resources.GetObject("appearance13.Image")));
            ultraExplorerBarItem4.Settings.AppearancesSmall.Appearance = appearance13;
            ultraExplorerBarItem4.Text = "RestoreMaint";
            ultraExplorerBarItem5.Key = "MemoryFileMaint";
            ultraExplorerBarItem5.Settings.Indent = 24;
            ultraExplorerBarItem5.Settings.ReserveImageSpace = Infragistics.Win.DefaultableBoolean.False;
            ultraExplorerBarItem5.Settings.UseDefaultImage = Infragistics.Win.DefaultableBoolean.False;
            ultraExplorerBarItem5.Text = "MemoryFileMaint";
            ultraExplorerBarItem6.Key = "SARMaint";
            appearance14.Image = ((object)(resources.GetObject("appearance14.Image")));
            ultraExplorerBarItem6.Settings.AppearancesSmall.Appearance = appearance14;
            ultraExplorerBarItem6.Text = "SARMaint";
            ultraExplorerBarItem7.Key = "MsgTemplate";
            ultraExplorerBarItem7.Settings.Indent = 24;
            ultraExplorerBarItem7.Settings.ReserveImageSpace = Infragistics.Win.DefaultableBoolean.False;
            ultraExplorerBarItem7.Settings.UseDefaultImage = Infragistics.Win.DefaultableBoolean.False;
            ultraExplorerBarItem7.Text = "MsgTemplate";
            ultraExplorerBarItem8.Key = "Report";
            appearance15.Image = ((object)(resources.GetObject("appearance15.Image")));
            ultraExplorerBarItem8.Settings.AppearancesSmall.Appearance = appearance15;
            ultraExplorerBarItem8.Text = "Report";
            ultraExplorerBarItem9.Key = "BarCode";
            appearance16.Image = ((object)(resources.GetObject("appearance16.Image")));
            ultraExplorerBarItem9.Settings.AppearancesSmall.Appearance = appearance16;
            ultraExplorerBarItem9.Text = "BarCode";
            ultraExplorerBarGroup6.Items.AddRange(new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem[] {
            ultraExplorerBarItem1,
            ultraExplorerBarItem2,
            ultraExplorerBarItem3,
            ultraExplorerBarItem4,
            ultraExplorerBarItem5,
            ultraExplorerBarItem6,
            ultraExplorerBarItem7,
            ultraExplorerBarItem8,
            ultraExplorerBarItem9});
            ultraExplorerBarGroup6.ItemSettings.Style = Infragistics.Win.UltraWinExplorerBar.ItemStyle.StateButton;
            ultraExplorerBarGroup6.Key = "Employees";
            appearance17.Image = ((object)(resources.GetObject("appearance17.Image")));
            ultraExplorerBarGroup6.Settings.AppearancesLarge.HeaderAppearance = appearance17;
            appearance18.Image = ((object)(resources.GetObject("appearance18.Image")));
            ultraExplorerBarGroup6.Settings.AppearancesSmall.HeaderAppearance = appearance18;
            ultraExplorerBarGroup6.Text = "Employees";
            ultraExplorerBarItem10.Key = "Schedule";
            appearance19.Image = ((object)(resources.GetObject("appearance19.Image")));
            ultraExplorerBarItem10.Settings.AppearancesSmall.Appearance = appearance19;
            ultraExplorerBarItem10.Text = "Schedule";
            ultraExplorerBarItem11.Key = "PartWarehouse";
            appearance20.Image = ((object)(resources.GetObject("appearance20.Image")));
            ultraExplorerBarItem11.Settings.AppearancesSmall.Appearance = appearance20;
            ultraExplorerBarItem11.Text = "PartWarehouse";
            ultraExplorerBarItem12.Key = "Region";
            appearance21.Image = ((object)(resources.GetObject("appearance21.Image")));
            ultraExplorerBarItem12.Settings.AppearancesSmall.Appearance = appearance21;
            ultraExplorerBarItem12.Text = "Region";
            ultraExplorerBarItem13.Key = "WOStatus";
            appearance22.Image = ((object)(resources.GetObject("appearance22.Image")));
            ultraExplorerBarItem13.Settings.AppearancesSmall.Appearance = appearance22;
            ultraExplorerBarItem13.Text = "WOStatus";
            ultraExplorerBarItem14.Key = "ServiceType";
            appearance23.Image = ((object)(resources.GetObject("appearance23.Image")));
            ultraExplorerBarItem14.Settings.AppearancesSmall.Appearance = appearance23;
            ultraExplorerBarItem14.Text = "ServiceType";
            ultraExplorerBarGroup7.Items.AddRange(new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem[] {
            ultraExplorerBarItem10,
            ultraExplorerBarItem11,
            ultraExplorerBarItem12,
            ultraExplorerBarItem13,
            ultraExplorerBarItem14});
            ultraExplorerBarGroup7.ItemSettings.Style = Infragistics.Win.UltraWinExplorerBar.ItemStyle.StateButton;
            ultraExplorerBarGroup7.Key = "Schedule";
            appearance24.Image = ((object)(resources.GetObject("appearance24.Image")));
            ultraExplorerBarGroup7.Settings.AppearancesLarge.HeaderAppearance = appearance24;
            appearance25.Image = ((object)(resources.GetObject("appearance25.Image")));
            ultraExplorerBarGroup7.Settings.AppearancesSmall.HeaderAppearance = appearance25;
            ultraExplorerBarGroup7.Text = "Schedule";
            ultraExplorerBarItem15.Key = "Reports";
            appearance26.Image = ((object)(resources.GetObject("appearance26.Image")));
            ultraExplorerBarItem15.Settings.AppearancesSmall.Appearance = appearance26;
            ultraExplorerBarItem15.Text = "Reports";
            ultraExplorerBarItem16.Key = "WorkOrderAdmin";
            appearance27.Image = ((object)(resources.GetObject("appearance27.Image")));
            ultraExplorerBarItem16.Settings.AppearancesSmall.Appearance = appearance27;
            ultraExplorerBarItem16.Text = "WorkOrderAdmin";
            ultraExplorerBarItem17.Key = "CustomerAdmin";
            appearance28.Image = ((object)(resources.GetObject("appearance28.Image")));
            ultraExplorerBarItem17.Settings.AppearancesSmall.Appearance = appearance28;
            ultraExplorerBarItem17.Text = "CustomerAdmin";
            ultraExplorerBarGroup8.Items.AddRange(new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem[] {
            ultraExplorerBarItem15,
            ultraExplorerBarItem16,
            ultraExplorerBarItem17});
            ultraExplorerBarGroup8.ItemSettings.Style = Infragistics.Win.UltraWinExplorerBar.ItemStyle.StateButton;
            ultraExplorerBarGroup8.Key = "Reports";
            appearance29.Image = ((object)(resources.GetObject("appearance29.Image")));
            ultraExplorerBarGroup8.Settings.AppearancesLarge.HeaderAppearance = appearance29;
            appearance30.Image = ((object)(resources.GetObject("appearance30.Image")));
            ultraExplorerBarGroup8.Settings.AppearancesSmall.HeaderAppearance = appearance30;
            ultraExplorerBarGroup8.Text = "Reports";
            ultraExplorerBarItem18.Key = "Database";
            appearance31.Image = ((object)(resources.GetObject("appearance31.Image")));
            ultraExplorerBarItem18.Settings.AppearancesSmall.Appearance = appearance31;
            ultraExplorerBarItem18.Text = "Database";
            ultraExplorerBarGroup9.Items.AddRange(new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem[] {
            ultraExplorerBarItem18});
            ultraExplorerBarGroup9.ItemSettings.Style = Infragistics.Win.UltraWinExplorerBar.ItemStyle.StateButton;
            ultraExplorerBarGroup9.Key = "Database";
            appearance32.Image = ((object)(resources.GetObject("appearance32.Image")));
            ultraExplorerBarGroup9.Settings.AppearancesLarge.HeaderAppearance = appearance32;
            appearance33.Image = ((object)(resources.GetObject("appearance33.Image")));
            ultraExplorerBarGroup9.Settings.AppearancesSmall.HeaderAppearance = appearance33;
            ultraExplorerBarGroup9.Text = "Database";
            ultraExplorerBarItem19.Key = "InvProductAdmin";
            appearance34.Image = ((object)(resources.GetObject("appearance34.Image")));
            ultraExplorerBarItem19.Settings.AppearancesSmall.Appearance = appearance34;
            ultraExplorerBarItem19.Text = "InvProductAdmin";
            ultraExplorerBarItem20.Key = "VendorAdmin";
            appearance35.Image = ((object)(resources.GetObject("appearance35.Image")));
            ultraExplorerBarItem20.Settings.AppearancesSmall.Appearance = appearance35;
            ultraExplorerBarItem20.Text = "VendorAdmin";
            ultraExplorerBarItem21.Key = "EmployeeAdmin";
            appearance36.Image = ((object)(resources.GetObject("appearance36.Image")));
            ultraExplorerBarItem21.Settings.AppearancesSmall.Appearance = appearance36;
            ultraExplorerBarItem21.Text = "EmployeeAdmin";
            ultraExplorerBarItem22.Key = "ExitGarroNex";
            appearance37.Image = ((object)(resources.GetObject("appearance37.Image")));
            ultraExplorerBarItem22.Settings.AppearancesSmall.Appearance = appearance37;
            ultraExplorerBarItem22.Text = "ExitGarroNex";
            ultraExplorerBarItem23.Key = "ScheduleMarker";
            appearance38.Image = global::GarroNex.Properties.Resources.ScheduleMarker16;
            ultraExplorerBarItem23.Settings.AppearancesSmall.Appearance = appearance38;
            ultraExplorerBarItem23.Text = "ScheduleMarker";
            ultraExplorerBarGroup10.Items.AddRange(new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem[] {
            ultraExplorerBarItem19,
            ultraExplorerBarItem20,
            ultraExplorerBarItem21,
            ultraExplorerBarItem22,
            ultraExplorerBarItem23});
            ultraExplorerBarGroup10.ItemSettings.Style = Infragistics.Win.UltraWinExplorerBar.ItemStyle.StateButton;
            ultraExplorerBarGroup10.Key = "UtilitiesGroup";
            appearance39.Image = ((object)(resources.GetObject("appearance39.Image")));
            ultraExplorerBarGroup10.Settings.AppearancesLarge.HeaderAppearance = appearance39;
            appearance40.Image = ((object)(resources.GetObject("appearance40.Image")));
            ultraExplorerBarGroup10.Settings.AppearancesSmall.Appearance = appearance40;
            appearance41.Image = ((object)(resources.GetObject("appearance41.Image")));
            ultraExplorerBarGroup10.Settings.AppearancesSmall.HeaderAppearance = appearance41;
            ultraExplorerBarGroup10.Text = "Utilities";
            ultraExplorerBarGroup11.ItemSettings.Style = Infragistics.Win.UltraWinExplorerBar.ItemStyle.StateButton;
            ultraExplorerBarGroup11.Key = "Reporting";
            appearance42.Image = ((object)(resources.GetObject("appearance42.Image")));
            ultraExplorerBarGroup11.Settings.AppearancesLarge.HeaderAppearance = appearance42;
            appearance43.Image = ((object)(resources.GetObject("appearance43.Image")));
            ultraExplorerBarGroup11.Settings.AppearancesSmall.HeaderAppearance = appearance43;
            ultraExplorerBarGroup11.Text = "Reporting";
            ultraExplorerBarItem24.Key = "DataScrub";
            appearance44.Image = ((object)(resources.GetObject("appearance44.Image")));
            ultraExplorerBarItem24.Settings.AppearancesSmall.Appearance = appearance44;
            ultraExplorerBarItem24.Text = "DataScrub";
            ultraExplorerBarItem25.Key = "DatabaseCheck";
            appearance45.Image = ((object)(resources.GetObject("appearance45.Image")));
            ultraExplorerBarItem25.Settings.AppearancesSmall.Appearance = appearance45;
            ultraExplorerBarItem25.Text = "DatabaseCheck";
            ultraExplorerBarItem26.Key = "ForceFullReplication";
            appearance46.Image = ((object)(resources.GetObject("appearance46.Image")));
            ultraExplorerBarItem26.Settings.AppearancesSmall.Appearance = appearance46;
            ultraExplorerBarItem26.Text = "ForceFullReplication";
            ultraExplorerBarItem27.Key = "ImportPreviousGarroNexVersionDatabase";
            appearance47.Image = ((object)(resources.GetObject("appearance47.Image")));
            ultraExplorerBarItem27.Settings.AppearancesSmall.Appearance = appearance47;
            ultraExplorerBarItem27.Text = "ImportPreviousGarroNexVersionDatabase";
            ultraExplorerBarItem28.Key = "DatabaseConnect";
            appearance48.Image = ((object)(resources.GetObject("appearance48.Image")));
            ultraExplorerBarItem28.Settings.AppearancesSmall.Appearance = appearance48;
            ultraExplorerBarItem28.Text = "DatabaseConnect";
            ultraExplorerBarItem29.Key = "DiagnosticShell";
            appearance49.Image = ((object)(resources.GetObject("appearance49.Image")));
            ultraExplorerBarItem29.Settings.AppearancesSmall.Appearance = appearance49;
            ultraExplorerBarItem29.Text = "DiagnosticShell";
            ultraExplorerBarItem30.Key = "EmployeeAdmin";
            appearance50.Image = ((object)(resources.GetObject("appearance50.Image")));
            ultraExplorerBarItem30.Settings.AppearancesSmall.Appearance = appearance50;
            ultraExplorerBarItem30.Text = "EmployeeAdmin";
            ultraExplorerBarItem31.Key = "MsgLog";
            appearance51.Image = ((object)(resources.GetObject("appearance51.Image")));
            ultraExplorerBarItem31.Settings.AppearancesSmall.Appearance = appearance51;
            ultraExplorerBarItem31.Text = "MsgLog";
            ultraExplorerBarItem32.Key = "ActivityLog";
            appearance52.Image = ((object)(resources.GetObject("appearance52.Image")));
            ultraExplorerBarItem32.Settings.AppearancesSmall.Appearance = appearance52;
            ultraExplorerBarItem32.Text = "ActivityLog";
            ultraExplorerBarItem33.Key = "ScheduleMarker";
            appearance53.Image = global::GarroNex.Properties.Resources.ScheduleMarker16;
            ultraExplorerBarItem33.Settings.AppearancesSmall.Appearance = appearance53;
            ultraExplorerBarItem33.Text = "ScheduleMarker";
            ultraExplorerBarGroup12.Items.AddRange(new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem[] {
            ultraExplorerBarItem24,
            ultraExplorerBarItem25,
            ultraExplorerBarItem26,
            ultraExplorerBarItem27,
            ultraExplorerBarItem28,
            ultraExplorerBarItem29,
            ultraExplorerBarItem30,
            ultraExplorerBarItem31,
            ultraExplorerBarItem32,
            ultraExplorerBarItem33});
            ultraExplorerBarGroup12.ItemSettings.Style = Infragistics.Win.UltraWinExplorerBar.ItemStyle.StateButton;
            ultraExplorerBarGroup12.Key = "Admin";
            appearance54.Image = ((object)(resources.GetObject("appearance54.Image")));
            ultraExplorerBarGroup12.Settings.AppearancesLarge.HeaderAppearance = appearance54;
            appearance55.Image = ((object)(resources.GetObject("appearance55.Image")));
            ultraExplorerBarGroup12.Settings.AppearancesSmall.HeaderAppearance = appearance55;
            ultraExplorerBarGroup12.Text = "Admin";
            this.explorerBar.Groups.AddRange(new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup[] {
            ultraExplorerBarGroup1,
            ultraExplorerBarGroup2,
            ultraExplorerBarGroup3,
            ultraExplorerBarGroup4,
            ultraExplorerBarGroup5,
            ultraExplorerBarGroup6,
            ultraExplorerBarGroup7,
            ultraExplorerBarGroup8,
            ultraExplorerBarGroup9,
            ultraExplorerBarGroup10,
            ultraExplorerBarGroup11,
            ultraExplorerBarGroup12});
            this.explorerBar.GroupSettings.AllowDrag = Infragistics.Win.DefaultableBoolean.False;
            this.explorerBar.GroupSettings.AllowEdit = Infragistics.Win.DefaultableBoolean.False;
            this.explorerBar.GroupSettings.AllowItemDrop = Infragistics.Win.DefaultableBoolean.False;
            this.explorerBar.GroupSettings.AllowItemUncheck = Infragistics.Win.DefaultableBoolean.False;
            this.explorerBar.GroupSettings.NavigationAllowHide = Infragistics.Win.DefaultableBoolean.False;
            this.explorerBar.ItemSettings.AllowDragCopy = Infragistics.Win.UltraWinExplorerBar.ItemDragStyle.None;
            this.explorerBar.ItemSettings.AllowDragMove = Infragistics.Win.UltraWinExplorerBar.ItemDragStyle.None;
            this.explorerBar.ItemSettings.AllowEdit = Infragistics.Win.DefaultableBoolean.False;
            this.explorerBar.Location = new System.Drawing.Point(0, 19);
            this.explorerBar.Margins.Bottom = 23;
            this.explorerBar.Margins.Left = 13;
            this.explorerBar.Margins.Right = 9;
            this.explorerBar.Margins.Top = 4;
            this.explorerBar.Name = "aav_MenuItemList";
            this.explorerBar.SettingsKey = "";
            this.explorerBar.ShowDefaultContextMenu = false;
            this.explorerBar.Size = new System.Drawing.Size(260, 724);
            this.explorerBar.StateButtonCheckStyle = Infragistics.Win.UltraWinExplorerBar.StateButtonCheckStyle.ExclusiveWithinExplorerBar;
            this.explorerBar.Style = Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarStyle.OutlookNavigationPane;
            this.explorerBar.TabIndex = 4;
            this.explorerBar.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
            this.explorerBar.UseLargeGroupHeaderImages = Infragistics.Win.DefaultableBoolean.True;
            this.explorerBar.GroupClick += new Infragistics.Win.UltraWinExplorerBar.GroupClickEventHandler(this.OnNavGroupChanged);
            this.explorerBar.ItemCheckStateChanging += new Infragistics.Win.UltraWinExplorerBar.ItemCheckStateChangingEventHandler(this.OnNavItemChanging);
            this.explorerBar.ItemCheckStateChanged += new Infragistics.Win.UltraWinExplorerBar.ItemCheckStateChangedEventHandler(this.OnNavItemCheckStateChanged);
            // 
            // filterEditor
            // 
            appearance56.Image = ((object)(resources.GetObject("appearance56.Image")));
            editorButtonClear.Appearance = appearance56;
            editorButtonClear.Key = "Clear";
            appearance57.Image = ((object)(resources.GetObject("appearance57.Image")));
            editorButtonOK.Appearance = appearance57;
            editorButtonOK.Key = "OK";
            appearance58.Image = ((object)(resources.GetObject("appearance58.Image")));
            editorButtonCancel.Appearance = appearance58;
            editorButtonCancel.Key = "Cancel";
            this.filterEditor.ButtonsRight.Add(editorButtonClear);
            this.filterEditor.ButtonsRight.Add(editorButtonOK);
            this.filterEditor.ButtonsRight.Add(editorButtonCancel);
            this.filterEditor.Dock = System.Windows.Forms.DockStyle.Right;
            this.filterEditor.Location = new System.Drawing.Point(408, 0);
            this.filterEditor.MinimumSize = new System.Drawing.Size(130, 21);
            this.filterEditor.Name = "acm";
            this.filterEditor.Nullable = false;
            this.filterEditor.Size = new System.Drawing.Size(130, 24);
            this.filterEditor.TabIndex = 0;
            this.filterEditor.Visible = false;
            this.filterEditor.EditorButtonClick += new Infragistics.Win.UltraWinEditors.EditorButtonEventHandler(this.OnSearchEditorButtonClick);
            this.filterEditor.KeyUp += new System.Windows.Forms.KeyEventHandler(this.OnSearchKeyDown);
            // 
            // clientAreaPanel
            // 
            this.clientAreaPanel.Controls.Add(this.filterEditor);
            this.clientAreaPanel.Controls.Add(this.clientFillPanel);
            this.clientAreaPanel.Cursor = System.Windows.Forms.Cursors.Default;
            this.clientAreaPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.clientAreaPanel.Location = new System.Drawing.Point(222, 27);
            this.clientAreaPanel.Name = "aab_ClientArea";
            this.clientAreaPanel.Size = new System.Drawing.Size(538, 643);
            this.clientAreaPanel.TabIndex = 1;
            // 
            // clientFillPanel
            // 
            this.clientFillPanel.BackColor = System.Drawing.SystemColors.ControlDark;
            this.clientFillPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.clientFillPanel.Location = new System.Drawing.Point(0, 0);
            this.clientFillPanel.Name = "acm_Fill_Panel";
            this.clientFillPanel.Size = new System.Drawing.Size(538, 643);
            this.clientFillPanel.TabIndex = 5;
            // 
            // smallIcons
            // 
            this.smallIcons.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit;
            this.smallIcons.ImageSize = new System.Drawing.Size(16, 16);
            this.smallIcons.TransparentColor = System.Drawing.Color.Transparent;
            // 
            // startupTimer
            // 
            this.startupTimer.AutoReset = false;
            this.startupTimer.Interval = 500D;
            this.startupTimer.SynchronizingObject = this;
            this.startupTimer.Elapsed += new System.Timers.ElapsedEventHandler(this.OnUpdateTimerElapsed);
            // 
            // dockManager
            // 
            this.dockManager.AnimationSpeed = Infragistics.Win.UltraWinDock.AnimationSpeed.Normal;
            this.dockManager.DefaultPaneSettings.AllowClose = Infragistics.Win.DefaultableBoolean.False;
            this.dockManager.DefaultPaneSettings.AllowMaximize = Infragistics.Win.DefaultableBoolean.False;
            this.dockManager.DefaultPaneSettings.AllowMinimize = Infragistics.Win.DefaultableBoolean.False;
            dockableControlPane1.Control = this.explorerBar;
            dockableControlPane1.FlyoutSize = new System.Drawing.Size(179, -1);
            dockableControlPane1.OriginalControlBounds = new System.Drawing.Rectangle(0, 0, 272, 647);
            dockableControlPane1.Size = new System.Drawing.Size(100, 100);
            dockableControlPane1.TextTab = "ShortCuts";
            dockAreaPane1.Panes.AddRange(new Infragistics.Win.UltraWinDock.DockablePaneBase[] {
            dockableControlPane1});
            dockAreaPane1.Size = new System.Drawing.Size(217, 644);
            dockAreaPane1.TextTab = "";
            this.dockManager.DockAreas.AddRange(new Infragistics.Win.UltraWinDock.DockAreaPane[] {
            dockAreaPane1});
            this.dockManager.DragWindowStyle = Infragistics.Win.UltraWinDock.DragWindowStyle.ExactTransparent;
            this.dockManager.HostControl = this;
            this.dockManager.SettingsKey = "Form1";
            this.dockManager.ShowCloseButton = false;
            this.dockManager.ShowDisabledButtons = false;
            this.dockManager.UseDefaultContextMenus = false;
            this.dockManager.AfterSplitterDrag += new Infragistics.Win.UltraWinDock.PanesEventHandler(this.OnDockPanesResized);
            this.dockManager.AfterHideFlyout += new Infragistics.Win.UltraWinDock.ControlPaneEventHandler(this.OnDockPaneDisplayed);
            // 
            // unpinnedTabAreaLeft
            // 
            this.unpinnedTabAreaLeft.Dock = System.Windows.Forms.DockStyle.Left;
            this.unpinnedTabAreaLeft.Font = new System.Drawing.Font("Verdana", 7.8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.unpinnedTabAreaLeft.Location = new System.Drawing.Point(0, 27);
            this.unpinnedTabAreaLeft.Name = "aac_UnpinnedTabArea1";
            this.unpinnedTabAreaLeft.Owner = this.dockManager;
            this.unpinnedTabAreaLeft.Size = new System.Drawing.Size(0, 643);
            this.unpinnedTabAreaLeft.TabIndex = 7;
            // 
            // unpinnedTabAreaRight
            // 
            this.unpinnedTabAreaRight.Dock = System.Windows.Forms.DockStyle.Right;
            this.unpinnedTabAreaRight.Font = new System.Drawing.Font("Verdana", 7.8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.unpinnedTabAreaRight.Location = new System.Drawing.Point(760, 27);
            this.unpinnedTabAreaRight.Name = "aad_UnpinnedTabArea3";
            this.unpinnedTabAreaRight.Owner = this.dockManager;
            this.unpinnedTabAreaRight.Size = new System.Drawing.Size(0, 643);
            this.unpinnedTabAreaRight.TabIndex = 8;
            // 
            // unpinnedTabAreaTop
            // 
            this.unpinnedTabAreaTop.Dock = System.Windows.Forms.DockStyle.Top;
            this.unpinnedTabAreaTop.Font = new System.Drawing.Font("Verdana", 7.8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.unpinnedTabAreaTop.Location = new System.Drawing.Point(0, 27);
            this.unpinnedTabAreaTop.Name = "aaf_UnpinnedTabArea2";
            this.unpinnedTabAreaTop.Owner = this.dockManager;
            this.unpinnedTabAreaTop.Size = new System.Drawing.Size(760, 0);
            this.unpinnedTabAreaTop.TabIndex = 9;
            // 
            // unpinnedTabAreaBottom
            // 
            this.unpinnedTabAreaBottom.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.unpinnedTabAreaBottom.Font = new System.Drawing.Font("Verdana", 7.8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.unpinnedTabAreaBottom.Location = new System.Drawing.Point(0, 670);
            this.unpinnedTabAreaBottom.Name = "aae_UnpinnedTabArea4";
            this.unpinnedTabAreaBottom.Owner = this.dockManager;
            this.unpinnedTabAreaBottom.Size = new System.Drawing.Size(760, 0);
            this.unpinnedTabAreaBottom.TabIndex = 10;
            // 
            // autoHideControl
            // 
            this.autoHideControl.Font = new System.Drawing.Font("Verdana", 7.8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.autoHideControl.Location = new System.Drawing.Point(25, 27);
            this.autoHideControl.Name = "aaf1_AutoHideControl";
            this.autoHideControl.Owner = this.dockManager;
            this.autoHideControl.Size = new System.Drawing.Size(221, 746);
            this.autoHideControl.TabIndex = 11;
            // 
            // dockableWindow
            // 
            this.dockableWindow.Controls.Add(this.explorerBar);
            this.dockableWindow.Location = new System.Drawing.Point(0, 0);
            this.dockableWindow.Name = "DockableWindow1";
            this.dockableWindow.Owner = this.dockManager;
            this.dockableWindow.Size = new System.Drawing.Size(217, 643);
            this.dockableWindow.TabIndex = 20;
            // 
            // windowDockingArea
            // 
            this.windowDockingArea.Controls.Add(this.dockableWindow);
            this.windowDockingArea.Dock = System.Windows.Forms.DockStyle.Left;
            this.windowDockingArea.Font = new System.Drawing.Font("Verdana", 7.8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.windowDockingArea.Location = new System.Drawing.Point(0, 27);
            this.windowDockingArea.Name = "acq";
            this.windowDockingArea.Owner = this.dockManager;
            this.windowDockingArea.Size = new System.Drawing.Size(222, 643);
            this.windowDockingArea.TabIndex = 12;
            this.windowDockingArea.Visible = false;
            // 
            // toolbarsDockAreaLeft
            // 
            this.toolbarsDockAreaLeft.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.toolbarsDockAreaLeft.BackColor = System.Drawing.SystemColors.Control;
            this.toolbarsDockAreaLeft.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this.toolbarsDockAreaLeft.ForeColor = System.Drawing.SystemColors.ControlText;
            this.toolbarsDockAreaLeft.Location = new System.Drawing.Point(0, 27);
            this.toolbarsDockAreaLeft.Name = "_UltraToolbarsDockArea_Left";
            this.toolbarsDockAreaLeft.Size = new System.Drawing.Size(0, 643);
            this.toolbarsDockAreaLeft.ToolbarsManager = this.toolbarsManager;
            // 
            // toolbarsManager
            // 
            this.toolbarsManager.DesignerFlags = 1;
            this.toolbarsManager.DockWithinContainer = this;
            this.toolbarsManager.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            this.toolbarsManager.MdiMergeable = false;
            this.toolbarsManager.SettingsKey = "Form1Toolbars";
            this.toolbarsManager.ShowFullMenusDelay = 500;
            ultraToolbar1.DockedColumn = 0;
            ultraToolbar1.DockedRow = 0;
            ultraToolbar1.IsMainMenuBar = true;
            controlContainerTool1.ControlName = "acm";
            controlContainerTool1.InstanceProps.Width = 130;
            ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            popupMenuTool1,
            buttonTool1,
            buttonTool2,
            popupMenuTool2,
            popupMenuTool3,
            buttonTool3,
            controlContainerTool1,
            popupMenuTool4,
            buttonTool4});
            ultraToolbar1.Text = "MainMenu";
            this.toolbarsManager.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar1});
            this.toolbarsManager.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            this.toolbarsManager.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
            this.toolbarsManager.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
            popupMenuTool5.SharedProps.Caption = "Window";
            popupMenuTool5.SharedProps.Category = "Configure";
            popupMenuTool5.SharedProps.Visible = false;
            popupMenuTool5.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            stateButtonTool1,
            stateButtonTool2,
            stateButtonTool3,
            stateButtonTool4,
            stateButtonTool5,
            stateButtonTool6,
            stateButtonTool7,
            stateButtonTool8,
            stateButtonTool9});
            popupMenuTool6.Settings.IsSideStripVisible = Infragistics.Win.DefaultableBoolean.False;
            popupMenuTool6.SharedProps.Caption = "Windows";
            popupMenuTool6.SharedProps.Category = "Configure";
            popupMenuTool6.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool5,
            buttonTool6,
            buttonTool7,
            buttonTool8,
            buttonTool9,
            buttonTool10,
            buttonTool11,
            buttonTool12,
            buttonTool13,
            buttonTool14,
            buttonTool15,
            buttonTool16,
            buttonTool17,
            buttonTool18,
            buttonTool19,
            buttonTool20});
            popupMenuTool7.SharedProps.Caption = "Help";
            popupMenuTool7.SharedProps.Category = "Configure";
            popupMenuTool7.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool21,
            buttonTool22,
            buttonTool23,
            buttonTool24,
            buttonTool25,
            buttonTool26,
            buttonTool27,
            buttonTool28});
            stateButtonTool10.SharedProps.Caption = "Schedule";
            stateButtonTool10.SharedProps.Category = "Configure";
            stateButtonTool11.SharedProps.Caption = "Shortcuts";
            stateButtonTool11.SharedProps.Category = "Configure";
            stateButtonTool12.SharedProps.Caption = "Employees";
            stateButtonTool12.SharedProps.Category = "Configure";
            stateButtonTool13.SharedProps.Caption = "Inventory";
            stateButtonTool13.SharedProps.Category = "Configure";
            stateButtonTool14.SharedProps.Caption = "Reports";
            stateButtonTool14.SharedProps.Category = "Configure";
            stateButtonTool15.SharedProps.Caption = "Database";
            stateButtonTool15.SharedProps.Category = "Configure";
            stateButtonTool16.SharedProps.Caption = "Admin";
            stateButtonTool16.SharedProps.Category = "Configure";
            buttonTool29.SharedProps.Caption = "NewPartRequest";
            buttonTool30.SharedProps.Caption = "NewWorkOrder";
            buttonTool31.SharedProps.Caption = "NewUser";
            buttonTool32.SharedProps.Caption = "NewEmployee";
            buttonTool33.SharedProps.Caption = "NewPreventMaintTemplate";
            buttonTool34.SharedProps.Caption = "NewTaxGroup";
            buttonTool35.SharedProps.Caption = "NewCustomer";
            buttonTool36.SharedProps.Caption = "NewTaskItem";
            buttonTool37.SharedProps.Caption = "NewTimeTicket";
            buttonTool38.SharedProps.Caption = "NewQuote";
            buttonTool39.SharedProps.Caption = "NewPurchaseInvoice";
            buttonTool40.SharedProps.Caption = "NewInventory";
            buttonTool41.SharedProps.Caption = "NewPricingPolicy";
            buttonTool42.SharedProps.Caption = "Undo";
            buttonTool42.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            buttonTool43.SharedProps.Caption = "NewVendor";
            buttonTool44.SharedProps.AllowMultipleInstances = false;
            appearance59.Image = ((object)(resources.GetObject("appearance59.Image")));
            buttonTool44.SharedProps.AppearancesLarge.Appearance = appearance59;
            appearance60.Image = ((object)(resources.GetObject("appearance60.Image")));
            buttonTool44.SharedProps.AppearancesSmall.Appearance = appearance60;
            buttonTool44.SharedProps.ShowInCustomizer = false;
            buttonTool45.SharedProps.Caption = "NewUoM";
            buttonTool46.SharedProps.Caption = "NewAsset";
            buttonTool47.SharedProps.Caption = "About";
            buttonTool47.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            stateButtonTool17.SharedProps.Caption = "Customers";
            stateButtonTool18.SharedProps.Caption = "Vendors";
            buttonTool48.SharedProps.Caption = "UserGuide";
            buttonTool48.SharedProps.Category = "Configure";
            buttonTool48.SharedProps.Shortcut = System.Windows.Forms.Shortcut.F1;
            controlContainerTool2.ControlName = "acm";
            controlContainerTool2.SharedProps.Caption = "cnf_filter";
            controlContainerTool2.SharedProps.Width = 130;
            buttonTool49.SharedProps.Caption = "NewWorkOrderStatus";
            appearance61.Image = ((object)(resources.GetObject("appearance61.Image")));
            popupMenuTool8.SharedProps.AppearancesLarge.Appearance = appearance61;
            appearance62.Image = ((object)(resources.GetObject("appearance62.Image")));
            popupMenuTool8.SharedProps.AppearancesSmall.Appearance = appearance62;
            popupMenuTool8.SharedProps.Caption = "File";
            popupMenuTool8.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            popupMenuTool8.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            listTool1});
            listTool2.SharedProps.Caption = "ToolbarLayout";
            appearance63.Image = ((object)(resources.GetObject("appearance63.Image")));
            buttonTool50.SharedProps.AppearancesLarge.Appearance = appearance63;
            appearance64.Image = ((object)(resources.GetObject("appearance64.Image")));
            buttonTool50.SharedProps.AppearancesSmall.Appearance = appearance64;
            buttonTool50.SharedProps.Caption = "ExitGarroNex";
            buttonTool51.SharedProps.Caption = "NewServiceType";
            buttonTool52.SharedProps.Caption = "NewRegion";
            buttonTool52.SharedProps.Category = "Configure";
            buttonTool53.SharedProps.Caption = "NewReport";
            buttonTool53.SharedProps.Category = "Configure";
            buttonTool54.SharedProps.Caption = "NewMsgTemplate";
            buttonTool54.SharedProps.Category = "Configure";
            buttonTool55.SharedProps.Caption = "NewPartWarehouse";
            buttonTool55.SharedProps.Category = "Configure";
            appearance65.FontData.UnderlineAsString = "True";
            appearance65.ForeColor = System.Drawing.Color.Blue;
            buttonTool56.SharedProps.AppearancesSmall.Appearance = appearance65;
            buttonTool56.SharedProps.Caption = "Online Forum";
            this.toolbarsManager.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            popupMenuTool5,
            popupMenuTool6,
            popupMenuTool7,
            stateButtonTool10,
            stateButtonTool11,
            stateButtonTool12,
            stateButtonTool13,
            stateButtonTool14,
            stateButtonTool15,
            stateButtonTool16,
            buttonTool29,
            buttonTool30,
            buttonTool31,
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
            buttonTool43,
            buttonTool44,
            buttonTool45,
            buttonTool46,
            buttonTool47,
            stateButtonTool17,
            stateButtonTool18,
            buttonTool48,
            controlContainerTool2,
            buttonTool49,
            popupMenuTool8,
            listTool2,
            buttonTool50,
            buttonTool51,
            buttonTool52,
            buttonTool53,
            buttonTool54,
            buttonTool55,
            buttonTool56});
            this.toolbarsManager.BeforeToolDropdown += new Infragistics.Win.UltraWinToolbars.BeforeToolDropdownEventHandler(this.OnToolbarBeforeToolDropdown);
            this.toolbarsManager.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.OnToolbarToolClick);
            // 
            // toolbarsDockAreaRight
            // 
            this.toolbarsDockAreaRight.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.toolbarsDockAreaRight.BackColor = System.Drawing.SystemColors.Control;
            this.toolbarsDockAreaRight.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this.toolbarsDockAreaRight.ForeColor = System.Drawing.SystemColors.ControlText;
            this.toolbarsDockAreaRight.Location = new System.Drawing.Point(760, 27);
            this.toolbarsDockAreaRight.Name = "_UltraToolbarsDockArea_Right";
            this.toolbarsDockAreaRight.Size = new System.Drawing.Size(0, 643);
            this.toolbarsDockAreaRight.ToolbarsManager = this.toolbarsManager;
            // 
            // toolbarsDockAreaTop
            // 
            this.toolbarsDockAreaTop.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.toolbarsDockAreaTop.BackColor = System.Drawing.SystemColors.Control;
            this.toolbarsDockAreaTop.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this.toolbarsDockAreaTop.ForeColor = System.Drawing.SystemColors.ControlText;
            this.toolbarsDockAreaTop.Location = new System.Drawing.Point(0, 0);
            this.toolbarsDockAreaTop.Name = "_UltraToolbarsDockArea_Top";
            this.toolbarsDockAreaTop.Size = new System.Drawing.Size(760, 27);
            this.toolbarsDockAreaTop.ToolbarsManager = this.toolbarsManager;
            // 
            // toolbarsDockAreaBottom
            // 
            this.toolbarsDockAreaBottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.toolbarsDockAreaBottom.BackColor = System.Drawing.SystemColors.Control;
            this.toolbarsDockAreaBottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this.toolbarsDockAreaBottom.ForeColor = System.Drawing.SystemColors.ControlText;
            this.toolbarsDockAreaBottom.Location = new System.Drawing.Point(0, 670);
            this.toolbarsDockAreaBottom.Name = "_UltraToolbarsDockArea_Bottom";
            this.toolbarsDockAreaBottom.Size = new System.Drawing.Size(760, 0);
            this.toolbarsDockAreaBottom.ToolbarsManager = this.toolbarsManager;
            // 
            // statusStrip
            // 
            this.statusStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.statusLeftLabel,
            this.statusMiddleLabel,
            this.statusRightLabel});
            this.statusStrip.Location = new System.Drawing.Point(0, 670);
            this.statusStrip.Name = "acx";
            this.statusStrip.Size = new System.Drawing.Size(760, 23);
            this.statusStrip.TabIndex = 18;
            // 
            // statusLeftLabel
            // 
            this.statusLeftLabel.Name = "STB_LeftPane";
            this.statusLeftLabel.Size = new System.Drawing.Size(372, 18);
            this.statusLeftLabel.Spring = true;
            this.statusLeftLabel.Text = "Welcome to Garronex Client";
            this.statusLeftLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // statusMiddleLabel
            // 
            this.statusMiddleLabel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.statusMiddleLabel.Name = "STB_middlePane";
            this.statusMiddleLabel.Size = new System.Drawing.Size(372, 18);
            this.statusMiddleLabel.Spring = true;
            this.statusMiddleLabel.Text = "V:";
            this.statusMiddleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // statusRightLabel
            // 
            this.statusRightLabel.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            this.statusRightLabel.Name = "toolStripStatusLabel1";
            this.statusRightLabel.Size = new System.Drawing.Size(0, 18);
            // 
            // titleBarTimer
            // 
            this.titleBarTimer.Interval = 1000;
            this.titleBarTimer.Tick += new System.EventHandler(this.tmrTime_Tick);
            // 
            // desktopAlert
            // 
            this.desktopAlert.DesktopAlertLinkClicked += new Infragistics.Win.Misc.DesktopAlertLinkClickedHandler(this.OnDesktopAlertLinkClicked);
            // 
            // Form1
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.ClientSize = new System.Drawing.Size(760, 693);
            this.Controls.Add(this.autoHideControl);
            this.Controls.Add(this.clientAreaPanel);
            this.Controls.Add(this.windowDockingArea);
            this.Controls.Add(this.unpinnedTabAreaTop);
            this.Controls.Add(this.unpinnedTabAreaBottom);
            this.Controls.Add(this.unpinnedTabAreaLeft);
            this.Controls.Add(this.unpinnedTabAreaRight);
            this.Controls.Add(this.toolbarsDockAreaLeft);
            this.Controls.Add(this.toolbarsDockAreaRight);
            this.Controls.Add(this.toolbarsDockAreaBottom);
            this.Controls.Add(this.statusStrip);
            this.Controls.Add(this.toolbarsDockAreaTop);
            this.helpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.IsMdiContainer = true;
            this.Name = "Form1";
            this.helpProvider.SetShowHelp(this, true);
            this.Text = "GarroNex";
            this.Closing += new System.ComponentModel.CancelEventHandler(this.Form1_Closing);
            this.Deactivate += new System.EventHandler(this.OnIgnoredEvent);
            this.Load += new System.EventHandler(this.Form1_Load);
            this.Shown += new System.EventHandler(this.ProcessInitOptions);
            this.explorerContainer1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.explorerTree1)).EndInit();
            this.explorerContainer2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.explorerTree2)).EndInit();
            this.explorerContainer3.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.explorerTree3)).EndInit();
            this.calendarContainer.ResumeLayout(false);
            this.calendarPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dateNavigator)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.explorerBar)).EndInit();
            this.explorerBar.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.filterEditor)).EndInit();
            this.clientAreaPanel.ResumeLayout(false);
            this.clientAreaPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.startupTimer)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dockManager)).EndInit();
            this.dockableWindow.ResumeLayout(false);
            this.windowDockingArea.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.toolbarsManager)).EndInit();
            this.statusStrip.ResumeLayout(false);
            this.statusStrip.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.desktopAlert)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
    }
    }
}
