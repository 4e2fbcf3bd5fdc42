using System;
using GARRATO.GarroNex.BLL;
using GarroNex;
using Xunit;
using static GarroNex.Tests.Desktop.JobsBKit;

namespace GarroNex.Tests.Desktop
{
    // Clients, head offices, client notes, contracts and the service bank, opened as the program
    // opens them (Util.EditRecord, or the client editor's buttons): each shows the database's
    // record, saves what is entered, and a new record without its required field shows the
    // business layer's broken-rule message.
    [Collection("Desktop")]
    public class JobsAClientTests
    {
        readonly DesktopFixture fx;
        public JobsAClientTests(DesktopFixture fx) { this.fx = fx; fx.MainWindow(); }

        [Fact]
        public void ClientEditorShowsSavesAndNamesMissingName()
        {
            Client c = Client.NewItem();
            c.Name = Name("client");
            c = (Client)c.Save();
            string changed = Name("client");
            int errors = fx.UiErrors.Count;
            Edit<ClientInfoForm>(fx, RootObjectTypes.Client, c.ID, f =>
            {
                Showing(c.Name, C(f, "txtName"));
                // The report right the administrator holds offers printing.
                Assert.True(ToolShown(f, "PrintButton"));
                Enter(C(f, "txtName"), "Text", changed);
                Tool(f, "ToolbarButtonSaveAndExit");
            });
            Assert.Equal(changed, Client.GetItem(c.ID).Name);
            Assert.Equal(errors, fx.UiErrors.Count);

            Edit<ClientInfoForm>(fx, RootObjectTypes.Client, AyaBizUtils.NewObjectGuid, f =>
                Assert.Equal(RuleMsg("Error.Object.RequiredFieldEmpty,Client.Label.Name"), Error(f, C(f, "txtName"))));
        }

        [Fact]
        public void AddressDialogShowsAndSavesTheClientsAddress()
        {
            Client c = Client.NewItem();
            c.Name = Name("address client");
            c.GoToAddress.DeliveryAddress = "1 Main St";
            c.GoToAddress.City = "Springfield";
            c = (Client)c.Save();
            int errors = fx.UiErrors.Count;
            // As the client editor's Go-to address button opens it (ClientInfoForm.EditAddress).
            Modal<AddressForm, bool>(fx, () =>
            {
                AddressForm af = new AddressForm(true, false, AyaBizUtils.Right("Object.Client") < 3);
                af.AddressToEdit = c.GoToAddress;
                af.CopyToAddressToEdit = c.MailToAddress;
                af.ShowDialog();
                return true;
            }, f =>
            {
                Showing("1 Main St", C(f, "ultraTextEditor1"));
                Showing("Springfield", C(f, "addressCityTypeComboBox"));
                Enter(C(f, "ultraTextEditor2"), "Text", "54321");
                Tool(f, "Ok");
            });
            c.Save();
            Assert.Equal("54321", Client.GetItem(c.ID).GoToAddress.Postal);
            NoErrorsSince(fx, errors);
        }

        [Fact]
        public void AddressDialogClosedUnchangedEndsItsEdit()
        {
            // Opened and closed by the window's close button with nothing changed: the edit the
            // dialog began on the address is ended, not left open.
            Client c = Client.NewItem();
            c.Name = Name("address client");
            c = (Client)c.Save();
            Modal<AddressForm, bool>(fx, () =>
            {
                AddressForm af = new AddressForm(true, false, AyaBizUtils.Right("Object.Client") < 3);
                af.AddressToEdit = c.GoToAddress;
                af.ShowDialog();
                return true;
            }, f => f.Close());
            Assert.False(c.GoToAddress.IsEditing);
        }

        [Fact]
        public void HeadOfficeEditorShowsAndSaves()
        {
            HeadOffice h = HeadOffice.NewItem();
            h.Name = Name("head office");
            h = (HeadOffice)h.Save();
            string changed = Name("head office");
            Edit<HeadOfficeInfoForm>(fx, RootObjectTypes.HeadOffice, h.ID, f =>
            {
                Showing(h.Name, C(f, "ebce_name"));
                Enter(C(f, "ebce_name"), "Text", changed);
                Tool(f, "ToolbarButtonSaveAndExit");
            });
            Assert.Equal(changed, HeadOffice.GetItem(h.ID).Name);

            // The editor binds fields this business object lacks (To, BillNumber, TAR ...): binding
            // stops at "To", before the broken-rule feedback, so a new head office shows no message.
            int errors = fx.UiErrors.Count;
            Edit<HeadOfficeInfoForm>(fx, RootObjectTypes.HeadOffice, AyaBizUtils.NewObjectGuid, f =>
                Assert.Equal("", Error(f, C(f, "ebce_name"))));
            Assert.Contains(fx.UiErrors.GetRange(errors, fx.UiErrors.Count - errors), x => x.Message.Contains("'To'"));
        }

