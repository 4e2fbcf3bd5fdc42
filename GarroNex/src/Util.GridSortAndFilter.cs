using System;
using System.IO;
using System.Drawing;
using System.Resources;
using System.Text;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Xml;
using System.Xml.Schema;
using System.Xml.XPath;
using System.Xml.Xsl;
using System.Collections;
using GARRATO.GarroNex.BLL;
using Infragistics.Win;
using Infragistics.Win.UltraWinDock;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinExplorerBar;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinTabControl;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinTree;
using log4net;
using CSLA;
using System.IO.Compression;
namespace GarroNex
{
	#region Util Code
	public partial class Util
    {
        #region GetGridSortAndFilterXML
		/// <summary>
		/// Provides a grid xml string representing sorts and filters on a grid
		/// </summary>
		/// <param name="GridBand">UltraGridBand in the grid you want to get information from</param>
		/// <param name="bReverseSort">Decides if the first column sort is written opposite of actual</param>
		/// <param name="bFiltered">Output parameter to indicate if filters were enacted to change the view</param>
		/// <returns>xml string</returns>
		public static string GetGridSortAndFilterXML(UltraGridBand GridBand, bool bReverseSort, ref bool bFiltered)
		{
			// Builds the lvs document for a band: one z element per visible, non-private column in
			// on-screen order, then one fop element per column filter. bFiltered is set only when
			// the whole document is built; if anything throws, the caller's value is left as it
			// was.
			try
			{
				//begin state (a)
				StringBuilder aSB = new StringBuilder();
				StringWriter aSW = new StringWriter(aSB);
				XmlTextWriter aWriter = new XmlTextWriter(aSW);
				aWriter.Formatting = Formatting.Indented;
				aWriter.WriteStartDocument(true);
				aWriter.WriteStartElement("lvs");

				//for each column iterate through and identify zn and state			
				bool bGotFirstSort = false;
				int iMySortIndex = 0;
				// Walks visible positions 0..Count-1 and for each one scans every column for the
				// one at that position. This makes the z elements follow the on-screen order
				// rather than the band's column order, at the cost of a quadratic scan.
				while (iMySortIndex < GridBand.Columns.Count)
				{
					foreach (UltraGridColumn dcol in GridBand.Columns)
					{
						// A position held by a hidden or private column simply yields no z
						// element. The break moves on to the next position without looking at the
						// remaining columns.
						if (dcol.Header.VisiblePosition != iMySortIndex) continue;

						//skip if hidden!
						if (dcol.Hidden == true) break;

						//skip if private...
						if (PrivateColumns.Contains(dcol.Header.Caption)) break;

						//Get col data
						string sCol = dcol.Key.ToString().Replace("_", "").Replace(" ", ".");
						// A column's own SQL name attribute wins. Only when it is empty is a name
						// derived from the key.
						string sCustomCol = GetSqlColumnNameAttribute(dcol);
						if (sCustomCol != "") sCol = sCustomCol;
						else
						{
							// The key loses underscores and turns spaces into dots, e.g. "LI
							// OFFSITEWORK" becomes "LI.OFFSITEWORK". A few keys are then mapped to
							// fixed SQL names.
							switch (sCol)
							{
								case "ID":
									sCol = "UD.[ID]";
									break;
								case "Date":
									sCol = "LI.[CALCUATEDSTART]";
									break;
								case "ITEM.COMMENTS":
									sCol = "LI.[COMMENT]";
									break;
								case "LI.OFFSITEWORK":
									sCol = "LI.[ONSITE]";
									break;
							}
							//if first char is not '[' put it back in
							if (!sCol.StartsWith("[")) sCol = "[" + sCol;
							//add closing bracket after the table part unless an alias follows
							int yy = sCol.IndexOf(".");
							// Replace acts on every dot, not just the first. "LI.NAME" becomes
							// "[LI].NAME". When the character after the first dot is 'a', no
							// closing bracket is added at all.
							if (yy != -1 && sCol[yy + 1] != 'a')
								sCol = sCol.Replace(".", "].");
						}

						//begin element
						aWriter.WriteStartElement("z");
						//dump name, key, fixed state
						aWriter.WriteAttributeString("zn", sCol);
						aWriter.WriteAttributeString("k", dcol.Key);
						aWriter.WriteAttributeString("f", dcol.Header.Fixed == true ? "+" : "");
						aWriter.WriteAttributeString("w", dcol.Width.ToString());
						//sort state
						//_first_ by set to 1
						if (!bGotFirstSort)
						{
							// Only the first column written gets a "b" attribute. Columns after it
							// carry no sort state, whatever their indicators show.
							bGotFirstSort = true;
							if (bReverseSort == true)
							{
								// With bReverseSort, Descending gives "2" and anything else gives
								// "1". A column with no sort indicator counts as ascending here.
								if (dcol.Header.Column.SortIndicator == Infragistics.Win.UltraWinGrid.SortIndicator.Descending)
								{
									aWriter.WriteAttributeString("b", "2");
								}
								else
								{
									aWriter.WriteAttributeString("b", "1");
								}
							}
							else
							{
								// Without bReverseSort the mapping flips: Descending gives "1" and
								// anything else, including no indicator, gives "2".
								if (dcol.Header.Column.SortIndicator == Infragistics.Win.UltraWinGrid.SortIndicator.Descending)
								{
									aWriter.WriteAttributeString("b", "1");
								}
								else
								{
									aWriter.WriteAttributeString("b", "2");
								}
							}
						}//end if sort
						//end element
						aWriter.WriteEndElement();

						// Once the column at this position is written, the rest of the columns are
						// not checked.
						break;
					}//end foreach for current row being sorted for
					// The position advances even when no column claimed it, so the loop always
					// ends after Count passes.
					iMySortIndex += 1;
				}//end while for incrementing row sort index
				#region FILTERS
				//-------------filters ----------------------
				Hashtable gbHash = new Hashtable();
				string sh = "";
				bool bAnyFilter = false;
				foreach (Infragistics.Win.UltraWinGrid.ColumnFilter filter in GridBand.ColumnFilters)
				{
					// An fop element is written for every column filter that has conditions, even
					// if every condition is later skipped. In that case the fop element is empty.
					if (filter.FilterConditions.Count != 0)
					{
						aWriter.WriteStartElement("fop");
						aWriter.WriteAttributeString("op", filter.LogicalOperator.ToString());
						aWriter.WriteAttributeString("k", filter.Column.Key);
						ArrayList conditionsCopy = new ArrayList();
						foreach (Infragistics.Win.UltraWinGrid.FilterCondition c in filter.FilterConditions)
							conditionsCopy.Add(c);
						foreach (Infragistics.Win.UltraWinGrid.FilterCondition condition in conditionsCopy)
						{
							if (condition.CompareValue != null)
							{
								if (condition.CompareValue.GetType() == typeof(UltraGridColumn))
								{
									//a column reference can't be used as a filter value
									string msg = String.Format(_ControlText.GetLocalizedText("gridFilterInvalidConditionMessageX"), ((UltraGridColumn)condition.CompareValue).Header.Caption);
									MessageBox.Show(msg);
									filter.FilterConditions.Remove(condition);
									continue;
								}
							}
							//regular expression conditions are not supported
							if (condition.ComparisionOperator == Infragistics.Win.UltraWinGrid.FilterComparisionOperator.Match || condition.ComparisionOperator == Infragistics.Win.UltraWinGrid.FilterComparisionOperator.DoesNotMatch)
								continue;
							//just to be sure not to the same conditions over and over.
							sh = condition.Column.Key.ToString() + condition.ComparisionOperator.ToString();
							if (condition.CompareValue != null)
								sh += condition.CompareValue;

							if (!gbHash.ContainsKey(sh))
							{
								// These checks come after the dedup lookup but before the key is
								// stored. A skipped condition is therefore checked again if it
								// recurs.
								if (PrivateColumns.Contains(condition.Column.Key.ToString())) continue;
								//This custom column is invalid
								if (GetSqlColumnNameAttribute(filter.Column) == "1")
									continue;

								gbHash[sh] = 1;
								//Filter condition
								aWriter.WriteStartElement("fcond");
								// bFiltered becomes true only when at least one fcond element is
								// actually written.
								bAnyFilter = true;
								//Operator
								aWriter.WriteAttributeString("fop", condition.ComparisionOperator.ToString());

								#region get compareValue and CompareColumnName
								// Boolean columns take three paths: a null or DBNull value, a true
								// boolean with an equality operator, and everything else.
								if (condition.Column.DataType.ToString() == "System.Boolean")
								{
									if (condition.CompareValue == null || condition.CompareValue == System.DBNull.Value)
									{
										string sColumnName = GetSqlColumnNameAttribute(filter.Column);
										if (sColumnName != "")
										{
											aWriter.WriteAttributeString("zn", sColumnName);
											aWriter.WriteAttributeString("n", "");
											// These SQL columns are sent as int so the server
											// compares them as numbers. All other columns are sent
											// as string.
											switch (sColumnName)
											{
												case "UD.[EMAILREMINDERDAYSBEFORE]":
												case "UD.[USERID]":
												case "UD.[LOCATIONID]":
												case "UD.[DAYSREMIND]":
													aWriter.WriteAttributeString("t", typeof(int).ToString());
													break;
												default:
													aWriter.WriteAttributeString("t", typeof(string).ToString());
													break;
											}
											aWriter.WriteAttributeString("v", "");
										}
										else
										{
											aWriter.WriteAttributeString("zn", GetSqlValueColumnNameAttribute(filter.Column));
											aWriter.WriteAttributeString("n", "");
											aWriter.WriteAttributeString("t", "System.Boolean");
											aWriter.WriteAttributeString("v", "");
										}
									}
									else if ((condition.CompareValue).GetType().ToString() == "System.Boolean" &&
										(condition.ComparisionOperator == Infragistics.Win.UltraWinGrid.FilterComparisionOperator.Match ||
										condition.ComparisionOperator == Infragistics.Win.UltraWinGrid.FilterComparisionOperator.Equals ||
										condition.ComparisionOperator == Infragistics.Win.UltraWinGrid.FilterComparisionOperator.NotEquals))
									{
										object dbv = condition.CompareValue;
										string sqlColName = GetSqlValueColumnNameAttribute(filter.Column);
										if (sqlColName == "")
										{
											sqlColName = condition.Column.Key.ToString().Replace("_", "").Replace(" ", ".");
											if (!sqlColName.StartsWith("["))
												sqlColName = "[" + sqlColName;
											int tt = sqlColName.IndexOf(".");
											if (tt != -1 && sqlColName[tt + 1] != 'a')
												sqlColName = sqlColName.Replace(".", "].");
										}
										aWriter.WriteAttributeString("zn", sqlColName);
										aWriter.WriteAttributeString("n", Convert.ToString(condition.CompareValue));
										aWriter.WriteAttributeString("t", "System.Boolean");
										// The value goes out upper-cased and wrapped in brackets.
										aWriter.WriteAttributeString("v", "[" + dbv.ToString().ToUpper() + "]");
									}
									else
									{
										//special filter
										string s = GetSqlColumnNameAttribute(filter.Column);
										aWriter.WriteAttributeString("zn", s);
										switch (s)
										{
											case "UD.[EMAILREMINDERDAYSBEFORE]":
											case "UD.[USERID]":
											case "UD.[LOCATIONID]":
											case "UD.[DAYSREMIND]":
												aWriter.WriteAttributeString("t", typeof(int).ToString());
												break;
											default:
												aWriter.WriteAttributeString("t", typeof(string).ToString());
												break;
										}
										aWriter.WriteAttributeString("n", condition.CompareValue.ToString());
										if (condition.CompareValue == null || condition.CompareValue == System.DBNull.Value || condition.CompareValue.ToString() == "")
											aWriter.WriteAttributeString("v", "");
										else
											aWriter.WriteAttributeString("v", condition.CompareValue.ToString());
									}
								}
								else
								{
                                    // zn - the sql column name in the where statement (what gets searched) 
                                    // k - the grid column key
                                    // t - datatype for the code on the other end to know which datatype is used
                                    // v - the value that should be used to compare
                                    string sqlColName = GetSqlColumnNameAttribute(condition.Column);
                                    // Same name derivation as for the z elements, plus extra
                                    // handling for names that start with "UD.".
                                    if (sqlColName == "")
                                    {
                                        sqlColName = condition.Column.Key.ToString().Replace("_", "").Replace(" ", ".");
                                        switch (sqlColName)
                                        {
                                            case "ID":
                                                sqlColName = "UD.[ID]";
                                                break;
                                            case "Date":
                                                sqlColName = "LI.[CALCUATEDSTART]";
                                                break;
                                            case "ITEM.COMMENTS":
                                                sqlColName = "LI.[COMMENT]";
                                                break;
                                            case "LI.OFFSITEWORK":
                                                sqlColName = "LI.[ONSITE]";
                                                break;
                                        }
                                        if (sqlColName.IndexOf("UD.") == 0 && sqlColName.IndexOf("[") == -1)
                                            sqlColName = sqlColName.Replace("UD.", "UD.[") + "]";
                                        //if first char is not '[' put it back in
                                        if (!sqlColName.StartsWith("[")) sqlColName = "[" + sqlColName;
                                        //add closing bracket after the table part unless an alias follows
                                        int yy = sqlColName.IndexOf(".");
                                        if (yy != -1 && sqlColName[yy + 1] != 'a')
                                            sqlColName = sqlColName.Replace(".", "].");
                                    }
                                    aWriter.WriteAttributeString("zn", sqlColName);
                                    aWriter.WriteAttributeString("k", condition.Column.Key);

                                    // Enum columns are tagged "System.Enum" rather than their own
                                    // type name, so the server needs only one enum case.
                                    if (condition.Column.DataType.BaseType == typeof(System.Enum))
                                        aWriter.WriteAttributeString("t", "System.Enum");
                                    else
                                        aWriter.WriteAttributeString("t", condition.Column.DataType.ToString());

                                    aWriter.WriteAttributeString("n", "");
                                    // Null, DBNull and empty text all go out as v="".
                                    if (condition.CompareValue != null && condition.CompareValue != System.DBNull.Value && !(condition.CompareValue.ToString() == ""))
                                    {
                                        if (condition.Column.DataType.BaseType == typeof(System.Enum))
                                        {
                                            // The grid shows localized enum text. That text is
                                            // mapped back to its key and converted, and when no
                                            // key is found the shown text is sent as is.
                                            string key = _ControlText.GetLocalizedTextKey(condition.Column.DataType.Name, condition.CompareValue.ToString());
                                            if (key != "")
                                                aWriter.WriteAttributeString("v", (AyaEnumConverter.Convert(key)).ToString());
                                            else
                                                aWriter.WriteAttributeString("v", condition.CompareValue.ToString());
                                        }
                                        else
                                        {
                                            aWriter.WriteAttributeString("v", condition.CompareValue.ToString());
                                        }
                                    }
                                    else
                                        aWriter.WriteAttributeString("v", "");
                                }
								#endregion

								//Finish the element 
								aWriter.WriteEndElement();
							}
						}
						// Closes the fop element opened for this column filter.
						aWriter.WriteEndElement();
					}
				}//end foreach
				#endregion
				//End the sort/state XML string
				aWriter.WriteEndElement();
				aWriter.WriteEndDocument();
				// Closing the writer leaves the text in aSB, which is read after this.
				aSW.Close();
				bFiltered = bAnyFilter;
								
				return aSB.ToString();
			}//general try catch
			catch (System.Exception e)
			{
				// The original exception is logged here. The caller gets a new exception that
				// carries only its message.
				log.Error("Util.DumpGridSettings", e);
				throw new System.Exception("Internal error: " + e.Message);
			}
		}

