' Stand-in for Crystal Reports' run time, a Windows report renderer that can't be had here.
' It can't read a .rpt layout: it writes a PDF (iTextSharp) with the report's name as heading, then each row's columns and values.
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Namespace CrystalDecisions.Shared
    Public Enum ExportFormatType
        PortableDocFormat
    End Enum
End Namespace

Namespace CrystalDecisions.CrystalReports.Engine

    Public Class ReportDocument
        Private reportPath As String
        Private data As DataTable

        Public Sub Load(filename As String)
            reportPath = filename
        End Sub

        Public Sub SetDataSource(dataTable As DataTable)
            data = dataTable
        End Sub

        Public Function ExportToStream(formatType As CrystalDecisions.Shared.ExportFormatType) As Stream
            Dim output As New MemoryStream()
            Dim document As New Document()
            PdfWriter.GetInstance(document, output).CloseStream = False
            document.Open()
            document.Add(New Paragraph(Path.GetFileNameWithoutExtension(reportPath), FontFactory.GetFont(FontFactory.HELVETICA_BOLD, 16)))
            For Each row As DataRow In data.Rows
                For Each column As DataColumn In data.Columns
                    document.Add(New Paragraph(column.ColumnName & ": " & row(column).ToString()))
                Next
            Next
            document.Close()
            output.Position = 0
            Return output
        End Function
    End Class

End Namespace
