Option Strict On
Option Explicit On


Partial Public Class LoanItemEdit
    Implements Global.System.Web.SessionState.IRequiresSessionState

    '''<summary>
    '''phErrors control.
    '''</summary>
    Protected phErrors As Global.System.Web.UI.WebControls.PlaceHolder

    '''<summary>
    '''divError control.
    '''</summary>
    Protected divError As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''ckActive control.
    '''</summary>
    Protected ckActive As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Label2 control.
    '''</summary>
    Protected Label2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''edName control.
    '''</summary>
    Protected edName As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label9 control.
    '''</summary>
    Protected Label9 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''cbRegion control.
    '''</summary>
    Protected cbRegion As Global.Telerik.Web.UI.RadComboBox

    '''<summary>
    '''Label1 control.
    '''</summary>
    Protected Label1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''edSerial control.
    '''</summary>
    Protected edSerial As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label3 control.
    '''</summary>
    Protected Label3 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''edRateHour control.
    '''</summary>
    Protected edRateHour As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label4 control.
    '''</summary>
    Protected Label4 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''edRateHalfDay control.
    '''</summary>
    Protected edRateHalfDay As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label5 control.
    '''</summary>
    Protected Label5 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''edRateDay control.
    '''</summary>
    Protected edRateDay As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label6 control.
    '''</summary>
    Protected Label6 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''edRateWeek control.
    '''</summary>
    Protected edRateWeek As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label7 control.
    '''</summary>
    Protected Label7 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''edRateMonth control.
    '''</summary>
    Protected edRateMonth As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label8 control.
    '''</summary>
    Protected Label8 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''edRateYear control.
    '''</summary>
    Protected edRateYear As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''divC1 control.
    '''</summary>
    Protected divC1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''Label19 control.
    '''</summary>
    Protected Label19 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''edNotes control.
    '''</summary>
    Protected edNotes As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''divC2 control.
    '''</summary>
    Protected divC2 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''phCustom control.
    '''</summary>
    Protected phCustom As Global.System.Web.UI.WebControls.PlaceHolder

    '''<summary>
    '''CustomFields control.
    '''</summary>
    Protected CustomFields As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''rt1 control.
    '''</summary>
    Protected rt1 As Global.Telerik.Web.UI.RadTimeView

    '''<summary>
    '''rc1 control.
    '''</summary>
    Protected rc1 As Global.Telerik.Web.UI.RadCalendar

    '''<summary>
    '''Profile property.
    '''</summary>
    Protected Shadows ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''ApplicationInstance property.
    '''</summary>
    Protected Shadows ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    '''<summary>
    '''Master property.
    '''</summary>
    Public Shadows ReadOnly Property Master() As Global.ASP.mastereditpage_master
        Get
            Return CType(MyBase.Master, Global.ASP.mastereditpage_master)
        End Get
    End Property
End Class
