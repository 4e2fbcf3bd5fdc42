using System;

using System.Collections;


using System.Windows.Forms;

using System.Drawing;

using System.Drawing.Imaging;

using System.Data;

using System.Text;

using System.Reflection;



using GARRATO.GarroNex.BLL;

using GARRATO.WinForm.Controls;

using CSLA;

using log4net;



using Infragistics.Win;

using Infragistics.Win.Misc;

using Infragistics.Win.UltraWinToolbars;

using Infragistics.Win.UltraWinTabControl;

using Infragistics.Win.UltraWinEditors;

using Infragistics.Win.UltraWinGrid;

using Infragistics.Win.UltraWinTree;

using Infragistics.Win.UltraWinDock;

using Infragistics.Win.UltraWinExplorerBar;

using System.Globalization;



namespace GarroNex

{
	/// <summary>

	///Some utility and helper routines for GarroNex

	/// </summary>

	public partial class Util

	{

        #region General Controls



		public static bool ComboContainsGuid(UltraComboEditor cb, Guid SelectRecord)
		{


			foreach (ValueListItem v in cb.Items)
			{

				// Every item's DataValue must be a Guid; any other value, including null, throws
				// on the cast.
				if (((Guid)v.DataValue) == SelectRecord)
				{
					return true;
				}
			}
			return false;

		}
		public static void ComboRemoveFromListGuid(UltraComboEditor cb, Guid SelectRecord)
		{

			ValueListItem remove = null;

			foreach (ValueListItem v in cb.Items)
			{

				// Only the first matching item is removed; duplicates of the same Guid stay in the
				// list.
				if (((Guid)v.DataValue) == SelectRecord)
				{

					remove = v;
					break;

				}

			}

			if (remove != null)
			{

				cb.Items.Remove(remove);

			}

		}



		//Fill a combobox with an ID/Name list, optional current selection value
		/// <param name="Regional">Regional recors only show if they are in the active regions</param>
		public static void FillGZComboBoxWithNameIDList(string ObjectName, GZUltraComboEditor cb, bool SelectMode, System.Guid SelectRecord, bool Regional)
		{



			//If there's an existing list item value we'll preserve it for less lively list environments
			Guid existingrecord = Guid.Empty;

			// The "no selection" placeholder value must be skipped here, otherwise the Guid cast
			// below would fail.
			if ((cb.Value != null) && (cb.Value.ToString() != NoSelectionString))
			{

				try
				{
					existingrecord = (Guid)cb.Value;
				}
				catch (System.InvalidCastException icex)
				{
					// A non-Guid value is logged and treated as no existing record, so the list is
					// still rebuilt with nothing preselected.
					log.Error(global::A.W.A(158623), icex);
					existingrecord = Guid.Empty;

				}

			}


            // BeginUpdate and EndUpdate bracket the rebuild so the combo repaints once; an
            // exception before EndUpdate would leave it in update mode.
            cb.BeginUpdate();
			// The existing value is read before ClearList because clearing the items drops the
			// current selection.
			cb.ClearList();

			ValueListItem curselectitem = cb.EmptyValueListItem;


			// In select mode only the single requested record is added and SelectedItem is not
			// set.
			if (SelectMode)
			{

				//The current selection is an ID only so we need to retreive it separately

				if (SelectRecord != Guid.Empty)
				{

					try
					{
						NameFetcher vfnf = NameFetcher.GetItem(ObjectName, global::A.W.A(4183), SelectRecord);

						cb.Items.Add(SelectRecord, vfnf.RecordName);

					}
					catch (Exception ex)
					{


						log.Error(global::A.W.A(158863) + ObjectName + global::A.W.A(159015) + SelectRecord.ToString() + global::A.W.A(159024), ex);


					}

				}

			}
			else
			{

				//Produces the list according to type passed
				GenericNVList gl = GenericNVList.GetList(global::A.W.A(156300) + ObjectName, global::A.W.A(10003), global::A.W.A(10010), true, true, Regional);

				Boolean CurrentRecordInListFlag = false;

				//Disable sorting in the combo
				cb.SortStyle = ValueListSortStyle.None;

				foreach (DictionaryEntry de in gl.BindableList)
				{

					// Keys of the bindable list are Guid strings; a key that is not a valid Guid
					// makes the Guid constructor throw.
					Guid deid = new Guid(de.Key.ToString());

					// The previously chosen record is kept as the item to reselect, so a refill
					// does not lose the user's choice.
					if (deid == existingrecord)
					{
						CurrentRecordInListFlag = true;

						curselectitem = cb.Items.Add(deid, de.Value.ToString());
						continue;

					}




					cb.Items.Add(deid, de.Value.ToString());

				}

				//Re-enable sorting
				cb.SortStyle = ValueListSortStyle.Ascending;


				//IS THE EXISTING RECORD NOT IN THE LIST?  IF SO, FETCH IT AND ADD IT
				//IN SELECTED ITEM STATE
				if (existingrecord != Guid.Empty && !CurrentRecordInListFlag)
				{
					//Add the existing record to the combo as the selected item

					try
					{
						NameFetcher vfnf = NameFetcher.GetItem(ObjectName, global::A.W.A(4183), existingrecord);

						curselectitem = cb.Items.Add(existingrecord, vfnf.RecordName);

						curselectitem.Appearance.ForeColor = SystemColors.GrayText;

					}
					catch
					{
					}


				}




				//set the selected item
				cb.SelectedItem = curselectitem;



			}


            cb.EndUpdate();




		}



