Imports System.Globalization
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP

    ''' <summary>
    ''' Marks the class for the framework's global scope. The class builds the TransactionReceipt
    ''' page's control tree in code, and the event handlers live in the inherited TransactionReceipt
    ''' class.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class transactionreceipt_aspx
        Inherits Global.TransactionReceipt

        ''' <summary>
        ''' Set once the first instance has loaded the shared string resource and the file
        ''' dependency list; later instances skip that work and reuse both shared fields.
        ''' </summary>
        Private Shared initialized As Boolean
        ''' <summary>
        ''' Holds the page's static markup text. After FrameworkInitialize points the page at it,
        ''' the CreateResourceBasedLiteralControl calls in BuildContent read slices of it by offset
        ''' and length.
        ''' </summary>
        Private Shared stringResource As Object
        ''' <summary>
        ''' Wrapped list of the twelve source paths built in the constructor; FrameworkInitialize
        ''' registers it on each instance.
        ''' </summary>
        Private Shared fileDependencies As Object

        Public Sub New()
            Me.AppRelativeVirtualPath = "~/TransactionReceipt.aspx"
            ' Only the first construction reads the resource and builds the dependency list;
            ' because the fields are Shared, all later requests reuse them.
            If Not initialized Then
                stringResource = Me.ReadStringResource()
                ' An upper bound of 11 gives twelve slots, indexes 0 through 11, matching the
                ' assignments below.
                Dim dependencies(11) As String
                dependencies(0) = "~/UserControls/VerticalMenu.ascx.vb"
                dependencies(1) = "~/UserControls/VerticalMenu.ascx"
                dependencies(2) = "~/UserControls/PELRAVIADatePicker.ascx.vb"
                dependencies(3) = "~/HelpDesk.master"
                dependencies(4) = "~/UserControls/HorizontalMenu.ascx"
                dependencies(5) = "~/TransactionReceipt.aspx"
                dependencies(6) = "~/UserControls/HorizontalMenu.ascx.vb"
                dependencies(7) = "~/TransactionReceipt.aspx.vb"
                dependencies(8) = "~/HelpDesk.master.vb"
                dependencies(9) = "~/UserControls/ui_Print.ascx.vb"
                dependencies(10) = "~/UserControls/ui_Print.ascx"
                dependencies(11) = "~/UserControls/PelraviaDatePicker.ascx"
                fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                initialized = True
            End If
            ' Runs on every construction, outside the one-time block, so each request sets this
            ' timeout (in seconds) on the server object.
            Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False stops the framework from wiring handlers by method name, such as
        ''' Page_Load. The code-behind's handlers therefore work only through their Handles clauses.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Item with value "0", selected by default so a first visit queries intra-bank transfers;
        ''' the code-behind converts this value to a number and treats 0 as the internal transfer
        ''' case. The leading &amp;nbsp renders as a space before the label.
        ''' </summary>
        Private Function CreateIntraBankItem() As ListItem
            Dim item As New ListItem()
            item.Value = "0"
            item.Selected = True
            item.Text = "&nbsp Intra Bank Transfer"
            Return item
        End Function

        ''' <summary>
        ''' Item with value "1". In the code-behind any value other than 0 selects the other-bank
        ''' receipt title, and exactly 1 adds the organisation element id to the receipt request.
        ''' </summary>
        Private Function CreateInterBankItem() As ListItem
            Dim item As New ListItem()
            item.Value = "1"
            item.Text = "&nbsp Inter Bank Transfer"
            Return item
        End Function

        ''' <summary>
        ''' The intra-bank item is added first, so it appears in the first of the two repeat
        ''' columns.
        ''' </summary>
        Private Sub AddTransferTypeItems(items As ListItemCollection)
            items.Add(CreateIntraBankItem())
            items.Add(CreateInterBankItem())
        End Sub

        ''' <summary>
        ''' Builds the transfer-type selector and stores it in the inherited uxRadio field so the
        ''' code-behind can read SelectedValue. AutoPostBack makes a selection change post back at
        ''' once, which raises SelectedIndexChanged and clears the grid and its saved results.
        ''' </summary>
        Private Function BuildUxRadio() As RadioButtonList
            Dim radio As New RadioButtonList()
            uxRadio = radio
            ' Setting TemplateControl before ApplyStyleSheetSkin lets the control resolve the
            ' page's theme, which BuildControlTree sets to bank_theme1.
            radio.TemplateControl = Me
            radio.ApplyStyleSheetSkin(Me)
            radio.ID = "uxRadio"
            radio.AutoPostBack = True
            radio.RepeatColumns = 2
            AddTransferTypeItems(radio.Items)
            Return radio
        End Function

        ''' <summary>
        ''' Creates the start-date picker and assigns the inherited uxfromDate field;
        ''' InitializeAsUserControl attaches the user control to the page before it is added to the
        ''' tree. The code-behind parses its Text with CDate.
        ''' </summary>
        Private Function BuildUxFromDate() As usercontrols_tssipldatepicker_ascx
            Dim datePicker As New usercontrols_tssipldatepicker_ascx()
            uxfromDate = datePicker
            datePicker.InitializeAsUserControl(Me.Page)
            datePicker.ID = "uxfromDate"
            datePicker.Width = 250
            Return datePicker
        End Function

        ''' <summary>
        ''' Built the same way as the start-date picker and assigned to uxToDate, whose Text is the
        ''' upper bound of the date range check.
        ''' </summary>
        Private Function BuildUxToDate() As usercontrols_tssipldatepicker_ascx
            Dim datePicker As New usercontrols_tssipldatepicker_ascx()
            uxToDate = datePicker
            datePicker.InitializeAsUserControl(Me.Page)
            datePicker.ID = "uxToDate"
            datePicker.Width = 250
            Return datePicker
        End Function

        ''' <summary>
        ''' Display button; the code-behind's uxShow_Click handles its click through the uxShow
        ''' field.
        ''' </summary>
        Private Function BuildUxShow() As Button
            Dim showButton As New Button()
            uxShow = showButton
            showButton.TemplateControl = Me
            showButton.ApplyStyleSheetSkin(Me)
            showButton.ID = "uxShow"
            showButton.CssClass = "btn btn-default"
            showButton.Text = "Display"
            showButton.Visible = True
            Return showButton
        End Function

        Private Sub StyleDateColumn(style As TableItemStyle)
            style.HorizontalAlign = HorizontalAlign.Left
            style.Wrap = False
        End Sub

        ''' <summary>
        ''' Each BoundField's DataField must match a column name in the DataSet returned by
        ''' GetTransferDetail, or DataBind fails.
        ''' </summary>
        Private Function BuildDateColumn() As BoundField
            Dim column As New BoundField()
            column.HeaderText = "Transaction Date"
            column.DataField = "TrDate"
            StyleDateColumn(column.ItemStyle)
            Return column
        End Function

        ''' <summary>
        ''' The ID column has a fixed 50-pixel width and no wrapping, so IDs stay on one line.
        ''' </summary>
        Private Sub StyleIdColumn(style As TableItemStyle)
            style.HorizontalAlign = HorizontalAlign.Left
            style.Wrap = False
            style.Width = New Unit(50.0, UnitType.Pixel)
        End Sub

        Private Function BuildIdColumn() As BoundField
            Dim column As New BoundField()
            column.HeaderText = "Transaction ID"
            column.DataField = "TrId"
            StyleIdColumn(column.ItemStyle)
            Return column
        End Function

        ''' <summary>
        ''' Right alignment lines amounts up by their last digits.
        ''' </summary>
        Private Sub StyleAmountColumn(style As TableItemStyle)
            style.HorizontalAlign = HorizontalAlign.Right
            style.Wrap = False
        End Sub

        Private Function BuildAmountColumn() As BoundField
            Dim column As New BoundField()
            column.HeaderText = "Amount"
            column.DataField = "TrAmount"
            StyleAmountColumn(column.ItemStyle)
            Return column
        End Function

        Private Sub StyleSenderColumn(style As TableItemStyle)
            style.HorizontalAlign = HorizontalAlign.Left
            style.Wrap = False
            style.Width = New Unit(100.0, UnitType.Pixel)
        End Sub

        Private Function BuildSenderColumn() As BoundField
            Dim column As New BoundField()
            column.HeaderText = "Sender A/C No"
            column.DataField = "SenderAccNo"
            StyleSenderColumn(column.ItemStyle)
            Return column
        End Function

        Private Sub StyleReceiverColumn(style As TableItemStyle)
            style.HorizontalAlign = HorizontalAlign.Left
            style.Wrap = False
            style.Width = New Unit(100.0, UnitType.Pixel)
        End Sub

        Private Function BuildReceiverColumn() As BoundField
            Dim column As New BoundField()
            column.HeaderText = "Receiver Name"
            column.DataField = "RecName"
            StyleReceiverColumn(column.ItemStyle)
            Return column
        End Function

        ''' <summary>
        ''' Status is the only bound column allowed to wrap, within 150 pixels, so long status text
        ''' grows downward instead of widening the grid.
        ''' </summary>
        Private Sub StyleStatusColumn(style As TableItemStyle)
            style.HorizontalAlign = HorizontalAlign.Left
            style.Wrap = True
            style.Width = New Unit(150.0, UnitType.Pixel)
        End Sub

        Private Function BuildStatusColumn() As BoundField
            Dim column As New BoundField()
            column.HeaderText = "Status"
            column.DataField = "TrStatus"
            StyleStatusColumn(column.ItemStyle)
            Return column
        End Function

        ''' <summary>
        ''' The item template creates one button per data row; all share the ID uxdownload, made
        ''' unique by each row's naming container. It has no CommandName, so its click reaches
        ''' uxTrView_RowCommand with an empty name and passes the "Page" check there.
        ''' </summary>
        Private Function BuildDownloadButton() As Button
            Dim downloadButton As New Button()
            downloadButton.TemplateControl = Me
            downloadButton.ApplyStyleSheetSkin(Me)
            downloadButton.ID = "uxdownload"
            downloadButton.Text = "DownLoad Receipt"
            downloadButton.CssClass = "btn btn-default"
            ' The DataBinding handler fills CommandArgument while the row's data item is current,
            ' which is when Eval can read it.
            AddHandler downloadButton.DataBinding, AddressOf BindDownloadButton
            Return downloadButton
        End Function

        Public Sub BindDownloadButton(sender As Object, e As EventArgs)
            Dim downloadButton As Button = CType(sender, Button)
            downloadButton.CommandArgument = Convert.ToString(Me.Eval("TrId"), CultureInfo.CurrentCulture)
        End Sub

        ''' <summary>
        ''' Called once per data row to fill the template container with a whitespace literal, the
        ''' download button, then another whitespace literal.
        ''' </summary>
        Private Sub BuildDownloadTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                    "))
            parser.AddParsedSubObject(BuildDownloadButton())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                "))
        End Sub

        Private Sub StyleDownloadColumn(style As TableItemStyle)
            style.HorizontalAlign = HorizontalAlign.Center
        End Sub

        ''' <summary>
        ''' The template column has no data field; its content comes entirely from
        ''' BuildDownloadTemplate, and its cells are centred.
        ''' </summary>
        Private Function BuildDownloadColumn() As TemplateField
            Dim column As New TemplateField()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildDownloadTemplate, Nothing)
            StyleDownloadColumn(column.ItemStyle)
            Return column
        End Function

        ''' <summary>
        ''' Columns are added in display order, left to right, ending with the download column.
        ''' </summary>
        Private Sub AddColumns(columns As DataControlFieldCollection)
            columns.Add(BuildDateColumn())
            columns.Add(BuildIdColumn())
            columns.Add(BuildAmountColumn())
            columns.Add(BuildSenderColumn())
            columns.Add(BuildReceiverColumn())
            columns.Add(BuildStatusColumn())
            columns.Add(BuildDownloadColumn())
        End Sub

        ''' <summary>
        ''' Builds the results grid and assigns the inherited uxTrView field. With AllowPaging and
        ''' PageSize 10, a result of 23 rows shows three pages: rows 1-10, 11-20 and 21-23. Page
        ''' changes go to uxTrView_PageIndexChanging, which rebinds from ViewState.
        ''' </summary>
        Private Function BuildUxTrView() As GridView
            Dim grid As New GridView()
            uxTrView = grid
            grid.TemplateControl = Me
            grid.ApplyStyleSheetSkin(Me)
            grid.ID = "uxTrView"
            grid.Width = New Unit(100.0, UnitType.Percentage)
            ' With generated columns off, only the seven columns added below appear, whatever
            ' other columns the DataSet has.
            grid.AutoGenerateColumns = False
            grid.PageSize = 10
            grid.AllowPaging = True
            ' GridView has no AutoPostBack property, so this value goes through IAttributeAccessor
            ' and ends up as a plain attribute in the rendered markup.
            CType(grid, IAttributeAccessor).SetAttribute("AutoPostBack", "true")
            grid.HeaderStyle.CssClass = "selnora-th"
            AddColumns(grid.Columns)
            Return grid
        End Function

        ''' <summary>
        ''' Fills the CPH_HelpDesk content area. Controls and literal markup are added in this exact
        ''' order, and the literals open and close the table cells around each control, so
        ''' reordering or removing a call breaks the surrounding HTML.
        ''' </summary>
        Private Sub BuildContent(container As Control)
            Dim parser As IParserAccessor = container
            ' The first two literals are read from the shared string resource by offset and
            ' length: 466 characters from offset 0, then 285 from offset 466, so the second starts
            ' where the first ends.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 466, True))
            parser.AddParsedSubObject(BuildUxRadio())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(466, 285, True))
            parser.AddParsedSubObject(BuildUxFromDate())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    </td>" & vbCrLf & "                    <td class=""bold"" style=""text-align: left; width: 150px"">To Date :</td>" & vbCrLf & "                    <td style=""text-align: left; width: 300px"">" & vbCrLf & "                        "))
            parser.AddParsedSubObject(BuildUxToDate())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    </td>" & vbCrLf & "                </tr>" & vbCrLf & vbCrLf & "                <tr class=""bg1"">" & vbCrLf & "                    <td style=""text-align: right;"" colspan=""4"">" & vbCrLf & "                        "))
            parser.AddParsedSubObject(BuildUxShow())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    </td>" & vbCrLf & "                </tr>" & vbCrLf & "            </table>" & vbCrLf & "            <table cellpadding=""0"" cellspacing=""0"" width=""100%""  >" & vbCrLf & "                <tr>" & vbCrLf & "                    <td class=""grid"" align=""center""> " & vbCrLf & "                         "))
            parser.AddParsedSubObject(BuildUxTrView())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        </td>" & vbCrLf & "                    </tr>" & vbCrLf & "                </table>" & vbCrLf & "               " & vbCrLf & vbCrLf & "        </fieldset>" & vbCrLf & "    </div>" & vbCrLf & vbCrLf))
        End Sub

        ''' <summary>
        ''' Sets the title, master page and theme on the page, then registers BuildContent as the
        ''' content for the master's CPH_HelpDesk placeholder. The master page and theme must be set
        ''' this early, before PreInit finishes.
        ''' </summary>
        Private Sub BuildControlTree(page As transactionreceipt_aspx)
            page.Title = "Transaction History"
            page.MasterPageFile = "~/HelpDesk.master"
            page.Theme = "bank_theme1"
            Me.InitializeCulture()
            Me.AddContentTemplate("CPH_HelpDesk", New CompiledTemplateBuilder(AddressOf BuildContent))
            Dim parser As IParserAccessor = page
            ' Only whitespace is added directly to the page; all visible content comes through the
            ' content template.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf))
        End Sub

        ''' <summary>
        ''' Order matters: the string resource pointer must be set before BuildControlTree, whose
        ''' content literals read from it, and the dependencies are registered after the tree
        ''' exists.
        ''' </summary>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(stringResource, 0)
            BuildControlTree(Me)
            Me.AddWrappedFileDependencies(fileDependencies)
            ' Turns on request validation, so form, query string and cookie values are checked
            ' when they are first read.
            Request.ValidateInput()
        End Sub

        Public Overrides Function GetTypeHashCode() As Integer
            Return -870381814
        End Function

        ''' <summary>
        ''' Delegates straight to the base Page processing, which runs the page life cycle.
        ''' </summary>
        Public Overrides Sub ProcessRequest(context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub

    End Class

End Namespace