		#endregion GetGridSortAndFilterXML


        #region GridStyler
        /// <summary>
        /// Assign standard styles to a grid
        /// </summary>
        /// <param name="Grid"></param>
		public static void GridStyler(UltraGrid Grid)
		{
			//Style the row appearance to alternating honeydew for easier reading
			Grid.DisplayLayout.Override.RowAlternateAppearance.BackColor = Color.Honeydew;

			// set the header style to default.
			Grid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.Default;

			// Themed element alpha for our caption.
			Grid.DisplayLayout.CaptionAppearance.ThemedElementAlpha = Alpha.UseAlphaLevel;

			// Align the text inside our caption text to the left.
			Grid.DisplayLayout.CaptionAppearance.TextHAlign = Infragistics.Win.HAlign.Left;

			// Make the text bold.
			Grid.DisplayLayout.CaptionAppearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True;

			// Set our foreground color to the control text color.
			Grid.DisplayLayout.CaptionAppearance.ForeColor = SystemColors.ControlText;

			// Set the background color.
			Grid.DisplayLayout.CaptionAppearance.BackColor = SystemColors.Control;
			Grid.DisplayLayout.CaptionAppearance.BackColor = Color.Honeydew;

			// Set the border style of our caption
			Grid.DisplayLayout.CaptionAppearance.BorderAlpha = Infragistics.Win.Alpha.Transparent;
			Grid.DisplayLayout.CaptionAppearance.BorderColor = Color.Black;

			// Themed element alpha for our header elements.
			Grid.DisplayLayout.Override.HeaderAppearance.ThemedElementAlpha = Alpha.UseAlphaLevel;

			// Set the border style of our header elements.
			Grid.DisplayLayout.Override.HeaderAppearance.BorderAlpha = Infragistics.Win.Alpha.Transparent;
			Grid.DisplayLayout.Override.HeaderAppearance.BorderColor = Color.Black;            
		}
		#endregion


