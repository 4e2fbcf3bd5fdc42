/*
 * Part of the static Util helper class for Windows Forms screens built on Infragistics controls
 * and business objects that derive from the CSLA BusinessBase type. SetCustomFilters is called
 * before a grid column's filter drop-down opens. It adds preset filter items to the drop-down, and
 * which items it adds depends on the column's data type. BindField and BrokenRuleFeedback handle
 * data binding and show validation errors next to controls. Both broken-rule routines and the
 * prompt dialogs read their text through _ControlText.GetLocalizedText, so keys and comma- or
 * pipe-separated rule strings are resolved through the same lookup. The combo helpers come in
 * Begin/End pairs and must be called in that order around code that fills a combo.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinEditors;
using CSLA;
using GARRATO.GarroNex.BLL;
using System.Windows.Forms;
using System.Drawing;
using GARRATO.WinForm.Controls;
namespace GarroNex
{
    public partial class Util
    {

        /// <summary>
        /// Adds smart filter options to grid columns
        /// </summary>
        /// <param name="e"></param>
        public static void SetCustomFilters(BeforeRowFilterDropDownEventArgs e)
        {
            // Sorting is turned on first, for every data type, before any items are inserted.
            e.ValueList.SortStyle = ValueListSortStyle.Ascending;
            // The Guid test compares the type name string, which matches the same columns as
            // typeof(Guid); Guid columns therefore get the same preset items as string columns.
            if (e.Column.DataType == typeof(string) || e.Column.DataType.ToString() == "System.Guid")
            {
                //private comparer custom filters dont get overwritten, this fails gracefully
                if (!(e.Column.SortComparer is AYStringToIntComparer))
                {
                    // Columns whose SortComparer is an AYStringToIntComparer skip this block and
                    // get no extra string items. The six items below use fixed positions 0 to 5,
                    // so they keep the order written here. Each item's ColumnFilter is its data
                    // value, and the grid applies that filter when the item is picked. This first
                    // filter has one condition: less-than-or-equal to the empty string.
                    ColumnFilter fNotNullOrEmpty = new ColumnFilter(e.Column, FilterLogicalOperator.And);
                    fNotNullOrEmpty.FilterConditions.Add(FilterComparisionOperator.LessThanOrEqualTo, "");
                    ValueListItem vNotNullOrEmpty = e.ValueList.ValueListItems.Insert(0, fNotNullOrEmpty, "Not no empty");

                    // This filter has two conditions joined by And: greater-than-or-equal to null,
                    // and less-than-or-equal to the empty string.
                    ColumnFilter fNotEmpty = new ColumnFilter(e.Column, FilterLogicalOperator.And);
                    FilterCondition cEqNull = fNotEmpty.FilterConditions.Add(FilterComparisionOperator.GreaterThanOrEqualTo, null);
                    FilterCondition cEqEmpty = fNotEmpty.FilterConditions.Add(FilterComparisionOperator.LessThanOrEqualTo, "");
                    ValueListItem vNotEmpty = e.ValueList.ValueListItems.Insert(1, fNotEmpty, "Not empty");

                    // This filter has one condition: greater-than-or-equal to null.
                    ColumnFilter fNotEqNull = new ColumnFilter(e.Column, FilterLogicalOperator.And);
                    FilterCondition cNotEqNull = fNotEqNull.FilterConditions.Add(FilterComparisionOperator.GreaterThanOrEqualTo, null);
                    e.ValueList.ValueListItems.Insert(2, fNotEqNull, "Not is null");

                    // This filter has one condition: less-than-or-equal to null.
                    ColumnFilter fNotNull = new ColumnFilter(e.Column, FilterLogicalOperator.And);
                    fNotNull.FilterConditions.Add(FilterComparisionOperator.LessThanOrEqualTo, null);
                    ValueListItem vNotNull = e.ValueList.ValueListItems.Insert(3, fNotNull, "Not null");

                    // This filter is built from the same two And-joined conditions as the one at
                    // position 1; only its label and position differ.
                    ColumnFilter fOrFilter = new ColumnFilter(e.Column, FilterLogicalOperator.And);
                    FilterCondition cOrNull = fOrFilter.FilterConditions.Add(FilterComparisionOperator.GreaterThanOrEqualTo, null);
                    fOrFilter.FilterConditions.Add(FilterComparisionOperator.LessThanOrEqualTo, "");
                    ValueListItem vOrFilter = e.ValueList.ValueListItems.Insert(4, fOrFilter, "Not (null OR empty)");

                    // This filter also uses the two And-joined null and empty-string conditions,
                    // and it is placed at position 5.
                    ColumnFilter fAndFilter = new ColumnFilter(e.Column, FilterLogicalOperator.And);
                    FilterCondition cAndNull = fAndFilter.FilterConditions.Add(FilterComparisionOperator.GreaterThanOrEqualTo, null);
                    FilterCondition cAndEmpty = fAndFilter.FilterConditions.Add(FilterComparisionOperator.LessThanOrEqualTo, "");
                    ValueListItem vAndFilter = e.ValueList.ValueListItems.Insert(5, fAndFilter, "Not null and not empty");
                }
            }
            else if (e.Column.DataType == typeof(System.DateTime) || e.Column.DataType == typeof(System.Object))
            {
                // A column gets no date presets when GetSqlColumnNameAttribute returns an empty
                // string for it, and the method returns here without adding anything. Each preset
                // below holds a LetSQLDoItFilterCondition with a Custom operator and a token
                // string, and its display text is "SQL Filter: " followed by a localized label.
                if (Util.GetSqlColumnNameAttribute(e.Column) == "")
                {
                    return;
                }
                // Every date preset is inserted at index 0, so each one pushes the earlier ones
                // down. In collection order, the last one inserted (Yesterday) ends up first and
                // this first one (This week) ends up last in the block.
                ColumnFilter fThisWeek = new ColumnFilter(e.Column, FilterLogicalOperator.And);
                fThisWeek.FilterConditions.Add(new LetSQLDoItFilterCondition(e.Column, FilterComparisionOperator.Custom, "Thisweek"));
                ValueListItem vThisWeek = e.ValueList.ValueListItems.Insert(0, fThisWeek, "SQL Filter: " + Util._ControlText.GetLocalizedText("This_week") + "");

                ColumnFilter fLastWeek = new ColumnFilter(e.Column, FilterLogicalOperator.And);
                fLastWeek.FilterConditions.Add(new LetSQLDoItFilterCondition(e.Column, FilterComparisionOperator.Custom, "Lastweek"));
                ValueListItem vLastWeek = e.ValueList.ValueListItems.Insert(0, fLastWeek, "SQL Filter: " + Util._ControlText.GetLocalizedText("Last_week") + "");

                ColumnFilter fLast15Days = new ColumnFilter(e.Column, FilterLogicalOperator.And);
                // The token "Rel1" is paired with the label key "15_days"; the token and the label
                // come from two separate strings.
                fLast15Days.FilterConditions.Add(new LetSQLDoItFilterCondition(e.Column, FilterComparisionOperator.Custom, "Rel1"));
                e.ValueList.ValueListItems.Insert(0, fLast15Days, "SQL Filter: " + Util._ControlText.GetLocalizedText("15_days") + "");

                ColumnFilter f15DaysNext = new ColumnFilter(e.Column, FilterLogicalOperator.And);
                // The token "Rel5" is paired with the label key "Last_15_days".
                f15DaysNext.FilterConditions.Add(new LetSQLDoItFilterCondition(e.Column, FilterComparisionOperator.Custom, "Rel5"));
                ValueListItem v1DaysNext = e.ValueList.ValueListItems.Insert(0, f15DaysNext, "SQL Filter: " + Util._ControlText.GetLocalizedText("Last_15_days") + "");

                ColumnFilter fLast90Days = new ColumnFilter(e.Column, FilterLogicalOperator.And);
                fLast90Days.FilterConditions.Add(new LetSQLDoItFilterCondition(e.Column, FilterComparisionOperator.Custom, "NTLast90Days"));
                e.ValueList.ValueListItems.Insert(0, fLast90Days, "SQL Filter: " + Util._ControlText.GetLocalizedText("Last_90_days") + "");


                ColumnFilter fNextYear = new ColumnFilter(e.Column, FilterLogicalOperator.And);
                fNextYear.FilterConditions.Add(new LetSQLDoItFilterCondition(e.Column, FilterComparisionOperator.Custom, "NextYear"));
                e.ValueList.ValueListItems.Insert(0, fNextYear, "SQL Filter: " + Util._ControlText.GetLocalizedText("Next_year") + "");


                ColumnFilter fThisYear = new ColumnFilter(e.Column, FilterLogicalOperator.And);
                fThisYear.FilterConditions.Add(new LetSQLDoItFilterCondition(e.Column, FilterComparisionOperator.Custom, "Thisyear"));
                ValueListItem vThisYear = e.ValueList.ValueListItems.Insert(0, fThisYear, "SQL Filter: " + Util._ControlText.GetLocalizedText("This_year") + "");

                ColumnFilter fLastYear = new ColumnFilter(e.Column, FilterLogicalOperator.And);
                fLastYear.FilterConditions.Add(new LetSQLDoItFilterCondition(e.Column, FilterComparisionOperator.Custom, "Lastyear"));
                e.ValueList.ValueListItems.Insert(0, fLastYear, "SQL Filter: " + Util._ControlText.GetLocalizedText("Last_year") + "");


                ColumnFilter fNextQuarter = new ColumnFilter(e.Column, FilterLogicalOperator.And);
                fNextQuarter.FilterConditions.Add(new LetSQLDoItFilterCondition(e.Column, FilterComparisionOperator.Custom, "NextQuarter"));
                e.ValueList.ValueListItems.Insert(0, fNextQuarter, "SQL Filter: " + Util._ControlText.GetLocalizedText("Next_quarter") + "");

                ColumnFilter fThisQuarter = new ColumnFilter(e.Column, FilterLogicalOperator.And);
                fThisQuarter.FilterConditions.Add(new LetSQLDoItFilterCondition(e.Column, FilterComparisionOperator.Custom, "Thisquarter"));
                e.ValueList.ValueListItems.Insert(0, fThisQuarter, "SQL Filter: " + Util._ControlText.GetLocalizedText("This_quarter") + "");

                ColumnFilter fLastQuarter = new ColumnFilter(e.Column, FilterLogicalOperator.And);
                fLastQuarter.FilterConditions.Add(new LetSQLDoItFilterCondition(e.Column, FilterComparisionOperator.Custom, "Lastquarter"));
                e.ValueList.ValueListItems.Insert(0, fLastQuarter, "SQL Filter: " + Util._ControlText.GetLocalizedText("Last_quarter") + "");

                ColumnFilter fnextmonth = new ColumnFilter(e.Column, FilterLogicalOperator.And);
                fnextmonth.FilterConditions.Add(new LetSQLDoItFilterCondition(e.Column, FilterComparisionOperator.Custom, "Nextmonth"));
                e.ValueList.ValueListItems.Insert(0, fnextmonth, "SQL Filter: " + Util._ControlText.GetLocalizedText("next_month") + "");


                ColumnFilter fThisMonth = new ColumnFilter(e.Column, FilterLogicalOperator.And);
                fThisMonth.FilterConditions.Add(new LetSQLDoItFilterCondition(e.Column, FilterComparisionOperator.Custom, "Thismonth"));
                ValueListItem vThisMonth = e.ValueList.ValueListItems.Insert(0, fThisMonth, "SQL Filter: " + Util._ControlText.GetLocalizedText("This_month") + "");

                ColumnFilter fLastMonth = new ColumnFilter(e.Column, FilterLogicalOperator.And);
                fLastMonth.FilterConditions.Add(new LetSQLDoItFilterCondition(e.Column, FilterComparisionOperator.Custom, "Lastmonth"));
                e.ValueList.ValueListItems.Insert(0, fLastMonth, "SQL Filter: " + Util._ControlText.GetLocalizedText("Last_month") + "");


                ColumnFilter fTomorrow = new ColumnFilter(e.Column, FilterLogicalOperator.And);
                fTomorrow.FilterConditions.Add(new LetSQLDoItFilterCondition(e.Column, FilterComparisionOperator.Custom, "Tomorrow"));
                e.ValueList.ValueListItems.Insert(0, fTomorrow, "SQL Filter: " + Util._ControlText.GetLocalizedText("Tomorrow") + "");

                ColumnFilter fToday = new ColumnFilter(e.Column, FilterLogicalOperator.And);
                fToday.FilterConditions.Add(new LetSQLDoItFilterCondition(e.Column, FilterComparisionOperator.Custom, "Today"));
                ValueListItem vToday = e.ValueList.ValueListItems.Insert(0, fToday, "SQL Filter: " + Util._ControlText.GetLocalizedText("Today") + "");

                ColumnFilter fYesterday = new ColumnFilter(e.Column, FilterLogicalOperator.And);
                fYesterday.FilterConditions.Add(new LetSQLDoItFilterCondition(e.Column, FilterComparisionOperator.Custom, "Yesterday"));
                // After this insert, the collection starts with Yesterday, Today, Tomorrow, Last
                // month, This month and Next month, and the earlier presets follow in reverse
                // order of insertion.
                ValueListItem vYesterday = e.ValueList.ValueListItems.Insert(0, fYesterday, "SQL Filter: " + Util._ControlText.GetLocalizedText("Yesterday") + "");

            }
            else if (e.Column.DataType == typeof(decimal) || e.Column.DataType == typeof(int) || e.Column.DataType == typeof(long))
            {
                // Numeric columns (decimal, int and long) get three items at positions 0, 1 and 2,
                // each comparing the cell to the integer 0. In order they use LessThan, Equals and
                // GreaterThan. Columns of any other data type get no presets at all, apart from
                // the sort style set above.
                ColumnFilter fgt0 = new ColumnFilter(e.Column, FilterLogicalOperator.And);
                FilterCondition cgt0 = fgt0.FilterConditions.Add(FilterComparisionOperator.LessThan, 0);
                ValueListItem vgt0 = e.ValueList.ValueListItems.Insert(0, fgt0, "Less than 0");

                ColumnFilter filt0 = new ColumnFilter(e.Column, FilterLogicalOperator.And);
                FilterCondition cilt0 = filt0.FilterConditions.Add(FilterComparisionOperator.Equals, 0);
                ValueListItem vilt0 = e.ValueList.ValueListItems.Insert(1, filt0, "Equal 0");

                ColumnFilter fne0 = new ColumnFilter(e.Column, FilterLogicalOperator.And);
                FilterCondition cne0 = fne0.FilterConditions.Add(FilterComparisionOperator.GreaterThan, 0);
                ValueListItem vne0 = e.ValueList.ValueListItems.Insert(2, fne0, "Greater than 0");
            }

        }
        #region Bind Objects support

        /// <summary>
        /// free bound data to control
        /// unbinds an existing binding that is bound to propertyName if such exists
        /// </summary>
        /// <param name="control">Control to bind</param>
        /// <param name="propertyName">Property to bind</param>
        /// <param name="dataSource">Dataobject containing dataMember to bind to</param>
        /// <param name="dataMember">Object containing the property to bind to</param>
        public static void BindField(System.Windows.Forms.Control control, string propertyName, object dataSource, string dataMember)
        {
            // The loop walks backwards so that removing a binding does not shift the bindings it
            // has not checked yet. For example, with bindings to "Text" at indexes 0 and 2, i=2
            // removes one, i=1 is skipped, and i=0 removes the other. Once the loop finishes, no
            // binding for propertyName is left, so the Add below cannot collide with an existing
            // one.
            for (int i = control.DataBindings.Count - 1; i >= 0; i--)
            {
                Binding b = control.DataBindings[i];
                if (b.PropertyName == propertyName)
                {
                    control.DataBindings.Remove(b);
                }
            }
            // The new binding connects propertyName on the control to dataMember on dataSource.
            control.DataBindings.Add(propertyName, dataSource, dataMember);
        }


        #endregion //Bind Objects support
        #region BrokenRules support

        /// <summary>
        /// Go through the properties of a given control and check them for conntrol/property/rules feedback
        /// </summary>
        /// <param name="ctl"></param>
        /// <param name="Obj"></param>
        /// <param name="EP"></param>
        public static void BrokenRuleFeedback(System.Windows.Forms.Control ctl, BusinessBase Obj, System.Windows.Forms.ErrorProvider EP)
        {

            // For each binding on the control, this looks up the broken rule for the bound field
            // and puts its localized text on the control through the ErrorProvider. SetError
            // replaces the control's previous error text, so when a control has several bindings,
            // the last binding's message is the one that stays.
            foreach (Binding b in ctl.DataBindings)
            {
                string msg = BrokenRuleMsg(Obj.GetBrokenRulesCollection().get_RuleForProperty(b.BindingMemberInfo.BindingField).Description);
                EP.SetError(ctl, msg);
            }
            // The method then recurses depth-first through the child controls, so one call on a
            // form or container covers every nested bound control against the same business
            // object.
            foreach (System.Windows.Forms.Control c in ctl.Controls)
                BrokenRuleFeedback(c, Obj, EP);

        }

        //localize msg
        private static string BrokenRuleMsg(string sValue)
        {
            // Null and empty descriptions are returned unchanged and are not localized.
            if (sValue == null) return null;
            if (sValue == "") return "";
            // The first comma-separated part is a localization key for a format string. Each
            // remaining part is also a key, and its localized text becomes a format argument.
            string[] brokenRuleDataItem = sValue.Split(',');

            // The argument array has one slot fewer than the number of parts. A description with
            // no commas gives an empty array, and its localized text is returned as it is.
            object[] LocalizedOjbectArray = new object[brokenRuleDataItem.GetLength(0) - 1];
            for (int i = 1; i < brokenRuleDataItem.GetLength(0); i++)
                LocalizedOjbectArray[i - 1] = _ControlText.GetLocalizedText(brokenRuleDataItem[i]);

            // For example, "KeyA,KeyB,KeyC" becomes String.Format(text(KeyA), text(KeyB),
            // text(KeyC)). If the format string uses a placeholder index equal to or above the
            // number of arguments, String.Format throws a FormatException.
            return String.Format(_ControlText.GetLocalizedText(brokenRuleDataItem[0]), LocalizedOjbectArray);


        }
        //localized entire brokenrule collection (to be called from obj.faultexceptions and should cover save/delete
        public static string BrokenRuleCollectionLocalizer(string BrokenRuleCollection)
        {

            StringBuilder sb = new StringBuilder();

            // The input holds several rule descriptions separated by '|'. It must not be null,
            // because Split is called on it directly.
            string[] brokenRuleDataItem = BrokenRuleCollection.Split('|');

            foreach (string s in brokenRuleDataItem)
            {
                sb.Append(BrokenRuleMsg(s));
                // Each rule is followed by CRLF, so the result ends with a trailing line break. An
                // empty segment, such as one between "||", adds a blank line. For example, "A|B,C"
                // gives text(A) + CRLF + Format(text(B), text(C)) + CRLF.
                sb.Append("\r\n");
            }
            return sb.ToString();


        }

        #endregion //BrokenRules support

        #region Ultra Grid support

        /// <summary>
        /// Goes through every band in the grid's layout and hides the fixed list of internal
        /// columns wherever they appear.
        /// </summary>
        public static void GridHideEditableBizObjectInternalFields(UltraGrid Grid)
        {
            foreach (UltraGridBand ub in Grid.DisplayLayout.Bands)
            {
                // Each column is checked with Exists before the name indexer is used, so a band
                // without that column is skipped and no lookup of a missing key is made.
                if (ub.Columns.Exists("TenantGuid")) ub.Columns["TenantGuid"].Hidden = true;
                if (ub.Columns.Exists("Deleted")) ub.Columns["Deleted"].Hidden = true;
                if (ub.Columns.Exists("ID")) ub.Columns["ID"].Hidden = true;
                if (ub.Columns.Exists("ConcurrencyID")) ub.Columns["ConcurrencyID"].Hidden = true;

                if (ub.Columns.Exists("NameValuePairs")) ub.Columns["NameValuePairs"].Hidden = true;
                if (ub.Columns.Exists("Notify")) ub.Columns["Notify"].Hidden = true;
                if (ub.Columns.Exists("Serialized")) ub.Columns["Serialized"].Hidden = true;


            }

        }

        /// <summary>
        /// Flag to tell the row click to know what action was performed not just row clicked
        /// </summary>
        /// <param name="Grid"></param>
        /// <param name="e"></param>
        /// <returns></returns>
        public static GridNameValueCellItem NameValueButtonRightClicked(UltraGrid Grid, MouseEventArgs e)
        {
            //Discover if the cell that was right clicked contained the button
            if (e.Button == MouseButtons.Right)
            {
                // e.X and e.Y are used as coordinates for the grid layout's UI element. This works
                // when the mouse event comes from the grid itself.
                Point p = new Point(e.X, e.Y);
                // ElementFromPoint gives the innermost UI element under the mouse, and GetAncestor
                // then climbs from it to an enclosing cell button element.
                UIElement element = Grid.DisplayLayout.UIElement.ElementFromPoint(p);
                UIElement resultElement = null;
                //Validate (note unsure what the practical differences between these tests are other than susceptiblity to runtime exceptions)
                if (element != null)
                {
                    resultElement = element.GetAncestor(typeof(CellButtonUIElement));
                    if (resultElement != null && resultElement.GetType() == typeof(CellButtonUIElement))
                    {
                        // The cell value's runtime type must be exactly GridNameValueCellItem,
                        // because the test uses type equality and so excludes subclasses. That
                        // object is returned, and callers can tell a button click from a plain row
                        // click by it.
                        if (((UltraGridCell)resultElement.SelectableItem).Value.GetType() == typeof(GridNameValueCellItem))
                        {
                            return (GridNameValueCellItem)((UltraGridCell)resultElement.SelectableItem).Value;
                        }
                    }
                }
            }
            // Null is returned for any non-right button, for a point outside a cell button, or for
            // a button cell holding some other value type.
            return null;
        }


        #endregion //Ultra Grid support

        #region Prompt support

        /// <summary>
        /// The Prompt for save dialog
        /// </summary>
        /// <returns></returns>
        public static DialogResult PromptForSave()
        {
            // The caption is empty, so the message itself carries all the text. Button3 makes
            // Cancel the default choice, so pressing Enter cancels. The caller acts on the
            // DialogResult it gets back.
            DialogResult res = MessageBox.Show(_ControlText.GetLocalizedText("UnsavedChangesPromptAreYouSure"), "", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button3);
            return res;
        }

        public static DialogResult PromptForBrokenRulesCancelSave()
        {
            // The buttons are Yes/No with No as the default, so pressing Enter gives
            // DialogResult.No.
            DialogResult res = MessageBox.Show(_ControlText.GetLocalizedText("BrokenRulesRevertToPreviousValues"), "", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2);
            return res;
        }
        /// <summary>
        /// The Prompt for delete dialog
        /// </summary>
        /// <returns></returns>
        public static DialogResult PromptForDelete()
        {
            // This is the same Yes/No/Cancel layout as PromptForSave, again with Cancel as the
            // default, but it uses the general delete message key.
            DialogResult res = MessageBox.Show(_ControlText.GetLocalizedText("PromptforDelete"), "", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button3);
            return res;
        }


        /// <summary>
        /// The Prompt for Workorder Delete dialog
        /// </summary>
        /// <returns></returns>
        public static DialogResult PromptForDeleteWorkorder()
        {
            // This is the same layout as PromptForDelete, but it uses a message key specific to
            // work orders.
            DialogResult res = MessageBox.Show(_ControlText.GetLocalizedText("WorkorderPromptforDelete"), "", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button3);
            return res;
        }

        /// <summary>
        /// Prompts for a generic save question with a LocaleKey provided for custom message
        /// </summary>
        /// <param name="LocaleKey"></param>
        /// <returns></returns>
        public static DialogResult PromptYesNoCancelFromLocaleKey(string LocaleKey)
        {
            // The caller supplies the localization key, and the dialog has Yes/No/Cancel buttons
            // with Cancel as the default.
            DialogResult res = MessageBox.Show(_ControlText.GetLocalizedText(LocaleKey), "", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button3);
            return res;
        }

        /// <summary>
        /// Prompts for a generic save question with a LocaleKey provided for custom message
        /// </summary>
        /// <param name="LocaleKey"></param>
        /// <returns></returns>
        public static DialogResult PromptYesNoFromLocaleKey(string LocaleKey)
        {
            // The caller supplies the localization key, and the dialog has Yes/No buttons with No
            // as the default.
            DialogResult res = MessageBox.Show(_ControlText.GetLocalizedText(LocaleKey), "", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2);
            return res;
        }

        /// <summary>
        /// Prompt an OK only generic warning with localekey
        /// </summary>
        /// <param name="LocaleKey"></param>
        /// <param name="ic"></param>
        public static void PromptWithIconOKOnlyFromLocaleKey(string LocaleKey, MessageBoxIcon ic)
        {
            // This is an informational box with only an OK button, so the caller has nothing to
            // branch on and no value is returned.
            MessageBox.Show(_ControlText.GetLocalizedText(LocaleKey), "", MessageBoxButtons.OK, ic);
        }

        /// <summary>
        /// In this overload the localized text is used as a format string, and sExtraInfo is put
        /// into its {0} placeholder.
        /// </summary>
        public static void PromptWithIconOKOnlyFromLocaleKey(string LocaleKey, string sExtraInfo, MessageBoxIcon ic)
        {
            DialogResult res = MessageBox.Show(String.Format(_ControlText.GetLocalizedText(LocaleKey), sExtraInfo), "", MessageBoxButtons.OK, ic);
        }

        /// <summary>
        /// Prompt an administrator only warning
        /// </summary>
        public static void PromptAdministratorOnly()
        {
            // This uses the Hand icon with only an OK button.
            MessageBox.Show(_ControlText.GetLocalizedText("AdministratorOnly"), "", MessageBoxButtons.OK, MessageBoxIcon.Hand);
        }

        /// <summary>
        /// Shows the localized restricted-database message with the Asterisk icon and only an OK
        /// button.
        /// </summary>
        public static void PromptRestricted()
        {
            DialogResult res = MessageBox.Show(_ControlText.GetLocalizedText("RestrictedDatabase"), "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
        }

        /// <summary>
        /// The checks run from cheapest to most costly. The Lite flag and the empty-Guid tests
        /// return before the InClientRegion lookup is made. The warning appears only when the user
        /// is found to be outside the client's region.
        /// </summary>
        public static void ShowSchedTechOutsideRegionWarning(Guid UserID, Guid ClientID)
        {
            //Nothing to do for home version
            if (AyaBizUtils.Lite)
                return;

            //Shouldn't happen but safeguard
            if (UserID == Guid.Empty)
                return;

            //Shouldn't happen but safeguard
            if (ClientID == Guid.Empty)
                return;

            if (AyaBizUtils.InClientRegion(ClientID, UserID))
                return;


            PromptWithIconOKOnlyFromLocaleKey("SelectTechOutsideClientRegionInfo", MessageBoxIcon.Exclamation);

        }

        #endregion //Prompt support

        #region Combos

        //used when building a combo/valuelist to speed it up and avoid possible display problems
        public static void ComboBeginUpdate(GARRATO.WinForm.Controls.GZUltraComboEditor cb)
        {
            // Sorting is switched off while items are added, and ComboEndUpdate switches it back
            // on. The two calls must be paired so that updates resume.
            cb.BeginUpdate();
            cb.SortStyle = Infragistics.Win.ValueListSortStyle.None;

        }
        public static void ComboEndUpdate(GARRATO.WinForm.Controls.GZUltraComboEditor cb)
        {
            // Ascending sort is restored before EndUpdate, so the list is sorted before updates
            // resume.
            cb.SortStyle = Infragistics.Win.ValueListSortStyle.Ascending;
            cb.EndUpdate();

        }
        /// <summary>
        /// This overload and the next one do the same Begin/End work as the GZUltraComboEditor
        /// pair, but for a plain UltraComboEditor.
        /// </summary>
        public static void ComboBeginUpdate(Infragistics.Win.UltraWinEditors.UltraComboEditor cb)
        {
            cb.BeginUpdate();
            cb.SortStyle = Infragistics.Win.ValueListSortStyle.None;

        }
        public static void ComboEndUpdate(Infragistics.Win.UltraWinEditors.UltraComboEditor cb)
        {
            cb.SortStyle = Infragistics.Win.ValueListSortStyle.Ascending;
            cb.EndUpdate();

        }


        /// <summary>
        /// Selects the first item whose data value equals the given Guid. If no item matches, the
        /// current selection is left as it was.
        /// </summary>
        public static void ComboSelectGuid(Infragistics.Win.UltraWinEditors.UltraComboEditor cb, Guid SelectRecord)
        {
            foreach (ValueListItem vli in cb.Items)
            {
                // Each item's DataValue must hold a boxed Guid. Any other value, including null,
                // makes the cast throw an exception.
                if ((Guid)vli.DataValue == SelectRecord)
                {
                    cb.SelectedItem = vli;
                    break;
                }
            }

        }

        #endregion
    }
}
