Imports System.Net
Imports System.Text
Imports Xunit

' The page as start.sh serves it on http://localhost:8080/.
Public Class ReportPageTests
    Private Shared Function RequestReport(ByVal query As String) As String
        ' Opening and closing a connection first makes sure data.sql is loaded before the page
        ' queries the same database.
        TestData.Connection().Close()
        Using client As New WebClient With {.Encoding = Encoding.UTF8}
            Return client.DownloadString("http://localhost:8080/Inventory/Report/CRReportReceiveFromTransfer.aspx?StaffID=2&StaffRoleID=2&InvenID=1&DocumentShopID=1&" & query)
        End Using
    End Function

    <Fact>
    Public Sub ExportsTheDocumentThroughTheTemplateOfItsLanguage()
        ' The export writes the template's file name as the Template attribute and the DataSet's
        ' XML inside it. That is why the tables sit under NewDataSet, the default DataSet name.
        Dim report As XElement = XElement.Parse(RequestReport("LangID=1&DocumentID=7"))
        Assert.Equal("CRTransferDocument-EN.rpt", report.@Template)
        Dim header As XElement = report.<NewDataSet>.<dtDocHeader>.Single()
        Assert.Equal("RT-0007", header.<DocumentNumber>.Value)
        Assert.Equal("Weekly stock(Document Status : Working)", header.<DocumentNote>.Value)
        Assert.Equal("Central Warehouse", header.<VendorName>.Value)
        Assert.Equal("  99/1 Sukhumvit Rd  12 Moo 3  Bang Na  Bangkok  10260", header.<VendorAddress1>.Value)
        Assert.Equal("Main Store", header.<ToInventoryName>.Value)
        Assert.Equal("Warehouse A", header.<FromInventoryName>.Value)
        Assert.Equal("Somchai  Jaidee", header.<InsertBy>.Value)
        Assert.Equal({"Rice 5 kg", "Fish sauce"}, report.<NewDataSet>.<dtDocDetail>.<MaterialName>.Select(Function(name) name.Value))
        ' Only the first line's net is checked: the 1500 of M001, as in the module test.
        Assert.Equal(1500D, CDec(report.<NewDataSet>.<dtDocDetail>.<MaterialNetPrice>.First()))
        Dim summary As XElement = report.<NewDataSet>.<dtDocSum>.Single()
        Assert.Equal(1669.2D, CDec(summary.<GrandTotal>.Single()))
        ' These are the words ConvertMoneyToAlphabet gives for the grand total 1669.2, that is
        ' 1669 baht and 20 satang.
        Assert.Equal("หนึ่งพันหกร้อยหกสิบเก้าบาทยี่สิบสตางค์", summary.<GrandTotalText>.Value)
        ' ProgramPropertyValue 3/16/1 is 1: the company is the vendor group shop's.
        Assert.Equal("Group Head Office Co.", report.<NewDataSet>.<dtCompanyprofile>.<CompanyName>.Value)

        ' Only the language changes, and with it the template file that is chosen.
        Assert.Equal("CRTransferDocument-TH.rpt", XElement.Parse(RequestReport("LangID=2&DocumentID=7")).@Template)
    End Sub

    <Fact>
    Public Sub ShowsWhyThereIsNoReport()
        Dim page As String = RequestReport("LangID=1&DocumentID=999")
        Assert.DoesNotContain("<Report", page)
        ' The page shows the message that LoadDocumentDetail builds for a document that is not
        ' found, in place of a report.
        Assert.Contains("Document 999 of shop 1 not found", page)
        ' A DocumentID that is not a number gives a page that names the Integer conversion, not a
        ' report.
        Assert.Contains("Integer", RequestReport("LangID=1&DocumentID=x"))
    End Sub
End Class
