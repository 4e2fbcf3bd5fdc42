/*
 * Shows, in a small dialog, the follow-ups of the record whose ID and type the constructor stores.
 * On Load the captions are localized and the list is filled from FollowUpList.GetList, with each
 * row's Tag holding the follow-up's ID. New and Open hand off to other editors, and both refill
 * the list afterwards so it shows the current rows.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;

namespace GarroNex
{
    /// <summary>
    /// Lists the follow-ups (schedule markers following a record) of one record and opens them or
    /// makes a new one. Written from its callers, which pass the record's ID and type.
    /// </summary>
    public class FollowUpSelector : System.Windows.Forms.Form
    {
        private ListView lvFollowUps;
        private Button btnNew;
        private Button btnOpen;
        private Button btnClose;

        /// <summary>
        /// Set once by the constructor; FillList reads the ID, and btnNew_Click copies both values
        /// into a new marker.
        /// </summary>
        private Guid followID;
        private RootObjectTypes followType;

        public FollowUpSelector(Guid ID, RootObjectTypes ObjectType)
        {
            followID = ID;
            followType = ObjectType;
            InitializeComponent();
        }

        public FollowUpSelector(TypeAndID FollowTypeAndID)
            : this(FollowTypeAndID.ID, FollowTypeAndID.RootObjectType)
        {
        }

        private void InitializeComponent()
        {
            lvFollowUps = new ListView();
            btnNew = new Button();
            btnOpen = new Button();
            btnClose = new Button();
            SuspendLayout();
            lvFollowUps.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            lvFollowUps.Location = new Point(12, 12);
            lvFollowUps.Size = new Size(460, 220);
            lvFollowUps.View = View.Details;
            lvFollowUps.FullRowSelect = true;
            lvFollowUps.MultiSelect = false;
            lvFollowUps.HideSelection = false;
            lvFollowUps.Columns.Add("", 140);
            lvFollowUps.Columns.Add("", 140);
            lvFollowUps.Columns.Add("", 160);
            lvFollowUps.DoubleClick += new EventHandler(btnOpen_Click);
            btnNew.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            btnNew.Location = new Point(12, 242);
            btnNew.Size = new Size(90, 26);
            btnNew.Click += new EventHandler(btnNew_Click);
            btnOpen.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            btnOpen.Location = new Point(108, 242);
            btnOpen.Size = new Size(90, 26);
            btnOpen.Click += new EventHandler(btnOpen_Click);
            btnClose.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            btnClose.DialogResult = DialogResult.Cancel;
            btnClose.Location = new Point(382, 242);
            btnClose.Size = new Size(90, 26);
            Controls.Add(lvFollowUps);
            Controls.Add(btnNew);
            Controls.Add(btnOpen);
            Controls.Add(btnClose);
            CancelButton = btnClose;
            ClientSize = new Size(484, 280);
            MinimizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            Name = "FollowUpSelector";
            Load += new EventHandler(FollowUpSelector_Load);
            ResumeLayout(false);
        }

        private void FollowUpSelector_Load(object sender, EventArgs e)
        {
            // InitializeComponent leaves the captions and headers empty, so they are filled here.
            Text = Util._ControlText.GetLocalizedText("FollowUp");
            btnNew.Text = Util._ControlText.GetLocalizedText("New");
            btnOpen.Text = Util._ControlText.GetLocalizedText("Open");
            btnClose.Text = Util._ControlText.GetLocalizedText("Close");
            lvFollowUps.Columns[0].Text = Util._ControlText.GetLocalizedText("StartDate");
            lvFollowUps.Columns[1].Text = Util._ControlText.GetLocalizedText("User");
            lvFollowUps.Columns[2].Text = Util._ControlText.GetLocalizedText("Notes");
            Util.Localize(this);
            FillList();
        }

        private void FillList()
        {
            // Clearing first makes each refill replace the rows instead of adding duplicates.
            lvFollowUps.Items.Clear();
            // A record not saved yet has no follow-ups to list.
            if (followID == Guid.Empty)
                return;
            foreach (FollowUpList.FollowUpListInfo i in FollowUpList.GetList(followID))
            {
                ListViewItem li = new ListViewItem(i.StartDateTime.ToString());
                li.SubItems.Add(i.TechName);
                li.SubItems.Add(i.Notes);
                // btnOpen_Click casts this Tag back to a Guid to open the follow-up.
                li.Tag = i.ID;
                lvFollowUps.Items.Add(li);
            }
        }

        private void btnNew_Click(object sender, EventArgs e)
        {
            ScheduleMarker m = ScheduleMarker.NewItem();
            m.FollowID = followID;
            m.FollowType = followType;
            // The editor is modal, so the list is refilled only after it closes, whether or not
            // anything was saved.
            ScheduleMarkerForm f = new ScheduleMarkerForm();
            f.ScheduleMarkerToEdit = m;
            f.ShowDialog();
            f.Dispose();
            FillList();
        }

        private void btnOpen_Click(object sender, EventArgs e)
        {
            // Double-clicking also lands here. MultiSelect is off, so index 0 is the only
            // selection.
            if (lvFollowUps.SelectedItems.Count == 0)
                return;
            Util.EditRecord(RootObjectTypes.ScheduleMarker, (Guid)lvFollowUps.SelectedItems[0].Tag);
            FillList();
        }
    }
}
