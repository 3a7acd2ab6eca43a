''' <summary>
''' Drives the transaction history page over HTTP through a signed-in Browser, against a site that
''' the Site fixture starts once for the whole class. xUnit creates a new instance for each test, so
''' each test signs in afresh as U1001 of ORG01 and starts from the page as first served. The tests
''' cover the form, the date-order check, paging, switching the transfer type, the empty-range
''' message and PDF receipts. Expected ids and amounts depend on the transfers that the site serves
''' for this user.
''' </summary>
Public Class TransactionReceiptTests
    Implements IClassFixture(Of Site)

    ''' <summary>
    ''' Month bounds in yyyy-MM-dd form, typed into the date boxes as text.
    ''' </summary>
    Private Const November As String = "2026-11-01", EndOfNovember As String = "2026-11-30"
    Private ReadOnly user As New Browser("U1001", "ORG01")

    <Fact>
    Public Sub OpensSignedInWithTheTransferTypesDatesAndDisplay()
        Assert.Matches("<title>\s*Transaction History\s*</title>", user.Html)
        ' The intra-bank radio, with value 0, is checked on first load.
        Assert.Matches("name=""ctl00\$CPH_HelpDesk\$uxRadio"" value=""0"" checked=""checked""[^>]*><label[^>]*>&nbsp Intra Bank Transfer<", user.Html)
        Assert.Matches("name=""ctl00\$CPH_HelpDesk\$uxRadio"" value=""1"" onclick[^>]*><label[^>]*>&nbsp Inter Bank Transfer<", user.Html)
        Assert.Contains("From Date :", user.Html)
        Assert.Contains("name=""ctl00$CPH_HelpDesk$uxfromDate$uxDate""", user.Html)
        Assert.Contains("name=""ctl00$CPH_HelpDesk$uxToDate$uxDate""", user.Html)
        Assert.Contains("value=""Display""", user.Html)
    End Sub

    <Fact>
    Public Sub FromDateAfterToDateIsRefused()
        ' The bounds are swapped, so the from date falls after the to date.
        user.Display(EndOfNovember, November)
        Assert.Equal("From date should be less than to date.", user.Message)
        Assert.Empty(user.TransferIds)
    End Sub

    <Fact>
    Public Sub DisplayListsTheFirstTenOfTheUsersTransfersOfTheTypeInTheRange()
        user.Display(November, EndOfNovember)
        ' Twelve type-0 transfers fall in November, and the grid shows ten per page: TR1101 to
        ' TR1110 here, then TR1111 and TR1112 on page 2.
        Assert.Equal({"TR1101", "TR1102", "TR1103", "TR1104", "TR1105", "TR1106", "TR1107", "TR1108", "TR1109", "TR1110"}, user.TransferIds)
    End Sub

    <Fact>
    Public Sub SecondPageHoldsTheRest()
        user.Display(November, EndOfNovember)
        ' Raises the grid's postback event for page 2, as its pager link would.
        user.Post("__EVENTTARGET", "ctl00$CPH_HelpDesk$uxTrView", "__EVENTARGUMENT", "Page$2")
        Assert.Equal({"TR1111", "TR1112"}, user.TransferIds)
    End Sub

    <Fact>
    Public Sub OtherTypeClearsTheGridAndDisplaysItsOwn()
        user.Display(November, EndOfNovember)
        ' Changing the radio alone posts no Display, yet the grid is empty afterwards.
        user.Post("ctl00$CPH_HelpDesk$uxRadio", "1")
        Assert.Empty(user.TransferIds)
        user.Display(November, EndOfNovember)
        Assert.Equal({"TR5101", "TR5102", "TR5103"}, user.TransferIds)
    End Sub

    <Fact>
    Public Sub EmptyRangeSaysRecordNotExistsUntilTheNextDisplay()
        user.Display("2026-09-01", "2026-09-30")
        Assert.Equal("Record Not Exists.", user.Message)
        user.Display(November, EndOfNovember)
        Assert.Equal("", user.Message)
    End Sub

    <Theory>
    <InlineData("0", "ctl03", "Internal Bank Transfer", "TR1102", "575.00")>
    <InlineData("1", "ctl02", "Other Bank Transfer", "TR5101", "12500.00")>
    Public Sub ReceiptOfARowDownloadsAsPdf(type As String, row As String, fileName As String, transferId As String, amount As String)
        user.Post("ctl00$CPH_HelpDesk$uxRadio", type)
        user.Display(November, EndOfNovember)
        Dim response As HttpResponseMessage = user.Post("ctl00$CPH_HelpDesk$uxTrView$" & row & "$uxdownload", "DownLoad Receipt")
        Assert.Equal("application/pdf", response.Content.Headers.ContentType.MediaType)
        Assert.Equal("attachment; filename=""" & fileName & ".pdf""", response.Content.Headers.GetValues("Content-Disposition").Single())
        ' Reads the raw content of page 1, where text is drawn as PDF string literals in
        ' parentheses; this is why the checks include the brackets.
        Dim slip As String = System.Text.Encoding.ASCII.GetString(New iTextSharp.text.pdf.PdfReader(response.Content.ReadAsByteArrayAsync().Result).GetPageContent(1))
        Assert.Contains("(TrId: " & transferId & ")", slip)
        Assert.Contains("(TrAmount: " & amount & ")", slip)
    End Sub

End Class
