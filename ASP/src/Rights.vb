' Names of the rights the pages ask AyaBizUtils.Right for ("Object.<business object>"), under the
' several names the pages use for them.

''' <summary>Rights asked by the navigation and list pages.</summary>
Public Class RightType
    ''' <summary>
    ''' Wiki and WikiSearch ask the same right, so one grant opens both the wiki pages and the wiki
    ''' search. Giving either name a different value would split the two.
    ''' </summary>
    Public Const Wiki As String = "Object.WikiPage"
    Public Const WikiSearch As String = "Object.WikiPage"
    ''' <summary>
    ''' GarroNexAdmin, SystemSettings, ServerInfo, ImportTool and ExportTool all ask
    ''' "Object.Global", so one grant opens or closes all of these pages together.
    ''' </summary>
    Public Const GarroNexAdmin As String = "Object.Global"
    ''' <summary>
    ''' The dispatch board and today's dispatch check the schedule right. Assigning and technician
    ''' scheduling check the scheduled user item right instead.
    ''' </summary>
    Public Const DispatchBoard As String = "Object.Schedule"
    Public Const DispatchToday As String = "Object.Schedule"
    Public Const DispatchAssign As String = "Object.WorkorderItemScheduledUser"
    Public Const ScheduleTechnician As String = "Object.WorkorderItemScheduledUser"
    Public Const WorkOrder As String = "Object.Workorder"
    Public Const WorkorderStatus As String = "Object.WorkorderStatus"
    Public Const Vendor As String = "Object.Vendor"
    Public Const TaskGroup As String = "Object.TaskGroup"
    Public Const SystemSettings As String = "Object.Global"
    Public Const ServiceContractBasic As String = "Object.Contract"
    Public Const PartWarehouse As String = "Object.PartWarehouse"
    Public Const PartInventoryReserve As String = "Object.PartByWarehouseInventory"
    Public Const PartInventory As String = "Object.PartInventoryAdjustment"
    Public Const Part As String = "Object.Part"
    Public Const PMBasic As String = "Object.WorkorderPreventiveMaintenance"
    Public Const CustomerOffice As String = "Object.HeadOffice"
    Public Const CustomerGroup As String = "Object.ClientGroup"
    ''' <summary>
    ''' CustomerAccount and Customer are two names for the client right. Pages using either name see
    ''' the same level.
    ''' </summary>
    Public Const CustomerAccount As String = "Object.Client"
    Public Const Customer As String = "Object.Client"
    Public Const Contact As String = "Object.Contact"
    ''' <summary>
    ''' User sessions, user maintenance and ChangePassword all ask the user right, so they share one
    ''' level.
    ''' </summary>
    Public Const UserSessions As String = "Object.User"
    Public Const UserMaintenance As String = "Object.User"
    Public Const UnitModel As String = "Object.UnitModel"
    Public Const ServiceBank As String = "Object.ServiceBank"
    Public Const ServerInfo As String = "Object.Global"
    Public Const SearchTool As String = "Object.SearchResult"
    Public Const Region As String = "Object.Region"
    Public Const Rate As String = "Object.Rate"
    Public Const PurchaseOrder As String = "Object.PurchaseOrder"
    Public Const Project As String = "Object.Project"
    Public Const Priority As String = "Object.Priority"
    Public Const Pref As String = "Object.UserFormSetting"
    Public Const NewsBulletinBoard As String = "Object.Memo"
    Public Const ImportTool As String = "Object.Global"
    Public Const ExportTool As String = "Object.Global"
    Public Const Custom As String = "Object.ObjectCustomField"
    Public Const ChangePassword As String = "Object.User"
    Public Const AssetType As String = "Object.UnitModelCategory"
End Class

''' <summary>Rights asked by the work order page for its item kinds.</summary>
Public Class RightsType
    ''' <summary>
    ''' Tool and Loan both ask the loan item right. ServiceBankOther and ServiceBankLabor likewise
    ''' share the service bank right.
    ''' </summary>
    Public Const Tool As String = "Object.WorkorderItemLoan"
    Public Const Loan As String = "Object.WorkorderItemLoan"
    Public Const ReportWorkorder As String = "Object.Report"
    Public Const TaskList As String = "Object.WorkorderItemTask"
    Public Const ServiceBankOther As String = "Object.ServiceBank"
    Public Const ServiceBankLabor As String = "Object.ServiceBank"
    Public Const ReservedPartStock As String = "Object.PartByWarehouseInventory"
    Public Const Repair As String = "Object.WorkorderItemLabor"
    Public Const MiscExpense As String = "Object.WorkorderItemMiscExpense"
    Public Const WorkorderItem As String = "Object.WorkorderItem"
    Public Const OutsideService As String = "Object.WorkorderItemOutsideService"
End Class

''' <summary>Rights asked by the follow up, unit and report pages.</summary>
Public Class Rights
    Public Const FollowUp As String = "Object.ScheduleMarker"
    ''' <summary>
    ''' UnitMeterReadings denies its page when this right is below 2. It hides its report menu when
    ''' the Report right below is under 2.
    ''' </summary>
    Public Const Unit As String = "Object.Unit"
    Public Const Report As String = "Object.Report"
End Class

''' <summary>Rights asked by the unit model page.</summary>
Public Class SecureSectionName
    Public Const UnitModel As String = "Object.UnitModel"
    Public Const Report As String = "Object.Report"
End Class

''' <summary>Access levels compared with AyaBizUtils.Right (1 none, 2 read only, 3 change, 4 full).</summary>
Public Class AuthLevels
    ''' <summary>
    ''' Read is the lowest level that lets a page open, since pages deny below 2. Util.SetDeletable
    ''' keeps the delete item only above 3, so only Full (4) can delete.
    ''' </summary>
    Public Const Read As Integer = 2
    Public Const Write As Integer = 3
    Public Const Full As Integer = 4
End Class

''' <summary>The object type of the service work order rights.</summary>
Public Class ServiceWorkorderBase
    ''' <summary>
    ''' Gives the work order rights pages the object type of a service work order as a typed enum
    ''' value instead of a right string.
    ''' </summary>
    Public Const AyaTypeId As RootObjectTypes = RootObjectTypes.WorkorderService
End Class