        [Fact]
        public void NewWorkorderForAClientOffersThatClient()
        {
            Client c = Client.NewItem();
            c.Name = Name("selector client");
            c = (Client)c.Save();
            object shown = null;
            int errors = fx.UiErrors.Count;
            // As the client's context menu starts it: the client selector opens with the client chosen.
            Modal<ClientSelector, bool>(fx, () => { Util.NewWorkorder(new TypeAndID(RootObjectTypes.Client, c.ID)); return true; }, f =>
            {
                shown = DesktopFixture.Field<GARRATO.WinForm.Controls.GZUltraComboEditor>(f, "cboClients").Value;
                f.Close();
            });
            Assert.Equal(c.ID, shown);
            NoErrorsSince(fx, errors);
        }

        [Fact]
        public void ClientNotesShowAndSaveNotes()
        {
            Client c = Client.NewItem();
            c.Name = Name("notes client");
            c = (Client)c.Save();
            ClientNoteTypes types = ClientNoteTypes.GetItems();
            ClientNoteType t = types.Add();
            t.Name = Name("note type");
            types.Save();
            ClientNotes notes = ClientNotes.GetItems(c.ID);
            ClientNote n = notes.Add();
            n.ClientID = c.ID;
            n.Notes = Name("note");
            n.NoteDate = DateTime.Today;
            n.ClientNoteTypeID = t.ID;
            notes.Save();
            string added = Name("note");
            int shown = -1, errors = fx.UiErrors.Count;
            // Opened as the client editor's and the main grid's ClientNotes tool open it.
            Modal<ClientNotesForm, bool>(fx, () => { ClientNotesForm cn = new ClientNotesForm(); cn.ClientID = c.ID; cn.ShowDialog(); return true; }, f =>
            {
                Infragistics.Win.UltraWinGrid.UltraGrid g = DesktopFixture.Field<Infragistics.Win.UltraWinGrid.UltraGrid>(f, "gridNotes");
                shown = g.Rows.Count;
                Assert.Equal(n.Notes, g.Rows[0].Cells["Notes"].Value);
                Assert.Equal(DateTime.Today, g.Rows[0].Cells["NoteDate"].Value);
                Assert.Equal(t.Name, g.Rows[0].Cells["ClientNoteTypeID"].Text);
                Assert.True(ToolShown(f, "Print"));
                ClientNote m = DesktopFixture.Field<ClientNotes>(f, "clientNotes").Add();
                m.ClientID = c.ID;
                m.Notes = added;
                f.Close();
            });
            Assert.Equal(1, shown);
            Assert.Equal(2, ClientNotes.GetItems(c.ID).Count);
            NoErrorsSince(fx, errors);
        }

        [Fact]
        public void ContractEditorShowsAndSaves()
        {
            Rates rates = Rates.GetItems(true);
            Rate rate = rates.Add();
            rate.Name = Name("contract rate");
            rate.ContractRate = true;
            rates.Save();
            Contract k = Contract.NewItem();
            k.Name = Name("contract");
            k.Notes = "JB contract notes";
            k.Rates.Add(k).RateID = rate.ID;
            k = (Contract)k.Save();
            string changed = Name("contract");
            int errors = fx.UiErrors.Count;
            Edit<ContractInfoForm>(fx, RootObjectTypes.Contract, k.ID, f =>
            {
                Showing(k.Name, C(f, "baseName"));
                Showing("JB contract notes", C(f, "baseNote"));
                Assert.True(((Infragistics.Win.UltraWinEditors.UltraCheckEditor)C(f, "chkUID1")).Checked);
                Assert.Equal(rate.ID, DesktopFixture.Field<Infragistics.Win.UltraWinGrid.UltraGrid>(f, "grdRates").Rows[0].Cells["RateID"].Value);
                Enter(C(f, "baseName"), "Text", changed);
                Enter(C(f, "baseNote"), "Text", "JB changed notes");
                // Clicked as a user does: the focus leaves the form's off-screen Active box, which
                // binds Active too and would write its value back when it loses the focus.
                C(f, "chkUID1").Focus();
                Enter(C(f, "chkUID1"), "Checked", false);
                Enter(C(f, "baseTermsAndConditionsCustomerPriceList"), "Checked", true);
                Tool(f, "ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_SaveAndExit");
            });
            Contract saved = Contract.GetItem(k.ID);
            Assert.Equal(changed, saved.Name);
            Assert.Equal("JB changed notes", saved.Notes);
            Assert.False(saved.Active);
            Assert.True(saved.ContractRatesOnly);

            // A new contract without its region shows the business layer's broken-rule message.
            Edit<ContractInfoForm>(fx, RootObjectTypes.Contract, AyaBizUtils.NewObjectGuid, f =>
            {
                Enter(C(f, "boundRegionID"), "Value", Guid.Empty);
                Assert.Equal(RuleMsg("Error.Object.RequiredFieldEmpty,O.Region"), Error(f, C(f, "boundRegionID")));
            });
            // Past its fields the load stops at the rates grid's ServiceBankUsePercent column, which
            // the contract rate lacks, before the idle pass that ends the editor (README).
            Assert.Equal("Key not found: ServiceBankUsePercent | Key not found: ServiceBankUsePercent",
                string.Join(" | ", fx.UiErrors.GetRange(errors, fx.UiErrors.Count - errors).ConvertAll(e => e.Message)));
        }

