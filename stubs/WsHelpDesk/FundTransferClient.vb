' Stand-in for the client of the WsHelpDesk fund-transfer service, a server that can't be had here.
' It answers from the transfers in Transfers.xml beside it, filtered by the request's "@p_Name : value |" pairs.
Namespace MelleLio.WsHelpDesk.Proxy

    Public Class FundTransferClient

        Public Function GetTransferDetail(parameters As String) As DataSet
            Dim request As New Dictionary(Of String, String)
            For Each pair As String In parameters.Split("|"c)
                Dim nameValue() As String = pair.Split(New String() {" : "}, 2, StringSplitOptions.None)
                If nameValue.Length = 2 Then request(nameValue(0).Trim()) = nameValue(1).Trim()
            Next
            Dim transfers As New DataSet()
            transfers.ReadXml(GetType(FundTransferClient).Assembly.GetManifestResourceStream("Transfers.xml"))
            Dim answer As DataSet = transfers.Clone()
            For Each row As DataRow In transfers.Tables(0).Rows
                If Matches(row, request) Then answer.Tables(0).ImportRow(row)
            Next
            Return answer
        End Function

        ' A parameter @p_X names the column X (column names match without regard to case); the dates bound TrDate, both included.
        Private Shared Function Matches(row As DataRow, request As Dictionary(Of String, String)) As Boolean
            For Each parameter As KeyValuePair(Of String, String) In request
                Dim found As Boolean
                Select Case parameter.Key
                    Case "@p_FromDate" : found = CDate(row("TrDate")).Date >= CDate(parameter.Value)
                    Case "@p_ToDate" : found = CDate(row("TrDate")).Date <= CDate(parameter.Value)
                    Case "@p_RefNo" : found = row("TrId").ToString() = parameter.Value
                    Case Else : found = row(parameter.Key.Substring(3)).ToString() = parameter.Value
                End Select
                If Not found Then Return False
            Next
            Return True
        End Function

    End Class

End Namespace
