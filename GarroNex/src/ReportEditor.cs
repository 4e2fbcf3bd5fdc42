/*
 * Hosts the DevExpress end-user report designer for one Report business object and the
 * ReportDataSet that feeds it. On load the form checks the BUILDER right, hooks a property filter,
 * builds or loads the XtraReport layout, binds it to the dataset and opens it in the design panel.
 * ReportStateChanged keeps reportStateIsChanged and the Save button in step with the designer.
 * SaveOrDelete is the single path for saving, prompting and deleting: it serializes the layout to
 * a MemoryStream, stores it on the Report and saves it. ChangesMade tells the caller whether
 * anything was saved or deleted.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using DevExpress.XtraReports.UI;
using System.ComponentModel.Design;
using DevExpress.XtraReports.UserDesigner.Native;
using System.Drawing.Design;
using DevExpress.XtraReports.UserDesigner;
using System.IO;
using GARRATO.GarroNex.BLL;
namespace GarroNex
    {
    public partial class ReportEditor : System.Windows.Forms.Form
        {
        #region member data
        /// <summary>
        /// The Report being edited. After each save it is replaced by the object that Save returns,
        /// and Save As replaces it with a new item.
        /// </summary>
        private Report wo;
        /// <summary>
        /// Its table count decides the binding: with one table the report binds directly, and with
        /// more a detail report band takes the data.
        /// </summary>
        private ReportDataSet wdatasource;
        /// <summary>
        /// Set just before each Close() call inside SaveOrDelete, so frmMain_Closing does not
        /// prompt a second time.
        /// </summary>
        private bool wyesMeansClose;
        XtraReport theReport = null;
        /// <summary>
        /// True only while the designer's ReportState is Changed.
        /// </summary>
        bool reportStateIsChanged = false;
        /// <summary>
        /// Set after a successful save or delete.
        /// </summary>
        bool mChangesMade = false;
        #endregion
        #region public properties
        public bool ChangesMade
            {
            get { return mChangesMade; }
            }
        #endregion

        #region Constructors

        /// <summary>
        /// A null DataSource throws an ApplicationException whose message is built from resource
        /// keys and the report's Name and ReportKey. If rpt is also null, evaluating rpt.Name
        /// throws a NullReferenceException instead.
        /// </summary>
        public ReportEditor(Report rpt, ReportDataSet DataSource)
            {
            InitializeComponent();
            this.xrDesignPanel1.AddCommandHandler(new SaveCommandHandler(xrDesignPanel1));
            Util.Localize(this);
            wo = rpt;
            if (DataSource != null)
                wdatasource = DataSource;
            else
                throw new ApplicationException("ERROR_DATASOURCENULL" + rpt.Name + "ERROR_CONTACTSUPPORT" + rpt.ReportKey + "ERROR_CONTACTSUPPORT_2");
            }
        #endregion
        #region form events
        /// <summary>
        /// Without a BUILDER right of at least 3, the form shows a message and closes before any
        /// layout is loaded.
        /// </summary>
        private void frmMain_Load(object sender, System.EventArgs e)
            {
            //Icon
            this.Icon = Properties.Resources.ReportTemplate16icon;

            //disallow without sufficient rights
            if (AyaBizUtils.Right("BUILDER") < 3)
                {
                DialogResult t = MessageBox.Show(String.Format(Util._ControlText.GetLocalizedText("Error_InsufRgtsDisplay"), Util._ControlText.GetLocalizedText("btnBuilder")));
                this.Close();
                return;
                }


            //Event handler to strip out unwanted properties from XtraReport
            XtraReport.FilterControlProperties += new FilterControlPropertiesEventHandler(XtraReport_FilterControlProperties);


            //Load previously saved form properties
            Util.LoadFormCustomization(this.Name, this);

            // Passing false lets a new multi-table report receive the default band structure.
            LoadWorkingCopy(false);

            //set these options late as initializing may have overriden them 
            btnDelete.Enabled = true;
            }


        /// <summary>
        /// Returning false from the PromptToSave path cancels the close. Form customization is
        /// saved only when the close goes ahead.
        /// </summary>
        private void frmMain_Closing(object sender, System.Windows.Forms.FormClosingEventArgs e)
            {
            if (!wyesMeansClose && !SaveOrDelete(RecordActionType.PromptToSave))
                {
                e.Cancel = true;
                return;
                }
            //Save form properties (out here in case it cancels)            
            Util.SaveFormCustomization(this.Name, this);
            }

        void xrDesignPanel1_ReportStateChanged(object sender, DevExpress.XtraReports.UserDesigner.ReportStateEventArgs e)
            {
            // Any state other than Changed, such as Saved, gives false and disables Save.
            reportStateIsChanged = e.ReportState == ReportState.Changed;
            this.btnSave.Enabled = reportStateIsChanged;
            }
        #endregion
        #region Private Methods


        /// <summary>
        /// A report that is new and has a ReportSize of 0 starts as a blank XtraReport; otherwise
        /// the stored layout is loaded. The DesignerLoaded handler is attached before OpenReport so
        /// that it runs when the designer host is created.
        /// </summary>
        private void LoadWorkingCopy(bool PromptForType)
            {
            Cursor.Current = Cursors.WaitCursor;
            //If it's new and empty, create the report layout
            //else load the working copy
            if (wo.IsNew && wo.ReportSize == 0)
                {
                theReport = new XtraReport();
                }
            else
                {
                theReport = new XtraReport();
                theReport.LoadLayout(wo.GetReportContent());
                }


            //add band, datasource etc.
            if (wdatasource.Tables.Count == 1)
                {
                theReport.DataSource = wdatasource;
                theReport.DataMember = wdatasource.Tables[0].TableName;
                }
            else
                {
                // PromptForType is true only when called from Save As, where the copied layout
                // already has its bands, so the defaults are added only for a new report that is
                // not a copy.
                if (wo.IsNew && !PromptForType)
                    {
                    theReport.Bands.Add(new ReportHeaderBand());
                    DetailBand dt = new DetailBand();
                    // The top-level detail band is zero height, so rows come from the nested
                    // DetailReportBand bound to the first table.
                    dt.Height = 0;
                    theReport.Bands.Add(dt);

                    DetailReportBand detailreport1 = new DetailReportBand();
                    int slot = theReport.Bands.Add(detailreport1);

                    slot = detailreport1.Bands.Add(new DetailBand());

                    detailreport1.DataSource = wdatasource;
                    detailreport1.DataMember = wdatasource.Tables[0].TableName;
                    }
                else
                    {
                    // For an existing multi-table layout, the report-level source is cleared and
                    // only the detail report band is rebound. Its DataMember is kept from the
                    // saved layout; if no such band exists, nothing is rebound.
                    theReport.DataSource = null;
                    DetailReportBand detailreport1 = theReport.Bands[BandKind.DetailReport] as DetailReportBand;
                    if (detailreport1 != null)
                        {
                        detailreport1.DataSource = wdatasource;
                        }
                    }
                }

            // Lets report scripts reference the business library assemblies.
            theReport.ScriptReferences = AyaBizUtils.GetBizObjectLibraryDllPaths();
            theReport.DesignerLoaded += new DesignerLoadedEventHandler(theReport_DesignerLoaded);
            this.xrDesignPanel1.OpenReport(theReport);
            this.Text = wo.Name;
            }


        /// <summary>
        /// Returns true when the caller may proceed, by closing or continuing, and false when the
        /// user should stay in the editor.
        /// </summary>
        private bool SaveOrDelete(RecordActionType recordAction)
            {
            Cursor.Current = Cursors.WaitCursor;
            switch (recordAction)
                {
                // The delete runs only after a Yes. Any exception from DeleteItem is reported and
                // returns false with the form left open.
                case RecordActionType.DeleteAndExit:
                    DialogResult dr = Util.PromptForDelete();

                    if (dr == DialogResult.Yes)
                        {
                        try
                            {
                            Report.DeleteItem(this.wo.ID);
                            }
                        catch (Exception ex)
                            {
                            Util.ReportSQLError(ex);
                            return false;
                            }
                        wyesMeansClose = true;
                        mChangesMade = true;
                        Close();
                        return true;
                        }
                    else
                        {
                        return false;
                        }

                // With no designer changes, or when the object is not savable but also not dirty,
                // this path closes without saving. If the object is not savable and is dirty,
                // answering Yes to the broken-rules prompt closes without saving, and any other
                // answer stays open.
                case RecordActionType.SaveAndExit:
                    //Save and Exit
                    if (reportStateIsChanged)
                        {
                        MemoryStream ms = new MemoryStream();
                        // The layout is serialized from the designer's current report rather than
                        // from theReport.
                        xrDesignPanel1.Report.SaveLayout(ms);
                        wo.SetReportContent(ms);
                        if (wo.IsSavable)
                            {
                            CSLA.BusinessBase t = wo.Save();
                            // Marks the designer as saved so it no longer reports unsaved changes.
                            xrDesignPanel1.ReportState = ReportState.Saved;
                            wyesMeansClose = true;
                            mChangesMade = true;
                            Close();
                            return true;
                            }
                        else
                            {
                            if (wo.IsDirty)
                                {
                                DialogResult Response = Util.PromptForBrokenRulesCancelSave();
                                if (Response == DialogResult.Yes)
                                    {
                                    wyesMeansClose = true;
                                    Close();
                                    return true;
                                    }
                                else
                                    {
                                    return false;
                                    }
                                }
                            }
                        }

                    wyesMeansClose = true;
                    Close();
                    return true;

                // When the object is not savable, this falls through to true without saving and
                // without prompting.
                case RecordActionType.SaveOnly:
                    if (reportStateIsChanged)
                        {
                        MemoryStream ms = new MemoryStream();
                        xrDesignPanel1.Report.SaveLayout(ms);
                        wo.SetReportContent(ms);
                        if (wo.IsSavable)
                            {
                            // wo is reassigned because Save returns the updated business object.
                            wo = (Report)(wo.Save());
                            xrDesignPanel1.ReportState = ReportState.Saved;
                            mChangesMade = true;
                            return true;
                            }
                        }
                    return true;

                // The user is prompted only if the layout changed in the designer or the object
                // itself is dirty. Cancel returns false; No returns true without saving; Yes
                // saves. If the object cannot be saved while dirty, the answer to the broken-rules
                // prompt decides the result.
                case RecordActionType.PromptToSave:
                    //If needs saving (i.e. report changed in the designer, or object is dirty) then prompt
                    if (reportStateIsChanged || wo.IsDirty)
                        {
                        DialogResult Response = Util.PromptForSave();
                        if (Response == DialogResult.Cancel)
                            {
                            return false;
                            }
                        if (Response == DialogResult.Yes)
                            {
                            MemoryStream ms = new MemoryStream();
                            xrDesignPanel1.Report.SaveLayout(ms);
                            wo.SetReportContent(ms);
                            if (wo.IsSavable)
                                {
                                wo = (Report)(wo.Save());
                                xrDesignPanel1.ReportState = ReportState.Saved;
                                mChangesMade = true;
                                return true;
                                }
                            else
                                {
                                if (wo.IsDirty)
                                    {
                                    if ((Util.PromptForBrokenRulesCancelSave()) == DialogResult.Yes)
                                        {
                                        return true;
                                        }
                                    else
                                        {
                                        return false;
                                        }
                                    }
                                }
                            }
                        }
                    return true;
                // Any other action value returns false.
                default:
                    return false;
                }
            }


        /// <summary>
        /// Removes the Closing menu command when it is registered, and hides the option to add a
        /// data source when the dataset has several tables. It also hides the parameters node in
        /// the field list and prunes the toolbox.
        /// </summary>
        void theReport_DesignerLoaded(object sender, DesignerLoadedEventArgs e)
            {
            IMenuCommandService iServiceMenu = e.DesignerHost.GetService(typeof(IMenuCommandService)) as IMenuCommandService;
            MenuCommand mc = iServiceMenu.FindCommand(UICommands.Closing);
            if (mc != null)
                iServiceMenu.RemoveCommand(mc);

            //Do not allow multiple base datasource reports
            XRDesignPanel panel = e.DesignerHost.GetService(typeof(XRDesignPanel)) as XRDesignPanel;
            if (wdatasource.Tables.Count > 1)
                panel.SetCommandVisibility(ReportCommand.AddNewDataSource, CommandVisibility.None);
            fieldlist.ShowParametersNode = false;
            //trim the Toolbox down some
            IToolboxService t = (IToolboxService)e.DesignerHost.GetService(typeof(IToolboxService));
            List<ToolboxItem> removeItems = new List<ToolboxItem>();
            // Matches are collected first and removed in a second loop, so the enumerated
            // collection is not changed during iteration.
            foreach (ToolboxItem ti in t.GetToolboxItems())
                {
                if (IsUnwantedToolboxItem(ti.TypeName))
                    {
                    removeItems.Add(ti);
                    }
                }
            foreach (ToolboxItem ti in removeItems)
                {
                t.RemoveToolboxItem(ti);
                }
            }


        /// <summary>
        /// Uses a case-sensitive substring match on the full type name. For example, any type whose
        /// name contains "ProgressBar" is removed.
        /// </summary>
        private bool IsUnwantedToolboxItem(string TypeName)
            {
            if (TypeName.Contains("VerticalRuler")) return true;
            if (TypeName.Contains("XtraUserControl")) return true;
            if (TypeName.Contains("Notice")) return true;
            if (TypeName.Contains("ProgressBar")) return true;
            if (TypeName.Contains("CheckedListBoxControl")) return true;

            return false;
            }


        void XtraReport_FilterControlProperties(object sender, DevExpress.XtraReports.UserDesigner.FilterControlPropertiesEventArgs e)
            {
            // Only the report object itself is filtered; bands and controls keep all their
            // properties. Each listed property is removed only when present.
            XtraReport r = e.Control as XtraReport;
            if (r != null)
                {
                //filter out the "scripts/code" member of the xrreport Property browser
                if (e.Properties.Contains("Scripts"))
                    e.Properties.Remove("Scripts");

                //Filter out unwanted properties
                if (e.Properties.Contains("ScriptReferencesString"))
                    {
                    e.Properties.Remove("ScriptReferencesString");
                    }

                if (e.Properties.Contains("ReportPrintOptions"))
                    {
                    e.Properties.Remove("ReportPrintOptions");
                    }

                if (e.Properties.Contains("StyleSheet"))
                    {
                    e.Properties.Remove("StyleSheet");
                    }

                if (e.Properties.Contains("Watermark"))
                    {
                    e.Properties.Remove("Watermark");
                    }
                }
            }
        #endregion
        #region Events

        private void btnSave_Click(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
            {
            // Because SaveOnly does not close the form, the result is not needed here.
            bool result = SaveOrDelete(RecordActionType.SaveOnly);
            }

        private void btnSaveAs_Click(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
            {
            // Pending changes to the current report are resolved first, and a Cancel there aborts
            // the Save As.
            if (!SaveOrDelete(RecordActionType.PromptToSave))
                {
                return;
                }
            ReportDesignerSaveAsDialog d = new ReportDesignerSaveAsDialog();
            d.SelectedName = Util._ControlText.GetLocalizedText("CopyOf") + " " + wo.Name;
            d.ReportKey = wo.ReportKey;
            DialogResult Response = d.ShowDialog();
            if (Response == DialogResult.Cancel)
                return;

            Report tempRpt = wo;
            try
                {
                // The copy takes its key, size and content from the current report under the name
                // chosen in the dialog. If an exception occurs after NewItem, wo already refers to
                // the new item.
                wo = Report.NewItem();
                wo.Name = d.SelectedName;
                wo.ReportKey = tempRpt.ReportKey;
                // Copying ReportSize keeps it non-zero for a report with stored content, so
                // LoadWorkingCopy loads the copied layout instead of a blank one.
                wo.ReportSize = tempRpt.ReportSize;
                wo.SetReportContent(tempRpt.GetReportContent());
                LoadWorkingCopy(true);
                // Marking the copy as Changed enables Save and makes closing prompt, because the
                // new item has not yet been saved.
                xrDesignPanel1.ReportState = ReportState.Changed;
                }
            catch (Exception ex)
                {
                MessageBox.Show(ex.Message + " " + ex.Source);
                }
            }

        void btnDelete_Click(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
            {
            // The Delete toolbar item and the Delete menu item both follow the same confirm,
            // delete and close path.
            SaveOrDelete(RecordActionType.DeleteAndExit);
            }

        private void DeleteMenuItem_Click(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
            {
            bool result = SaveOrDelete(RecordActionType.DeleteAndExit);
            }
        #endregion



        protected override void Dispose(bool disposing)
            {
            // Owned components are disposed only on an explicit dispose, and then the base form is
            // disposed.
            if (disposing && (components != null))
                {
                components.Dispose();
                }
            base.Dispose(disposing);
            }
        }
    }
