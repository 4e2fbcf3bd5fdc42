// Stand-in for the Infragistics.Win.UltraWinGrid enumerations, written from their callers.
namespace Infragistics.Win.UltraWinGrid
{
    public enum ColumnStyle { Default, Edit, EditButton, CheckBox, DropDown, DropDownList, DropDownValidate, Button, DropDownCalendar, Date, DateTime, Time, Currency, Double, Integer, URL, Image, TriStateCheck, Color, Font, FormattedText }
    public enum HeaderClickAction { Default, Select, SortSingle, SortMulti, ExternalSortSingle, ExternalSortMulti }
    public enum AllowAddNew { Default, Yes, No, TemplateOnBottom, TemplateOnTop, TemplateOnTopWithTabRepeat, FixedAddRowOnTop, FixedAddRowOnBottom }
    public enum SelectType { Default, None, Single, Extended, SingleAutoDrag, ExtendedAutoDrag }
    public enum Activation { AllowEdit, ActivateOnly, NoEdit, Disabled }
    public enum AutoFitStyle { None, ResizeAllColumns, ExtendLastColumn }
    public enum ScrollBounds { ScrollToLastItem, ScrollToFill }
    public enum ScrollStyle { Default, Deferred, Immediate }
    public enum SortIndicator { Default, None, Ascending, Descending, Disabled }
    public enum GridEventIds { InitializeRow, InitializeLayout, AfterCellUpdate, BeforeCellUpdate, CellChange, CellClickAction, HeaderClickAction, AfterSelectChange, ClickCellButton, AfterRowActivate, BeforeRowActivate }
    public enum FilterComparisionOperator { Equals, NotEquals, LessThan, LessThanOrEqualTo, GreaterThan, GreaterThanOrEqualTo, Like, NotLike, Match, DoesNotMatch, Custom, StartsWith, Contains, EndsWith, DoesNotContain, DoesNotStartWith, DoesNotEndWith }
    public enum FilterLogicalOperator { And, Or }
    public enum CellClickAction { Default, Edit, EditAndSelectText, RowSelect, CellSelect, SelectNodeOnly }
    public enum ViewStyle { SingleBand, MultiBand }
    public enum ViewStyleBand { Horizontal, Vertical, OutlookGroupBy }
    public enum ColumnAutoSizeMode { Default, None, VisibleRows, SiblingRowsOnly, AllRowsInBand }
    public enum AllowColSizing { Default, None, Free, Synchronized }
    public enum AllowColMoving { Default, NotAllowed, WithinBand, WithinGroup }
    public enum AllowColSwapping { Default, NotAllowed, WithinBand, WithinGroup }
    public enum Nullable { Automatic, Null, EmptyString, Nothing, Disallow }
    public enum ShowExpansionIndicator { Default, Always, Never, CheckOnDisplay, CheckOnExpand }
    public enum TabNavigation { NextCell, NextControl, NextControlOnLastCell }
    public enum UpdateMode { Default, OnRowChange, OnCellChange, OnUpdate, OnRowChangeOrLostFocus, OnCellChangeOrLostFocus }
    public enum RowSizing { Default, Fixed, Free, Synchronized, AutoFixed, AutoFree, Sychronized }
    public enum ColumnSizingArea { Default, HeadersOnly, CellsOnly, EntireColumn }
    public enum AllowRowFiltering { Default } 
    public enum UltraGridAction { EnterEditMode, ExitEditMode, CommitRow, UndoCell, UndoRow, NextRow, PrevRow, FirstRowInBand, LastRowInBand, NextCell, PrevCell, DeleteRows, ActivateCell, ToggleCheckbox, AboveCell, BelowCell, FirstRowInGrid, LastRowInGrid, NextCellByTab, PrevCellByTab, EnterEditModeAndDropdown, ToggleDropdown, ClearSelection }
    public enum AllowGroupBy { Default, Yes, No }
    public enum CellDisplayStyle { Default, FullEditorDisplay, FormattedText, PlainText }
    public enum HeaderPlacement { Default, RepeatOnBreak, FixedOnTop, OncePerRowIsland, OncePerGroupedRowIsland }
    public enum SummaryType { Sum, Average, Minimum, Maximum, Count, Formula, Custom }
    public enum RowSelectorHeaderStyle { Default, None, ExtendFirstColumn, SeparateElement, ColumnChooserButton }
    public enum SortComparisonType { Default, CaseSensitive, CaseInsensitive }
    public enum RowFilterMode { Default, AllRowsInBand, SiblingRowsOnly }
    public enum FilterUIType { Default, HeaderIcons, FilterRow }
    public enum MultiCellSelectionMode { Default, Standard, Snaking }
    public enum InvalidValueBehavior { Default, RetainValueAndFocus, RevertValue, RevertValueAndRetainFocus }
}