        #region PrepareGrid
        /// <summary>
        /// ExternalSortSingle lets one column at a time show a sort indicator on header click, but
        /// the grid does not reorder rows itself. Sorting is left to the code that rebuilds the
        /// list, for example from the "b" attribute above.
        /// </summary>
        public static void PrepareGrid(UltraGrid Grid)
		{
			// Must run after the layout exists, because it sets properties on DisplayLayout.
			Grid.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.ExternalSortSingle;
			Grid.DisplayLayout.CaptionAppearance.TextHAlign = Infragistics.Win.HAlign.Left;
		}
		#endregion

		#region SetTextColumnsNullable
		/// <summary>
		/// Set all string columns in all bands of the grid to use an empty string for null
		/// </summary>
		public static void SetTextColumnsNullable(UltraGrid Grid)
		{
			// Only bands and columns present at the time of the call are changed. Columns added
			// later keep their default null handling.
			foreach(UltraGridBand uband in Grid.DisplayLayout.Bands)
			{
				foreach(UltraGridColumn ucol in uband.Columns)
				{
					// Only columns typed exactly as string are changed. Other types keep their own
					// null handling.
					if (ucol.DataType != typeof(string)) continue;
					// An emptied cell then stores an empty string instead of null.
					ucol.Nullable = Infragistics.Win.UltraWinGrid.Nullable.EmptyString;
				}
			}
		}
        #endregion

    }//eoc
	#endregion
}
