/*
 * Translates WinForms and Infragistics UI text through the shared _ControlText dictionary, and
 * saves, restores and restyles UltraGrid column layouts. The Localize overloads walk explorer-bar
 * groups, their items and tree nodes. Any key or text that starts with the marker string from
 * A.W.A(73687) is replaced by the dictionary entry for the rest of that string.
 * LocalizeInfragistics overrides the grid and toolbar libraries' own built-in strings. Grid
 * layouts pass through the static _GridLayouts table: the Save methods write a band's sort and
 * filter XML into it, and the Fetch methods either replay its ViewOrder rows onto a band or, for
 * band 0, load a per-user layout record from UIGridLayout instead. The column helpers find the
 * leftmost visible column, which drives sorting and the scroll tip, and map grid columns to SQL
 * names through SqlColumnNameAttribute.
 */
using System;
using System.IO;
using System.Globalization;
using System.Drawing;
using System.Data;
using System.Windows.Forms;
using System.ComponentModel;
using System.Security.Cryptography;
using System.Reflection;

using GARRATO.Profile;
using GARRATO.GarroNex.BLL;
using Infragistics.Shared;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinExplorerBar;
using Infragistics.Win.UltraWinTree;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinTabControl;
using DevExpress.XtraReports.UI;

using log4net;
using System.Data.OleDb;






namespace GarroNex
{
    public partial class Util
    {
        //====================================================================================================
        // 翻译相关

        #region 翻译相关

        /// 调用字典，动态翻译控件
        public static void Localize(UltraExplorerBar Bar)
        {
            // The bar's view style and theme setting come from the shared _eBarStyle and
            // _tButtonUseTheme fields, so every bar passed here gets the same look before any text
            // is changed.
            Bar.ViewStyle = _eBarStyle;
            Bar.UseOsThemes = _tButtonUseTheme;

            foreach (UltraExplorerBarGroup group in Bar.Groups)
            {
                // A group is translated only when its Key, not its Text, starts with the marker.
                // Replace strips every occurrence of the marker, and the remainder is the
                // dictionary key; for example, a key of marker + "Orders" looks up "Orders".
                if (group.Key.StartsWith(global::A.W.A(73687)))
                {
                    group.Text = _ControlText.GetLocalizedText(group.Key.Replace(global::A.W.A(73687), ""));
                }

                // Container groups host ordinary controls instead of items, so each hosted control
                // is handed to the Control overload of Localize and the group's item list is not
                // visited. The group's own text is still translated above for both kinds.
                if (group.Settings.Style == GroupStyle.ControlContainer)
                {
                    foreach (Control control in group.Container.Controls)
                    {
                        Localize(control);
                    }
                }
                else
                {
                    foreach (UltraExplorerBarItem item in group.Items)
                    {
                        // Items follow the same rule as groups: only keys carrying the marker are
                        // translated, and all other items keep their existing text.
                        if (item.Key.StartsWith(global::A.W.A(73687)))
                        {
                            item.Text =
                                _ControlText.GetLocalizedText(item.Key.Replace(global::A.W.A(73687), ""));
                        }
                    }
                }
            }
        }

        // 遍历树节点，翻译树节点文本
        public static void Localize(UltraTreeNode t)
        {
            // Recurses depth first over the children of t; t itself is never translated. Unlike
            // the explorer bar, the marker is read from node.Text. A node without the marker is
            // left as it is, but its children are still visited.
            foreach (UltraTreeNode node in t.Nodes)
            {
                if (node.Text.StartsWith(global::A.W.A(73687)))
                {
                    node.Text = _ControlText.GetLocalizedText(node.Text.Replace(global::A.W.A(73687), ""));
                }

                Localize(node);
            }
        }