		#endregion




		#region CustomFields
		public static bool ShowCustomFields(string sObject)
		{

			ObjectCustomFields ocf = ObjectCustomFields.GetItems(sObject);

			// Returns true only when at least one custom field is visible; an empty set and an
			// all-hidden set both give false.
			if (ocf.Count == 0)
			{
				return false;
			}

			foreach (ObjectCustomField ocfitem in ocf)
			{

				if (ocfitem.Visible)
				{
					return true;
				}

			}


			return false;
		}


		public static bool PrepareCustomFieldsGrid(string sObject, UltraGrid Grid)
		{

			//un-match the caption and column header appearance
			Grid.DisplayLayout.CaptionAppearance.TextHAlign = HAlign.Left;

			Grid.DisplayLayout.CaptionAppearance.FontData.Bold = DefaultableBoolean.True;

			Grid.DisplayLayout.CaptionAppearance.ForeColor = SystemColors.ControlText;
			Grid.DisplayLayout.CaptionAppearance.BackColor = SystemColors.Control;

			// Caption styling is set before GridStyler, so GridStyler may override it.
			GridStyler(Grid);

			ObjectCustomFields ocf = ObjectCustomFields.GetItems(sObject);

			if (ocf.Count == 0)
			{
				return false;
			}

			//Are there any that are visible? If not then skip this fuss anyway.
			Boolean ShowAny = false;

			foreach (ObjectCustomField ocfitem in ocf)
			{
				if (!ocfitem.Visible)
				{
					continue;
				}
				ShowAny = true;
				break;
			}

			if (!ShowAny)
			{
				return false;
			}

			Grid.DisplayLayout.AutoFitStyle = AutoFitStyle.ExtendLastColumn;


			//create a data table and give it the needed column structure
			DataTable table = new DataTable();

			DataColumn t_fieldname = table.Columns.Add(global::A.W.A(9769), typeof(string));
			table.Columns.Add(global::A.W.A(159079), typeof(FormFieldDataTypes));
			DataColumn t_description = table.Columns.Add(global::A.W.A(159092), typeof(string));
			DataColumn t_value = table.Columns.Add(global::A.W.A(159103), typeof(object));




			foreach (ObjectCustomField ocfitem in ocf)
			{

				//Hide this if not visible
				if (!ocfitem.Visible)
				{

					continue;
				}

				// The hidden field name column is the key used later to find the business object
				// property by reflection; the description is localized.
				table.Rows.Add(new object[] { ocfitem.FieldName, ocfitem.FieldType, _ControlText.GetLocalizedText(sObject + global::A.W.A(159124) + ocfitem.FieldName), null });

			}


			Grid.DataSource = table;

			// Columns are looked up by the same names used when the table was built, so these
			// names must match the Columns.Add calls.
			Grid.DisplayLayout.Bands[0].Columns[global::A.W.A(9769)].Hidden = true;
			Grid.DisplayLayout.Bands[0].Columns[global::A.W.A(159079)].Hidden = true;
			Grid.DisplayLayout.Bands[0].Columns[global::A.W.A(159092)].CellActivation = Activation.Disabled;



			//BACK THE GRIDW WITH CORRECT CELL EDITOR

			//Fiest some sort of masking for date and time
			EditorWithMask em = new EditorWithMask();
			string DateMask = em.CalcDefaultDateMask(CultureInfo.CurrentCulture);
			string TimeMask = em.CalcDefaultTimeMask(CultureInfo.CurrentCulture);
			string DateTimeMask = DateMask + global::A.W.A(21020) + TimeMask;

			DefaultEditorOwnerSettings s = null;

			// Editors are assigned per row because each row holds a field of a different type in
			// the same value column.
			foreach (UltraGridRow ugr in Grid.Rows)
			{
				FormFieldDataTypes tyopV = (FormFieldDataTypes)ugr.Cells[global::A.W.A(159079)].Value;

				switch (tyopV)
				{

					//decimal
					case FormFieldDataTypes.Currency:
						s = new DefaultEditorOwnerSettings();
						s.DataType = typeof(decimal);
                        ugr.Cells[global::A.W.A(159103)].Editor = new EditorWithMask(new DefaultEditorOwner(s));
						break;

					//date
					case FormFieldDataTypes.DateOnly:
						s = new DefaultEditorOwnerSettings();
						s.DataType = typeof(DateTime);
						s.MaskInput = DateMask;
                        ugr.Cells[global::A.W.A(159103)].Editor = new DateTimeEditor(new DefaultEditorOwner(s));
						break;

					//datetime
					case FormFieldDataTypes.DateTime:
						s = new DefaultEditorOwnerSettings();
						s.DataType = typeof(DateTime);
						s.MaskInput = DateTimeMask;
                        ugr.Cells[global::A.W.A(159103)].Editor = new DateTimeEditor(new DefaultEditorOwner(s));
						break;

					//double
					case FormFieldDataTypes.Number:
						s = new DefaultEditorOwnerSettings();
						s.DataType = typeof(double);
                        ugr.Cells[global::A.W.A(159103)].Editor = new EditorWithMask(new DefaultEditorOwner(s));
						break;

					//time
					case FormFieldDataTypes.TimeOnly:
						s = new DefaultEditorOwnerSettings();
						s.DataType = typeof(DateTime);
						s.MaskInput = TimeMask;
                        ugr.Cells[global::A.W.A(159103)].Editor = new EditorWithMask(new DefaultEditorOwner(s));
						break;

					//string
					case FormFieldDataTypes.Text:
						//nothing needed to be done here
						break;
					//bool
					case FormFieldDataTypes.TrueFalse:
						s = new DefaultEditorOwnerSettings();
						s.DataType = typeof(bool);
						ugr.Cells[global::A.W.A(159103)].Editor = new CheckEditor(new DefaultEditorOwner(s));
						break;

					default:
						break;
				}
			}

			return true;


		}


