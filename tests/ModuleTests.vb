Imports ClsWebInventory
Imports POSInventoryPOROModule
Imports POSMySQL.POSControl
Imports Xunit

Public Class ModuleTests
    ''' <summary>
    ''' One helper serves every test. Each test opens its own connection through TestData, which
    ''' loads the data on first use.
    ''' </summary>
    Private ReadOnly objDB As New CDBUtil

    <Fact>
    Public Sub LoadsTheDocumentWithItsLinesAndTotals()
        Dim docData As New Document_Data, resultText As String = ""
        Using cnn = TestData.Connection()
            ' Document 7 of shop 1 is the document that data.sql loads.
            Assert.True(New POSInventoryPOROModule.POSInventoryPOROModule(objDB, cnn, 2, 1, 1).LoadDocumentDetail(7, 1, False, 0, 0, docData, resultText))
        End Using
        Assert.Equal("", docData.InvoiceRef)
        ' A NULL approval date reads back as Nothing, which for a Date is Date.MinValue.
        Assert.Equal(Nothing, docData.ApproveDate)
        Assert.Equal(New Date(2026, 12, 1, 9, 30, 0), docData.DocumentDate)
        Assert.Equal({"M001", "M002"}, docData.DocDetailList.Select(Function(line) line.MaterialCode))
        ' Line nets exclude VAT. The summary asserts check that SubTotal 1565 minus Discount 5
        ' equals 1560, and that 1560 plus VAT 109.2 equals 1669.2.
        Assert.Equal({1500D, 60D}, docData.DocDetailList.Select(Function(line) line.MaterialNetPrice))
        Assert.Equal(1565D, docData.DocSummary.SubTotal)
        Assert.Equal(5D, docData.DocSummary.Discount)
        Assert.Equal(1560D, docData.DocSummary.NetPrice)
        Assert.Equal(109.2D, docData.DocSummary.TotalVAT)
        Assert.Equal(1669.2D, docData.DocSummary.GrandTotal)
    End Sub

    <Fact>
    Public Sub ADocumentThatDoesNotExistIsNotLoaded()
        Dim docData As New Document_Data, resultText As String = ""
        Using cnn = TestData.Connection()
            ' Same document number but shop 2, so the shop filter alone makes the load fail.
            Assert.False(New POSInventoryPOROModule.POSInventoryPOROModule(objDB, cnn, 2, 1, 1).LoadDocumentDetail(7, 2, False, 0, 0, docData, resultText))
        End Using
        Assert.NotEqual("", resultText)
    End Sub

    <Fact>
    Public Sub LookupsOfAnUnknownIDFail()
        Dim resultText As String = ""
        Using cnn = TestData.Connection()
            ' New objects are passed for the ByRef results. A failing lookup leaves them as
            ' created.
            Assert.False(Vendors.VendorInfo(objDB, cnn, 404, 2, New Vendor_Data, resultText))
            Assert.False(Shops.GetInventoryView(objDB, cnn, 404, New Shop_Data, resultText))
            Assert.False(Staffs.StaffInfo(objDB, cnn, 404, New Staff_Data, resultText))
            Assert.False(Company.CompanyInfo(objDB, cnn, 404, New Company_Data, resultText))
        End Using
        ' Each failing call overwrites resultText, so only the last message, from CompanyInfo, is
        ' checked here.
        Assert.NotEqual("", resultText)
    End Sub

    <Fact>
    Public Sub NamesTheStatusesInEnglishAndThai()
        Assert.Equal({"Cancelled", "Working", "Approved"}, Documents.Status(1).Select(Function(item) item.Text))
        Assert.Equal({"ยกเลิก", "กำลังดำเนินการ", "อนุมัติแล้ว"}, Documents.Status(2).Select(Function(item) item.Text))
        ' Values are the list positions, whatever the language.
        Assert.Equal({0, 1, 2}, Documents.Status(2).Select(Function(item) item.Value))
    End Sub

    ''' <summary>
    ''' The cases cover: 21 for the tens prefix and the final-one word, 11 for the bare tens word,
    ''' 101 for the final-one word after a zero, 1000000 for the millions word, and 0.5 for an
    ''' amount with satang only.
    ''' </summary>
    <Theory>
    <InlineData(0, "ศูนย์บาทถ้วน")>
    <InlineData(21, "ยี่สิบเอ็ดบาทถ้วน")>
    <InlineData(11, "สิบเอ็ดบาทถ้วน")>
    <InlineData(101, "หนึ่งร้อยเอ็ดบาทถ้วน")>
    <InlineData(1000000, "หนึ่งล้านบาทถ้วน")>
    <InlineData(0.5, "ห้าสิบสตางค์")>
    Public Sub ConvertsMoneyToThaiWords(ByVal amount As Decimal, ByVal words As String)
        Assert.Equal(words, pRoMiSeUtil.pRoMiSeUtil.ConvertMoneyToAlphabet(amount))
    End Sub
End Class
