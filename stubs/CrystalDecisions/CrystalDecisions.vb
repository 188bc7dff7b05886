' Stand-in for SAP Crystal Reports, which does not run on Mono: only what the report page and its
' markup use. It lays out no report: its export writes the loaded template's file name and every
' table and row of the data source as XML into the response, then ends the response (Mono's
' Response.End does not always stop the page, so what the page writes after it is suppressed).
Imports System.IO
Imports System.Web

Namespace CrystalDecisions.Shared
    Public Enum ExportFormatType
        PortableDocFormat
    End Enum
End Namespace

Namespace CrystalDecisions.Web
    Public Class CrystalReportViewer
        Inherits System.Web.UI.Control
    End Class
End Namespace

Namespace CrystalDecisions.CrystalReports.Engine
    Public Class ReportDocument
        Inherits System.ComponentModel.Component
        Private reportPath As String
        Private dataSource As DataSet

        Public Sub Load(ByVal filename As String)
            If Not File.Exists(filename) Then Throw New FileNotFoundException("Load report failed.", filename)
            reportPath = filename
        End Sub

        Public Sub SetDataSource(ByVal dataSet As DataSet)
            dataSource = dataSet
        End Sub

        Public Sub ExportToHttpResponse(ByVal formatType As CrystalDecisions.Shared.ExportFormatType, ByVal response As HttpResponse, ByVal asAttachment As Boolean, ByVal attachmentName As String)
            response.Clear()
            response.ContentType = "text/xml"
            response.Write("<Report Template=""" & HttpUtility.HtmlAttributeEncode(Path.GetFileName(reportPath)) & """>")
            response.Write(dataSource.GetXml())
            response.Write("</Report>")
            response.Flush()
            response.SuppressContent = True
            response.End()
        End Sub
    End Class
End Namespace
