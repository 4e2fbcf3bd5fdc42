using System;
using System.IO;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;

namespace GarroNex
{
    /// <summary>
    /// The wiki form's handlers that InitializeComponent subscribes and no file held: the toolbar
    /// click, dropping files on the page and the view formatting of the converted content.
    /// </summary>
    public partial class WikiInfoForm
    {
        private void toolbarsManager_ToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
        {
            string key = e.Tool.Key;
            if (key == A.W.A(5049))
                ProcessRecordAction(RecordActionType.DeleteAndExit);
            else if (key == A.W.A(5012))
                ProcessRecordAction(RecordActionType.SaveOnly);
            else if (key == A.W.A(1468))
            {
                RecordHistoryForm fm = new RecordHistoryForm(_Page.Creator, _Page.Modifier, _Page.Created, _Page.Modified);
                fm.ShowDialog();
                fm.Dispose();
            }
            else if (key == A.W.A(48816))
            {
                // Edit: the page opens again in edit mode and this view closes.
                if (!ProcessRecordAction(RecordActionType.PromptToSave))
                    return;
                Util.OpenWikiPage(_Page.ExactRootObjectType, _Page.RootObjectID, true);
                _PreviouslyClosedWithoutQuestion = true;
                Close();
            }
            else if (key == A.W.A(48764))
            {
                // Upload: attach files chosen in the file dialog.
                openFileDialog.Multiselect = true;
                openFileDialog.Filter = "";
                openFileDialog.FileName = "";
                if (openFileDialog.ShowDialog() == DialogResult.OK)
                    AttachFiles(openFileDialog.FileNames);
            }
            else if (key == A.W.A(4691))
            {
                if (printDialog.ShowDialog() == DialogResult.OK)
                    printDocument.Print();
            }
            else if (key == A.W.A(48853))
                printPreviewDialog.ShowDialog();
            else if (key == A.W.A(48906))
                pageSetupDialog.ShowDialog();
        }

        /// <summary>Files dropped on the page (view mode, with edit rights: see WikiPageForm_DragEnter) are attached to it.</summary>
        private void WikiInfoForm_DragDrop(object sender, DragEventArgs e)
        {
            if (_EditMode || _NoEditRights)
                return;
            if (!e.Data.GetDataPresent(DataFormats.FileDrop))
                return;
            AttachFiles((string[])e.Data.GetData(DataFormats.FileDrop));
        }

        /// <summary>Stores each file as a wiki file of the page and refreshes the attachment grid.</summary>
        private void AttachFiles(string[] files)
        {
            if (files == null)
                return;
            Cursor.Current = Cursors.WaitCursor;
            try
            {
                foreach (string f in files)
                {
                    if (!File.Exists(f))
                        continue;
                    AyaFile t = AyaFile.NewItem();
                    t.RootObjectID = _Page.ID;
                    t.RootObjectType = RootObjectTypes.WikiPage;
                    t.Name = Path.GetFileName(f);
                    t.FileType = AyaFileType.WikiFile;
                    using (FileStream s = File.OpenRead(f))
                        t.SetContent(s);
                    t.Save();
                }
            }
            catch (Exception anx)
            {
                MessageBox.Show(anx.Message);
            }
            finally
            {
                Cursor.Current = Cursors.Default;
            }
            gridAttachments.DataSource = AyaFileList.GetList(_Page.ID);
            InitializeGrid();
        }

        /// <summary>
        /// The content converted for view: the converter's RTF shown as it comes (FormatData marks
        /// the links once it is in the editor).
        /// </summary>
        private string FormatRtf(string rtf)
        {
            return rtf ?? "";
        }
    }
}