		public static void GridToCustomFields(object BizObject, UltraGrid Grid)
		{
			try
			{

				//Copies the contents of the UltraGrid back to the corresponding object
				//using reflection

				//This depends on the UltraGrid having been prepared correctly from the table loaded/created in
				//the PrepareCustomFieldsGrid method
				//Should be easy but is more involved because the form is localizable and the u.i. items get tranlated
				//so that they read as expected for the language. The underlying programatic names for each field don't change
				//ever and this is the key for mapping between items.
				//So, this iterates the grid and lookis up the corresponsing programmatic name for the object from the data table
				//used to load the grid data, then it finds the corresponding reflection element for the bizobject and 
				//assigns it the new value



				foreach (UltraGridRow ugr in Grid.Rows)
				{

					// A DBNull cell gives an empty string here; a null cell value throws and is
					// handled by the catch below.
					string text_value = (ugr.Cells[global::A.W.A(159103)].Value).ToString();

					// Stored values are capped at 500 characters, so a longer entry is silently
					// truncated.
					if (text_value.Length > 500)
					{
						text_value = text_value.Substring(0, 500);
					}

					// Every value is assigned as a string, so each custom field property must
					// accept a string.
					BizObject.GetType().GetProperty((ugr.Cells[global::A.W.A(9769)].Value).ToString()).SetValue(BizObject, text_value, null);

				}

			}
			catch (System.NullReferenceException nre)
			{
				log.Error(global::A.W.A(159139), nre);

				DialogResult sysdia = MessageBox.Show(global::A.W.A(159176) + nre.Message);
			}

		}


