/*
 * Shows or hides the main form's explorer-bar groups and items, tree nodes and toolbar tools
 * according to the current user's rights, the Lite and Trial flags, global settings and plugin
 * subscriptions. ApplyRights reads each right through AyaBizUtils.Right and counts a value above 1
 * as access. For most areas it first decides whether the containing group is visible, and only
 * when it is does it set the items inside it. One boolean is reused from section to section, and
 * each section assigns it before reading it. The one cross-item dependency is that some inventory
 * items copy the final visibility of others. CheckDataLanguageMatchSoftLanguage simply forwards to
 * CheckDataRegion.
 */
using System;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;
using Infragistics.Win.UltraWinExplorerBar;
using Infragistics.Win.UltraWinToolbars;

namespace GarroNex
{
    public partial class Form1	: System.Windows.Forms.Form
    {
        /// <summary>
        /// Recomputes every rights-driven visibility on the form in one pass. A right of 0 or 1
        /// hides the matching entry and anything above 1 shows it, so the method can be rerun after
        /// the rights or settings change. Tree nodes under a right that is not granted are left as
        /// they were, not hidden.
        /// </summary>
        private void ApplyRights()
        {
            bool flag = false;
            // In Lite mode the ToolbarCOM tool is hidden, and the dasd tool additionally needs
            // CanWiki, so both Lite being false and CanWiki being true are required for it.
            this.ultraToolbarsManager1.Tools["ToolbarCOM"].SharedProps.Visible = !AyaBizUtils.Lite;
            this.ultraToolbarsManager1.Tools["dasd"].SharedProps.Visible = ((Util.GlobalSettings.CanWiki && !AyaBizUtils.Lite));
            this.ultraToolbarsManager1.Tools["GarroNex"].SharedProps.Visible = true;
            // The work group is hidden only when all four rights are below 2. For example, rights
            // of 1, 3, 0 and 1 make the condition false, so flag becomes true and the group is
            // shown.
            if ((AyaBizUtils.Right("Object.JobProposal") < 2) && (AyaBizUtils.Right("Object.WorkOrder") < 2) && ((AyaBizUtils.Right("Object.Quote") < 2) && (AyaBizUtils.Right("Object.Invoice") < 2)))
            {
                flag = false;
            }
            else
            {
                flag = true;
            }
            this.ultraExplorerBar1.Groups["工作处理"].Visible = flag;
            // Items are only touched when their group is visible, so a hidden group keeps whatever
            // item visibility it had before.
            if (flag)
            {
                this.ultraExplorerBar1.Groups["工作处理"].Items["工作处理"].Visible = AyaBizUtils.Right("Object.WorkOrder") > 1;
                this.ultraExplorerBar1.Groups["工作处理"].Items["JobProposal"].Visible = AyaBizUtils.Right("Object.JobProposal") > 1;
                this.ultraExplorerBar1.Groups["工作处理"].Items["Quote"].Visible = AyaBizUtils.Right("Object.Quote") > 1;
                this.ultraExplorerBar1.Groups["工作处理"].Items["Invoice"].Visible = AyaBizUtils.Right("Object.Invoice") > 1;
                UltraExplorerBarItem item = this.ultraExplorerBar1.Groups["工作处理"].Items["PartRequest"];
                // PartRequest needs both its own right and a subscription to at least one of the
                // two plugins; either subscription is enough.
                if ((AyaBizUtils.Right("Object.PartRequest") > 1) && (AyaBizUtils.PluginSubscriptionExists("PlugIn.First") || AyaBizUtils.PluginSubscriptionExists("PlugIn.Second")))
                {
                    item.Visible = true;
                }
                else
                {
                    item.Visible = false;
                }
            }
            // The customer combo editor and the Refresh_Items tool are shared by the customer,
            // finance and global areas. They stay visible if any one of those three rights is
            // above 1.
            if ((AyaBizUtils.Right("Object.Customer") > 1) || (AyaBizUtils.Right("Object.Finance") > 1) || (AyaBizUtils.Right("Object.Global") > 1))
            {
                flag = true;
            }
            else
            {
                flag = false;
            }
            this.ultraComboEditor1.Visible = flag;
            this.ultraToolbarsManager1.Toolbars[1].Tools["Refresh_Items"].SharedProps.Visible = flag;
            // Each area's explorer group and combo button follows only that area's own right,
            // independent of the combined flag above.
            this.ultraExplorerBar1.Groups["Groups"].Visible = AyaBizUtils.Right("Object.Customer") > 1;
            this.ultraComboEditor1.ButtonsRight["btnCustomer"].Visible = AyaBizUtils.Right("Object.Customer") > 1;
            // Tree nodes are addressed by position under the first grandchild level, so inserting
            // or reordering nodes in the designer changes which node each index hits.
            if (AyaBizUtils.Lite)
            {
                // In Lite mode nodes 15 to 18 and the second top-level node are hidden without
                // consulting any right, and the non-Lite per-right branches below are skipped
                // entirely.
                this.GarroNex.Nodes[0].Nodes[0].Nodes[15].Visible = false;
                this.GarroNex.Nodes[0].Nodes[0].Nodes[0x10].Visible = false;
                this.GarroNex.Nodes[0].Nodes[0].Nodes[0x11].Visible = false;
                this.GarroNex.Nodes[0].Nodes[0].Nodes[0x12].Visible = false;
                this.GarroNex.Nodes[1].Visible = false;
            }
            else
            {
                // A node is shown here only when both the area right and the RootObjectTypes right
                // are above 1. If the area right is 1 or less, these nodes are not set at all.
                if (AyaBizUtils.Right("Object.Customer") > 1)
                {
                    // The same RootObjectTypes values are mapped to different node positions in
                    // each of the three trees. For example, value 0x19 controls node 0x16 here,
                    // node 0x10 in the finance tree and node 15 in the global tree.
                    this.GarroNex.Nodes[0].Nodes[0].Nodes[13].Visible = AyaBizUtils.Right((RootObjectTypes)0x17) > 1;
                    this.GarroNex.Nodes[0].Nodes[0].Nodes[0x15].Visible = AyaBizUtils.Right((RootObjectTypes)0x1a) > 1;
                    this.GarroNex.Nodes[0].Nodes[0].Nodes[15].Visible = AyaBizUtils.Right((RootObjectTypes)0x1b) > 1;
                    this.GarroNex.Nodes[0].Nodes[0].Nodes[0x10].Visible = AyaBizUtils.Right((RootObjectTypes)30) > 1;
                    this.GarroNex.Nodes[0].Nodes[0].Nodes[0x11].Visible = AyaBizUtils.Right((RootObjectTypes)0x1c) > 1;
                    this.GarroNex.Nodes[0].Nodes[0].Nodes[0x16].Visible = AyaBizUtils.Right((RootObjectTypes)0x19) > 1;
                    // The custom-fields node depends on Util.ShowCustomFields rather than on a
                    // right.
                    this.GarroNex.Nodes[0].Nodes[0].Nodes[0x12].Visible = Util.ShowCustomFields("CustomFields");
                }
                if (AyaBizUtils.Right("Object.Finance") > 1)
                {
                    this.ultraTreeFinance.Nodes[0].Nodes[0].Nodes[11].Visible = AyaBizUtils.Right((RootObjectTypes)0x17) > 1;
                    this.ultraTreeFinance.Nodes[0].Nodes[0].Nodes[14].Visible = AyaBizUtils.Right((RootObjectTypes)0x1a) > 1;
                    this.ultraTreeFinance.Nodes[0].Nodes[0].Nodes[15].Visible = AyaBizUtils.Right((RootObjectTypes)0x1b) > 1;
                    this.ultraTreeFinance.Nodes[0].Nodes[0].Nodes[0x10].Visible = AyaBizUtils.Right((RootObjectTypes)0x19) > 1;
                    this.ultraTreeFinance.Nodes[0].Nodes[0].Nodes[12].Visible = Util.ShowCustomFields("CustomFields");
                }
                if (AyaBizUtils.Right("Object.Global") > 1)
                {
                    this.ultraTreeGlobal.Nodes[0].Nodes[0].Nodes[12].Visible = AyaBizUtils.Right((RootObjectTypes)0x17) > 1;
                    this.ultraTreeGlobal.Nodes[0].Nodes[0].Nodes[13].Visible = AyaBizUtils.Right((RootObjectTypes)0x1a) > 1;
                    this.ultraTreeGlobal.Nodes[0].Nodes[0].Nodes[14].Visible = AyaBizUtils.Right((RootObjectTypes)0x1b) > 1;
                    this.ultraTreeGlobal.Nodes[0].Nodes[0].Nodes[15].Visible = AyaBizUtils.Right((RootObjectTypes)0x19) > 1;
                    this.ultraTreeGlobal.Nodes[0].Nodes[0].Nodes[0x10].Visible = Util.ShowCustomFields("CustomFields");
                }
            }
            this.ultraExplorerBar1.Groups["退学和学"].Visible = AyaBizUtils.Right("Object.Finance") > 1;
            this.ultraComboEditor1.ButtonsRight["btnFinance"].Visible = AyaBizUtils.Right("Object.Finance") > 1;
            this.ultraExplorerBar1.Groups["金融"].Visible = AyaBizUtils.Right("Object.Global") > 1;
            this.ultraComboEditor1.ButtonsRight["btnGlobal"].Visible = AyaBizUtils.Right("Object.Global") > 1;
            // The inventory group is shown when any one of the six rights is above 1.
            if ((AyaBizUtils.Right("Object.MerchandiseInventory") > 1) || (AyaBizUtils.Right("Object.Warehouse") > 1) || (AyaBizUtils.Right("Object.MerchandiseMovement") > 1) || (AyaBizUtils.Right("Object.PurchaseOrder") > 1) || (AyaBizUtils.Right("Object.MerchandiseOut") > 1) || (AyaBizUtils.Right("Object.StockMovement") > 1))
            {
                flag = true;
            }
            else
            {
                flag = false;
            }
            this.ultraExplorerBar1.Groups["供应商"].Visible = flag;
            if (flag)
            {
                this.ultraExplorerBar1.Groups["供应商"].Items["MerchandiseInventory"].Visible = AyaBizUtils.Right("Object.MerchandiseInventory") > 1;
                this.ultraExplorerBar1.Groups["供应商"].Items["MerchandiseMovement"].Visible = AyaBizUtils.Right("Object.MerchandiseMovement") > 1;
                this.ultraExplorerBar1.Groups["供应商"].Items["MerchandiseIn"].Visible = AyaBizUtils.Right("Object.MerchandiseMovement") > 1;
                this.ultraExplorerBar1.Groups["供应商"].Items["MerchandiseOut"].Visible = AyaBizUtils.Right("Object.MerchandiseOut") > 1;
                this.ultraExplorerBar1.Groups["供应商"].Items["StockMovement"].Visible = AyaBizUtils.Right("Object.StockMovement") > 1;
                this.ultraExplorerBar1.Groups["供应商"].Items["PurchaseOrder"].Visible = AyaBizUtils.Right("Object.PurchaseOrder") > 1;
                // Each inventory item keeps its right-based visibility only when UseInventory is
                // also set. For example, PurchaseOrder right 2 with UseInventory false ends
                // hidden, while right 1 is already hidden and is not re-evaluated.
                if (this.ultraExplorerBar1.Groups["供应商"].Items["MerchandiseMovement"].Visible)
                {
                    this.ultraExplorerBar1.Groups["供应商"].Items["MerchandiseMovement"].Visible = Util.GlobalSettings.UseInventory;
                }
                if (this.ultraExplorerBar1.Groups["供应商"].Items["MerchandiseIn"].Visible)
                {
                    this.ultraExplorerBar1.Groups["供应商"].Items["MerchandiseIn"].Visible = Util.GlobalSettings.UseInventory;
                }
                if (this.ultraExplorerBar1.Groups["供应商"].Items["MerchandiseOut"].Visible)
                {
                    this.ultraExplorerBar1.Groups["供应商"].Items["MerchandiseOut"].Visible = Util.GlobalSettings.UseInventory;
                }
                if (this.ultraExplorerBar1.Groups["供应商"].Items["StockMovement"].Visible)
                {
                    this.ultraExplorerBar1.Groups["供应商"].Items["StockMovement"].Visible = Util.GlobalSettings.UseInventory;
                }
                if (this.ultraExplorerBar1.Groups["供应商"].Items["PurchaseOrder"].Visible)
                {
                    this.ultraExplorerBar1.Groups["供应商"].Items["PurchaseOrder"].Visible = Util.GlobalSettings.UseInventory;
                }
                // These optional items copy the final visibility of another item, so they must
                // come after the UseInventory pass. Vendor follows MerchandiseMovement,
                // ServiceVendor follows MerchandiseIn and MerchandiseLocation follows
                // MerchandiseOut. Each is set only if the item exists in the group.
                if (this.ultraExplorerBar1.Groups["供应商"].Items.Exists("Vendor"))
                {
                    this.ultraExplorerBar1.Groups["供应商"].Items["Vendor"].Visible = this.ultraExplorerBar1.Groups["供应商"].Items["MerchandiseMovement"].Visible;
                }
                if (this.ultraExplorerBar1.Groups["供应商"].Items.Exists("ServiceVendor"))
                {
                    this.ultraExplorerBar1.Groups["供应商"].Items["ServiceVendor"].Visible = this.ultraExplorerBar1.Groups["供应商"].Items["MerchandiseIn"].Visible;
                }
                if (this.ultraExplorerBar1.Groups["供应商"].Items.Exists("MerchandiseLocation"))
                {
                    this.ultraExplorerBar1.Groups["供应商"].Items["MerchandiseLocation"].Visible = this.ultraExplorerBar1.Groups["供应商"].Items["MerchandiseOut"].Visible;
                }
            }
            this.ultraExplorerBar1.Groups["项目统计"].Visible = AyaBizUtils.Right("Object.ProjectStatistics") > 1;
            // The if/else-if chain amounts to a logical OR: the report group is visible when any
            // of ActivityReport, MyReport or DatabaseStatistics is above 1.
            if (AyaBizUtils.Right("Object.ActivityReport") > 1)
            {
                flag = true;
            }
            else if (AyaBizUtils.Right("Object.MyReport") <= 1)
            {
                flag = AyaBizUtils.Right("Object.DatabaseStatistics") > 1;
            }
            else
            {
                flag = true;
            }
            this.ultraExplorerBar1.Groups["活动报告"].Visible = flag;
            if (flag)
            {
                this.ultraExplorerBar1.Groups["活动报告"].Items["活动报告"].Visible = AyaBizUtils.Right("Object.ActivityReport") > 1;
                this.ultraExplorerBar1.Groups["活动报告"].Items["My_Report"].Visible = AyaBizUtils.Right("Object.MyReport") > 1;
                this.ultraExplorerBar1.Groups["活动报告"].Items["数据库统计"].Visible = AyaBizUtils.Right("Object.DatabaseStatistics") > 1;
            }
            this.ultraExplorerBar1.Groups["帮助"].Visible = AyaBizUtils.Right("Object.Help") > 1;
            // The wiki check is evaluated once and reused both for the group condition and for the
            // optional dasd item.
            bool showWiki = WikiPage.ShowWikiLink((RootObjectTypes)13, User.CurrentThreadUserID);
            // ModuleTools is visible when any of HelpSearch, AppLog or AdminReport is above 1, or
            // when the wiki link applies.
            if ((AyaBizUtils.Right("Object.HelpSearch") > 1) || showWiki || (AyaBizUtils.Right("Object.AppLog") > 1) || (AyaBizUtils.Right("Object.AdminReport") > 1))
            {
                flag = true;
            }
            else
            {
                flag = false;
            }
            this.ultraExplorerBar1.Groups["ModuleTools"].Visible = flag;
            if (flag)
            {
                this.ultraExplorerBar1.Groups["ModuleTools"].Items["帮助_查询"].Visible = AyaBizUtils.Right("Object.HelpSearch") > 1;
                this.ultraExplorerBar1.Groups["ModuleTools"].Items["App_Log"].Visible = AyaBizUtils.Right("Object.AppLog") > 1;
                // The Plugin item here is driven by the AppLog right, not by a right of its own.
                this.ultraExplorerBar1.Groups["ModuleTools"].Items["Plugin"].Visible = AyaBizUtils.Right("Object.AppLog") > 1;
                if (this.ultraExplorerBar1.Groups["ModuleTools"].Items.Exists("dasd"))
                {
                    this.ultraExplorerBar1.Groups["ModuleTools"].Items["dasd"].Visible = showWiki;
                }
                if (this.ultraExplorerBar1.Groups["ModuleTools"].Items.Exists("24_Report"))
                {
                    // The 24_Report item in this group needs both the AdminReport right and a
                    // current user type equal to (UserTypes)2. The same-named item in the data
                    // group below checks only the right.
                    bool flag2 = AyaBizUtils.Right("Object.AdminReport") > 1;
                    if (flag2)
                    {
                        flag2 = User.CurrentUserType == (UserTypes)2;
                    }
                    this.ultraExplorerBar1.Groups["ModuleTools"].Items["24_Report"].Visible = flag2;
                }
            }
            flag = false;
            // The chain below amounts to an OR over nine rights: Backup, DataStructure,
            // Properties, Holiday, Workflow, AppLog, AyaCode, ReportWorkFlow and AdminReport. Any
            // one of them above 1 makes flag true.
            if (AyaBizUtils.Right("Object.Backup") > 1)
            {
                flag = true;
            }
            else if (AyaBizUtils.Right("Object.DataStructure") > 1)
            {
                flag = true;
            }
            else if (AyaBizUtils.Right("Object.Properties") <= 1)
            {
                if (AyaBizUtils.Right("Object.Holiday") > 1)
                {
                    flag = true;
                }
                else if (AyaBizUtils.Right("Object.Workflow") > 1)
                {
                    flag = true;
                }
                else if (AyaBizUtils.Right("Object.AppLog") > 1)
                {
                    flag = true;
                }
                else if (AyaBizUtils.Right("Object.AyaCode") > 1)
                {
                    flag = true;
                }
                else if (AyaBizUtils.Right("Object.ReportWorkFlow") > 1)
                {
                    flag = true;
                }
                else
                {
                    flag = AyaBizUtils.Right("Object.AdminReport") > 1;
                }
            }
            else
            {
                flag = true;
            }
            // Even with a qualifying right, the data group is shown only to admin-type users or in
            // Lite mode. For example, a non-admin with Backup right 3 outside Lite ends with the
            // group hidden.
            if (flag)
            {
                if (Util.CurrentUserIsAdminType || AyaBizUtils.Lite)
                {
                    flag = true;
                }
                else
                {
                    flag = false;
                }
            }
            this.ultraExplorerBar1.Groups["数据与配置"].Visible = flag;
            if (flag)
            {
                this.ultraExplorerBar1.Groups["数据与配置"].Items["备份与恢复"].Visible = AyaBizUtils.Right("Object.Backup") > 1;
                this.ultraExplorerBar1.Groups["数据与配置"].Items["数据结构"].Visible = AyaBizUtils.Right("Object.DataStructure") > 1;
                this.ultraExplorerBar1.Groups["数据与配置"].Items["Properties"].Visible = AyaBizUtils.Right("Object.Properties") > 1;
                this.ultraExplorerBar1.Groups["数据与配置"].Items["Holiday"].Visible = AyaBizUtils.Right("Object.Holiday") > 1;
                UltraExplorerBarItem item2 = this.ultraExplorerBar1.Groups["数据与配置"].Items["Workflow"];
                // Workflow also needs Lite to be off. The custom-fields item on the next line uses
                // the same Workflow right without the Lite check.
                if ((AyaBizUtils.Right("Object.Workflow") > 1) && !AyaBizUtils.Lite)
                {
                    item2.Visible = true;
                }
                else
                {
                    item2.Visible = false;
                }
                this.ultraExplorerBar1.Groups["数据与配置"].Items["自定义域"].Visible = AyaBizUtils.Right("Object.Workflow") > 1;
                this.ultraExplorerBar1.Groups["数据与配置"].Items["Plugin"].Visible = AyaBizUtils.Right("Object.AppLog") > 1;
                this.ultraExplorerBar1.Groups["数据与配置"].Items["AyaCode"].Visible = AyaBizUtils.Right("Object.AyaCode") > 1;
                // Both optional items are only set when they exist in the group.
                if (this.ultraExplorerBar1.Groups["数据与配置"].Items.Exists("ReportWorkFlow"))
                {
                    this.ultraExplorerBar1.Groups["数据与配置"].Items["ReportWorkFlow"].Visible = AyaBizUtils.Right("Object.ReportWorkFlow") > 1;
                }
                if (this.ultraExplorerBar1.Groups["数据与配置"].Items.Exists("24_Report"))
                {
                    this.ultraExplorerBar1.Groups["数据与配置"].Items["24_Report"].Visible = AyaBizUtils.Right("Object.AdminReport") > 1;
                }
            }
            // Toolbars[1] is addressed by index, and the tool is cast to PopupMenuTool, so that
            // tool key must hold a popup menu on that toolbar.
            PopupMenuTool menu = (PopupMenuTool)this.ultraToolbarsManager1.Toolbars[1].Tools["ItemValue"];
            menu.Tools["Calendar"].SharedProps.Visible = AyaBizUtils.Right("Object.Calendar") > 1;
            menu.Tools["Perspective"].SharedProps.Visible = AyaBizUtils.Right("Object.Perspective") > 1;
            menu.Tools["Search"].SharedProps.Visible = AyaBizUtils.Right("Object.Search") > 1;
            menu.Tools["Grid"].SharedProps.Visible = AyaBizUtils.Right("Object.Grid") > 1;
            menu.Tools["Info_More"].SharedProps.Visible = AyaBizUtils.Right("Object.InfoMore") > 1;
            menu.Tools["setDefault"].SharedProps.Visible = AyaBizUtils.Right("Object.SetDefault") > 1;
            menu.Tools["保修信息"].SharedProps.Visible = AyaBizUtils.Right("Object.Warranty") > 1;
            menu.Tools["PersonCustomer"].SharedProps.Visible = AyaBizUtils.Right("Object.PersonCustomer") > 1;
            menu.Tools["ItemValuePart"].SharedProps.Visible = AyaBizUtils.Right("Object.ItemValuePart") > 1;
            menu.Tools["ItemValueCustomer"].SharedProps.Visible = AyaBizUtils.Right("Object.ItemValueCustomer") > 1;
            menu.Tools["userLogin"].SharedProps.Visible = AyaBizUtils.Right("Object.UserLogin") > 1;
            menu.Tools["Import_Export"].SharedProps.Visible = AyaBizUtils.Right("Object.ImportExport") > 1;
            menu.Tools["Copy_Object"].SharedProps.Visible = AyaBizUtils.Right("Object.CopyObject") > 1;
            menu.Tools["ItemValues"].SharedProps.Visible = AyaBizUtils.Right("Object.ItemValues") > 1;
            menu.Tools["Warehouse"].SharedProps.Visible = AyaBizUtils.Right("Object.Warehouse") > 1;
            menu.Tools["OtherTools"].SharedProps.Visible = AyaBizUtils.Right("Object.MyReport") > 1;
            // The popup is hidden when every child tool is hidden. The loop stops at the first
            // visible tool, and an empty tool collection leaves allHidden true, so the menu is
            // hidden.
            bool allHidden = true;
            foreach (ToolBase tool in menu.Tools)
            {
                if (tool.SharedProps.Visible)
                {
                    allHidden = false;
                    break;
                }
            }
            menu.SharedProps.Visible = !allHidden;
            PopupMenuTool menu2 = (PopupMenuTool)this.ultraToolbarsManager1.Toolbars[1].Tools["我的统计"];
            // The Licence tool is always hidden here, and Purchase appears only when
            // AyaBizUtils.Trial is true.
            menu2.Tools["Licence"].SharedProps.Visible = false;
            menu2.Tools["Purchase"].SharedProps.Visible = AyaBizUtils.Trial;
            // The Exit group is made visible only if a group with that key exists.
            if (this.ultraExplorerBar1.Groups.Exists("Exit"))
            {
                this.ultraExplorerBar1.Groups["Exit"].Visible = true;
            }
        }

        /// <summary>
        /// Passes both strings unchanged to CheckDataRegion with its third argument fixed to false,
        /// and returns that result.
        /// </summary>
        internal bool CheckDataLanguageMatchSoftLanguage(string DataType, string SoftType)
        {
            return this.CheckDataRegion(DataType, SoftType, false);
        }
    }
}