        public static String GetBizObjectLocaleKey(Object BizObject)
        {
            try
            {
                // Reads, through reflection, the property whose name comes from A.W.A(92107), so
                // any business object type can supply its own key. Types without that property
                // fall back to their ToString.
                PropertyInfo pi = BizObject.GetType().GetProperty(global::A.W.A(92107));
                if (pi == null)
                    return BizObject.ToString();

                // ToString is applied to the property value before the null check, so a null
                // property value raises NullReferenceException here. That exception is handled by
                // the catch below, and the method then returns BizObject.ToString at the end.
                Object pv = pi.GetValue(BizObject, null).ToString();
                if (pv != null)
                    return pv.ToString();

                // 否则作为默认值
                return BizObject.ToString();
            }
            catch (NullReferenceException ex)
            {
                // The failure is both logged and shown in a message box, and execution continues
                // to the ToString fallback. Only NullReferenceException is caught, so other
                // reflection errors reach the caller.
                log.Error(global::A.W.A(149192), ex);

                DialogResult result = MessageBox.Show(global::A.W.A(149235) + ex.Message);
            }
            return BizObject.ToString();
        }

        // 翻译Infragistics控件
        public static void LocalizeInfragistics()
        {
            //====================FOR Infragistics.Win.UltraWinGrid====================
            ResourceCustomizer RC = Infragistics.Win.UltraWinGrid.Resources.Customizer;

            // 翻译grid中的提示文本
            RC.SetCustomizedString(global::A.W.A(149280), _ControlText.GetLocalizedText(global::A.W.A(149349)));
            // Each call maps one of the grid library's resource names (first argument) to the
            // dictionary text for a lookup key (second argument). The customizer belongs to the
            // grid library as a whole, so the override is not tied to one grid instance.
            RC.SetCustomizedString(global::A.W.A(149434), _ControlText.GetLocalizedText(global::A.W.A(149483)));
            RC.SetCustomizedString(global::A.W.A(149548), _ControlText.GetLocalizedText(global::A.W.A(149605)));
            RC.SetCustomizedString(global::A.W.A(149678), _ControlText.GetLocalizedText(global::A.W.A(149735)));
            RC.SetCustomizedString(global::A.W.A(149808), _ControlText.GetLocalizedText(global::A.W.A(149875)));
            RC.SetCustomizedString(global::A.W.A(149958), _ControlText.GetLocalizedText(global::A.W.A(150007)));
            RC.SetCustomizedString(global::A.W.A(150072), _ControlText.GetLocalizedText(global::A.W.A(150119)));
            RC.SetCustomizedString(global::A.W.A(150182), _ControlText.GetLocalizedText(global::A.W.A(150233)));
            RC.SetCustomizedString(global::A.W.A(150300), _ControlText.GetLocalizedText(global::A.W.A(150351)));
            RC.SetCustomizedString(global::A.W.A(150418), _ControlText.GetLocalizedText(global::A.W.A(150475)));
            RC.SetCustomizedString(global::A.W.A(150548), _ControlText.GetLocalizedText(global::A.W.A(150619)));
            RC.SetCustomizedString(global::A.W.A(150706), _ControlText.GetLocalizedText(global::A.W.A(150779)));
            RC.SetCustomizedString(global::A.W.A(150868), _ControlText.GetLocalizedText(global::A.W.A(150921)));
            RC.SetCustomizedString(global::A.W.A(150990), _ControlText.GetLocalizedText(global::A.W.A(54502)));
            RC.SetCustomizedString(global::A.W.A(151039), _ControlText.GetLocalizedText(global::A.W.A(151094)));
            RC.SetCustomizedString(global::A.W.A(151165), _ControlText.GetLocalizedText(global::A.W.A(151220)));
            RC.SetCustomizedString(global::A.W.A(151291), _ControlText.GetLocalizedText(global::A.W.A(151338)));
            RC.SetCustomizedString(global::A.W.A(151401), _ControlText.GetLocalizedText(global::A.W.A(151458)));
            RC.SetCustomizedString(global::A.W.A(151531), _ControlText.GetLocalizedText(global::A.W.A(151606)));
            RC.SetCustomizedString(global::A.W.A(151697), _ControlText.GetLocalizedText(global::A.W.A(151748)));
            RC.SetCustomizedString(global::A.W.A(151815), _ControlText.GetLocalizedText(global::A.W.A(151884)));
            RC.SetCustomizedString(global::A.W.A(151969), _ControlText.GetLocalizedText(global::A.W.A(152012)));
            RC.SetCustomizedString(global::A.W.A(152071), _ControlText.GetLocalizedText(global::A.W.A(152116)));
            RC.SetCustomizedString(global::A.W.A(152177), _ControlText.GetLocalizedText(global::A.W.A(152238)));
            RC.SetCustomizedString(global::A.W.A(152315), _ControlText.GetLocalizedText(global::A.W.A(152368)));
            RC.SetCustomizedString(global::A.W.A(152437), _ControlText.GetLocalizedText(global::A.W.A(152476)));
            RC.SetCustomizedString(global::A.W.A(152531), _ControlText.GetLocalizedText(global::A.W.A(152584)));
            RC.SetCustomizedString(global::A.W.A(152653), _ControlText.GetLocalizedText(global::A.W.A(152696)));
            // Two different grid resource names are mapped to the same dictionary key,
            // A.W.A(152696), so both show one translated text.
            RC.SetCustomizedString(global::A.W.A(152739), _ControlText.GetLocalizedText(global::A.W.A(152696)));

            //====================FOR Infragistics.Win.UltraWinToolbars====================
            RC = Infragistics.Win.UltraWinToolbars.Resources.Customizer;

            // 翻译toolbar中的提示文本
            RC.SetCustomizedString(global::A.W.A(152788), _ControlText.GetLocalizedText(global::A.W.A(152821)));
            // RC now points at the toolbar library's customizer, and the pairs below follow the
            // same resource-name-to-dictionary-key pattern for toolbar strings.
            RC.SetCustomizedString(global::A.W.A(152876), _ControlText.GetLocalizedText(global::A.W.A(152895)));
            RC.SetCustomizedString(global::A.W.A(152936), _ControlText.GetLocalizedText(global::A.W.A(152961)));
            RC.SetCustomizedString(global::A.W.A(153008), _ControlText.GetLocalizedText(global::A.W.A(153047)));
            RC.SetCustomizedString(global::A.W.A(153108), _ControlText.GetLocalizedText(global::A.W.A(153157)));
            RC.SetCustomizedString(global::A.W.A(153228), _ControlText.GetLocalizedText(global::A.W.A(153273)));
            RC.SetCustomizedString(global::A.W.A(153340), _ControlText.GetLocalizedText(global::A.W.A(153405)));
            RC.SetCustomizedString(global::A.W.A(153492), _ControlText.GetLocalizedText(global::A.W.A(153545)));
            RC.SetCustomizedString(global::A.W.A(153620), _ControlText.GetLocalizedText(global::A.W.A(153657)));
            RC.SetCustomizedString(global::A.W.A(153716), _ControlText.GetLocalizedText(global::A.W.A(153753)));
            RC.SetCustomizedString(global::A.W.A(153812), _ControlText.GetLocalizedText(global::A.W.A(153875)));
            RC.SetCustomizedString(global::A.W.A(153960), _ControlText.GetLocalizedText(global::A.W.A(154049)));
            RC.SetCustomizedString(global::A.W.A(154160), _ControlText.GetLocalizedText(global::A.W.A(154231)));
            RC.SetCustomizedString(global::A.W.A(154324), _ControlText.GetLocalizedText(global::A.W.A(154415)));
            RC.SetCustomizedString(global::A.W.A(154528), _ControlText.GetLocalizedText(global::A.W.A(154593)));
            RC.SetCustomizedString(global::A.W.A(154680), _ControlText.GetLocalizedText(global::A.W.A(154723)));
            RC.SetCustomizedString(global::A.W.A(154788), _ControlText.GetLocalizedText(global::A.W.A(154855)));
            RC.SetCustomizedString(global::A.W.A(154944), _ControlText.GetLocalizedText(global::A.W.A(155017)));
            RC.SetCustomizedString(global::A.W.A(155112), _ControlText.GetLocalizedText(global::A.W.A(155193)));
            RC.SetCustomizedString(global::A.W.A(155296), _ControlText.GetLocalizedText(global::A.W.A(155385)));
            RC.SetCustomizedString(global::A.W.A(155496), _ControlText.GetLocalizedText(global::A.W.A(155577)));
            RC.SetCustomizedString(global::A.W.A(155680), _ControlText.GetLocalizedText(global::A.W.A(155737)));

        }

