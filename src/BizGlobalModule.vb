Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Public Module BizGlobalModule

    ''' <summary>Sends the report ~/Reports/reportName, filled with table tableIndex of ds, as the PDF attachment "title.pdf".</summary>
    Public Sub DownLoadPDF(ds As DataSet, title As String, reportName As String, tableIndex As Integer)
        ' Loads the layout from the site's Reports folder, after mapping that folder to a disk
        ' path.
        Dim report As New ReportDocument()
        report.Load(HttpContext.Current.Server.MapPath("~/Reports/" & reportName))
        ' Only the one table is bound. An index outside ds.Tables throws here, before the response
        ' is touched.
        report.SetDataSource(ds.Tables(tableIndex))
        Dim response As HttpResponse = HttpContext.Current.Response
        ' Clearing drops any page markup already buffered, so the body holds only the PDF.
        response.Clear()
        response.ContentType = "application/pdf"
        response.AddHeader("Content-Disposition", "attachment; filename=""" & title & ".pdf""")
        report.ExportToStream(ExportFormatType.PortableDocFormat).CopyTo(response.OutputStream)
        ' Ending the response here stops any later page stage from writing after the PDF.
        response.End()
    End Sub

End Module
