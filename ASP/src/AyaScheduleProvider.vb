Imports GARRATO.GarroNex.BLL
Imports Infragistics.WebUI.Data
Imports Infragistics.WebUI.Shared
Imports Infragistics.WebUI.WebSchedule

''' <summary>
''' Data provider of the schedule page: fills the schedule's activities with the appointments
''' (scheduled work order items and schedule markers) of the active user in the shown date range.
''' </summary>
Public Class AyaScheduleProvider
    Inherits WebScheduleDbProvider

    ' Made with the page, before the request's session restores the signed-in user: the active
    ' user defaults to the signed-in one when first read.
    Private _ActiveUserID As Guid
    Private _ActiveUserSet As Boolean

    ''' <summary>The user whose appointments are shown (Guid.Empty: all users' unassigned ones).</summary>
    Public Property ActiveUserID() As Guid
        Get
            If Not _ActiveUserSet Then Return Util.CurrentUserID
            Return _ActiveUserID
        End Get
        Set(ByVal value As Guid)
            _ActiveUserID = value
            _ActiveUserSet = True
        End Set
    End Property

    Protected Overrides Sub FetchActivities(ByVal context As FetchActivitiesContext)
        Dim list As AppointmentList = AppointmentList.GetList(context.FrameInterval.StartDate.Value, context.FrameInterval.EndDate.Value, ActiveUserID)
        Dim activities As IList = context.Activities
        For i As Integer = 0 To list.Count - 1
            Dim info As AppointmentList.AppointmentListInfo = list(i)
            Dim a As New Appointment(Me.WebScheduleInfo)
            a.DataKey = New TypeAndID(info.SourceObjectType, info.SourceObjectID).ToString()
            a.Subject = info.Subject
            a.Description = info.Details
            a.AllDayEvent = info.AllDay
            a.StartDateTime = New SmartDate(info.StartDateTime)
            a.Duration = info.EndDateTime - info.StartDateTime
            activities.Add(a)
        Next
    End Sub

End Class
