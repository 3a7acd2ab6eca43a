#Region "Imports"

Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Text
Imports System.Data
Imports MelleLio.WsHelpDesk.Proxy
Imports Pelravia
#End Region


Partial Class TransactionReceipt
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

#Region "Page Level Events"
    ''' <summary>
    ''' Clears the grid first so old rows vanish even if validation or the service call fails. The
    ''' date order check runs only when a start date is given; an empty end date then makes CDate
    ''' throw, and the outer Catch shows that message as Information.
    ''' </summary>
    Private Sub uxShow_Click(sender As Object, e As EventArgs) Handles uxShow.Click
        Try
            UserControls.MessageBox.DisplayNone()
            Me.uxTrView.DataSource = Nothing
            Me.uxTrView.DataBind()
            If Not String.IsNullOrEmpty(uxfromDate.Text) Then
                If Not CDate(uxfromDate.Text) <= CDate(uxToDate.Text) Then
                    Throw New ApplicationException("From date should be less than to date.")
                End If
            End If
            ' The service takes one text argument of name-value pairs separated by "|", for
            ' example "@p_LoginId : u |@p_TranType : 0 |@p_FromDate : d1 |@p_ToDate : d2 ", with
            ' dates in the current culture's short format. An empty start date makes CDate throw
            ' here, and the inner Catch shows it.
            Try
                Dim ds As New DataSet()
                Dim TransService As New MelleLio.WsHelpDesk.Proxy.FundTransferClient()
                Dim _sb As New Text.StringBuilder()
                With _sb
                    .AppendFormat("@p_LoginId : {0} |", Pelravia.Bank.SessionHelper.User.UserId)
                    .AppendFormat("@p_TranType : {0} |", Me.uxRadio.SelectedValue)
                    .AppendFormat("@p_FromDate : {0} |", CDate(Me.uxfromDate.Text).ToShortDateString())
                    .AppendFormat("@p_ToDate : {0} ", CDate(Me.uxToDate.Text).ToShortDateString())
                End With
                ds = TransService.GetTransferDetail(_sb.ToString())

                ' Results are kept in ViewState only when the first table has rows, because paging
                ' rebinds from that copy. An empty result also clears it, so paging cannot show
                ' stale data.
                If ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
                    Me.uxTrView.DataSource = ds
                    Me.uxTrView.DataBind()
                    ViewState.Item("TrDetails") = ds
                Else
                    UserControls.MessageBox.Show("Record Not Exists.", UserControls.MessageBox.eMessageType.Information)
                    Me.uxTrView.DataSource = Nothing
                    Me.uxTrView.DataBind()
                    ViewState.Item("TrDetails") = Nothing
                End If
            Catch ex As Exception
                UserControls.MessageBox.Show(ex.Message)
            End Try

        Catch ex As Exception
            UserControls.MessageBox.Show(ex.Message, UserControls.MessageBox.eMessageType.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Rebinds the saved DataSet instead of calling the service again; if it is Nothing the grid
    ''' shows no rows.
    ''' </summary>
    Private Sub uxTrView_PageIndexChanging(sender As Object, e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles uxTrView.PageIndexChanging

        Try
            uxTrView.PageIndex = e.NewPageIndex
            uxTrView.DataSource = ViewState.Item("TrDetails")
            uxTrView.DataBind()
        Catch ex As Exception
            UserControls.MessageBox.Show(ex.Message)
        End Try

    End Sub

    Private Sub uxTrView_RowCommand(sender As Object, e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles uxTrView.RowCommand
        ' Pager clicks also raise RowCommand with the name "Page" and are handled by
        ' PageIndexChanging, so only the download button's empty command goes on.
        If e.CommandName = "Page" Then Exit Sub
        Try
            Dim ds As New DataSet()
            Dim TransService As New MelleLio.WsHelpDesk.Proxy.FundTransferClient()
            'GetTransferDtl(For Receipt)
            Dim _sb As New Text.StringBuilder()

            With _sb
                .AppendFormat("@p_RefNo : {0} |", e.CommandArgument)
                ' For inter-bank (value 1) the organisation element id goes between the reference
                ' and the type, for example "@p_RefNo : r |@p_Orgelementid : o |@p_TranType : 1 ".
                If CType(Me.uxRadio.SelectedValue, Double) = 1 Then
                    .AppendFormat("@p_Orgelementid : {0} |", Pelravia.Bank.SessionHelper.User.OrgElementId)
                End If
                .AppendFormat("@p_TranType : {0} ", Me.uxRadio.SelectedValue)

            End With
            ds = TransService.GetTransferDetail(_sb.ToString())

            ' Both branches use the same report file; only the title differs, internal for value 0
            ' and other-bank for any other value.
            If CType(Me.uxRadio.SelectedValue, Double) = 0 Then
                BizGlobalModule.DownLoadPDF(ds, "Internal Bank Transfer", "TransferSlip.rpt", 0)
            Else
                BizGlobalModule.DownLoadPDF(ds, "Other Bank Transfer", "TransferSlip.rpt", 0)
            End If

        Catch ex As Exception
            UserControls.MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A new transfer type makes the shown rows and the saved copy stale, so both are cleared until
    ''' Display is pressed again.
    ''' </summary>
    Private Sub uxRadio_SelectedIndexChanged(sender As Object, e As EventArgs) Handles uxRadio.SelectedIndexChanged
        Me.uxTrView.DataSource = Nothing
        Me.uxTrView.DataBind()
        ViewState.Item("TrDetails") = Nothing
    End Sub

#End Region


End Class