        // 计算本地化的日期时间掩码模板
        public static String LocaleDateTimeMask()
        {
            CultureInfo CI = CultureInfo.CurrentCulture;

            // The DateTimeEditor is created only to compute the library's default masks for the
            // current culture and is never attached to a control.
            DateTimeEditor TempDTE = new DateTimeEditor();

            String DateMask = TempDTE.CalcDefaultDateMask(CI);
            String TimeMask = TempDTE.CalcDefaultTimeMask(CI);

            // When the culture's short and long time patterns differ (for example "HH:mm" versus
            // "HH:mm:ss"), the computed time mask is replaced by the fixed mask from
            // A.W.A(155816). When the two patterns match, the culture-derived mask is kept.
            if (CI.DateTimeFormat.ShortTimePattern != CI.DateTimeFormat.LongTimePattern)
                TimeMask = global::A.W.A(155816);

            // The result is the date mask, then the separator string from A.W.A(21020), then the
            // time mask.
            return DateMask + global::A.W.A(21020) + TimeMask;
        }

        #endregion

        //================================================
        // Grid操作
        //================================================
        #region Grid操作

        // 保存当前Grid布局状态
        public static void SaveGridLayout(String GridKey, String GridSubKey, String Description, UltraGrid Grid)
        {
            // GetGridSortAndFilterXML reports an extra flag through its ref parameter; Dummy only
            // receives it and is then discarded.
            Boolean Dummy = false;

            // Only the in-memory ViewXML of the _GridLayouts entry for GridKey is replaced, using
            // the sort and filter state of band 0; nothing is written to the stored layout records
            // here.
            _GridLayouts[GridKey].ViewXML = GetGridSortAndFilterXML(Grid.DisplayLayout.Bands[0], false, ref  Dummy);
        }

