' List names the pages pass to Util (pick lists, grids, custom fields).

''' <summary>Names of the business object lists (pick lists of Util.GetDataBiz and the combos).</summary>
Public Class BizType
    Public Const User As String = "User"
    Public Const TaxCode As String = "TaxCode"
    Public Const WorkorderItem As String = "WorkorderItem"
    Public Const WorkorderStatus As String = "WorkorderStatus"
    Public Const Vendor As String = "Vendor"
    Public Const ServiceRate As String = "ServiceRate"
    Public Const SerialNumber As String = "PartSerial"
    Public Const PartWarehouse As String = "PartWarehouse"
    Public Const Part As String = "Part"
    Public Const WorkorderItemTravel As String = "WorkorderItemTravel"
    Public Const WorkorderItemLoan As String = "WorkorderItemLoan"
    Public Const WorkorderItemLabor As String = "WorkorderItemLabor"
    Public Const WorkorderCategory As String = "WorkorderCategory"
    Public Const UnitServiceType As String = "UnitServiceType"
    Public Const Unit As String = "Unit"
    Public Const TravelRate As String = "TravelRate"
    Public Const Task As String = "Task"
    Public Const Project As String = "Project"
    Public Const LoanItem As String = "LoanItem"
    Public Const WorkorderItemTask As String = "WorkorderItemTask"
    Public Const WorkorderItemScheduledUser As String = "WorkorderItemScheduledUser"
    Public Const WorkorderItemQuickType As String = "WorkorderItemType"
    Public Const WorkorderItemQuickStatus As String = "WorkorderStatus"
    Public Const WorkorderItemPartRequest As String = "WorkorderItemPartRequest"
    Public Const WorkorderItemPart As String = "WorkorderItemPart"
    Public Const WorkorderItemMiscExpense As String = "WorkorderItemMiscExpense"
    Public Const Taskgroup As String = "TaskGroup"
    Public Const Priority As String = "Priority"
End Class

''' <summary>Names of the lists made from enumerations (Util.ComboInitializeNonBiz).</summary>
Public Class NonBizType
    Public Const UnitsOfTime As String = "UnitsOfTime"
    Public Const TaskCompletion As String = "TaskCompletion"
    Public Const LoanItemRates As String = "LoanItemRates"
    Public Const WorkorderQuoteStatus As String = "WorkorderQuoteStatus"
    Public Const DayOfWeek As String = "DayOfWeek"
End Class

''' <summary>Object names of the custom fields and searches.</summary>
Public Class AyaType
    Public Const WorkOrder As String = "Workorder"
End Class

''' <summary>Object names of the custom fields.</summary>
Public Class BizObject
    Public Const Client As String = "Client"
End Class
