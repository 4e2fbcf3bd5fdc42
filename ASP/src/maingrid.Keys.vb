' Names used by the main list page (maingrid.aspx): query string and cache keys, the tags of the
' grid view xml the business layer reads, the filter menu's commands and the link parts.
Partial Public Class maingrid
    Private Const _ListType As String = "l"
    Private Const _CurrentListRootObjectType_SessionName As String = "maingrid.CurrentListRootObjectType"
    Private Const _CacheKey_DisplayAttribute As String = "maingrid.DisplayAttribute."
    Private Const Cachekey_SQLColumnNameAttribute As String = "maingrid.SqlColumnNameAttribute."
    Private Const _CacheKey_ListPrefix As String = "maingrid.List."
    Private Const _NEW_FILTER_LIST_CACHEKEY As String = "maingrid.FilterList."
    Private Const _EditMemoSessionKey As String = BaseThemePage.CacheKeyRoot
    Private Const _FILTER_QUERYSTRING_NAME As String = "Filter"
    Private Const _CALENDAR_QUERYSTRING_NAME As String = "Calendar"
    Private Const _PMLIST_QUERYSTRING_NAME As String = "PMList"
    Private Const _WORKORDER_CALENDAR_QUERYSTRING_NAME As String = "WorkorderCalendar"
    Private Const _REPORTTEMPLATE_SELECT_LISTITEM As String = Util.PREFIX_REPORTTYPE
    Private Const _Report_MRU_Selected As String = "MRU:"

    ' grid view xml (GRIDCRITERIA with COLUMNITEM and WHEREITEMGROUP elements)
    Private Const _COLVIEWTAG As String = "GRIDCRITERIA"
    Private Const _COLVIEWITEMTAG As String = "COLUMNITEM"
    Private Const _COLVIEWFILTERGROUPTAG As String = "WHEREITEMGROUP"
    Private Const _COLVIEWFILTERTAG As String = "WHEREITEMS"
    Private Const _COLVIEWFILTERITEMTAG As String = "WHEREITEM"

    ' filter menu commands: an operator, or an operator and one of the special compare values, which
    ' together make the code GridFilterHelper knows ("[TODAY]", ">0", "=0" ...)
    Private Const _OPEQUAL As String = ""
    Private Const _OPNOTEQUAL As String = "<>"
    Private Const _OPGREATERTHAN As String = ">"
    Private Const _OPGREATERTHANOREQUAL As String = ">="
    Private Const _OPLESSTHAN As String = "<"
    Private Const _OPLESSTHANOREQUAL As String = "<="
    Private Const _OPSINGLEVALUE As String = "="
    Private Const _OPSINGLEVALUEKEY As String = "~"
    Private Const _DATETIME_TODAY_CODE As String = "[TODAY]"
    Private Const _DATETIME_YESTERDAY_CODE As String = "[YESTERDAY]"
    Private Const _DATETIME_THISMONTH_CODE As String = "[THIS MONTH]"
    Private Const _DATETIME_LASTMONTH_CODE As String = "[LAST MONTH]"
    Private Const _DATETIME_YEARTODATE_CODE As String = "[YEARTODATE]"
    Private Const _DATETIME_CURRENTCALENDARYEAR_CODE As String = "[THISYEAR]"
    Private Const _DATETIME_LASTCALENDARYEAR_CODE As String = "[LASTYEAR]"
    Private Const _DATETIME_CURRENTQUARTER_CODE As String = "[THIS QUARTER]"
    Private Const _DATETIME_LASTQUARTER_CODE As String = "[LAST QUARTER]"
    Private Const _DATETIME_YEAR_Q1_CODE As String = "[Q1]"
    Private Const _DATETIME_YEAR_Q2_CODE As String = "[Q2]"
    Private Const _DATETIME_YEAR_Q3_CODE As String = "[Q3]"
    Private Const _DATETIME_YEAR_Q4_CODE As String = "[Q4]"
    Private Const _DATETIME_LAST7DAYS_CODE As String = "[LAST WEEK]"
    Private Const _DATETIME_NEXT7DAYS_CODE As String = "[NEXT WEEK]"
    Private Const _DATETIME_LAST14DAYS_CODE As String = "[LAST 14 DAYS]"
    Private Const _DATETIME_NEXT14DAYS_CODE As String = "[14DAYWINDOW]"
    Private Const _DECIMAL_GREATERTHANZERO_CODE As String = "0"
    Private Const _DECIMAL_LESSTHANZERO_CODE As String = "0"
    Private Const _DECIMAL_ZEROVALUE_CODE As String = "=0"
    Private Const _DECIMAL_GREATERTHANZERO_DISPLAY As String = " 0"
    Private Const _DECIMAL_LESSTHANZERO_DISPLAY As String = " 0"
    Private Const _DECIMAL_ZEROVALUE_DISPLAY As String = "= 0"

    ' links of the list's rows
    Private Const _WBIEditNoPrefix As String = "Edit.aspx?"
    Private Const _WBIEdit As String = "Edit.aspx?id="
    Private Const _WBIEditPrefix As String = "~/"
    Private Const _WBIViewPrefix As String = "~/"
    Private Const _OpenInNewWindowHyperLinkPrefix As String = "<span class=""newwindow"">"
    Private Const _OpenInNewWindowHyperLinkSuffix As String = "</span>"
End Class