        // 恢复Grid的布局状态
        public static void FetchGridLayout(String GridKey, String GridSubKey, UltraGrid Grid)
        {
            // When the in-memory view table holds a column order for the key, it is replayed and
            // the persisted layout record is never read; otherwise (no view, or a view saved by
            // SaveGridLayout, whose XML holds no COLUMNITEM rows) the else branch loads the
            // persisted layout instead.
            if (_GridLayouts.Contains(GridKey) && _GridLayouts[GridKey].ViewOrder.Rows.Count > 0)
            {
                // i serves as the visible position given to the next column and also marks the
                // first row (i == 0), the only row that can set a sort indicator.
                Int32 i = 0;

                // Hiding every column first means any column not listed in ViewOrder stays hidden,
                // so the view alone decides which columns show.
                UltraGridBand Band = Grid.DisplayLayout.Bands[0];

                // 隐藏所有列
                foreach (UltraGridColumn column in Band.Columns)
                    column.Hidden = true;

                // 逐条进行处理
                foreach (DataRow row in _GridLayouts[GridKey].ViewOrder.Rows)
                {
                    // Each ViewOrder row names one column, and rows are applied in table order, so
                    // row order becomes left-to-right order.
                    String columnName = row[global::A.W.A(96005)].ToString();
                    UltraGridColumn column;

                    // 检查当前列是否存在
                    // 如果存在将其显示
                    // 否则插入新列并显示
                    if (Band.Columns.Exists(columnName))
                    {
                        column = Band.Columns[columnName];
                    }
                    else
                    {
                        // A column named in the view but absent from the band is added as a new
                        // column instead of being skipped, so every listed name ends up visible.
                        column = Band.Columns.Add(columnName);
                    }

                    // 无论属于哪种状态
                    // 首先将当前列显示出来
                    column.Hidden = false;

                    if (i == 0)
                    {
                        // The grid whose key equals A.W.A(155837) gets no sort indicator on its
                        // first column. For every other grid, the first row's sort value decides
                        // the direction, and any value other than the descending one gives
                        // ascending.
                        if (GridKey != global::A.W.A(155837))
                        {
                            // 如果是0 即代表当前进行的是第一列
                            // 根据排序模式对第一列进行排序
                            if (row[global::A.W.A(96010)].ToString() == global::A.W.A(96019))
                            {
                                // 进行降序排列
                                column.SortIndicator = SortIndicator.Descending;
                            }
                            else
                            {
                                // 进行升序排列
                                column.SortIndicator = SortIndicator.Ascending;
                            }
                        }
                    }

                    // 将列的位置进行同步
                    column.Header.VisiblePosition = i++;
                    // 将列的宽度进行同步
                    column.Width = Convert.ToInt32(row[global::A.W.A(96028)]);
                    // 将列是否可动结果进行同步
                    column.Header.Fixed = (row[global::A.W.A(96039)].ToString() == global::A.W.A(96046) ? true : false);
                }
            }
            else
            {
                // Header-click handling is switched off while the layout loads and switched back
                // on in finally, which also runs on the early returns below.
                try
                {
                    // 暂时不进行记录
                    Grid.EventManager.SetEnabled(GridEventIds.HeaderClickAction, false);

                    // 检查当前用户是否有相应的布局记录
                    UIGridLayout Layout = UIGridLayout.GetItem(GridKey, GridSubKey, User.CurrentThreadUserID);

                    // 如果没有查找到且为非管理员用户
                    // 则沿用系统管理员的布局
                    if (Layout.GridKey == String.Empty)
                    {
                        // When there is no record for this user, an administrator gets no fallback
                        // and the method returns, while other users try the administrator's
                        // record. An empty GridKey on the returned layout means "not found".
                        if (User.IsAdmin)
                            return;

                        Layout = UIGridLayout.GetItem(GridKey, GridSubKey, User.AdministratorID);
                        if (Layout.GridKey == String.Empty)
                            return;
                    }

                    // 保存所有列的当前标题
                    foreach (UltraGridBand EachBand in Grid.DisplayLayout.Bands)
                    {
                        foreach (UltraGridColumn column in EachBand.Columns)
                        {
                            // Current captions are parked in Header.Tag because Load below brings
                            // back caption-related settings. The captions are written back
                            // afterwards, so the stored layout does not replace them.
                            column.Header.Tag = column.Header.Caption;
                        }
                    }

                    // 将数据装入布局
                    MemoryStream stream =
                            new MemoryStream(Layout.GetLayoutContent());
                    // Only the band, column and caption-appearance categories are taken from the
                    // stored bytes, so the grid's other display-layout settings stay as they are.
                    Grid.DisplayLayout.Load(stream,
                        PropertyCategories.Bands |
                        PropertyCategories.Columns |
                        PropertyCategories.CaptionAppearance);

                    // 恢复所有列的标题
                    foreach (UltraGridBand EachBand in Grid.DisplayLayout.Bands)
                    {
                        foreach (UltraGridColumn column in EachBand.Columns)
                        {
                            // Columns whose Tag is null, such as ones that did not exist before
                            // the load, keep whatever caption the load gave them.
                            if (column.Header.Tag != null)
                                column.Header.Caption = column.Header.Tag.ToString();
                        }
                    }
                }
                catch (Exception ex)
                {
                    // Any load failure is logged and shown. The finally block then re-enables
                    // header clicks, and GridStyler still runs.
                    log.Error(global::A.W.A(155874), ex);
                    DialogResult result = MessageBox.Show(global::A.W.A(155905) + ex.Message);
                }
                finally
                {
                    Grid.EventManager.SetEnabled(GridEventIds.HeaderClickAction, true);
                }
            }

            // Styling is applied again after the view replay and after a successful or failed
            // layout load; the not-found returns above leave the method before reaching it.
            GridStyler(Grid);
        }

