Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI

Namespace ASP

    Partial Public Class workorderedit_aspx
        Inherits Global.WorkorderEdit

        ''' <summary>
        ''' Each builder here creates one control of the work order page, sets it up and returns it;
        ''' none of them adds itself to a parent. This one returns static markup with no ID, so code
        ''' cannot look it up later.
        ''' </summary>
        Private Function __BuildControllblWorkorderNumber() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl

            __ctrl = New System.Web.UI.LiteralControl(Global.A.M.A(49282))
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 6407, 18, True})
            Return __ctrl
        End Function

        'Workorder Category
        '<asp:RadComboBox ID="cbWorkorderCategoryID" runat="server" Width="100%" ShowMoreResultsBox="True" MarkFirstMatch="True" OnItemsRequested="cbWorkorderCategory_ItemsRequested">
        Private Function __BuildControlcbWorkorderCategoryID() As RadComboBox
            Dim __ctrl As RadComboBox

            __ctrl = New RadComboBox
            ' Storing the instance in the page field is what lets the code-behind read and fill
            ' this box. The field and the ID set below must keep naming the same control.
            Me.cbWorkorderCategoryID = __ctrl
            __ctrl.TemplateControl = Me
            ' The theme skin is applied before the explicit settings below, so those settings
            ' override any skin values for the same properties. Moving this call further down
            ' would let the skin overwrite them instead.
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "cbWorkorderCategoryID"
            ' With ViewState off, items and values set on the server for this box are not carried
            ' to the next postback. They must be set again on every request that needs them.
            __ctrl.EnableViewState = False
            __ctrl.Width = New Unit(100, UnitType.Percentage)
            ' The list is not filled here. Its items come from the ItemsRequested handler when the
            ' client asks for them, and the more-results box lets the user ask for further items.
            __ctrl.ShowMoreResultsBox = True
            ' Typed text is completed to the first item that matches it.
            __ctrl.MarkFirstMatch = True

            ' The handler is attached each time the page is built, so a request for items on any
            ' postback reaches the code-behind again. Without it the list has no source of items.
            AddHandler __ctrl.ItemsRequested, AddressOf Me.cbWorkorderCategory_ItemsRequested

            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 6425, 263, False})

            Return __ctrl
        End Function

        ''' <summary>
        ''' Static markup between the surrounding controls; its content is fixed when the page is
        ''' built.
        ''' </summary>
        Private Function __BuildControl__control2() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl

            __ctrl = New System.Web.UI.LiteralControl(Global.A.M.A(86219))
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 6688, 123, True})
            Return __ctrl
        End Function

        '<asp:Label ID="lblCustomerContactName" runat="server" Text="Customer Contact Name" EnableViewState="false" Width="100%"></asp:Label>
        Private Function __BuildControllblCustomerContactName() As System.Web.UI.WebControls.Label
            Dim __ctrl As System.Web.UI.WebControls.Label

            __ctrl = New System.Web.UI.WebControls.Label
            Me.lblCustomerContactName = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            ' The ID must match the one used by the code-behind and by any client script that
            ' looks this label up.
            __ctrl.ID = "lblCustomerContactName"
            __ctrl.EnableViewState = False
            ' The caption is fixed here. Because ViewState is off, any text assigned from code
            ' lasts only for the current response.
            __ctrl.Text = "Customer Contact Name"
            __ctrl.Width = New Unit(100, UnitType.Percentage)

            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 6811, 170, False})

            Return __ctrl
        End Function

        '<asp:TextBox ID="edCustomerContactName" runat="server" Width="100%" AutoCompleteType="Disabled" MaxLength="255"></asp:TextBox>
        Private Function __BuildControledCustomerContactName() As System.Web.UI.WebControls.TextBox
            Dim __ctrl As System.Web.UI.WebControls.TextBox

            __ctrl = New System.Web.UI.WebControls.TextBox
            Me.edCustomerContactName = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "edCustomerContactName"
            __ctrl.Width = New Unit(100, UnitType.Percentage)
            ' On postback the text the user typed is still read back from the posted form, so
            ' turning ViewState off does not lose the entry.
            __ctrl.EnableViewState = False
            ' Browser autofill is turned off for this box.
            __ctrl.AutoCompleteType = System.Web.UI.WebControls.AutoCompleteType.Disabled
            ' The 255-character limit is only rendered as the browser's maxlength attribute. Input
            ' that does not come through the browser form can be longer.
            __ctrl.MaxLength = 255

            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 6981, 175, False})

            Return __ctrl
        End Function

        Private Function __BuildControl__control3() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl

            __ctrl = New System.Web.UI.LiteralControl(Global.A.M.A(53134))
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 7156, 69, True})
            Return __ctrl
        End Function

        '<asp:Label ID="lblCustomerReferenceNumber" runat="server" Text="Customer Reference Number" EnableViewState="false" Width="100%"></asp:Label>
        Private Function __BuildControllblCustomerReferenceNumber() As System.Web.UI.WebControls.Label
            Dim __ctrl As System.Web.UI.WebControls.Label

            __ctrl = New System.Web.UI.WebControls.Label
            Me.lblCustomerReferenceNumber = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "lblCustomerReferenceNumber"
            __ctrl.EnableViewState = False
            __ctrl.Text = "Customer Reference Number"
            __ctrl.Width = New Unit(100, UnitType.Percentage)

            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 7225, 178, False})

            Return __ctrl
        End Function

        '<asp:TextBox ID="edCustomerReferenceNumber" runat="server" Width="100%" MaxLength="255" EnableViewState="false" />
        Private Function __BuildControledCustomerReferenceNumber() As System.Web.UI.WebControls.TextBox
            Dim __ctrl As System.Web.UI.WebControls.TextBox

            __ctrl = New System.Web.UI.WebControls.TextBox
            edCustomerReferenceNumber = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "edCustomerReferenceNumber"
            __ctrl.Width = New Unit(100, UnitType.Percentage)
            __ctrl.MaxLength = 255
            __ctrl.EnableViewState = False

            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 7403, 173, False})

            Return __ctrl
        End Function

        Private Function __BuildControl__control4() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl

            __ctrl = New System.Web.UI.LiteralControl(Global.A.M.A(53134))
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 7576, 69, True})
            Return __ctrl
        End Function

        '<asp:Label ID="lblInternalReferenceNumber" runat="server" Text="Internal Reference Number" EnableViewState="false" Width="100%"></asp:Label>
        Private Function __BuildControllblInternalReferenceNumber() As System.Web.UI.WebControls.Label
            Dim __ctrl As System.Web.UI.WebControls.Label

            __ctrl = New System.Web.UI.WebControls.Label
            Me.lblInternalReferenceNumber = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "lblInternalReferenceNumber"
            __ctrl.EnableViewState = False
            ' The caption is fixed text; because ViewState is off, any change made from code must
            ' be repeated on each request.
            __ctrl.Text = "Internal Reference Number"
            __ctrl.Width = New Unit(100, UnitType.Percentage)

            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 7645, 178, False})

            Return __ctrl
        End Function

        '<asp:TextBox ID="edInternalReferenceNumber" runat="server" Width="100%" MaxLength="255" EnableViewState="false" />
        Private Function __BuildControledInternalReferenceNumber() As System.Web.UI.WebControls.TextBox
            Dim __ctrl As System.Web.UI.WebControls.TextBox

            __ctrl = New System.Web.UI.WebControls.TextBox
            ' The field assignment gives the code-behind direct access to this box for reading and
            ' writing the internal reference number.
            Me.edInternalReferenceNumber = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "edInternalReferenceNumber"
            __ctrl.Width = New Unit(100, UnitType.Percentage)
            __ctrl.MaxLength = 255
            __ctrl.EnableViewState = False

            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 7823, 173, False})

            Return __ctrl
        End Function

        Private Function __BuildControl__control5() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl

            __ctrl = New System.Web.UI.LiteralControl(Global.A.M.A(53134))
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 7996, 69, True})
            Return __ctrl
        End Function

        '<asp:CheckBox ID="ckOnsite" runat="server" Text="Onsite" Width="100%" EnableViewState="false" />
        Private Function __BuildControlckOnsite() As System.Web.UI.WebControls.CheckBox
            Dim __ctrl As System.Web.UI.WebControls.CheckBox

            __ctrl = New System.Web.UI.WebControls.CheckBox
            Me.ckOnsite = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "ckOnsite"
            ' On postback the checked state is read from the posted form, so it survives without
            ' ViewState. An unchecked box posts nothing and reads back as False.
            __ctrl.Text = "Onsite"
            __ctrl.Width = New Unit(100, UnitType.Percentage)
            __ctrl.EnableViewState = False

            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 8065, 136, False})

            Return __ctrl
        End Function

        Private Function __BuildControl__control6() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl

            __ctrl = New System.Web.UI.LiteralControl(Global.A.M.A(53549))
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 8201, 54, True})
            Return __ctrl
        End Function

        Private Function __BuildControl__control7() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl

            __ctrl = New System.Web.UI.LiteralControl(Global.A.M.A(23893))
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 8288, 6, True})
            Return __ctrl
        End Function

        Private Function __BuildControl__control8() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl

            __ctrl = New System.Web.UI.LiteralControl(Global.A.M.A(87001))
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 8349, 87, True})
            Return __ctrl
        End Function

        Private Function __BuildControl__control9() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl

            __ctrl = New System.Web.UI.LiteralControl(Global.A.M.A(87177))
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 8578, 20, True})
            Return __ctrl
        End Function

        'Workorder Status
        Private Function __BuildControlbtnWorkorderStatusID() As System.Web.UI.WebControls.HyperLink
            Dim __ctrl As System.Web.UI.WebControls.HyperLink

            __ctrl = New System.Web.UI.WebControls.HyperLink
            Me.btnWorkorderStatusID = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "btnWorkorderStatusID"
            ' The link target is computed when the page is built. Target _self opens it in the
            ' same window or frame as the page.
            __ctrl.NavigateUrl = Global.A.M.A(87218)
            __ctrl.Target = "_self"

            ' The literal child added below becomes the content of the link, which is the part the
            ' user sees and clicks.
            Dim __parser As System.Web.UI.IParserAccessor = CType(__ctrl, System.Web.UI.IParserAccessor)
            __parser.AddParsedSubObject(Me.__BuildControl__control9())

            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 8436, 178, False})

            Return __ctrl
        End Function

        Private Function __BuildControl__control10() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl

            __ctrl = New System.Web.UI.LiteralControl(Global.A.M.A(49282))
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 8614, 18, True})
            Return __ctrl
        End Function

        'Workorder Status
        '<asp:RadComboBox ID="cbWorkorderStatusID" runat="server" ShowMoreResultsBox="True" MarkFirstMatch="True" OnItemsRequested="cbWorkorderStatus_ItemsRequested" Width="100%" EnableViewState="false"></asp:RadComboBox>
        Private Function __BuildControlcbWorkorderStatus() As RadComboBox
            Dim __ctrl As RadComboBox

            __ctrl = New RadComboBox
            Me.cbWorkorderStatusID = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "cbWorkorderStatusID"
            __ctrl.EnableViewState = False
            __ctrl.Width = New Unit(100, UnitType.Percentage)
            __ctrl.ShowMoreResultsBox = True
            __ctrl.MarkFirstMatch = True

            ' This box follows the same load-on-demand pattern as the category box: the list stays
            ' empty until the handler answers a request for items.
            AddHandler __ctrl.ItemsRequested, AddressOf Me.cbWorkorderStatus_ItemsRequested

            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 8632, 259, False})

            Return __ctrl
        End Function

        Private Function __BuildControl__control11() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl

            __ctrl = New System.Web.UI.LiteralControl(Global.A.M.A(53134))
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 8891, 69, True})
            Return __ctrl
        End Function

        '<asp:Label ID="lblCloseByDate" runat="server" Text="Close By Date" EnableViewState="false" Width="100%"></asp:Label>
        Private Function __BuildControllblCloseByDate() As System.Web.UI.WebControls.Label
            Dim __ctrl As System.Web.UI.WebControls.Label

            __ctrl = New System.Web.UI.WebControls.Label
            ' This label is placed inside the service panel, so it renders only where that panel
            ' renders.
            Me.lblCloseByDate = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "lblCloseByDate"
            __ctrl.EnableViewState = False
            __ctrl.Text = "Close By Date"
            __ctrl.Width = New Unit(100, UnitType.Percentage)

            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 8960, 161, False})

            Return __ctrl
        End Function

        Private Function __BuildControl__control12() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl

            __ctrl = New System.Web.UI.LiteralControl(Global.A.M.A(87362))
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 9121, 24, True})
            Return __ctrl
        End Function

        Private Function __BuildControldtCloseByDate() As Telerik.Web.UI.RadDateTimePicker
            Dim __ctrl As Telerik.Web.UI.RadDateTimePicker

            __ctrl = New Telerik.Web.UI.RadDateTimePicker
            Me.dtCloseByDate = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "dtCloseByDate"
            ' Both date pickers use the page-level calendar and time view with these IDs instead
            ' of each rendering its own. Controls with those IDs must exist on the page.
            __ctrl.SharedCalendarID = "scParent"
            __ctrl.SharedTimeViewID = "scParentTime"

            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 9145, 174, False})

            Return __ctrl
        End Function

        Private Function __BuildControl__control13() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl

            __ctrl = New System.Web.UI.LiteralControl(Global.A.M.A(86219))
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 9319, 123, True})
            Return __ctrl
        End Function

        '<asp:Label ID="lblInvoiceNumber" runat="server" Text="Invoice Number" EnableViewState="false" Width="100%"></asp:Label>
        Private Function __BuildControllblInvoiceNumber() As System.Web.UI.WebControls.Label
            Dim __ctrl As System.Web.UI.WebControls.Label

            __ctrl = New System.Web.UI.WebControls.Label
            Me.lblInvoiceNumber = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "lblInvoiceNumber"
            __ctrl.EnableViewState = False
            __ctrl.Text = "Invoice Number"
            __ctrl.Width = New Unit(100, UnitType.Percentage)

            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 9442, 165, False})

            Return __ctrl
        End Function

        Private Function __BuildControl__control14() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl

            __ctrl = New System.Web.UI.LiteralControl(Global.A.M.A(49282))
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 9607, 18, True})
            Return __ctrl
        End Function

        '<asp:TextBox ID="edInvoiceNumber" runat="server" Width="100%" EnableViewState="false"></asp:TextBox>
        Private Function __BuildControledInvoiceNumber() As System.Web.UI.WebControls.TextBox
            Dim __ctrl As System.Web.UI.WebControls.TextBox

            __ctrl = New System.Web.UI.WebControls.TextBox
            Me.edInvoiceNumber = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "edInvoiceNumber"
            __ctrl.Width = New Unit(100, UnitType.Percentage)
            ' No MaxLength is set, so the browser places no length limit on the invoice number.
            __ctrl.EnableViewState = False

            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 9625, 118, False})

            Return __ctrl
        End Function

        Private Function __BuildControl__control15() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl

            __ctrl = New System.Web.UI.LiteralControl(Global.A.M.A(53134))
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 9743, 69, True})
            Return __ctrl
        End Function

        '<asp:Label ID="lblServiceDate" runat="server" Text="Service Date" EnableViewState="false" Width="100%"></asp:Label>
        Private Function __BuildControllblServiceDate() As System.Web.UI.WebControls.Label
            Dim __ctrl As System.Web.UI.WebControls.Label

            __ctrl = New System.Web.UI.WebControls.Label
            Me.lblServiceDate = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "lblServiceDate"
            __ctrl.EnableViewState = False
            __ctrl.Text = "Service Date"
            __ctrl.Width = New Unit(100, UnitType.Percentage)

            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 9812, 161, False})

            Return __ctrl
        End Function

        Private Function __BuildControl__control16() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl

            __ctrl = New System.Web.UI.LiteralControl(Global.A.M.A(87362))
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 9973, 24, True})
            Return __ctrl
        End Function

        Private Function __BuildControldtServiceDate() As Telerik.Web.UI.RadDateTimePicker
            Dim __ctrl As Telerik.Web.UI.RadDateTimePicker

            __ctrl = New Telerik.Web.UI.RadDateTimePicker
            ' The field lets the code-behind read and set the service date on this picker.
            Me.dtServiceDate = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "dtServiceDate"
            __ctrl.SharedCalendarID = "scParent"
            ' This picker shares the calendar and time view with the close-by picker, so a change
            ' to either shared ID has to be made for both pickers.
            __ctrl.SharedTimeViewID = "scParentTime"

            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 9997, 174, False})

            Return __ctrl
        End Function

        Private Function __BuildControl__control17() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl

            __ctrl = New System.Web.UI.LiteralControl(Global.A.M.A(86219))
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 10171, 123, True})
            Return __ctrl
        End Function

        '<asp:CheckBox ID="ckServiceCompleted" runat="server" Text="Service Completed" Width="100%" EnableViewState="false" />
        Private Function __BuildControlckServiceCompleted() As System.Web.UI.WebControls.CheckBox
            Dim __ctrl As System.Web.UI.WebControls.CheckBox

            __ctrl = New System.Web.UI.WebControls.CheckBox
            Me.ckServiceCompleted = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "ckServiceCompleted"
            ' Like the Onsite box, the checked state comes from the posted form on each postback,
            ' not from ViewState.
            __ctrl.Text = "Service Completed"
            __ctrl.Width = New Unit(100, UnitType.Percentage)
            __ctrl.EnableViewState = False

            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 10294, 156, False})

            Return __ctrl
        End Function

        Private Function __BuildControl__control18() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl

            __ctrl = New System.Web.UI.LiteralControl(Global.A.M.A(53134))
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 10450, 69, True})
            Return __ctrl
        End Function

        '<asp:CheckBox ID="ckClosed" runat="server" Text="Closed" Width="100%" EnableViewState="false" />
        Private Function __BuildControlckClosed() As System.Web.UI.WebControls.CheckBox
            Dim __ctrl As System.Web.UI.WebControls.CheckBox

            __ctrl = New System.Web.UI.WebControls.CheckBox
            ' This checkbox is placed inside the service panel together with the other service
            ' fields.
            Me.ckClosed = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "ckClosed"
            __ctrl.Text = "Closed"
            __ctrl.Width = New Unit(100, UnitType.Percentage)
            __ctrl.EnableViewState = False

            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 10519, 136, False})

            Return __ctrl
        End Function

        Private Function __BuildControl__control19() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl

            __ctrl = New System.Web.UI.LiteralControl(Global.A.M.A(87704))
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 10655, 42, True})
            Return __ctrl
        End Function

        ''' <summary>
        ''' This panel groups the service fields. The order of the AddParsedSubObject calls below is
        ''' the order in which the fields render, each one as markup, label, markup, input.
        ''' </summary>
        Private Function __BuildControlpnlService() As System.Web.UI.WebControls.Panel
            Dim __ctrl As System.Web.UI.WebControls.Panel

            __ctrl = New System.Web.UI.WebControls.Panel
            Me.pnlService = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "pnlService"
            __ctrl.Width = New Unit(100, UnitType.Percentage)

            ' Children are added through the parser interface so they become content of the panel
            ' in call order, just as nested markup would.
            Dim __parser As System.Web.UI.IParserAccessor = CType(__ctrl, System.Web.UI.IParserAccessor)

            'Workorder Status
            __parser.AddParsedSubObject(Me.__BuildControl__control8())
            __parser.AddParsedSubObject(Me.__BuildControlbtnWorkorderStatusID())
            __parser.AddParsedSubObject(Me.__BuildControl__control10())
            __parser.AddParsedSubObject(Me.__BuildControlcbWorkorderStatus())

            'Close By Date
            __parser.AddParsedSubObject(Me.__BuildControl__control11())
            __parser.AddParsedSubObject(Me.__BuildControllblCloseByDate())
            __parser.AddParsedSubObject(Me.__BuildControl__control12())
            __parser.AddParsedSubObject(Me.__BuildControldtCloseByDate())

            'Invoice Number
            __parser.AddParsedSubObject(Me.__BuildControl__control13())
            __parser.AddParsedSubObject(Me.__BuildControllblInvoiceNumber())
            __parser.AddParsedSubObject(Me.__BuildControl__control14())
            __parser.AddParsedSubObject(Me.__BuildControledInvoiceNumber())

            'Service Date
            __parser.AddParsedSubObject(Me.__BuildControl__control15())
            __parser.AddParsedSubObject(Me.__BuildControllblServiceDate())
            __parser.AddParsedSubObject(Me.__BuildControl__control16())
            __parser.AddParsedSubObject(Me.__BuildControldtServiceDate())

            'Service Completed
            __parser.AddParsedSubObject(Me.__BuildControl__control17())
            __parser.AddParsedSubObject(Me.__BuildControlckServiceCompleted())

            'Closed
            __parser.AddParsedSubObject(Me.__BuildControl__control18())
            __parser.AddParsedSubObject(Me.__BuildControlckClosed())
            ' Trailing static markup after the Closed box, still inside the panel.
            __parser.AddParsedSubObject(Me.__BuildControl__control19())

            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 8294, 2415, False})

            Return __ctrl
        End Function

        Private Function __BuildControl__control20() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl

            __ctrl = New System.Web.UI.LiteralControl(Global.A.M.A(23893))
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 10709, 6, True})
            Return __ctrl
        End Function

        Private Function __BuildControl__control21() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl

            __ctrl = New System.Web.UI.LiteralControl(Global.A.M.A(23893))
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 10736, 6, True})
            Return __ctrl
        End Function

        Private Function __BuildControl__control22() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl

            __ctrl = New System.Web.UI.LiteralControl(Global.A.M.A(87001))
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 10795, 87, True})
            Return __ctrl
        End Function

        'Prepared By
        Private Function __BuildControllblPreparedByID() As System.Web.UI.WebControls.Label
            Dim __ctrl As System.Web.UI.WebControls.Label

            __ctrl = New System.Web.UI.WebControls.Label
            Me.lblPreparedByID = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "lblPreparedByID"
            __ctrl.EnableViewState = False
            __ctrl.Text = Global.A.M.A(87810)
            __ctrl.Width = New Unit(100, UnitType.Percentage)

            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 10882, 161, False})

            Return __ctrl
        End Function

        Private Function __BuildControl__control23() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl

            __ctrl = New System.Web.UI.LiteralControl(Global.A.M.A(49282))
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 11043, 18, True})
            Return __ctrl
        End Function

        Private Function __BuildControlcbPreparedByID() As RadComboBox
            Dim __ctrl As RadComboBox

            __ctrl = New RadComboBox
            ' As with the other combo boxes, the field and ID must keep naming the same control
            ' for the handler to fill it.
            Me.cbPreparedByID = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "cbPreparedByID"
            __ctrl.EnableViewState = False
            __ctrl.Width = New Unit(100, UnitType.Percentage)
            __ctrl.ShowMoreResultsBox = True
            __ctrl.MarkFirstMatch = True

            ' The preparer list is filled by its own handler when the client requests items, in
            ' the same way as the category and status boxes.
            AddHandler __ctrl.ItemsRequested, AddressOf Me.cbPreparedBy_ItemsRequested

            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 11061, 249, False})

            Return __ctrl
        End Function

        Private Function __BuildControl__control24() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl

            __ctrl = New System.Web.UI.LiteralControl(Global.A.M.A(53134))
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 11310, 69, True})
            Return __ctrl
        End Function

        'Introduction
        Private Function __BuildControllblIntroduction() As System.Web.UI.WebControls.Label
            Dim __ctrl As System.Web.UI.WebControls.Label

            __ctrl = New System.Web.UI.WebControls.Label
            Me.lblIntroduction = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "lblIntroduction"
            __ctrl.EnableViewState = False
            __ctrl.Text = Global.A.M.A(87883)
            __ctrl.Width = New Unit(100, UnitType.Percentage)

            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 11379, 161, False})

            Return __ctrl
        End Function

        '<asp:TextBox ID="edIntroduction" runat="server" EnableViewState="false" MaxLength="255" TextMode="MultiLine" Rows="10" Width="100%"></asp:TextBox>
        Private Function __BuildControledIntroduction() As System.Web.UI.WebControls.TextBox
            Dim __ctrl As System.Web.UI.WebControls.TextBox

            __ctrl = New System.Web.UI.WebControls.TextBox
            ' The field gives the code-behind access to the introduction text for reading and
            ' writing.
            Me.edIntroduction = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "edIntroduction"
            __ctrl.EnableViewState = False
            ' Rows takes effect only because TextMode is MultiLine; it sets the visible height to
            ' ten lines.
            __ctrl.Rows = 10
            __ctrl.TextMode = System.Web.UI.WebControls.TextBoxMode.MultiLine
            __ctrl.MaxLength = 255
            __ctrl.Width = New Unit(100, UnitType.Percentage)

            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 11540, 171, False})

            Return __ctrl
        End Function

        Private Function __BuildControl__control25() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl

            __ctrl = New System.Web.UI.LiteralControl(Global.A.M.A(86219))
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 11711, 123, True})
            Return __ctrl
        End Function

        'Approved
        Private Function __BuildControllblDateApproved() As System.Web.UI.WebControls.Label
            Dim __ctrl As System.Web.UI.WebControls.Label

            __ctrl = New System.Web.UI.WebControls.Label
            ' This label captions the approval date; its text is set when the page is built.
            Me.lblDateApproved = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "lblDateApproved"
            __ctrl.EnableViewState = False
            __ctrl.Text = Global.A.M.A(87956)
            __ctrl.Width = New Unit(100, UnitType.Percentage)

            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 11834, 161, False})

            Return __ctrl
        End Function

        Private Function __BuildControl__control26() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl

            __ctrl = New System.Web.UI.LiteralControl(Global.A.M.A(87362))
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 11995, 24, True})
            Return __ctrl
        End Function

    End Class

End Namespace
