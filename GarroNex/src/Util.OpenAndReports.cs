/*
 * Handles actions that the forms start: new quote and preventive maintenance work orders made from
 * a client or unit, error and database error messages, and opening email links, web links,
 * documents and stored files. Reports flow through a list tool: ReportFillList fills it, and
 * ReportHandleToolClickIsSummary and ReportHandleToolClick read its selected item, either
 * previewing a stored report, localized through LocalizeReport, or opening the designer. The drag
 * helpers decide what a drop may do and turn dropped files or links into assigned documents or
 * wiki text. All user text comes from the shared _ControlText lookup, and failures are written to
 * the shared log.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Text;
using System.Windows.Forms;
using DevExpress.XtraPrinting;
using DevExpress.XtraReports.UI;
using FirebirdSql.Data.FirebirdClient;
using GARRATO.GarroNex.BLL;
using Infragistics.Win;
using Infragistics.Win.UltraWinToolbars;

namespace GarroNex
{
	public partial class Util
	{
		/// <summary>
		/// Does nothing unless the source is a client. The selector opens with that client chosen;
		/// Cancel aborts, and a chosen template seeds the quote, otherwise a blank quote is made. A
		/// TrialException shows the restricted prompt instead. The client ID is then set to
		/// From.ID, whichever client the selector returned.
		/// </summary>
		public static void NewQuote(TypeAndID From)
		{
			if (From.RootObjectType != RootObjectTypes.Client)
				return;

			Workorder workorder = null;
			try
			{
				ClientSelector selector = new ClientSelector(WorkorderTypes.TemplateQuote);
				selector.SelectedClientID = From.ID;
				if (selector.ShowDialog() == DialogResult.Cancel)
					return;

				if (selector.SelectedTemplateID != Guid.Empty)
					workorder = Workorder.NewItem(selector.SelectedTemplateID, selector.SelectedClientID);
				else
					workorder = Workorder.NewItem(WorkorderTypes.Quote);
			}
			catch (TrialException)
			{
				PromptRestricted();
				return;
			}

			workorder.ClientID = From.ID;
			WorkorderForm form = new WorkorderForm();
			form.WorkorderToEdit = workorder;
			form.Show();
		}

		/// <summary>
		/// From a client, works like NewQuote but for preventive maintenance. From a unit, the
		/// selector starts on the unit's client, and the unit is put on the first work order item,
		/// so the new work order needs at least one item. Any other source type does nothing.
		/// </summary>
		public static void NewPM(TypeAndID From)
		{
			if (From.RootObjectType == RootObjectTypes.Client)
			{
				Workorder workorder = null;
				try
				{
					ClientSelector selector = new ClientSelector(WorkorderTypes.TemplatePreventiveMaintenance);
					selector.SelectedClientID = From.ID;
					if (selector.ShowDialog() == DialogResult.Cancel)
						return;

					if (selector.SelectedTemplateID != Guid.Empty)
						workorder = Workorder.NewItem(selector.SelectedTemplateID, selector.SelectedClientID);
					else
						workorder = Workorder.NewItem(WorkorderTypes.PreventiveMaintenance);
				}
				catch (TrialException)
				{
					PromptRestricted();
					return;
				}

				workorder.ClientID = From.ID;
				WorkorderForm form = new WorkorderForm();
				form.WorkorderToEdit = workorder;
				form.GoTo = RootObjectTypes.WorkorderPreventiveMaintenance;
				form.Show();
			}
			else if (From.RootObjectType == RootObjectTypes.Unit)
			{
				Unit unit = Unit.GetItemMRU(From.ID, false);
				Workorder workorder = null;
				try
				{
					ClientSelector selector = new ClientSelector(WorkorderTypes.TemplatePreventiveMaintenance);
					selector.SelectedClientID = unit.ClientID;
					if (selector.ShowDialog() == DialogResult.Cancel)
						return;

					if (selector.SelectedTemplateID != Guid.Empty)
						workorder = Workorder.NewItem(selector.SelectedTemplateID, selector.SelectedClientID);
					else
						workorder = Workorder.NewItem(WorkorderTypes.PreventiveMaintenance);
				}
				catch (TrialException)
				{
					PromptRestricted();
					return;
				}

				WorkorderItem item = workorder.WorkorderItems[0];
				item.UnitID = From.ID;
				workorder.ClientID = unit.ClientID;
				WorkorderForm form = new WorkorderForm();
				form.WorkorderToEdit = workorder;
				form.GoTo = RootObjectTypes.WorkorderPreventiveMaintenance;
				form.Show();
			}
		}

		/// <summary>
		/// Shows Where, the current working date and time and What in a copyable box, after logging
		/// Where and What.
		/// </summary>
		public static void Error(string Where, string What)
		{
			string message = string.Concat(new string[]
			{
				Where,
				global::A.W.A(160742),
				DBUtil.CurrentWorkingDateTime.ToString(),
				global::A.W.A(160749),
				What
			});
			log.Error(global::A.W.A(160780) + Where + global::A.W.A(13449) + What);
			CopyableMessageBox box = new CopyableMessageBox(message);
			box.ShowDialog();
			box.Dispose();
		}

		/// <summary>
		/// Shows a message only for one Firebird error number or SQL Server error 547, each
		/// followed by the driver's message. Any other inner exception is rethrown, and so is ex
		/// itself when it has no inner exception.
		/// </summary>
		public static void ReportSQLError(Exception ex)
		{
			if (ex.InnerException == null)
				throw ex;

			string message = "";
			FbException fbException = ex.InnerException as FbException;
			if (fbException != null)
			{
				bool handled = false;
				// The first matching error ends the scan; if none matches, the Firebird exception
				// is rethrown and no message appears.
				foreach (FbError error in fbException.Errors)
				{
					if (error.Number == 335544466)
					{
						if (log.IsDebugEnabled)
							log.Debug(global::A.W.A(160835), fbException);
						message = _ControlText.GetLocalizedText(global::A.W.A(160858)) + global::A.W.A(160915) + fbException.Message;
						handled = true;
						break;
					}
				}
				if (!handled)
					throw fbException;
			}
			else if (ex.InnerException is SqlException)
			{
				SqlException sqlException = (SqlException)ex.InnerException;
				if (sqlException.Number != 547)
					throw sqlException;
				log.Warn(global::A.W.A(161008), sqlException);
				message = _ControlText.GetLocalizedText(global::A.W.A(160858)) + global::A.W.A(160915) + sqlException.Message;
			}
			else
			{
				throw ex.InnerException;
			}

			MessageBox.Show(message, "", MessageBoxButtons.OK, MessageBoxIcon.Hand);
		}

		/// <summary>
		/// Gives the inverse unless the colour's channel sum beats the inverse's sum by 28 or more,
		/// which means a sum of 397 or more. Black (sum 0 against 765) and mid grey (128 each: 384
		/// against 381) both get white, while white (765 against 0) gets black.
		/// </summary>
		public static Color InvertColor(Color col)
		{
			int total = col.R + col.G + col.B;
			int red = 255 - col.R;
			int green = 255 - col.G;
			int blue = 255 - col.B;
			int invertedTotal = red + green + blue;
			if (total - invertedTotal < 28)
				return Color.White;
			return Color.FromArgb(red, green, blue);
		}

		public static void OpenEmailURL(object oUrl)
		{
			if (oUrl == null)
				return;
			string url = oUrl.ToString();
			if (url == "")
				return;

			try
			{
				// When the URL lacks the prefix (checked case-insensitively), the prefix is added
				// before the shell opens it.
				if (url.ToLower().StartsWith(global::A.W.A(161033)))
					Process.Start(url);
				else
					Process.Start(global::A.W.A(161033) + url);
			}
			catch (Exception e)
			{
				log.Error(global::A.W.A(161048), e);
				Error(global::A.W.A(161073), string.Concat(new string[]
				{
					_ControlText.GetLocalizedText(global::A.W.A(161108)),
					global::A.W.A(161161),
					e.Message,
					global::A.W.A(335),
					e.Source
				}));
			}
		}

		public static void OpenWebURL(object oUrl)
		{
			if (oUrl == null)
				return;
			string url = oUrl.ToString();
			if (url == "")
				return;

			try
			{
				// Either of two prefixes is accepted as is; any other URL gets the first one
				// added.
				if (url.ToLower().StartsWith(global::A.W.A(161190)))
					Process.Start(url);
				else if (url.ToLower().StartsWith(global::A.W.A(161207)))
					Process.Start(url);
				else
					Process.Start(global::A.W.A(161190) + url);
			}
			catch (Exception e)
			{
				log.Error(global::A.W.A(161222), e);
				Error(global::A.W.A(161243), string.Concat(new string[]
				{
					_ControlText.GetLocalizedText(global::A.W.A(161274)),
					global::A.W.A(161161),
					e.Message,
					global::A.W.A(335),
					e.Source
				}));
			}
		}

		/// <summary>
		/// Path.GetFileName strips any folders from the stored name, so the copy is written
		/// directly in TempFolder. An empty name, "." or ".." opens nothing.
		/// </summary>
		public static void OpenAyaFileAndUpdateWhenClosed(Guid AyaFileID)
		{
			AyaFile file = AyaFile.GetItem(AyaFileID);
			string fileName = Path.GetFileName(file.Name);
			if (string.IsNullOrEmpty(fileName) || fileName == "." || fileName == "..")
				return;
			string path = string.Concat(TempFolder, Path.DirectorySeparatorChar, fileName);
			file.WriteToDisk(TempFolder, fileName);
			Process.Start(path);

			// Without write permission the file is only opened, and the temporary copy stays on
			// disk.
			if (!AyaFile.CanWrite)
				return;

			WikiFileUpdatePrompt prompt = new WikiFileUpdatePrompt(fileName);
			// The edited bytes are read back only after OK, and only if the copy still exists.
			if (prompt.ShowDialog() == DialogResult.OK && File.Exists(path))
			{
				file.SetContent(File.ReadAllBytes(path));
				file.Save();
			}

			// Deletion errors are ignored, for example while another program still holds the file
			// open.
			try
			{
				File.Delete(path);
			}
			catch
			{
			}
		}

		/// <summary>
		/// The value is passed to the shell unchanged. A failure is logged and its message is
		/// shown.
		/// </summary>
		public static void OpenDocumentURL(object oUrl)
		{
			if (oUrl == null)
				return;
			string url = oUrl.ToString();
			if (url == "")
				return;

			try
			{
				Process.Start(url);
			}
			catch (Exception e)
			{
				log.Error(global::A.W.A(161323), e);
				MessageBox.Show(e.Message, _ControlText.GetLocalizedText(global::A.W.A(161354)));
			}
		}

		/// <summary>
		/// When shown, the watermark text is 72-point bold at half transparency (128) and drawn in
		/// front of the content; otherwise empty text removes it.
		/// </summary>
		internal static void SetWatermark(XtraReport report, bool showWatermark)
		{
			if (showWatermark)
			{
				report.Watermark.Text = global::A.W.A(161413);
				report.Watermark.Font = new Font(global::A.W.A(66413), 72f, FontStyle.Bold);
				report.Watermark.TextTransparency = 128;
				report.Watermark.ShowBehind = false;
			}
			else
			{
				report.Watermark.Text = "";
			}
		}

		/// <summary>
		/// Each active report goes in as an item keyed by its ID with its name as text; Tag 1 marks
		/// summary reports. When the right level exceeds 2, an entry is added for each non-empty
		/// key, and only the summary one carries Tag 1.
		/// </summary>
		public static void ReportFillList(ToolBase lTool, string ReportKeySummary, string ReportKeyDetailed)
		{
			ListTool list = (ListTool)lTool;
			list.ListToolItems.Clear();
			list.DisplayCheckmark = false;

			ReportPickList reports = ReportPickList.GetList(ReportKeySummary, ReportKeyDetailed, true);
			foreach (ReportPickList.ReportPickListInfo info in reports)
			{
				if (!info.Active)
					continue;
				ListToolItem item = list.ListToolItems.Insert(list.ListToolItems.Count, info.ID.ToString(), info.Name);
				if (info.IsSummary)
					item.Tag = 1;
			}

			if (AyaBizUtils.Right(global::A.W.A(8012)) > 2)
			{
				if (ReportKeySummary != "")
				{
					ListToolItem summaryItem = list.ListToolItems.Insert(list.ListToolItems.Count, global::A.W.A(161438), _ControlText.GetLocalizedText(global::A.W.A(161459)));
					summaryItem.Appearance.FontData.Italic = DefaultableBoolean.True;
					summaryItem.Tag = 1;
				}
				if (ReportKeyDetailed != "")
				{
					ListToolItem detailedItem = list.ListToolItems.Insert(list.ListToolItems.Count, global::A.W.A(161518), _ControlText.GetLocalizedText(global::A.W.A(161541)));
					detailedItem.Appearance.FontData.Italic = DefaultableBoolean.True;
				}
			}
		}

		/// <summary>
		/// True when the selected item has any Tag, so both summary reports and the summary entry
		/// that ReportFillList adds count.
		/// </summary>
		public static bool ReportHandleToolClickIsSummary(ToolBase lTool)
		{
			ListTool list = (ListTool)lTool;
			ListToolItem item = list.SelectedItem;
			return item.Tag != null;
		}

		/// <summary>
		/// Data that is not already a ReportDataSet is copied into one. Holding Shift, or picking
		/// the new-report entry, opens the designer. Preview always returns false; the designer
		/// returns whether changes were made, and a cancelled save-as dialog returns false.
		/// </summary>
		public static bool ReportHandleToolClick(ToolBase lTool, string ReportKey, object DataSource)
		{
			Cursor.Current = Cursors.WaitCursor;

			ReportDataSet dataSet = DataSource as ReportDataSet;
			if (dataSet == null)
			{
				ReportDataSetAdapter adapter = new ReportDataSetAdapter();
				dataSet = new ReportDataSet();
				adapter.Fill(dataSet, DataSource);
			}
			dataSet.LocaleTextTable = _ControlText;
			dataSet.DisplayName = ReportKey;

			bool design = (Control.ModifierKeys & Keys.Shift) != 0;

			ListTool list = (ListTool)lTool;
			ListToolItem item = list.SelectedItem;
			Report report;
			// Any other key must parse as a Guid, as the report items ReportFillList inserts do.
			if (item.Key.StartsWith(global::A.W.A(161602)))
			{
				ReportDesignerSaveAsDialog dialog = new ReportDesignerSaveAsDialog();
				dialog.SelectedName = _ControlText.GetLocalizedText(global::A.W.A(20629));
				dialog.ReportKey = ReportKey;
				if (dialog.ShowDialog() == DialogResult.Cancel)
				{
					dialog.Dispose();
					return false;
				}
				design = true;
				report = Report.NewItem();
				report.Name = dialog.SelectedName;
				report.ReportKey = ReportKey;
				dialog.Dispose();
			}
			else
			{
				report = Report.GetItem(new Guid(item.Key));
			}

			if (!design)
			{
				XtraReport xtraReport = new XtraReport();
				xtraReport.LoadLayout(report.GetReportContent());
				LocalizeReport(xtraReport);
				// A single table binds to the whole report. With several tables the dataset goes
				// only to the detail report band, and with no such band nothing is bound.
				if (dataSet.Tables.Count == 1)
				{
					xtraReport.DataSource = dataSet;
				}
				else
				{
					xtraReport.DataSource = null;
					DetailReportBand detailBand = xtraReport.Bands[BandKind.DetailReport] as DetailReportBand;
					if (detailBand != null)
						detailBand.DataSource = dataSet;
				}
				// Hides the preview command with value 25.
				xtraReport.PrintingSystem.SetCommandVisibility((PrintingSystemCommand)25, CommandVisibility.None);
				xtraReport.ScriptReferences = AyaBizUtils.GetBizObjectLibraryDllPaths();
				xtraReport.ShowPreviewDialog();
				return false;
			}

			ReportEditor2 editor = new ReportEditor2(report, dataSet);
			editor.ShowDialog();
			return editor.ChangesMade;
		}

		public static void LocalizeReport(XtraReport r)
		{
			foreach (Band band in r.Bands)
				LocalizeReportControl(band);
		}

		/// <summary>
		/// Text starting with the marker is replaced by its localized text, looked up after a
		/// marker string is removed. Child controls are handled recursively.
		/// </summary>
		public static void LocalizeReportControl(XRControl c)
		{
			if (c.Text.StartsWith(global::A.W.A(161609)))
				c.Text = _ControlText.GetLocalizedText(c.Text.Replace(global::A.W.A(73687), ""));

			foreach (XRControl child in c.Controls)
				LocalizeReportControl(child);
		}

		/// <summary>
		/// A file drop gives empty text and the specific format gives the text data; any other drop
		/// lists the formats present in a message box and returns a fixed string.
		/// </summary>
		public static string WikiDragDrop(DragEventArgs e, Guid RootObjectID)
		{
			if (e.Data.GetDataPresent(DataFormats.FileDrop))
				return "";

			if (e.Data.GetDataPresent(global::A.W.A(161614)))
				return e.Data.GetData(DataFormats.Text).ToString();

			string[] formats = e.Data.GetFormats(false);
			StringBuilder sb = new StringBuilder();
			sb.Append(global::A.W.A(161659));
			foreach (string format in formats)
				sb.Append(format + global::A.W.A(335));
			MessageBox.Show(sb.ToString());
			return global::A.W.A(161704);
		}

		/// <summary>
		/// File drops, Unicode text and the specific format are copied; anything else is refused.
		/// </summary>
		public static void WikiDragEnter(DragEventArgs e)
		{
			if (e.Data.GetDataPresent(DataFormats.FileDrop)
				|| e.Data.GetDataPresent(DataFormats.UnicodeText)
				|| e.Data.GetDataPresent(global::A.W.A(161614)))
			{
				e.Effect = DragDropEffects.Copy;
				return;
			}
			e.Effect = DragDropEffects.None;
		}

		public static void DragEnter(DragEventArgs e)
		{
			if (e.Data.GetDataPresent(DataFormats.FileDrop))
			{
				e.Effect = DragDropEffects.Link;
				return;
			}
			if (e.Data.GetDataPresent(global::A.W.A(161614)))
			{
				e.Effect = DragDropEffects.Link;
				return;
			}
			e.Effect = DragDropEffects.None;
		}

		/// <summary>
		/// Each dropped file adds one document, described by its file name with its full path as
		/// the URL. The specific format adds one document whose URL is the drop's text.
		/// </summary>
		public static void DragDrop(DragEventArgs e, AssignedDocs docs, RootObjectTypes RootObjectType, Guid RootObjectID, RootObjectTypes ExactObjectType)
		{
			if (e.Data.GetDataPresent(DataFormats.FileDrop))
			{
				string[] files = (string[])e.Data.GetData(DataFormats.FileDrop);
				if (files == null)
					return;
				foreach (string file in files)
				{
					AssignedDoc doc = docs.Add(RootObjectType, RootObjectID, ExactObjectType);
					doc.Description = Path.GetFileName(file);
					doc.URL = file;
				}
				return;
			}

			if (e.Data.GetDataPresent(global::A.W.A(161614)))
			{
				AssignedDoc doc = docs.Add(RootObjectType, RootObjectID, ExactObjectType);
				doc.Description = global::A.W.A(56758);
				doc.URL = e.Data.GetData(DataFormats.Text).ToString();
			}
		}
	}
}