        // 保存当前Grid布局状态
        public static void SaveGridLayoutBAND1(String GridKey, String GridSubKey, String Description, UltraGrid Grid)
        {
            // This is the band 1 counterpart of SaveGridLayout, so the grid must have at least two
            // bands or Bands[1] fails.
            Boolean Dummy = false;

            _GridLayouts[GridKey].ViewXML = GetGridSortAndFilterXML(Grid.DisplayLayout.Bands[1], false, ref  Dummy);
        }

        // 恢复Grid的布局状态
        public static void FetchGridLayoutBAND1(String GridKey, String GridSubKey, UltraGrid Grid)
        {
            // Unlike FetchGridLayout, only the presence of the key is checked, so an entry with no
            // ViewOrder rows leaves every band 1 column hidden. There is no fallback to stored
            // layouts, no grid-key exclusion, no header Fixed sync and no GridStyler call.
            if (_GridLayouts.Contains(GridKey))
            {
                Int32 i = 0;

                UltraGridBand Band = Grid.DisplayLayout.Bands[1];

                // 隐藏所有列
                foreach (UltraGridColumn column in Band.Columns)
                    column.Hidden = true;

                // 逐条进行处理
                foreach (DataRow row in _GridLayouts[GridKey].ViewOrder.Rows)
                {
                    String columnName = row[global::A.W.A(96005)].ToString();
                    UltraGridColumn column;

                    // 检查当前列是否存在
                    // 如果存在将其显示
                    // 否则插入新列并显示
                    if (Band.Columns.Exists(columnName))
                    {
                        column = Band.Columns[columnName];
                    }
                    else
                    {
                        column = Band.Columns.Add(columnName);
                    }

                    // 无论属于哪种状态
                    // 首先将当前列显示出来
                    column.Hidden = false;

                    // Here the first row always sets a sort indicator, whatever the grid key.
                    if (i == 0)
                    {
                        // 如果是0 即代表当前进行的是第一列
                        // 根据排序模式对第一列进行排序
                        if (row[global::A.W.A(96010)].ToString() == global::A.W.A(96019))
                        {
                            // 进行降序排列
                            column.SortIndicator = SortIndicator.Descending;
                        }
                        else
                        {
                            // 进行升序排列
                            column.SortIndicator = SortIndicator.Ascending;
                        }
                    }

                    // 将列的位置进行同步
                    column.Header.VisiblePosition = i++;
                    // 将列的宽度进行同步
                    column.Width = Convert.ToInt32(row[global::A.W.A(96028)]);

                }
            }
        }

