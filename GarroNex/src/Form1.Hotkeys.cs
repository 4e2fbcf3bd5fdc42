/*
 * Shows licensing notices when the main form loads, keeps the status-bar clock current, and turns
 * modifier-key shortcuts into actions. ProcessInitOptions picks at most one modal dialog from the
 * trial, lockout and subscription flags, then sets btnEditFilter. ProcessCmdKey maps a key through
 * Util.HotKeys and returns true for each action it handles, so the key is not processed further.
 * Help and unmapped keys go on to the base handler.
 */
using System;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;

namespace GarroNex
{
	public partial class Form1 : Form
	{
		#region Special Procedures on form Load
		private void ProcessInitOptions(object sender, EventArgs e)
		{
			// The trial and lockout branch takes precedence, so subscription state is only checked
			// outside trial mode.
			if (AyaBizUtils.Trial || AyaBizUtils.WillLockout || AyaBizUtils.RequestedTrial)
			{

				// An expired or locked-out state wins over a pending-expiry warning. If neither
				// applies, no dialog is shown.
				if (AyaBizUtils.TrialExpired || AyaBizUtils.LockedOut)
				{

					TrialExpired frm = new TrialExpired();
					_ = frm.ShowDialog();
				}
				else if (AyaBizUtils.WillExpire || AyaBizUtils.WillLockout)
				{

					TrialExpire frm = new TrialExpire();
					_ = frm.ShowDialog();


				}
			}
			else if (AyaBizUtils.SubscriptionExpirationImminent || AyaBizUtils.SubscriptionExpired)
			{

				SubStatus frm = new SubStatus();
				_ = frm.ShowDialog();
			}
			btnEditFilter = true;
		}
		#endregion

		private void tmrTime_Tick(object sender, EventArgs e)
		{

			statusRightLabel.Text = DBUtil.CurrentWorkingDateTime.ToString();
		}
		protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
		{
			// Keys pressed without a modifier skip all hotkey handling.
			if (Control.ModifierKeys != Keys.None)
			{
				switch (Util.HotKeys(keyData))
				{
					case HotKeyAction.CloseForm:
						Close();
						return true;
					case HotKeyAction.GridFilterCriteria:
						var cmb = new CopyableMessageBox(frmMainGrid.CurrentGridFilterCriteria);
						cmb.ShowDialog();
						return true;
					case HotKeyAction.NewWorkorder:
					case HotKeyAction.NewPreventiveMaintenance:
					case HotKeyAction.NewQuote:
						WorkorderTypes wot = default(WorkorderTypes);
						if (Util.HotKeys(keyData) == HotKeyAction.NewWorkorder)
						{
							wot = WorkorderTypes.Service;
						}
						if (Util.HotKeys(keyData) == HotKeyAction.NewPreventiveMaintenance)
						{
							wot = WorkorderTypes.PreventiveMaintenance;
						}
						if (Util.HotKeys(keyData) == HotKeyAction.NewQuote)
						{
							wot = WorkorderTypes.Quote;
						}
						// Lite mode only creates service workorders, so preventive maintenance and
						// quote keys are swallowed without feedback.
						if (AyaBizUtils.Lite && wot != WorkorderTypes.Service)
						{
							return true;
						}
						var frmClient = new ClientSelector(wot);
						var clientResult = frmClient.ShowDialog();
						if (clientResult == DialogResult.Cancel) { return true; }
						Workorder woItem = null;
						try
						{
							// A template chosen in the selector decides the new workorder.
							// Otherwise a blank workorder of the hotkey's type is created.
							if (frmClient.SelectedTemplateID != Guid.Empty)
							{
								woItem = Workorder.NewItem(frmClient.SelectedTemplateID, frmClient.SelectedClientID);
							}
							else
							{
								switch (Util.HotKeys(keyData))
								{
									case HotKeyAction.NewWorkorder:
										woItem = Workorder.NewItem(WorkorderTypes.Service);
										break;
									case HotKeyAction.NewQuote:
										woItem = Workorder.NewItem(WorkorderTypes.Quote);
										break;
									case HotKeyAction.NewPreventiveMaintenance:
										woItem = Workorder.NewItem(WorkorderTypes.PreventiveMaintenance);
										break;
								}
							}


						}
						catch (TrialException ex)
						{
							ex.ToString();
							// A trial restriction shows the prompt and consumes the key without
							// opening any form.
							Util.PromptRestricted();
							return true;
						}
						// The client is assigned on both paths, including template-based
						// workorders.
						woItem.ClientID = frmClient.SelectedClientID;
						frmClient.Dispose();


						// The Lite form is modal and disposed here. The full form is shown
						// modeless and left open after this method returns.
						if (AyaBizUtils.Lite)
						{
							var frm = new WorkorderFormLite();
							frm.WorkorderToEdit = woItem;
							frm.ShowDialog();
							frm.Dispose();
						}
						else
						{
							var frm = new WorkorderForm();
							frm.WorkorderToEdit = woItem;
							frm.Show();
						}
						return true;
					case HotKeyAction.NewClient:
						// NewObjectGuid is passed so that EditRecord opens a new record; its
						// return value is not used.
						var newClient = Util.EditRecord(RootObjectTypes.Client, AyaBizUtils.NewObjectGuid);
						return true;
					case HotKeyAction.NewUnit:
						if (AyaBizUtils.Lite) { return true; }
						var newUnit = Util.EditRecord(RootObjectTypes.Unit, AyaBizUtils.NewObjectGuid);
						return true;
					case HotKeyAction.NewPart:
						var newPart =
							Util.EditRecord(RootObjectTypes.Part, AyaBizUtils.NewObjectGuid);
						return true;
					case HotKeyAction.EmptyWorkingSet:
						Util.EmptyWorkingSet();
						_ = MessageBox.Show(ResString.ResManager.GetString("f1h_EmptyWorkingSet"), ResString.ResManager.GetString("GarroNex"));
						return true;
					case HotKeyAction.Help:
						// Help falls through to base.ProcessCmdKey, so the default key handling
						// applies.
						break;
				}
			}
			return base.ProcessCmdKey(ref msg, keyData);
		}
	}
}
