Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl

Namespace POSInventoryPOROModule
    ''' <summary>
    ''' The line list and summary are created with each instance, so the loader can add to them
    ''' without checks and every total starts at zero.
    ''' </summary>
    Public Class Document_Data
        Public DocumentTypeName, DocumentNumber, DocumentRefNumber, InvoiceRef, DocumentNote As String
        Public DocumentStatus, VendorID, DocumentShopID, DocumentRefShopID, DocumentToInventoryID, VendorGroupShopID As Integer
        Public InsertStaffID, UpdateStaffID, ApproveDocStaffID As Integer
        Public DocumentDate, InsertDate, UpdateDate, ApproveDate, CancelDate, DueDate As Date
        Public DocDetailList As New List(Of DocDetail_Data)
        Public DocSummary As New DocSummary_Data
    End Class

    Public Class DocDetail_Data
        Public MaterialCode, MaterialName, UnitName As String
        Public Amount, PricePerUnit, MaterialDiscount, MaterialVAT, MaterialNetPrice As Decimal
    End Class

    Public Class DocSummary_Data
        Public SubTotal, Discount, NetPrice, TotalVAT, GrandTotal As Decimal
    End Class

    ''' <summary>
    ''' Runs every query through the helper and connection it was given. The connection stays the
    ''' caller's to close.
    ''' </summary>
    Public Class POSInventoryPOROModule
        Private objDB As CDBUtil
        Private objCnn As MySqlConnection

        Public Sub New(ByVal db As CDBUtil, ByVal cnn As MySqlConnection, ByVal staffID As Integer, ByVal inventoryID As Integer, ByVal langID As Integer)
            objDB = db
            objCnn = cnn
        End Sub

        ' Loads the document with its lines and summary; a date that is not set stays Nothing.
        Public Function LoadDocumentDetail(ByVal documentID As Integer, ByVal shopID As Integer, ByVal withOldDocument As Boolean, ByVal oldDocumentID As Integer, ByVal oldShopID As Integer, ByRef docData As Document_Data, ByRef resultText As String) As Boolean
            ' Both DocumentID and ShopID must match, so an existing document asked for under
            ' another shop is reported as not found. The LEFT JOIN keeps a document whose type is
            ' missing, and its type name comes back empty.
            Dim dt As DataTable = objDB.List("SELECT d.*, t.DocumentTypeName FROM Document d LEFT JOIN DocumentType t ON t.DocumentTypeID = d.DocumentTypeID WHERE d.DocumentID = @p0 AND d.ShopID = @p1", objCnn, documentID, shopID)
            If dt.Rows.Count = 0 Then
                resultText = "Document " & documentID & " of shop " & shopID & " not found"
                Return False
            End If
            Dim row As DataRow = dt.Rows(0)
            ' A new object replaces the one the caller passed, so anything set on it beforehand is
            ' lost. CInt and CDate throw on NULL in the other columns. Nothing assigned to a Date
            ' is Date.MinValue, so callers test for that value.
            docData = New Document_Data With {.DocumentTypeName = row("DocumentTypeName").ToString, .DocumentNumber = row("DocumentNumber").ToString,
                .DocumentRefNumber = row("DocumentRefNumber").ToString, .InvoiceRef = row("InvoiceRef").ToString, .DocumentNote = row("DocumentNote").ToString,
                .DocumentStatus = CInt(row("DocumentStatus")), .VendorID = CInt(row("VendorID")), .DocumentShopID = CInt(row("ShopID")),
                .DocumentRefShopID = CInt(row("DocumentRefShopID")), .DocumentToInventoryID = CInt(row("DocumentToInventoryID")),
                .VendorGroupShopID = CInt(row("VendorGroupShopID")), .InsertStaffID = CInt(row("InsertStaffID")),
                .UpdateStaffID = CInt(row("UpdateStaffID")), .ApproveDocStaffID = CInt(row("ApproveDocStaffID")),
                .DocumentDate = CDate(row("DocumentDate")), .InsertDate = CDate(row("InsertDate")), .UpdateDate = CDate(row("UpdateDate")),
                .ApproveDate = If(IsDBNull(row("ApproveDate")), Nothing, CDate(row("ApproveDate"))),
                .CancelDate = If(IsDBNull(row("CancelDate")), Nothing, CDate(row("CancelDate"))),
                .DueDate = If(IsDBNull(row("DueDate")), Nothing, CDate(row("DueDate")))}

            ' The LEFT JOIN keeps a line whose material is missing, with empty code, name and
            ' unit, so it still counts in the totals. Ordering by DocDetailID keeps the lines in
            ' entry order.
            Dim lines As DataTable = objDB.List("SELECT m.MaterialCode, m.MaterialName, m.UnitName, l.Amount, l.PricePerUnit, l.MaterialDiscount, l.MaterialVAT FROM DocDetail l LEFT JOIN Material m ON m.MaterialID = l.MaterialID WHERE l.DocumentID = @p0 AND l.ShopID = @p1 ORDER BY l.DocDetailID", objCnn, documentID, shopID)
            For Each line As DataRow In lines.Rows
                Dim detail As New DocDetail_Data With {.MaterialCode = line("MaterialCode").ToString, .MaterialName = line("MaterialName").ToString,
                    .UnitName = line("UnitName").ToString, .Amount = CDec(line("Amount")), .PricePerUnit = CDec(line("PricePerUnit")),
                    .MaterialDiscount = CDec(line("MaterialDiscount")), .MaterialVAT = CDec(line("MaterialVAT"))}
                ' A line's net is its gross minus its discount and leaves VAT out. VAT is only
                ' summed into the document totals.
                detail.MaterialNetPrice = detail.Amount * detail.PricePerUnit - detail.MaterialDiscount
                docData.DocDetailList.Add(detail)
                ' SubTotal sums gross amounts before discount, so the discount is taken off once,
                ' after the loop.
                docData.DocSummary.SubTotal += detail.Amount * detail.PricePerUnit
                docData.DocSummary.Discount += detail.MaterialDiscount
                docData.DocSummary.TotalVAT += detail.MaterialVAT
            Next
            ' Computed once after the loop. With no lines every total stays zero and the load
            ' still succeeds. For example, SubTotal 1565 less Discount 5 gives NetPrice 1560.
            docData.DocSummary.NetPrice = docData.DocSummary.SubTotal - docData.DocSummary.Discount
            ' VAT is added after the discount: NetPrice 1560 plus TotalVAT 109.2 gives GrandTotal
            ' 1669.2.
            docData.DocSummary.GrandTotal = docData.DocSummary.NetPrice + docData.DocSummary.TotalVAT
            Return True
        End Function
    End Class
End Namespace