        // 根据 UltraGrid 控件是否处于筛选状态调整其标题文本外观
        public static void SetGridFilteredStyle(UltraGrid Grid, Boolean bFiltered)
        {
            if (bFiltered)
            {
                Grid.DisplayLayout.CaptionAppearance.FontData.Bold = DefaultableBoolean.True;
                Grid.DisplayLayout.CaptionAppearance.ForeColor = SystemColors.HighlightText;
                Grid.DisplayLayout.CaptionAppearance.BackColor = SystemColors.Highlight;

                // The filtered marker is appended to the current caption after the separator from
                // A.W.A(21020). The else branch changes only the caption colors and weight.
                Grid.Text += global::A.W.A(21020) + _ControlText.GetLocalizedText(global::A.W.A(155956));
            }
            else
            {
                // Restores regular weight and the normal system colors for the caption.
                Grid.DisplayLayout.CaptionAppearance.FontData.Bold = DefaultableBoolean.False;
                Grid.DisplayLayout.CaptionAppearance.ForeColor = SystemColors.ControlText;
                Grid.DisplayLayout.CaptionAppearance.BackColor = SystemColors.Control;
            }

            // 根据状态调整Grid提示
            GridStyler(Grid);
        }

        // 获取最左侧列
        public static UltraGridColumn GetLeftMostColumnInBand(UltraGridBand GridBand)
        {
            // LeftColumn is never assigned, so null is returned only when no visible column was
            // found.
            UltraGridColumn LeftColumn = null;
            Int32 Pos = 0;

            // Positions 0 to Count-1 are scanned in order, and at each position every column is
            // checked; the first visible column holding that position is returned. For example,
            // with A at 0 hidden, B at 1 visible and C at 2, position 0 matches only hidden A, and
            // position 1 returns B. A column whose VisiblePosition is Count or more is never
            // found.
            while (Pos < GridBand.Columns.Count)
            {
                foreach (UltraGridColumn COI in GridBand.Columns)
                {
                    if (COI.Header.VisiblePosition != Pos)
                        continue;

                    if (COI.Hidden)
                        continue;

                    return COI;
                }

                Pos++;
            }

            return LeftColumn;
        }