        [Fact]
        public void ServiceBankRefusesAndItsAddRecordSaves()
        {
            Client c = Client.NewItem();
            c.Name = Name("bank client");
            c.UsesBanking = true;
            c = (Client)c.Save();
            // The client editor's service bank button: the list checks a right named by a hidden
            // string, which no one holds, so it shows its refusal and closes.
            int dialogs = fx.Dialogs.Count;
            fx.Ui(() => { ServiceBankForm sb = new ServiceBankForm(); sb.ObjectType = RootObjectTypes.Client; sb.ObjectID = c.ID; sb.ShowDialog(); });
            Assert.Contains(fx.Dialogs.GetRange(dialogs, fx.Dialogs.Count - dialogs), d => d.Contains(DesktopFixture.Hidden(7897)));

            // From behind the check: the record dialog its New tool opens, set up as that tool does.
            int errors = fx.UiErrors.Count;
            Modal<ServiceBankAddRecord, bool>(fx, () =>
            {
                ServiceBankAddRecord a = new ServiceBankAddRecord();
                ServiceBank t = ServiceBank.NewItem();
                t.AppliesToRootObjectType = RootObjectTypes.Client;
                t.AppliesToRootObjectID = c.ID;
                t.SourceRootObjectType = RootObjectTypes.Nothing;
                t.SourceRootObjectID = Guid.Empty;
                a.ServiceBankToEdit = t;
                return a.ShowDialog() == System.Windows.Forms.DialogResult.OK;
            }, a =>
            {
                Enter(C(a, "gzNote"), "Text", "JB banked");
                Enter(C(a, "gzAmount"), "Value", 12.5m);
                Enter(C(a, "gzServiceBankHours"), "Value", 3m);
                ((System.Windows.Forms.Button)C(a, "btnSave")).PerformClick();
            });
            NoErrorsSince(fx, errors);
            ServiceBankList l = ServiceBankList.GetList(RootObjectTypes.Client, c.ID, "");
            Assert.Equal(1, l.Count);
            Assert.Equal("JB banked", l[0].LT_ServiceBank_Label_Description);
            Assert.Equal(12.5m, l[0].LT_ServiceBank_Label_Currency);
            Assert.Equal(3m, l[0].LT_ServiceBank_Label_Hours);
        }

        [Fact]
        public void ServiceBankAddRecordStaysOpenWhenItsBrokenEntryIsKept()
        {
            Client c = Client.NewItem();
            c.Name = Name("bank client");
            c = (Client)c.Save();
            // Save with a note past its length; the broken-rules prompt is answered No (keep editing).
            bool ok = Modal<ServiceBankAddRecord, bool>(fx, () =>
            {
                ServiceBankAddRecord a = new ServiceBankAddRecord();
                ServiceBank t = ServiceBank.NewItem();
                t.AppliesToRootObjectType = RootObjectTypes.Client;
                t.AppliesToRootObjectID = c.ID;
                a.ServiceBankToEdit = t;
                return a.ShowDialog() == System.Windows.Forms.DialogResult.OK;
            }, a =>
            {
                Enter(C(a, "gzNote"), "Text", new string('x', 256));
                ((System.Windows.Forms.Button)C(a, "btnSave")).PerformClick();
            });
            Assert.False(ok);
            Assert.Equal(0, ServiceBankList.GetList(RootObjectTypes.Client, c.ID, "").Count);
        }

        [Fact]
        public void ClientServiceRequestEditorShowsAndSaves()
        {
            Client c = Client.NewItem();
            c.Name = Name("request client");
            c = (Client)c.Save();
            ClientServiceRequest r = ClientServiceRequest.NewItem(c.ID);
            r.Title = Name("request");
            r = (ClientServiceRequest)r.Save();
            string changed = Name("request");
            Edit<ClientServiceRequestInfoForm>(fx, RootObjectTypes.ClientServiceRequest, r.ID, f =>
            {
                Showing(r.Title, C(f, "uteTitle"));
                Enter(C(f, "uteTitle"), "Text", changed);
                Tool(f, "Save_and_Exit");
            });
            Assert.Equal(changed, ClientServiceRequest.GetItem(r.ID).Title);
        }
    }
}