		public static void GridFromCustomFields(object BizObject, UltraGrid Grid)
		{
			try
			{
				DataTable table = (DataTable)Grid.DataSource;

				foreach (DataRow dr in table.Rows)
				{


					//Reverse the procsss of assigning the  bizobject field to the UI data row
					object propval = null;

					// A field name with no matching property makes GetProperty return null, and
					// the call then throws a NullReferenceException caught below.
					propval = BizObject.GetType().GetProperty(dr[global::A.W.A(9769)].ToString()).GetValue(BizObject, null);

					if (null == propval)
					{
						// DataTable cells need DBNull rather than null for missing values.
						propval = DBNull.Value;
					}

					dr[global::A.W.A(159103)] = propval;
				}
			}
			catch (System.NullReferenceException nre)
			{
				log.Error(global::A.W.A(159215), nre);

				DialogResult sysdia = MessageBox.Show(global::A.W.A(159256) + nre.Message);

			}

		}
		#endregion






        #region New Grouped record edit handlers



        /// <summary>
		/// Edit the "related" record called either based on the NameValueListItem passed in (for example, a technician item is passed
		/// in for technician record editing requriements) or the type and id directly
		/// </summary>
        public static bool EditRecord(RootObjectTypes ObjectType, Guid ID)
        {
            return EditRecord(ObjectType, ID, null);
        }
        public static bool EditRecord(GridNameValueCellItem nvi)
        {

            // An empty ID or a non-record type means there is nothing to open, so false is
            // returned without an edit attempt.
            if (nvi.Value == Guid.Empty)
            { return false; }

            if (nvi.RootObjectType == RootObjectTypes.Nothing)
            {
                return false;
            }

            return EditRecord(nvi.RootObjectType, nvi.Value, null);

        }


        /// <summary>
        /// Edit the "related" record called either based on the NameValueListItem passed in (for example, a technician item is passed
        /// in for technician record editing requriements) or the type and id directly
        /// </summary>
        public static bool EditRecord(TypeAndID TID)
        {
            return EditRecord(TID.RootObjectType, TID.ID, null);
        }



        #endregion



		#region Grid broken rules error indicators
		public static void GridShowBrokenRulesErrorIcons(InitializeRowEventArgs e)
		{
			//Find broken rules items if they exist and mark the row accordingly
            if (e.Row.ListObject != null)
            {
                // The list object must derive from BusinessBase or the cast throws.
                if (!((BusinessBase)e.Row.ListObject).IsValid)
                {
                    e.Row.RowSelectorAppearance.Image = _ErrorIcon;
                }
                else
                {
                    e.Row.RowSelectorAppearance.Image = null;
                }
            }

		}
		public static void GridShowBrokenRulesToolTip(UIElementEventArgs e, System.Windows.Forms.ToolTip tipError)
		{
			//This must be called from the grid's ToolTipShowing event

			//First clear the display because it doesn't seem to go away on it's own (though the docs are unclear if it should)
			tipError.RemoveAll();


			//Is the element over the grid row?

			if (e.Element is Infragistics.Win.UltraWinGrid.RowSelectorUIElement)
			{

				//Cast it back to the correct type
				Infragistics.Win.UltraWinGrid.RowSelectorUIElement rowel = (Infragistics.Win.UltraWinGrid.RowSelectorUIElement)e.Element;

				//Does it have a real list object and is the list object invalid?

				if ((rowel.Row.ListObject != null) && (!((BusinessBase)rowel.Row.ListObject).IsValid))
				{

					//Data for tooltip
					tipError.InitialDelay = 0;


					//Get the broken rules (which are set by the object setting the text into the property
					//at the time of rule enforcement.  This works well because the Root object created for the
					//warning test is destroyed,  but the list objects here are persisting for the duration of the grid

					StringBuilder sbBrokenRulesText = new StringBuilder();

					// BrokenRulesText is split on '|' and each piece is passed through A(...)
					// before being appended; pieces are joined with no separator, so any spacing
					// must come from A's result.
					string brstmp = ((BusinessBase)rowel.Row.ListObject).BrokenRulesText;

                    string[] brarr = brstmp.Split('|');

					foreach (string s in brarr)
					{
						sbBrokenRulesText.Append(BrokenRuleMsg(s));
					}



					//Display it!
					tipError.SetToolTip(rowel.Control, sbBrokenRulesText.ToString());

				}





			}

		}


		#endregion