        // Grid排序检查
        public static void FlipFlopSort(UltraGrid grid)
        {
            // Setting the indicator to None and then back to its old value makes the grid apply
            // the same sort again. A band with no visible column is left untouched.
            UltraGridColumn FirstColumn = GetLeftMostColumnInBand(grid.DisplayLayout.Bands[0]);
            if (FirstColumn != null)
            {
                SortIndicator K = FirstColumn.SortIndicator;
                FirstColumn.SortIndicator = SortIndicator.None;
                FirstColumn.SortIndicator = K;
            }
        }

        // 列位置变化后更新排序及滚动框
        public static void HandleColPosChanged(UltraGrid Grid)
        {
            // 暂时关闭事件记录状态
            Grid.EventManager.SetEnabled(GridEventIds.HeaderClickAction, false);

            // 遍历所有列
            // 禁用所有列的排序
            Infragistics.Win.UltraWinGrid.UltraGridColumn EachColumn;
            // Every band 0 column is set to Disabled, so afterwards only the leftmost visible
            // column carries a sort, and it is ascending.
            foreach (UltraGridColumn column in Grid.DisplayLayout.Bands[0].Columns)
                column.SortIndicator = SortIndicator.Disabled;

            // 将最左侧列按升序排列，并更新滚动框
            EachColumn = GetLeftMostColumnInBand(Grid.DisplayLayout.Bands[0]);
            // Band 0 must have at least one visible column, since a null result fails on this
            // line.
            EachColumn.SortIndicator = SortIndicator.Ascending;
            // The scroll tip shows the value of that same leftmost column, referenced by its Key.
            Grid.DisplayLayout.Bands[0].ScrollTipField = EachColumn.Key;

            // 打开事件记录状态
            Grid.EventManager.SetEnabled(GridEventIds.HeaderClickAction, true);
        }

        // 获取对应的列名
        public static String GetSqlColumnNameAttribute(Infragistics.Win.UltraWinGrid.UltraGridColumn c)
        {
            // Keys that contain A.W.A(155991) but not A.W.A(156018) skip reflection and map
            // straight to the fixed name from A.W.A(20583).
            if (c.Key.IndexOf(global::A.W.A(155991)) != -1 && c.Key.IndexOf(global::A.W.A(156018)) == -1)
                return global::A.W.A(20583);

            // 获取当前表单类型
            if (c.PropertyDescriptor == null)
                return "";

            // 获取当前属性
            PropertyInfo pi = c.PropertyDescriptor.ComponentType.GetProperty(c.Key);
            // An unbound column (no PropertyDescriptor), a column with no same-named property on
            // the bound type, or a property without SqlColumnNameAttribute each give an empty
            // string.
            if (pi == null)
                return "";

            // 获取当前列的属性Attribute
            SqlColumnNameAttribute attr = (SqlColumnNameAttribute)
                Attribute.GetCustomAttribute(pi, typeof(SqlColumnNameAttribute));
            if (attr == null)
                return "";

            // The attribute is read from the property whose name equals the column Key, so the
            // grid column key must match the bound property's name.
            return attr.SqlColumnName;
        }

        // 获取对应的值列名
        public static String GetSqlValueColumnNameAttribute(Infragistics.Win.UltraWinGrid.UltraGridColumn c)
        {
            // Uses the same special-key rule and the same reflection path as
            // GetSqlColumnNameAttribute; only the field read at the end differs.
            if (c.Key.IndexOf(global::A.W.A(155991)) != -1 && c.Key.IndexOf(global::A.W.A(156018)) == -1)
                return global::A.W.A(20583);

            // 获取当前表单类型
            if (c.PropertyDescriptor == null)
                return "";

            // 获取当前属性
            PropertyInfo pi = c.PropertyDescriptor.ComponentType.GetProperty(c.Key);
            if (pi == null)
                return "";

            // 获取当前列的属性Attribute
            SqlColumnNameAttribute attr = (SqlColumnNameAttribute)
                Attribute.GetCustomAttribute(pi, typeof(SqlColumnNameAttribute));
            if (attr == null)
                return "";

            // Returns SqlValueColumnName instead of SqlColumnName, so one attribute on a property
            // carries both names.
            return attr.SqlValueColumnName;
        }


        #endregion


    }
}
