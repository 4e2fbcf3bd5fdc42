using System;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;
using Infragistics.Win.UltraWinGrid;

namespace GarroNex
{
    // Members the work order form's files call and no file holds: the record action (save,
    // delete, prompt) that its toolbar, check boxes and closing run (after the sibling
    // WorkorderFormLite's RecordUpdate), the column of buttons that switch the detail panel
    // (through SetPanelVisible, as WorkorderForm.2.cs of another version has it) and the colouring
    // of hideable controls.
    // Each panel button carries the same hidden caption as the grid of the panel it shows,
    // which is how they are paired here.
    public partial class WorkorderForm : System.Windows.Forms.Form
    {
        private Panel pnlCurrentPanel;

        /// <summary>
        /// Commits the grids' pending edits, then runs the chosen action. Returns true when the
        /// caller may go on (close, continue) and false when the user stays on the form.
        /// </summary>
        private bool RecordUpdate(RecordActionType actionType)
        {
            // Moving focus off the editors pushes a value still being typed into the work order.
            bwt.Focus();
            try
            {
                foreach (UltraGrid g in new UltraGrid[] { bxp, byr, byw, byy, byz, ultraGrid1, tasksugrid, caq, cav })
                    g.UpdateData();
            }
            catch
            {
                return false;
            }
            try
            {
                switch (actionType)
                {
                    case RecordActionType.DeleteAndExit:
                        if (Util.PromptForDeleteWorkorder() != DialogResult.Yes)
                            return false;
                        try
                        {
                            workorder.ApplyEdit();
                            workorder.Delete();
                            workorder.Save();
                        }
                        catch (Exception deleteError)
                        {
                            Util.ReportSQLError(deleteError);
                            return false;
                        }
                        m_ChangesMade = true;
                        OnWorkorderUpdated();
                        ccj = true;
                        Close();
                        return true;

                    case RecordActionType.SaveAndExit:
                        if (workorder.IsSavable)
                        {
                            workorder.ApplyEdit();
                            workorder.Save();
                            m_ChangesMade = true;
                            OnWorkorderUpdated();
                            ccj = true;
                            Close();
                            return true;
                        }
                        if (workorder.IsDirty && Util.PromptForBrokenRulesCancelSave() != DialogResult.Yes)
                            return false;
                        ccj = true;
                        Close();
                        return true;

                    case RecordActionType.SaveOnly:
                        // Nothing savable (unchanged, or broken rules) leaves the form as it is.
                        if (workorder.IsSavable)
                        {
                            workorder.ApplyEdit();
                            workorder = (Workorder)workorder.Save();
                            m_ChangesMade = true;
                            OnWorkorderUpdated();
                        }
                        return true;

                    case RecordActionType.PromptToSave:
                        if (!workorder.IsDirty)
                            return true;
                        DialogResult saveChoice = Util.PromptForSave();
                        if (saveChoice == DialogResult.Cancel)
                            return false;
                        if (saveChoice != DialogResult.Yes)
                            return true;
                        if (workorder.IsSavable)
                        {
                            workorder.ApplyEdit();
                            workorder.Save();
                            m_ChangesMade = true;
                            OnWorkorderUpdated();
                            return true;
                        }
                        return Util.PromptForBrokenRulesCancelSave() == DialogResult.Yes;
                }
            }
            catch (Exception ex)
            {
                Exception cause = ex.InnerException ?? ex;
                if (cause is AyConcurrencyException)
                {
                    MessageBox.Show(cause.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    ccj = true;
                    Close();
                    return false;
                }
                throw;
            }
            return false;
        }

        private void OnWorkorderUpdated()
        {
            if (WorkorderUpdated != null)
                WorkorderUpdated(this, EventArgs.Empty);
        }

        private void LaborPanelButton_Click(object sender, EventArgs e) { SetPanelVisible(bwg); }
        private void UnitPanelButton_Click(object sender, EventArgs e) { SetPanelVisible(bwn); }
        private void PartsPanelButton_Click(object sender, EventArgs e) { SetPanelVisible(bwh); }
        private void TravelPanelButton_Click(object sender, EventArgs e) { SetPanelVisible(bwm); }
        private void ScheduledUsersPanelButton_Click(object sender, EventArgs e) { SetPanelVisible(bwk); }
        private void TasksPanelButton_Click(object sender, EventArgs e) { SetPanelVisible(bwl); }
        private void ExpensesPanelButton_Click(object sender, EventArgs e) { SetPanelVisible(aPanel1); }
        private void OutsideServicePanelButton_Click(object sender, EventArgs e) { SetPanelVisible(bwj); }
        private void CustomFieldsPanelButton_Click(object sender, EventArgs e) { SetPanelVisible(bxo); }
        private void LoansPanelButton_Click(object sender, EventArgs e) { SetPanelVisible(cau); }

        /// <summary>
        /// Colours a hideable control the way ColorAppearance colours an appearance: through its
        /// Appearance where it has one, else through its back colour.
        /// </summary>
        private static void ColorControl(Control c, bool reset, bool visible)
        {
            System.Reflection.PropertyInfo pi = c.GetType().GetProperty("Appearance");
            Infragistics.Win.AppearanceBase ap = pi == null ? null : pi.GetValue(c, null) as Infragistics.Win.AppearanceBase;
            if (ap != null)
            {
                ColorAppearance(ap, reset, visible);
                return;
            }
            if (reset)
                c.ResetBackColor();
            else
                c.BackColor = visible ? System.Drawing.Color.LightGreen : System.Drawing.Color.LightSalmon;
        }
            /// <summary>
        /// Shows one detail panel in the area and hides the one shown before, with any context
        /// toolbar that belonged to it.
        /// </summary>
        private void SetPanelVisible(Panel p)
        {
            if (null != pnlCurrentPanel && p == pnlCurrentPanel)
                return;
            if (tbChecklistToolbarTarget != "")
            {
                utmGarroNex.Toolbars[tbChecklistToolbarTarget].Visible = false;
                tbChecklistToolbarTarget = "";
            }
            if (null != pnlCurrentPanel)
                pnlCurrentPanel.Visible = false;
            p.Dock = DockStyle.Fill;
            p.Visible = true;
            pnlCurrentPanel = p;
        }
    }
}