		#region AssignedDocs image
		//Accepts and sets the docs image to incomplete image--the "incompleteness" of the image being determined
		//by the indication to the routine
		public static void AssignedDocsSetImage(UltraToolbarsManager t, bool HasDocs)
		{

			t.BeginUpdate();


			if (!HasDocs)
			{


                // Without documents the toolbar shows a grey, crossed-out version of the same icon
                // at both sizes.
                t.Tools[global::A.W.A(4777)].SharedProps.AppearancesLarge.Appearance.Image = ImageIncomplete(global::A.B.Documents32);
                t.Tools[global::A.W.A(4777)].SharedProps.AppearancesSmall.Appearance.Image = ImageIncomplete(global::A.B.Documents16);

			}
			else
			{

                t.Tools[global::A.W.A(4777)].SharedProps.AppearancesLarge.Appearance.Image = global::A.B.Documents32;
                t.Tools[global::A.W.A(4777)].SharedProps.AppearancesSmall.Appearance.Image = global::A.B.Documents16;

			}


			t.EndUpdate();


		}
		#endregion	


		#region Image handling utilities
		public static Bitmap Flag(int ARGB)
		{
			//replaces black with the color specified in the ARGB value
			//the color is ARGB still image flags usually are 70% transparent color and the flag image isdrawn on top as black
			//so I just override it here

			Bitmap bmpout = global::A.B.FlagBlack16;

			// FromArgb(int) takes alpha from the top byte, so passing 0xFF0000 gives alpha 0 and
			// the flag pixels come out fully transparent.
			Color newcolor = Color.FromArgb(ARGB);
			//if it's black we just return the image as's pretty much what it looks like
			if (newcolor == Color.Black)
			{

				return bmpout;
			}

			int width = bmpout.Width;
			int height = bmpout.Height;

			//cycle through
			for (int i = 0; i < width; i++)
			{
				for (int j = 0; j < height; j++)
				{
					Color oldColor = bmpout.GetPixel(i, j);

					// Only pure black pixels that are not fully transparent are recoloured;
					// transparent black pixels stay transparent so the flag's outline keeps its
					// shape.
					if (oldColor.R == 0 && oldColor.G == 0 && oldColor.B == 0 && oldColor.A > 0)
					{
						bmpout.SetPixel(i, j, newcolor);
					}

				}
			}


			return bmpout;

		}



		//Utility routine to create a "past-tense" version of an image for the "changed" icon indicator
		public static Bitmap ImageIncomplete(System.Drawing.Image i)
		{

			// A copy of the image is converted, so the source image is not changed.
			Bitmap newBitmap = MakeGrayscale3(new Bitmap(i));

			//DRAW A CROSS OVER IT!! - flag for "incomplete"
			Graphics gfinal = Graphics.FromImage(newBitmap);
			// A 50% transparent black pen, 5 pixels wide, keeps the greyed image visible under the
			// cross.
			Pen ypen = new System.Drawing.Pen(Color.FromArgb(128, 0, 0, 0), 5.0F);


			// The cross is a single diagonal from the top-left corner to the bottom-right.
			gfinal.DrawLine(ypen, 0, 0, newBitmap.Width, newBitmap.Height);

			return newBitmap;
		}



		public static Bitmap MakeGrayscale3(Bitmap original)
		{
			//create a blank bitmap the same size as original
			Bitmap newBitmap = new Bitmap(original.Width, original.Height);

			//get a graphics object from the new image
			Graphics g = Graphics.FromImage(newBitmap);

			//create the grayscale ColorMatrix
			
			ColorMatrix colorMatrix = new ColorMatrix(
			   new float[][]
				  {
					  new float[] {.3f, .3f, .3f, 0, 0},
					  new float[] {.59f, .59f, .59f, 0, 0},
					  new float[] {.11f, .11f, .11f, 0, 0},
					  new float[] {0, 0, 0, 1, 0},
					  new float[] {0, 0, 0, 0, 1}
				  });

			//create some image attributes
			ImageAttributes attributes = new ImageAttributes();

			//set the color matrix attribute
			attributes.SetColorMatrix(colorMatrix);

			//draw the original image on the new image
			//using the grayscale color matrix
			g.DrawImage(original, new Rectangle(0, 0, original.Width, original.Height),
			   0, 0, original.Width, original.Height, GraphicsUnit.Pixel, attributes);

			//dispose the Graphics object
			g.Dispose();
			return newBitmap;
		}

		#endregion




	}
}
