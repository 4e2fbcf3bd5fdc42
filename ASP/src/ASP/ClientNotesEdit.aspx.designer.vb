Namespace ASP
    <Global.System.Runtime.CompilerServices.CompilerGlobalScope()> _
    Public Class clientnotesedit_aspx
        Inherits Global.ClientNotesEdit

        Private Shared __intialized As Boolean

        Private Shared __fileDependencies As Object

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub New()
            MyBase.New
            Me.AppRelativeVirtualPath = "~/ClientNotesEdit.aspx"
            If (Global.ASP.clientnotesedit_aspx.__intialized = false) Then
                Global.ASP.clientnotesedit_aspx.__fileDependencies = Me.GetWrappedFileDependencies(New String() {"~/ClientNotesEdit.aspx", ""})
                Global.ASP.clientnotesedit_aspx.__intialized = true
            End If
            Me.Server.ScriptTimeout = 30000000
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildLiteralBeforeHead() As Global.System.Web.UI.LiteralControl
            Dim literal As Global.System.Web.UI.LiteralControl = New Global.System.Web.UI.LiteralControl("")
            Return literal
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildTitleLiteral() As Global.System.Web.UI.LiteralControl
            Dim literal As Global.System.Web.UI.LiteralControl = New Global.System.Web.UI.LiteralControl("")
            Return literal
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildTitle() As Global.System.Web.UI.HtmlControls.HtmlTitle
            Dim title As Global.System.Web.UI.HtmlControls.HtmlTitle = New Global.System.Web.UI.HtmlControls.HtmlTitle()
            Dim literal As Global.System.Web.UI.LiteralControl = Me.BuildTitleLiteral()
            Dim parser As Global.System.Web.UI.IParserAccessor = CType(title, Global.System.Web.UI.IParserAccessor)
            parser.AddParsedSubObject(literal)
            Return title
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildHead() As Global.System.Web.UI.HtmlControls.HtmlHead
            Dim head As Global.System.Web.UI.HtmlControls.HtmlHead = New Global.System.Web.UI.HtmlControls.HtmlHead("")
            Dim title As Global.System.Web.UI.HtmlControls.HtmlTitle = Me.BuildTitle()
            Dim parser As Global.System.Web.UI.IParserAccessor = CType(head, Global.System.Web.UI.IParserAccessor)
            parser.AddParsedSubObject(title)
            Return head
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildLiteralAfterHead() As Global.System.Web.UI.LiteralControl
            Dim literal As Global.System.Web.UI.LiteralControl = New Global.System.Web.UI.LiteralControl("")
            Return literal
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildLiteralFormStart() As Global.System.Web.UI.LiteralControl
            Dim literal As Global.System.Web.UI.LiteralControl = New Global.System.Web.UI.LiteralControl("")
            Return literal
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildScriptManager() As Global.Telerik.Web.UI.RadScriptManager
            Dim manager As Global.Telerik.Web.UI.RadScriptManager = New Global.Telerik.Web.UI.RadScriptManager()
            Me.rsm = manager
            manager.ID = "rsm"
            Return manager
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildLiteralAfterScriptManager() As Global.System.Web.UI.LiteralControl
            Dim literal As Global.System.Web.UI.LiteralControl = New Global.System.Web.UI.LiteralControl("")
            Return literal
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildMenuItem2() As Global.Telerik.Web.UI.RadMenuItem
            Dim item As Global.Telerik.Web.UI.RadMenuItem = New Global.Telerik.Web.UI.RadMenuItem()
            Me.RadMenuItem2 = item
            item.ApplyStyleSheetSkin(Me)
            CType(item, Global.System.Web.UI.IAttributeAccessor).SetAttribute("", "")
            item.Text = ""
            Return item
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildMenuItem3() As Global.Telerik.Web.UI.RadMenuItem
            Dim item As Global.Telerik.Web.UI.RadMenuItem = New Global.Telerik.Web.UI.RadMenuItem()
            Me.RadMenuItem3 = item
            item.ApplyStyleSheetSkin(Me)
            CType(item, Global.System.Web.UI.IAttributeAccessor).SetAttribute("", "")
            item.Text = ""
            Return item
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildMenuItem4() As Global.Telerik.Web.UI.RadMenuItem
            Dim item As Global.Telerik.Web.UI.RadMenuItem = New Global.Telerik.Web.UI.RadMenuItem()
            Me.RadMenuItem4 = item
            item.ApplyStyleSheetSkin(Me)
            CType(item, Global.System.Web.UI.IAttributeAccessor).SetAttribute("", "")
            item.Text = ""
            Return item
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Sub BuildSubMenuItems(ByVal items As Global.Telerik.Web.UI.RadMenuItemCollection)
            Dim item2 As Global.Telerik.Web.UI.RadMenuItem = Me.BuildMenuItem2()
            items.Add(item2)
            Dim item3 As Global.Telerik.Web.UI.RadMenuItem = Me.BuildMenuItem3()
            items.Add(item3)
            Dim item4 As Global.Telerik.Web.UI.RadMenuItem = Me.BuildMenuItem4()
            items.Add(item4)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildMenuItem1() As Global.Telerik.Web.UI.RadMenuItem
            Dim item As Global.Telerik.Web.UI.RadMenuItem = New Global.Telerik.Web.UI.RadMenuItem()
            Me.RadMenuItem1 = item
            item.ApplyStyleSheetSkin(Me)
            CType(item, Global.System.Web.UI.IAttributeAccessor).SetAttribute("", "")
            item.ImageUrl = ""
            item.Value = ""
            item.ToolTip = ""
            Me.BuildSubMenuItems(item.Items)
            Return item
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Sub BuildMenuItems(ByVal items As Global.Telerik.Web.UI.RadMenuItemCollection)
            Dim item1 As Global.Telerik.Web.UI.RadMenuItem = Me.BuildMenuItem1()
            items.Add(item1)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildMenu() As Global.Telerik.Web.UI.RadMenu
            Dim menu As Global.Telerik.Web.UI.RadMenu = New Global.Telerik.Web.UI.RadMenu()
            Me.mnu = menu
            menu.ApplyStyleSheetSkin(Me)
            menu.ID = "mnu"
            menu.Width = New Global.System.Web.UI.WebControls.Unit(100.0R, Global.System.Web.UI.WebControls.UnitType.Percentage)
            Me.BuildMenuItems(menu.Items)
            AddHandler menu.ItemClick, AddressOf Me.mnu_ItemClick
            Return menu
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildLiteralBeforeGrid() As Global.System.Web.UI.LiteralControl
            Dim literal As Global.System.Web.UI.LiteralControl = New Global.System.Web.UI.LiteralControl("")
            Return literal
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildCommandLiteralStart() As Global.System.Web.UI.LiteralControl
            Dim literal As Global.System.Web.UI.LiteralControl = New Global.System.Web.UI.LiteralControl("")
            literal.TemplateControl = Me
            Return literal
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildAddLinkLiteral() As Global.System.Web.UI.LiteralControl
            Dim literal As Global.System.Web.UI.LiteralControl = New Global.System.Web.UI.LiteralControl("")
            Return literal
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildAddLink() As Global.System.Web.UI.WebControls.LinkButton
            Dim button As Global.System.Web.UI.WebControls.LinkButton = New Global.System.Web.UI.WebControls.LinkButton()
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me)
            button.ID = ""
            button.CommandName = ""
            Dim literal As Global.System.Web.UI.LiteralControl = Me.BuildAddLinkLiteral()
            Dim parser As Global.System.Web.UI.IParserAccessor = CType(button, Global.System.Web.UI.IParserAccessor)
            parser.AddParsedSubObject(literal)
            AddHandler button.DataBinding, AddressOf Me.__DataBinding__control15
            Return button
        End Function

        Public Sub __DataBinding__control15(ByVal sender As Object, ByVal e As Global.System.EventArgs)
            Dim target As Global.System.Web.UI.WebControls.LinkButton = CType(sender, Global.System.Web.UI.WebControls.LinkButton)
            Dim container As Global.Telerik.Web.UI.GridItem = CType(CObj(target.BindingContainer), Global.Telerik.Web.UI.GridItem)
            target.Visible = Not Me.Grid.MasterTableView.IsItemInserted
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildCommandLiteralEnd() As Global.System.Web.UI.LiteralControl
            Dim literal As Global.System.Web.UI.LiteralControl = New Global.System.Web.UI.LiteralControl("")
            literal.TemplateControl = Me
            Return literal
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Sub BuildCommandItemTemplate(ByVal container As Global.System.Web.UI.Control)
            Dim literalStart As Global.System.Web.UI.LiteralControl = Me.BuildCommandLiteralStart()
            Dim parser As Global.System.Web.UI.IParserAccessor = CType(container, Global.System.Web.UI.IParserAccessor)
            parser.AddParsedSubObject(literalStart)
            Dim addLink As Global.System.Web.UI.WebControls.LinkButton = Me.BuildAddLink()
            parser.AddParsedSubObject(addLink)
            Dim literalEnd As Global.System.Web.UI.LiteralControl = Me.BuildCommandLiteralEnd()
            parser.AddParsedSubObject(literalEnd)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Sub BuildEditFormEditColumn(ByVal column As Global.Telerik.Web.UI.GridEditCommandColumn)
            column.UniqueName = ""
            column.CancelImageUrl = ""
            column.CancelText = ""
            column.EditImageUrl = ""
            column.EditText = ""
            column.UpdateImageUrl = ""
            column.UpdateText = ""
            column.InsertText = ""
            column.InsertImageUrl = ""
            column.ButtonType = Global.Telerik.Web.UI.GridButtonColumnType.ImageButton
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Sub BuildEditFormSettings(ByVal settings As Global.Telerik.Web.UI.GridEditFormSettings)
            Me.BuildEditFormEditColumn(settings.EditColumn)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Sub BuildEditColumnHeaderStyle(ByVal style As Global.System.Web.UI.WebControls.TableItemStyle)
            style.Width = New Global.System.Web.UI.WebControls.Unit(16.0R, Global.System.Web.UI.WebControls.UnitType.Pixel)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildEditColumn() As Global.Telerik.Web.UI.GridEditCommandColumn
            Dim column As Global.Telerik.Web.UI.GridEditCommandColumn = New Global.Telerik.Web.UI.GridEditCommandColumn()
            column.UniqueName = ""
            column.CancelImageUrl = ""
            column.CancelText = ""
            column.EditImageUrl = ""
            column.EditText = ""
            column.UpdateImageUrl = ""
            column.UpdateText = ""
            column.InsertText = ""
            column.InsertImageUrl = ""
            column.ButtonType = Global.Telerik.Web.UI.GridButtonColumnType.ImageButton
            Me.BuildEditColumnHeaderStyle(column.HeaderStyle)
            Return column
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildColumn1ItemLiteralStart() As Global.System.Web.UI.LiteralControl
            Dim literal As Global.System.Web.UI.LiteralControl = New Global.System.Web.UI.LiteralControl("")
            literal.TemplateControl = Me
            Return literal
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildColumn1ItemLabel() As Global.System.Web.UI.WebControls.Label
            Dim label As Global.System.Web.UI.WebControls.Label = New Global.System.Web.UI.WebControls.Label()
            label.TemplateControl = Me
            label.ApplyStyleSheetSkin(Me)
            label.ID = ""
            Return label
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildColumn1ItemLiteralEnd() As Global.System.Web.UI.LiteralControl
            Dim literal As Global.System.Web.UI.LiteralControl = New Global.System.Web.UI.LiteralControl("")
            literal.TemplateControl = Me
            Return literal
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Sub BuildColumn1ItemTemplate(ByVal container As Global.System.Web.UI.Control)
            Dim literalStart As Global.System.Web.UI.LiteralControl = Me.BuildColumn1ItemLiteralStart()
            Dim parser As Global.System.Web.UI.IParserAccessor = CType(container, Global.System.Web.UI.IParserAccessor)
            parser.AddParsedSubObject(literalStart)
            Dim label As Global.System.Web.UI.WebControls.Label = Me.BuildColumn1ItemLabel()
            parser.AddParsedSubObject(label)
            Dim literalEnd As Global.System.Web.UI.LiteralControl = Me.BuildColumn1ItemLiteralEnd()
            parser.AddParsedSubObject(literalEnd)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildColumn1EditLiteralStart() As Global.System.Web.UI.LiteralControl
            Dim literal As Global.System.Web.UI.LiteralControl = New Global.System.Web.UI.LiteralControl("")
            literal.TemplateControl = Me
            Return literal
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildColumn1EditTextBox() As Global.System.Web.UI.WebControls.TextBox
            Dim textBox As Global.System.Web.UI.WebControls.TextBox = New Global.System.Web.UI.WebControls.TextBox()
            textBox.TemplateControl = Me
            textBox.ApplyStyleSheetSkin(Me)
            textBox.ID = ""
            textBox.EnableViewState = False
            textBox.Rows = 10
            textBox.TextMode = Global.System.Web.UI.WebControls.TextBoxMode.MultiLine
            Return textBox
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildColumn1EditLiteralEnd() As Global.System.Web.UI.LiteralControl
            Dim literal As Global.System.Web.UI.LiteralControl = New Global.System.Web.UI.LiteralControl("")
            literal.TemplateControl = Me
            Return literal
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Sub BuildColumn1EditTemplate(ByVal container As Global.System.Web.UI.Control)
            Dim literalStart As Global.System.Web.UI.LiteralControl = Me.BuildColumn1EditLiteralStart()
            Dim parser As Global.System.Web.UI.IParserAccessor = CType(container, Global.System.Web.UI.IParserAccessor)
            parser.AddParsedSubObject(literalStart)
            Dim textBox As Global.System.Web.UI.WebControls.TextBox = Me.BuildColumn1EditTextBox()
            parser.AddParsedSubObject(textBox)
            Dim literalEnd As Global.System.Web.UI.LiteralControl = Me.BuildColumn1EditLiteralEnd()
            parser.AddParsedSubObject(literalEnd)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildColumn1() As Global.Telerik.Web.UI.GridTemplateColumn
            Dim column As Global.Telerik.Web.UI.GridTemplateColumn = New Global.Telerik.Web.UI.GridTemplateColumn()
            column.ItemTemplate = New Global.System.Web.UI.CompiledBindableTemplateBuilder(New Global.System.Web.UI.BuildTemplateMethod(AddressOf Me.BuildColumn1ItemTemplate), Nothing)
            column.EditItemTemplate = New Global.System.Web.UI.CompiledBindableTemplateBuilder(New Global.System.Web.UI.BuildTemplateMethod(AddressOf Me.BuildColumn1EditTemplate), Nothing)
            column.HeaderText = ""
            column.UniqueName = ""
            Return column
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildColumn2ItemLiteralStart() As Global.System.Web.UI.LiteralControl
            Dim literal As Global.System.Web.UI.LiteralControl = New Global.System.Web.UI.LiteralControl("")
            literal.TemplateControl = Me
            Return literal
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildColumn2ItemLabel() As Global.System.Web.UI.WebControls.Label
            Dim label As Global.System.Web.UI.WebControls.Label = New Global.System.Web.UI.WebControls.Label()
            label.TemplateControl = Me
            label.ApplyStyleSheetSkin(Me)
            label.ID = ""
            Return label
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildColumn2ItemLiteralEnd() As Global.System.Web.UI.LiteralControl
            Dim literal As Global.System.Web.UI.LiteralControl = New Global.System.Web.UI.LiteralControl("")
            literal.TemplateControl = Me
            Return literal
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Sub BuildColumn2ItemTemplate(ByVal container As Global.System.Web.UI.Control)
            Dim literalStart As Global.System.Web.UI.LiteralControl = Me.BuildColumn2ItemLiteralStart()
            Dim parser As Global.System.Web.UI.IParserAccessor = CType(container, Global.System.Web.UI.IParserAccessor)
            parser.AddParsedSubObject(literalStart)
            Dim label As Global.System.Web.UI.WebControls.Label = Me.BuildColumn2ItemLabel()
            parser.AddParsedSubObject(label)
            Dim literalEnd As Global.System.Web.UI.LiteralControl = Me.BuildColumn2ItemLiteralEnd()
            parser.AddParsedSubObject(literalEnd)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildColumn2EditLiteralStart() As Global.System.Web.UI.LiteralControl
            Dim literal As Global.System.Web.UI.LiteralControl = New Global.System.Web.UI.LiteralControl("")
            literal.TemplateControl = Me
            Return literal
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildColumn2EditDatePicker() As Global.Telerik.Web.UI.RadDateTimePicker
            Dim picker As Global.Telerik.Web.UI.RadDateTimePicker = New Global.Telerik.Web.UI.RadDateTimePicker()
            picker.TemplateControl = Me
            picker.ApplyStyleSheetSkin(Me)
            picker.ID = ""
            Return picker
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildColumn2EditLiteralEnd() As Global.System.Web.UI.LiteralControl
            Dim literal As Global.System.Web.UI.LiteralControl = New Global.System.Web.UI.LiteralControl("")
            literal.TemplateControl = Me
            Return literal
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Sub BuildColumn2EditTemplate(ByVal container As Global.System.Web.UI.Control)
            Dim literalStart As Global.System.Web.UI.LiteralControl = Me.BuildColumn2EditLiteralStart()
            Dim parser As Global.System.Web.UI.IParserAccessor = CType(container, Global.System.Web.UI.IParserAccessor)
            parser.AddParsedSubObject(literalStart)
            Dim picker As Global.Telerik.Web.UI.RadDateTimePicker = Me.BuildColumn2EditDatePicker()
            parser.AddParsedSubObject(picker)
            Dim literalEnd As Global.System.Web.UI.LiteralControl = Me.BuildColumn2EditLiteralEnd()
            parser.AddParsedSubObject(literalEnd)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildColumn2() As Global.Telerik.Web.UI.GridTemplateColumn
            Dim column As Global.Telerik.Web.UI.GridTemplateColumn = New Global.Telerik.Web.UI.GridTemplateColumn()
            column.ItemTemplate = New Global.System.Web.UI.CompiledBindableTemplateBuilder(New Global.System.Web.UI.BuildTemplateMethod(AddressOf Me.BuildColumn2ItemTemplate), Nothing)
            column.EditItemTemplate = New Global.System.Web.UI.CompiledBindableTemplateBuilder(New Global.System.Web.UI.BuildTemplateMethod(AddressOf Me.BuildColumn2EditTemplate), Nothing)
            column.HeaderText = ""
            column.UniqueName = ""
            Return column
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildColumn3ItemLiteralStart() As Global.System.Web.UI.LiteralControl
            Dim literal As Global.System.Web.UI.LiteralControl = New Global.System.Web.UI.LiteralControl("")
            literal.TemplateControl = Me
            Return literal
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildColumn3ItemLabel() As Global.System.Web.UI.WebControls.Label
            Dim label As Global.System.Web.UI.WebControls.Label = New Global.System.Web.UI.WebControls.Label()
            label.TemplateControl = Me
            label.ApplyStyleSheetSkin(Me)
            label.ID = ""
            Return label
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildColumn3ItemLiteralEnd() As Global.System.Web.UI.LiteralControl
            Dim literal As Global.System.Web.UI.LiteralControl = New Global.System.Web.UI.LiteralControl("")
            literal.TemplateControl = Me
            Return literal
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Sub BuildColumn3ItemTemplate(ByVal container As Global.System.Web.UI.Control)
            Dim literalStart As Global.System.Web.UI.LiteralControl = Me.BuildColumn3ItemLiteralStart()
            Dim parser As Global.System.Web.UI.IParserAccessor = CType(container, Global.System.Web.UI.IParserAccessor)
            parser.AddParsedSubObject(literalStart)
            Dim label As Global.System.Web.UI.WebControls.Label = Me.BuildColumn3ItemLabel()
            parser.AddParsedSubObject(label)
            Dim literalEnd As Global.System.Web.UI.LiteralControl = Me.BuildColumn3ItemLiteralEnd()
            parser.AddParsedSubObject(literalEnd)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildColumn3EditLiteralStart() As Global.System.Web.UI.LiteralControl
            Dim literal As Global.System.Web.UI.LiteralControl = New Global.System.Web.UI.LiteralControl("")
            literal.TemplateControl = Me
            Return literal
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildColumn3EditComboBox() As Global.Telerik.Web.UI.RadComboBox
            Dim comboBox As Global.Telerik.Web.UI.RadComboBox = New Global.Telerik.Web.UI.RadComboBox()
            comboBox.TemplateControl = Me
            comboBox.ApplyStyleSheetSkin(Me)
            comboBox.ID = ""
            comboBox.MarkFirstMatch = True
            Return comboBox
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildColumn3EditLiteralEnd() As Global.System.Web.UI.LiteralControl
            Dim literal As Global.System.Web.UI.LiteralControl = New Global.System.Web.UI.LiteralControl("")
            literal.TemplateControl = Me
            Return literal
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Sub BuildColumn3EditTemplate(ByVal container As Global.System.Web.UI.Control)
            Dim literalStart As Global.System.Web.UI.LiteralControl = Me.BuildColumn3EditLiteralStart()
            Dim parser As Global.System.Web.UI.IParserAccessor = CType(container, Global.System.Web.UI.IParserAccessor)
            parser.AddParsedSubObject(literalStart)
            Dim comboBox As Global.Telerik.Web.UI.RadComboBox = Me.BuildColumn3EditComboBox()
            parser.AddParsedSubObject(comboBox)
            Dim literalEnd As Global.System.Web.UI.LiteralControl = Me.BuildColumn3EditLiteralEnd()
            parser.AddParsedSubObject(literalEnd)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildColumn3() As Global.Telerik.Web.UI.GridTemplateColumn
            Dim column As Global.Telerik.Web.UI.GridTemplateColumn = New Global.Telerik.Web.UI.GridTemplateColumn()
            column.ItemTemplate = New Global.System.Web.UI.CompiledBindableTemplateBuilder(New Global.System.Web.UI.BuildTemplateMethod(AddressOf Me.BuildColumn3ItemTemplate), Nothing)
            column.EditItemTemplate = New Global.System.Web.UI.CompiledBindableTemplateBuilder(New Global.System.Web.UI.BuildTemplateMethod(AddressOf Me.BuildColumn3EditTemplate), Nothing)
            column.UniqueName = ""
            column.HeaderText = ""
            Return column
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildColumn4ItemLiteralStart() As Global.System.Web.UI.LiteralControl
            Dim literal As Global.System.Web.UI.LiteralControl = New Global.System.Web.UI.LiteralControl("")
            literal.TemplateControl = Me
            Return literal
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildColumn4ItemLabel() As Global.System.Web.UI.WebControls.Label
            Dim label As Global.System.Web.UI.WebControls.Label = New Global.System.Web.UI.WebControls.Label()
            label.TemplateControl = Me
            label.ApplyStyleSheetSkin(Me)
            label.ID = ""
            Return label
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildColumn4ItemLiteralEnd() As Global.System.Web.UI.LiteralControl
            Dim literal As Global.System.Web.UI.LiteralControl = New Global.System.Web.UI.LiteralControl("")
            literal.TemplateControl = Me
            Return literal
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Sub BuildColumn4ItemTemplate(ByVal container As Global.System.Web.UI.Control)
            Dim literalStart As Global.System.Web.UI.LiteralControl = Me.BuildColumn4ItemLiteralStart()
            Dim parser As Global.System.Web.UI.IParserAccessor = CType(container, Global.System.Web.UI.IParserAccessor)
            parser.AddParsedSubObject(literalStart)
            Dim label As Global.System.Web.UI.WebControls.Label = Me.BuildColumn4ItemLabel()
            parser.AddParsedSubObject(label)
            Dim literalEnd As Global.System.Web.UI.LiteralControl = Me.BuildColumn4ItemLiteralEnd()
            parser.AddParsedSubObject(literalEnd)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildColumn4() As Global.Telerik.Web.UI.GridTemplateColumn
            Dim column As Global.Telerik.Web.UI.GridTemplateColumn = New Global.Telerik.Web.UI.GridTemplateColumn()
            column.ItemTemplate = New Global.System.Web.UI.CompiledBindableTemplateBuilder(New Global.System.Web.UI.BuildTemplateMethod(AddressOf Me.BuildColumn4ItemTemplate), Nothing)
            column.UniqueName = ""
            column.HeaderText = ""
            Return column
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildColumn5ItemLiteralStart() As Global.System.Web.UI.LiteralControl
            Dim literal As Global.System.Web.UI.LiteralControl = New Global.System.Web.UI.LiteralControl("")
            literal.TemplateControl = Me
            Return literal
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildColumn5ItemLabel() As Global.System.Web.UI.WebControls.Label
            Dim label As Global.System.Web.UI.WebControls.Label = New Global.System.Web.UI.WebControls.Label()
            label.TemplateControl = Me
            label.ApplyStyleSheetSkin(Me)
            label.ID = ""
            Return label
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildColumn5ItemLiteralEnd() As Global.System.Web.UI.LiteralControl
            Dim literal As Global.System.Web.UI.LiteralControl = New Global.System.Web.UI.LiteralControl("")
            literal.TemplateControl = Me
            Return literal
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Sub BuildColumn5ItemTemplate(ByVal container As Global.System.Web.UI.Control)
            Dim literalStart As Global.System.Web.UI.LiteralControl = Me.BuildColumn5ItemLiteralStart()
            Dim parser As Global.System.Web.UI.IParserAccessor = CType(container, Global.System.Web.UI.IParserAccessor)
            parser.AddParsedSubObject(literalStart)
            Dim label As Global.System.Web.UI.WebControls.Label = Me.BuildColumn5ItemLabel()
            parser.AddParsedSubObject(label)
            Dim literalEnd As Global.System.Web.UI.LiteralControl = Me.BuildColumn5ItemLiteralEnd()
            parser.AddParsedSubObject(literalEnd)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildColumn5() As Global.Telerik.Web.UI.GridTemplateColumn
            Dim column As Global.Telerik.Web.UI.GridTemplateColumn = New Global.Telerik.Web.UI.GridTemplateColumn()
            column.ItemTemplate = New Global.System.Web.UI.CompiledBindableTemplateBuilder(New Global.System.Web.UI.BuildTemplateMethod(AddressOf Me.BuildColumn5ItemTemplate), Nothing)
            column.UniqueName = ""
            column.HeaderText = ""
            Return column
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildButtonColumn() As Global.Telerik.Web.UI.GridButtonColumn
            Dim column As Global.Telerik.Web.UI.GridButtonColumn = New Global.Telerik.Web.UI.GridButtonColumn()
            column.CommandName = ""
            column.ImageUrl = ""
            column.UniqueName = ""
            column.ButtonType = Global.Telerik.Web.UI.GridButtonColumnType.ImageButton
            Return column
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildHiddenBoundColumn() As Global.Telerik.Web.UI.GridBoundColumn
            Dim column As Global.Telerik.Web.UI.GridBoundColumn = New Global.Telerik.Web.UI.GridBoundColumn()
            column.UniqueName = ""
            column.Display = False
            column.DataField = ""
            Return column
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Sub BuildGridColumns(ByVal columns As Global.Telerik.Web.UI.GridColumnCollection)
            Dim editColumn As Global.Telerik.Web.UI.GridEditCommandColumn = Me.BuildEditColumn()
            columns.Add(editColumn)
            Dim column1 As Global.Telerik.Web.UI.GridTemplateColumn = Me.BuildColumn1()
            columns.Add(column1)
            Dim column2 As Global.Telerik.Web.UI.GridTemplateColumn = Me.BuildColumn2()
            columns.Add(column2)
            Dim column3 As Global.Telerik.Web.UI.GridTemplateColumn = Me.BuildColumn3()
            columns.Add(column3)
            Dim column4 As Global.Telerik.Web.UI.GridTemplateColumn = Me.BuildColumn4()
            columns.Add(column4)
            Dim column5 As Global.Telerik.Web.UI.GridTemplateColumn = Me.BuildColumn5()
            columns.Add(column5)
            Dim buttonColumn As Global.Telerik.Web.UI.GridButtonColumn = Me.BuildButtonColumn()
            columns.Add(buttonColumn)
            Dim boundColumn As Global.Telerik.Web.UI.GridBoundColumn = Me.BuildHiddenBoundColumn()
            columns.Add(boundColumn)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Sub BuildMasterTableView(ByVal view As Global.Telerik.Web.UI.GridTableView)
            view.CommandItemTemplate = New Global.System.Web.UI.CompiledTemplateBuilder(New Global.System.Web.UI.BuildTemplateMethod(AddressOf Me.BuildCommandItemTemplate))
            view.EditMode = Global.Telerik.Web.UI.GridEditMode.InPlace
            view.CommandItemDisplay = Global.Telerik.Web.UI.GridCommandItemDisplay.Bottom
            Me.BuildEditFormSettings(view.EditFormSettings)
            Me.BuildGridColumns(view.Columns)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildGrid() As Global.Telerik.Web.UI.RadGrid
            Dim radGrid As Global.Telerik.Web.UI.RadGrid = New Global.Telerik.Web.UI.RadGrid()
            Me.Grid = radGrid
            radGrid.ApplyStyleSheetSkin(Me)
            radGrid.ID = "Grid"
            radGrid.AutoGenerateColumns = False
            Me.BuildMasterTableView(radGrid.MasterTableView)
            AddHandler radGrid.NeedDataSource, AddressOf Me.Grid_NeedDataSource
            AddHandler radGrid.ItemCommand, AddressOf Me.Grid_ItemCommand
            AddHandler radGrid.ItemDataBound, AddressOf Me.Grid_ItemDataBound
            Return radGrid
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildLiteralFormEnd() As Global.System.Web.UI.LiteralControl
            Dim literal As Global.System.Web.UI.LiteralControl = New Global.System.Web.UI.LiteralControl("")
            Return literal
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildForm() As Global.System.Web.UI.HtmlControls.HtmlForm
            Dim form As Global.System.Web.UI.HtmlControls.HtmlForm = New Global.System.Web.UI.HtmlControls.HtmlForm()
            Me.form1 = form
            form.ID = "form1"
            Dim literalStart As Global.System.Web.UI.LiteralControl = Me.BuildLiteralFormStart()
            Dim parser As Global.System.Web.UI.IParserAccessor = CType(form, Global.System.Web.UI.IParserAccessor)
            parser.AddParsedSubObject(literalStart)
            Dim manager As Global.Telerik.Web.UI.RadScriptManager = Me.BuildScriptManager()
            parser.AddParsedSubObject(manager)
            Dim literalAfterManager As Global.System.Web.UI.LiteralControl = Me.BuildLiteralAfterScriptManager()
            parser.AddParsedSubObject(literalAfterManager)
            Dim menu As Global.Telerik.Web.UI.RadMenu = Me.BuildMenu()
            parser.AddParsedSubObject(menu)
            Dim literalBeforeGrid As Global.System.Web.UI.LiteralControl = Me.BuildLiteralBeforeGrid()
            parser.AddParsedSubObject(literalBeforeGrid)
            Dim radGrid As Global.Telerik.Web.UI.RadGrid = Me.BuildGrid()
            parser.AddParsedSubObject(radGrid)
            Dim literalEnd As Global.System.Web.UI.LiteralControl = Me.BuildLiteralFormEnd()
            parser.AddParsedSubObject(literalEnd)
            Return form
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function BuildLiteralPageEnd() As Global.System.Web.UI.LiteralControl
            Dim literal As Global.System.Web.UI.LiteralControl = New Global.System.Web.UI.LiteralControl("")
            Return literal
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Sub __BuildControlTree(ByVal page As clientnotesedit_aspx)
            page.EnableEventValidation = False
            Me.InitializeCulture()
            Dim literalBeforeHead As Global.System.Web.UI.LiteralControl = Me.BuildLiteralBeforeHead()
            Dim parser As Global.System.Web.UI.IParserAccessor = CType(page, Global.System.Web.UI.IParserAccessor)
            parser.AddParsedSubObject(literalBeforeHead)
            Dim head As Global.System.Web.UI.HtmlControls.HtmlHead = Me.BuildHead()
            parser.AddParsedSubObject(head)
            Dim literalAfterHead As Global.System.Web.UI.LiteralControl = Me.BuildLiteralAfterHead()
            parser.AddParsedSubObject(literalAfterHead)
            Dim form As Global.System.Web.UI.HtmlControls.HtmlForm = Me.BuildForm()
            parser.AddParsedSubObject(form)
            Dim literalEnd As Global.System.Web.UI.LiteralControl = Me.BuildLiteralPageEnd()
            parser.AddParsedSubObject(literalEnd)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(Global.ASP.clientnotesedit_aspx.__fileDependencies)
        End Sub

        '''<summary>
        '''Build a hash code that contains all the files this page or user control depends on
        '''</summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Overrides Function GetTypeHashCode() As Integer
            Return -1863137528
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Overrides Sub ProcessRequest(ByVal context As Global.System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
