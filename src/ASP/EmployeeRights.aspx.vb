' Builds the markup and server-control tree of a page with a save button, an employee drop-down, a
' grid of pre-ticked beds, OPD and group checkbox grids bound to a status column, and a nursing
' station list above a second bed grid. FrameworkInitialize first points the page at the shared
' string resource, then __BuildControlTree walks head and form; each __BuildControl method creates
' one control, stores it in the matching page field and hands it to its parent, which adds it in
' render order. Grid columns and row templates are built later by delegates, when each grid
' creates its rows. Every interactive control sits inside one UpdatePanel, so its postbacks run as
' partial updates. Filling the lists and grids and handling their events is left to the base
' class.
Imports System.Runtime.CompilerServices
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
    ''' <summary>
    ''' Fields such as btnSave and grdBed are assigned here but not declared in this class, so code
    ''' in the base class can reach the controls once the tree is built.
    ''' </summary>
    <CompilerGlobalScope()>
    Public Class pf_employeerights_aspx
        Inherits Global.PF_FeedbackRoomRights

        ''' <summary>
        ''' Shared by every instance of the page; set once by the first constructor call so the
        ''' resource and dependency list are not rebuilt for each request.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Holds the page's string resource; CreateResourceBasedLiteralControl slices static markup
        ''' out of it by offset and length after FrameworkInitialize registers it.
        ''' </summary>
        Private Shared __stringResource As Object
        ''' <summary>
        ''' Wrapped list of the .aspx and .vb files, registered on every instance in
        ''' FrameworkInitialize.
        ''' </summary>
        Private Shared __fileDependencies As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            ' Set on every instance, before the one-time block, so each page knows its own virtual
            ' path.
            Me.AppRelativeVirtualPath = "~/PF/EmployeeRights.aspx"
            If Not __initialized Then
                ' ReadStringResource must run before any control is built, because every
                ' resource-based literal in the tree reads from this object.
                __stringResource = Me.ReadStringResource()
                ' The two files whose changes invalidate the page; order here is the order they
                ' are registered.
                Dim dependencies As String() = New String() {"~/PF/EmployeeRights.aspx", "~/PF/EmployeeRights.aspx.vb"}
                __fileDependencies = GetWrappedFileDependencies(dependencies)
                ' Set last, so the resource and dependency fields are both filled before later
                ' constructors skip the block.
                __initialized = True
            End If
            ' ScriptTimeout is in seconds, so 30000000 allows a request to run for about 347 days
            ' (30000000 / 86400 ≈ 347.2) before the server stops it.
            Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                ' False means handlers named like Page_Load are not wired by name; page events
                ' must be attached with Handles or AddHandler.
                Return False
            End Get
        End Property

        <DebuggerNonUserCode()>
        Private Function __BuildControlTitle() As HtmlTitle
            Dim title As New HtmlTitle()
            Dim parser As IParserAccessor = title
            ' The title text is added as a literal child, so it renders between the title tags
            ' with no encoding step.
            parser.AddParsedSubObject(New LiteralControl("Patient Feed Room Rights"))
            Return title
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlEmrStyleLink() As HtmlLink
            Dim link As New HtmlLink()
            link.Href = "../css/EMRStyle.css"
            ' IAttributeAccessor writes rel and type as raw attributes, since HtmlLink exposes
            ' only Href as a typed property.
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
            Return link
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlLaundryStyleLink() As HtmlLink
            Dim link As New HtmlLink()
            link.Href = "../css/LaundryStyle.css"
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
            Return link
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlJQueryUiStyleLink() As HtmlLink
            Dim link As New HtmlLink()
            ' Unlike the other three links this one sets only rel, so no type attribute is
            ' rendered for it.
            link.Href = "../jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css"
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            Return link
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlNSStyleLink() As HtmlLink
            Dim link As New HtmlLink()
            link.Href = "../css/NSStyle.css"
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
            Return link
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlHead() As HtmlHead
            ' The constructor argument is the tag name the control renders with.
            Dim head As New HtmlHead("head")
            Dim title As HtmlTitle = __BuildControlTitle()
            Dim emrLink, laundryLink, jqueryLink, nsLink As HtmlLink
            Dim parser As IParserAccessor = head
            ' Children render in the order they are added, so the title comes first and the four
            ' stylesheets follow in cascade order; a later sheet wins over an earlier one where
            ' rules conflict.
            parser.AddParsedSubObject(title)
            emrLink = __BuildControlEmrStyleLink()
            parser.AddParsedSubObject(emrLink)
            laundryLink = __BuildControlLaundryStyleLink()
            parser.AddParsedSubObject(laundryLink)
            jqueryLink = __BuildControlJQueryUiStyleLink()
            parser.AddParsedSubObject(jqueryLink)
            nsLink = __BuildControlNSStyleLink()
            parser.AddParsedSubObject(nsLink)
            ' Adds the rest of the head markup from the string resource: offset 0, length 4671
            ' characters; the next chunk in the body starts at 4671 (0 + 4671).
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 4671, True))
            Return head
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlScriptManager1() As ScriptManager
            Dim manager As New ScriptManager()
            ' Stores the manager in the page field before any other property is set, so the field
            ' is valid even though this method returns the same object.
            ScriptManager1 = manager
            ' The ID is how UpdatePanel and UpdateProgress find the manager on the page.
            manager.ID = "ScriptManager1"
            Return manager
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlLoadMessageTemplate(ByVal ctrl As Control)
            Dim parser As IParserAccessor = ctrl
            ' The template is plain markup; UpdateProgress shows it only while an asynchronous
            ' postback is running and hides it otherwise.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                <div class=""divLoadStatus"" style=""margin-top:-49px;"">" & vbCrLf & "                    Processing.. Please Wait...</div>" & vbCrLf & "            "))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControldivLoadMessage() As UpdateProgress
            Dim progress As New UpdateProgress()
            divLoadMessage = progress
            ' No AssociatedUpdatePanelID is set, so this progress message appears for a partial
            ' postback from any UpdatePanel on the page.
            progress.ProgressTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlLoadMessageTemplate))
            progress.ID = "divLoadMessage"
            Return progress
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnSave() As Button
            Dim button As New Button()
            btnSave = button
            ' TemplateControl is set before ApplyStyleSheetSkin so the skin lookup runs against
            ' this page.
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btnSave"
            ' The style goes out as a raw attribute, so it is written as given rather than merged
            ' with the CssClass.
            CType(button, IAttributeAccessor).SetAttribute("Style", "width: 100px;height:35px;margin-left:78%")
            ' AccessKey "s" gives the Alt+S shortcut named in the button text.
            button.AccessKey = "s"
            button.Text = "Save[Alt+S]"
            button.CssClass = "NewButton"
            ' False renders an input of type button that posts back through the __doPostBack
            ' script instead of submitting the form, so pressing Enter in a field does not trigger
            ' Save.
            button.UseSubmitBehavior = False
            Return button
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnLoadIngredients() As Button
            Dim button As New Button()
            btnLoadIngredients = button
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btnLoadIngredients"
            ' display: none keeps the button in the output and able to post back, but not visible.
            CType(button, IAttributeAccessor).SetAttribute("Style", "width: 100px; display: none;")
            button.Text = "Load"
            button.CssClass = "NewButton"
            Return button
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlddlEmployee() As DropDownList
            Dim list As New DropDownList()
            ddlEmployee = list
            list.TemplateControl = Me
            list.ApplyStyleSheetSkin(Me)
            list.ID = "ddlEmployee"
            CType(list, IAttributeAccessor).SetAttribute("name", "D1")
            CType(list, IAttributeAccessor).SetAttribute("Style", "width: 44%")
            list.TabIndex = 1
            list.CssClass = "Mandatory"
            ' Changing the employee posts back at once; inside the UpdatePanel this becomes a
            ' partial postback.
            list.AutoPostBack = True
            Return list
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllblSelect() As Label
            Dim label As New Label()
            label.TemplateControl = Me
            label.ApplyStyleSheetSkin(Me)
            label.ID = "lblSelect"
            ' The label reads "UnSelect All" because the header checkbox next to it starts
            ' checked, like every row's checkbox.
            label.Text = "UnSelect All"
            Return label
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlAssBedsHeaderTemplate(ByVal ctrl As Control)
            Dim selectLabel As Label
            Dim parser As IParserAccessor = ctrl
            ' A plain HTML input with no name and no runat, so its state is never posted to the
            ' server; only the row checkboxes carry values back.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                          <input type=""checkbox"" class=""CheckAll"" checked=""checked"" />" & vbCrLf & "                        "))
            selectLabel = __BuildControllblSelect()
            parser.AddParsedSubObject(selectLabel)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlchkAssBedNo() As CheckBox
            Dim check As New CheckBox()
            check.TemplateControl = Me
            check.ApplyStyleSheetSkin(Me)
            check.CssClass = "check"
            check.ID = "chkAssBedNo"
            ' Each row's checkbox starts checked; on postback a box the user clears is not sent,
            ' and CheckBox reads that absence as unchecked.
            check.Checked = True
            Return check
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlAssBedsItemTemplate(ByVal ctrl As Control)
            Dim check As CheckBox
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
            check = __BuildControlchkAssBedNo()
            parser.AddParsedSubObject(check)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlAssBedsCheckField() As TemplateField
            Dim field As New TemplateField()
            ' The header template is built once when the header row is created; the item template
            ' below runs once per data row.
            field.HeaderTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlAssBedsHeaderTemplate))
            ' Nothing is passed as the extract method, so no values are pulled back out of the row
            ' for two-way binding.
            field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlAssBedsItemTemplate), Nothing)
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlAssBedsStationField() As BoundField
            Dim field As New BoundField()
            field.DataField = "NSC_DESC"
            field.HeaderText = "Nursing Station"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlAssBedsBedNoField() As BoundField
            Dim field As New BoundField()
            field.DataField = "BDC_NO"
            field.HeaderText = "Bed No"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlAssBedsColumns(ByVal columns As DataControlFieldCollection)
            Dim checkField As TemplateField = __BuildControlAssBedsCheckField()
            columns.Add(checkField)
            Dim stationField As BoundField = __BuildControlAssBedsStationField()
            columns.Add(stationField)
            Dim bedNoField As BoundField = __BuildControlAssBedsBedNoField()
            columns.Add(bedNoField)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlgrdAssBeds() As GridView
            Dim grid As New GridView()
            grdAssBeds = grid
            grid.TemplateControl = Me
            grid.ApplyStyleSheetSkin(Me)
            grid.ID = "grdAssBeds"
            ' Only the three columns added below are shown; fields in the data source that they do
            ' not name are not displayed.
            grid.AutoGenerateColumns = False
            grid.BorderStyle = BorderStyle.None
            grid.CellPadding = 4
            grid.CssClass = "CommonTable dataTable"
            grid.GridLines = GridLines.None
            grid.Width = New Unit(100.0R, UnitType.Percentage)
            CType(grid, IAttributeAccessor).SetAttribute("Style", "border-collapse: inherit; margin-top:-3px")
            ' The grid keeps these three values per row in DataKeys, so code can read BD_CODE for
            ' a row on postback even though no column displays it.
            grid.DataKeyNames = New String() {"BD_CODE", "BDC_NO", "NSC_DESC"}
            ' Column order is checkbox, nursing station, bed number, which is the order the cells
            ' render in each row.
            __BuildControlAssBedsColumns(grid.Columns)
            Return grid
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlButton1() As Button
            Dim button As New Button()
            Button1 = button
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me)
            button.ID = "Button1"
            CType(button, IAttributeAccessor).SetAttribute("Style", "width: 98px; white-space: normal; font-weight: normal;")
            button.Text = "Add to list >>"
            button.CssClass = "NewButton"
            ' Renders as a script-driven button like btnSave, so Enter in a form field does not
            ' activate it.
            button.UseSubmitBehavior = False
            Return button
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlchkOpd() As CheckBox
            Dim check As New CheckBox()
            check.TemplateControl = Me
            check.ApplyStyleSheetSkin(Me)
            check.ID = "chkOpd"
            ' The checkbox's state is set from the data item when the row binds, not fixed as in
            ' the bed grids.
            AddHandler check.DataBinding, AddressOf __DataBindingchkOpd
            Return check
        End Function

        Public Sub __DataBindingchkOpd(ByVal sender As Object, ByVal e As EventArgs)
            Dim target As CheckBox = CType(sender, CheckBox)
            ' Eval reads "status" from the row being bound; when it equals False IIf yields the
            ' string "False", otherwise "True", and CBool turns that back into a Boolean, so
            ' status True checks the box and status False leaves it clear.
            target.Checked = CBool(IIf(Me.Eval("status") = False, "False", "True"))
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControlOpdItemTemplate(ByVal ctrl As Control)
            Dim check As CheckBox
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
            check = __BuildControlchkOpd()
            parser.AddParsedSubObject(check)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                "))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlOpdCheckField() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlOpdItemTemplate), Nothing)
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlOpdEmptyField() As TemplateField
            ' An empty TemplateField adds a blank cell to each row between the checkbox and the
            ' description.
            Dim field As New TemplateField()
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlOpdDescField() As BoundField
            Dim field As New BoundField()
            field.DataField = "OPDC_DESC"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlOpdColumns(ByVal columns As DataControlFieldCollection)
            Dim checkField As TemplateField = __BuildControlOpdCheckField()
            columns.Add(checkField)
            Dim emptyField As TemplateField = __BuildControlOpdEmptyField()
            columns.Add(emptyField)
            Dim descField As BoundField = __BuildControlOpdDescField()
            columns.Add(descField)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlgrdOPD() As GridView
            Dim grid As New GridView()
            grdOPD = grid
            grid.TemplateControl = Me
            grid.ApplyStyleSheetSkin(Me)
            grid.ID = "grdOPD"
            grid.AutoGenerateColumns = False
            grid.BorderStyle = BorderStyle.None
            grid.CellPadding = 4
            ' With the header hidden, each row is just a checkbox, a blank cell and the OPDC_DESC
            ' text.
            grid.ShowHeader = False
            grid.CssClass = "CommonTable dataTable"
            grid.GridLines = GridLines.None
            grid.Width = New Unit(100.0R, UnitType.Percentage)
            CType(grid, IAttributeAccessor).SetAttribute("Style", "margin-top: -2px")
            ' OPDC_CODE per row is kept in DataKeys, so a ticked row can be matched to its code on
            ' postback.
            grid.DataKeyNames = New String() {"OPDC_CODE"}
            __BuildControlOpdColumns(grid.Columns)
            Return grid
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlchkgroup() As CheckBox
            Dim check As New CheckBox()
            check.TemplateControl = Me
            check.ApplyStyleSheetSkin(Me)
            check.ID = "chkgroup"
            ' Bound the same way as chkOpd, from the "status" column of each group row.
            AddHandler check.DataBinding, AddressOf __DataBindingchkgroup
            Return check
        End Function

        Public Sub __DataBindingchkgroup(ByVal sender As Object, ByVal e As EventArgs)
            Dim target As CheckBox = CType(sender, CheckBox)
            ' Same mapping as the OPD checkbox: status False leaves the box clear, any other value
            ' checks it.
            target.Checked = CBool(IIf(Me.Eval("status") = False, "False", "True"))
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControlGroupItemTemplate(ByVal ctrl As Control)
            Dim check As CheckBox
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
            check = __BuildControlchkgroup()
            parser.AddParsedSubObject(check)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlGroupCheckField() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlGroupItemTemplate), Nothing)
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlGroupDescField() As BoundField
            Dim field As New BoundField()
            field.DataField = "GRC_DESC"
            field.HeaderText = "GROUP"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlGroupColumns(ByVal columns As DataControlFieldCollection)
            Dim checkField As TemplateField = __BuildControlGroupCheckField()
            columns.Add(checkField)
            Dim descField As BoundField = __BuildControlGroupDescField()
            columns.Add(descField)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlgrdGroup() As GridView
            Dim grid As New GridView()
            grdGroup = grid
            grid.TemplateControl = Me
            grid.ApplyStyleSheetSkin(Me)
            grid.ID = "grdGroup"
            grid.AutoGenerateColumns = False
            grid.BorderStyle = BorderStyle.None
            grid.CellPadding = 4
            grid.CssClass = "CommonTable dataTable"
            ' Hiding the header means the "GROUP" header text set on the description column never
            ' renders.
            grid.ShowHeader = False
            grid.GridLines = GridLines.None
            grid.Width = New Unit(100.0R, UnitType.Percentage)
            CType(grid, IAttributeAccessor).SetAttribute("Style", "margin-top: -2px")
            ' GR_CODE per row is kept in DataKeys for reading the ticked groups on postback.
            grid.DataKeyNames = New String() {"GR_CODE"}
            __BuildControlGroupColumns(grid.Columns)
            Return grid
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlLabel1() As Label
            Dim label As New Label()
            Label1 = label
            label.TemplateControl = Me
            label.ApplyStyleSheetSkin(Me)
            label.ID = "Label1"
            label.Text = "Nursing Station"
            Return label
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlddlNS() As DropDownList
            Dim list As New DropDownList()
            ddlNS = list
            list.TemplateControl = Me
            list.ApplyStyleSheetSkin(Me)
            list.ID = "ddlNS"
            CType(list, IAttributeAccessor).SetAttribute("Style", "width: 266px")
            ' Choosing a station posts back at once as a partial update, letting the bed grid
            ' below be reloaded.
            list.AutoPostBack = True
            Return list
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllblRoomSelectAll() As Label
            Dim label As New Label()
            label.TemplateControl = Me
            label.ApplyStyleSheetSkin(Me)
            label.ID = "lblRoomSelectAll"
            ' Reads "Select All" because the header checkbox and the row checkboxes in this grid
            ' start unchecked.
            label.Text = "Select All"
            Return label
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlBedHeaderTemplate(ByVal ctrl As Control)
            Dim selectLabel As Label
            Dim parser As IParserAccessor = ctrl
            ' Plain HTML input with no name, like the assigned-beds header, so its state is not
            ' posted back.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                           <input type=""checkbox"" class=""CheckAllRooms"" />" & vbCrLf & "                                        "))
            selectLabel = __BuildControllblRoomSelectAll()
            parser.AddParsedSubObject(selectLabel)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlchkBedNo() As CheckBox
            Dim check As New CheckBox()
            check.TemplateControl = Me
            check.ApplyStyleSheetSkin(Me)
            check.ID = "chkBedNo"
            check.Text = ""
            ' The checkRooms class is a separate hook from the check class used on the
            ' assigned-bed checkboxes, so the two grids can be styled or scripted apart.
            check.CssClass = "checkRooms"
            Return check
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlBedItemTemplate(ByVal ctrl As Control)
            Dim check As CheckBox
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
            check = __BuildControlchkBedNo()
            parser.AddParsedSubObject(check)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlBedCheckField() As TemplateField
            Dim field As New TemplateField()
            ' Header and item templates are separate delegates; the header one runs once per grid,
            ' the item one once per bed row.
            field.HeaderTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlBedHeaderTemplate))
            field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlBedItemTemplate), Nothing)
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlBedNoField() As BoundField
            Dim field As New BoundField()
            field.DataField = "BDC_NO"
            field.HeaderText = "Bed No"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlBedColumns(ByVal columns As DataControlFieldCollection)
            Dim checkField As TemplateField = __BuildControlBedCheckField()
            columns.Add(checkField)
            Dim bedNoField As BoundField = __BuildControlBedNoField()
            columns.Add(bedNoField)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlgrdBed() As GridView
            Dim grid As New GridView()
            grdBed = grid
            grid.TemplateControl = Me
            grid.ApplyStyleSheetSkin(Me)
            grid.ID = "grdBed"
            CType(grid, IAttributeAccessor).SetAttribute("Style", "border-collapse: inherit; margin-top: -2px")
            grid.AutoGenerateColumns = False
            grid.BorderStyle = BorderStyle.None
            grid.CellPadding = 4
            grid.CssClass = "CommonTable dataTable"
            grid.GridLines = GridLines.None
            grid.Width = New Unit(100.0R, UnitType.Percentage)
            ' Unlike grdAssBeds this grid keeps only BD_CODE and BDC_NO per row, with no nursing
            ' station description.
            grid.DataKeyNames = New String() {"BD_CODE", "BDC_NO"}
            __BuildControlBedColumns(grid.Columns)
            Return grid
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlBedPanelTemplate(ByVal ctrl As Control)
            Dim saveButton As Button
            Dim bedGrid As GridView
            Dim loadButton As Button
            Dim employeeList As DropDownList
            Dim assignedBedsGrid As GridView
            Dim addButton As Button
            Dim opdGrid, groupGrid As GridView
            Dim stationLabel As Label
            Dim stationList As DropDownList
            Dim parser As IParserAccessor = ctrl
            ' Opens the footer bar that holds the save and load buttons; its fixed position keeps
            ' it at the bottom of the window.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                <div id=""divFooterTools"" class=""LGBorder LGShadow"" style=""position: fixed; bottom: -4px;" & vbCrLf & "                    left: 2px; background-color: #f1f1f1; width: 98%; padding: 10px; text-align: center;"">" & vbCrLf & "                    "))
            saveButton = __BuildControlbtnSave()
            parser.AddParsedSubObject(saveButton)
            ' Static markup between the two footer buttons, at offset 4671 for 259 characters;
            ' each later chunk starts where the one before it ended, such as 4930 = 4671 + 259.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(4671, 259, True))
            loadButton = __BuildControlbtnLoadIngredients()
            parser.AddParsedSubObject(loadButton)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(4930, 580, True))
            employeeList = __BuildControlddlEmployee()
            parser.AddParsedSubObject(employeeList)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(5510, 536, True))
            assignedBedsGrid = __BuildControlgrdAssBeds()
            parser.AddParsedSubObject(assignedBedsGrid)
            ' Closes the assigned-beds area and opens the floating block that holds the Add
            ' button, placed between the assigned grid and the selection grids.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    </div>" & vbCrLf & "                </div>" & vbCrLf & "                <div style=""float: right; margin-top: 200px; margin-right: 10px"">" & vbCrLf & "                    "))
            addButton = __BuildControlButton1()
            parser.AddParsedSubObject(addButton)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(6046, 446, True))
            opdGrid = __BuildControlgrdOPD()
            parser.AddParsedSubObject(opdGrid)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(6492, 466, True))
            groupGrid = __BuildControlgrdGroup()
            parser.AddParsedSubObject(groupGrid)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(6958, 292, True))
            stationLabel = __BuildControlLabel1()
            parser.AddParsedSubObject(stationLabel)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            stationList = __BuildControlddlNS()
            parser.AddParsedSubObject(stationList)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(7250, 270, True))
            bedGrid = __BuildControlgrdBed()
            parser.AddParsedSubObject(bedGrid)
            ' Closes the bed grid's containers and the panel's outer divs; these tags must match
            ' the divs opened in the resource chunks above.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        " & vbCrLf & "                    </div>" & vbCrLf & "                </div>" & vbCrLf & "                </div>" & vbCrLf & "            "))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlUpdatePanelBed() As UpdatePanel
            Dim panel As New UpdatePanel()
            UpdatePanelBed = panel
            ' The content template runs when the panel creates its child controls, and only then
            ' are fields such as btnSave and grdBed set; they are empty before that.
            panel.ContentTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlBedPanelTemplate))
            panel.ID = "UpdatePanelBed"
            Return panel
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlform1() As HtmlForm
            Dim form As New HtmlForm()
            ' The form field is set before children are added, so it already refers to the form
            ' while its contents are built.
            form1 = form
            form.ID = "form1"
            Dim manager As ScriptManager
            Dim progress As UpdateProgress
            Dim panel As UpdatePanel
            Dim parser As IParserAccessor = form
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            ' The ScriptManager is added first in the form; the UpdateProgress and UpdatePanel
            ' built after it need one on the page.
            manager = __BuildControlScriptManager1()
            parser.AddParsedSubObject(manager)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <div id=""SummaryDiv"" style=""width:97.5%;height:100%; margin-left:2px; margin-top:40px;"">" & vbCrLf & "        "))
            ' The progress message sits outside the UpdatePanel, so it is not replaced when a
            ' partial update refreshes the panel.
            progress = __BuildControldivLoadMessage()
            parser.AddParsedSubObject(progress)
            ' Static markup at offset 7520 for 465 characters between the progress message and the
            ' panel.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(7520, 465, True))
            panel = __BuildControlUpdatePanelBed()
            parser.AddParsedSubObject(panel)
            ' Final resource chunk at offset 7985 for 513 characters; with it the slices cover the
            ' resource from 0 to 8498 with no gaps.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(7985, 513, True))
            Return form
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal ctrl As pf_employeerights_aspx)
            ' The culture is set before any control is built, so anything that depends on culture
            ' sees the right setting.
            InitializeCulture()
            Dim head As HtmlHead
            Dim form As HtmlForm
            Dim parser As IParserAccessor = ctrl
            ' The doctype and opening html tag go in as a literal, so they render before the head
            ' exactly as written.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
            head = __BuildControlHead()
            parser.AddParsedSubObject(head)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
            form = __BuildControlform1()
            parser.AddParsedSubObject(form)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            ' The base setup runs first so the page is ready before its child controls are added.
            MyBase.FrameworkInitialize()
            ' Must come before __BuildControlTree, since every CreateResourceBasedLiteralControl
            ' call in the tree reads from this pointer.
            Me.SetStringResourcePointer(__stringResource, 0)
            ' Builds the whole tree on this instance; UpdatePanel content and grid rows are still
            ' built later, by their templates.
            __BuildControlTree(Me)
            ' Registers the file dependencies that the first constructor call built, on every
            ' request.
            AddWrappedFileDependencies(__fileDependencies)
            ' Turns on request validation, so input the base class reads from the form, query
            ' string or cookies is checked as it is accessed.
            Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            ' A fixed value returned for every instance, so all instances report the same type
            ' hash.
            Return -1433990928
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            ' Passes the whole request pipeline to the base page unchanged.
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
