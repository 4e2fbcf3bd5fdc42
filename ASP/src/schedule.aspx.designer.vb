Option Strict On
Option Explicit On


Partial Public Class schedule

    '''<summary>
    '''rsm control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected rsm As Global.Telerik.Web.UI.RadScriptManager

    '''<summary>
    '''rfd control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected rfd As Global.Telerik.Web.UI.RadFormDecorator

    '''<summary>
    '''activeuserid control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected activeuserid As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''mnuMRU control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected mnuMRU As Global.Telerik.Web.UI.RadMenuItem

    '''<summary>
    '''mnuWiki control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected mnuWiki As Global.Telerik.Web.UI.RadMenuItem

    '''<summary>
    '''mnuSchedUser control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected mnuSchedUser As Global.Telerik.Web.UI.RadMenuItem

    '''<summary>
    '''mnuNewsm control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected mnuNewsm As Global.Telerik.Web.UI.RadMenuItem

    '''<summary>
    '''RadMenuItem1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected RadMenuItem1 As Global.Telerik.Web.UI.RadMenuItem

    '''<summary>
    '''mnuRefresh control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected mnuRefresh As Global.Telerik.Web.UI.RadMenuItem

    '''<summary>
    '''RadMenuItem3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected RadMenuItem3 As Global.Telerik.Web.UI.RadMenuItem

    '''<summary>
    '''RadMenuItem4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected RadMenuItem4 As Global.Telerik.Web.UI.RadMenuItem

    '''<summary>
    '''RadMenuItem5 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected RadMenuItem5 As Global.Telerik.Web.UI.RadMenuItem

    '''<summary>
    '''RadMenuItem13 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected RadMenuItem13 As Global.Telerik.Web.UI.RadMenuItem

    '''<summary>
    '''RadMenuItem7 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected RadMenuItem7 As Global.Telerik.Web.UI.RadMenuItem

    '''<summary>
    '''RadMenuItem8 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected RadMenuItem8 As Global.Telerik.Web.UI.RadMenuItem

    '''<summary>
    '''RadMenuItem9 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected RadMenuItem9 As Global.Telerik.Web.UI.RadMenuItem

    '''<summary>
    '''RadMenuItem10 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected RadMenuItem10 As Global.Telerik.Web.UI.RadMenuItem

    '''<summary>
    '''RadMenuItem11 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected RadMenuItem11 As Global.Telerik.Web.UI.RadMenuItem

    '''<summary>
    '''RadMenuItem12 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected RadMenuItem12 As Global.Telerik.Web.UI.RadMenuItem

    '''<summary>
    '''RadMenuItem6 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected RadMenuItem6 As Global.Telerik.Web.UI.RadMenuItem

    '''<summary>
    '''tbMain control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected tbMain As Global.Telerik.Web.UI.RadMenu

    '''<summary>
    '''WebCalendarView1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WebCalendarView1 As Global.Infragistics.WebUI.WebSchedule.WebCalendarView

    '''<summary>
    '''WebDayView1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WebDayView1 As Global.Infragistics.WebUI.WebSchedule.WebDayView

    '''<summary>
    '''WebMonthView1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WebMonthView1 As Global.Infragistics.WebUI.WebSchedule.WebMonthView

    '''<summary>
    '''info control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected info As Global.Infragistics.WebUI.WebSchedule.WebScheduleInfo

    '''<summary>
    '''RadWindow1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected RadWindow1 As Global.Telerik.Web.UI.RadWindow

    '''<summary>
    '''rwm control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected rwm As Global.Telerik.Web.UI.RadWindowManager

    '''<summary>
    '''form1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected form1 As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
