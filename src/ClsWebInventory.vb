Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl

Namespace ClsWebInventory
    ''' <summary>
    ''' Holds only the inventory name. InventoryDefault fills one for each permitted inventory, and
    ''' GetInventoryView fills one for a single inventory.
    ''' </summary>
    Public Class Shop_Data
        Public ProductLevelName As String
    End Class

    ''' <summary>
    ''' Filled by VendorInfo from one Vendor row. A text field is an empty string when its column is
    ''' NULL, because DBNull.ToString returns an empty string.
    ''' </summary>
    Public Class Vendor_Data
        Public VendorCode, VendorName, VendorAddress1, VendorAddress2, VendorCity, VendorProvinceName, VendorZipCode, VendorTelephone, VendorFax As String
        Public VendorTermOfPayment, VendorCreditDay As Integer
    End Class

    Public Class Staff_Data
        Public StaffFirstName, StaffLastName As String
    End Class

    Public Class Company_Data
        Public CompanyName, CompanyAddress1, CompanyAddress2, CompanyCity, CompanyProvinceName, CompanyZipCode, CompanyTelephone, CompanyFax, CompanyTaxID As String
        Public DeliveryName, DeliveryAddress1, DeliveryAddress2, DeliveryCity, DeliveryProvince, DeliveryZipCode, DeliveryTelephone, DeliveryFax As String
    End Class

    ''' <summary>
    ''' A value paired with its display text. Documents.Status puts the list index in Value and the
    ''' name for the chosen language in Text.
    ''' </summary>
    Public Class ListItem_Data
        Public Value As Integer
        Public Text As String
    End Class

    ''' <summary>
    ''' Each function in Shops, Vendors, Staffs and Company takes the caller's CDBUtil and
    ''' connection and returns True with its ByRef result filled, or False with a message in
    ''' resultText. On success resultText is left unchanged, so a caller must not read it as
    ''' cleared.
    ''' </summary>
    Public Class Shops
        ' The inventories that the staff role may use.
        Public Shared Function InventoryDefault(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffRoleID As Integer, ByRef shopList As List(Of Shop_Data), ByRef resultText As String) As Boolean
            ' The inner join drops role rows whose ProductLevelID has no ProductLevel row.
            ' Ordering by ProductLevelID makes the list follow inventory IDs, not names.
            Dim dt As DataTable = objDB.List("SELECT p.ProductLevelName FROM StaffRoleInventory r INNER JOIN ProductLevel p ON p.ProductLevelID = r.ProductLevelID WHERE r.StaffRoleID = @p0 ORDER BY p.ProductLevelID", objCnn, staffRoleID)
            ' The list is replaced before the count check, so a failing call still leaves the
            ' caller an empty list rather than the one it passed.
            shopList = New List(Of Shop_Data)
            For Each row As DataRow In dt.Rows
                shopList.Add(New Shop_Data With {.ProductLevelName = row("ProductLevelName").ToString})
            Next
            ' A role with no rows, or whose rows all fail the join, is reported as a failure.
            If shopList.Count = 0 Then
                resultText = "No inventory for staff role " & staffRoleID
                Return False
            End If
            Return True
        End Function

        Public Shared Function GetInventoryView(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal inventoryID As Integer, ByRef shopData As Shop_Data, ByRef resultText As String) As Boolean
            ' The inventory ID is a ProductLevelID, the same key that InventoryDefault joins on.
            Dim dt As DataTable = objDB.List("SELECT ProductLevelName FROM ProductLevel WHERE ProductLevelID = @p0", objCnn, inventoryID)
            If dt.Rows.Count = 0 Then
                resultText = "Inventory " & inventoryID & " not found"
                Return False
            End If
            ' Only the first row is used. On failure shopData keeps whatever the caller passed.
            shopData = New Shop_Data With {.ProductLevelName = dt.Rows(0)("ProductLevelName").ToString}
            Return True
        End Function
    End Class

    Public Class Vendors
        Public Shared Function VendorInfo(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal vendorID As Integer, ByVal vendorType As Integer, ByRef venData As Vendor_Data, ByRef resultText As String) As Boolean
            ' With SELECT *, a renamed or removed column only shows up when the row is read below,
            ' as an exception from the DataRow indexer.
            Dim dt As DataTable = objDB.List("SELECT * FROM Vendor WHERE VendorID = @p0", objCnn, vendorID)
            If dt.Rows.Count = 0 Then
                resultText = "Vendor " & vendorID & " not found"
                Return False
            End If
            Dim row As DataRow = dt.Rows(0)
            ' CInt on a NULL term-of-payment or credit-day column throws instead of returning
            ' False, unlike the text columns, which become empty strings.
            venData = New Vendor_Data With {.VendorCode = row("VendorCode").ToString, .VendorName = row("VendorName").ToString,
                .VendorAddress1 = row("VendorAddress1").ToString, .VendorAddress2 = row("VendorAddress2").ToString, .VendorCity = row("VendorCity").ToString,
                .VendorProvinceName = row("VendorProvinceName").ToString, .VendorZipCode = row("VendorZipCode").ToString,
                .VendorTelephone = row("VendorTelephone").ToString, .VendorFax = row("VendorFax").ToString,
                .VendorTermOfPayment = CInt(row("VendorTermOfPayment")), .VendorCreditDay = CInt(row("VendorCreditDay"))}
            Return True
        End Function
    End Class

    Public Class Staffs
        Public Shared Function StaffInfo(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffID As Integer, ByRef staffData As Staff_Data, ByRef resultText As String) As Boolean
            Dim dt As DataTable = objDB.List("SELECT StaffFirstName, StaffLastName FROM Staffs WHERE StaffID = @p0", objCnn, staffID)
            If dt.Rows.Count = 0 Then
                resultText = "Staff " & staffID & " not found"
                Return False
            End If
            ' First and last name are kept apart, so a caller that joins them chooses its own
            ' separator.
            staffData = New Staff_Data With {.StaffFirstName = dt.Rows(0)("StaffFirstName").ToString, .StaffLastName = dt.Rows(0)("StaffLastName").ToString}
            Return True
        End Function
    End Class

    Public Class Company
        Public Shared Function CompanyInfo(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal shopID As Integer, ByRef cmpData As Company_Data, ByRef resultText As String) As Boolean
            ' The company is looked up by shop, not by its own key. If several rows share the
            ' ShopID, only the first row returned is used.
            Dim dt As DataTable = objDB.List("SELECT * FROM Company WHERE ShopID = @p0", objCnn, shopID)
            If dt.Rows.Count = 0 Then
                resultText = "Company of shop " & shopID & " not found"
                Return False
            End If
            Dim row As DataRow = dt.Rows(0)
            ' Company and delivery details come from the same row, so each delivery field is an
            ' empty string when its column is NULL.
            cmpData = New Company_Data With {.CompanyName = row("CompanyName").ToString, .CompanyAddress1 = row("CompanyAddress1").ToString,
                .CompanyAddress2 = row("CompanyAddress2").ToString, .CompanyCity = row("CompanyCity").ToString,
                .CompanyProvinceName = row("CompanyProvinceName").ToString, .CompanyZipCode = row("CompanyZipCode").ToString,
                .CompanyTelephone = row("CompanyTelephone").ToString, .CompanyFax = row("CompanyFax").ToString, .CompanyTaxID = row("CompanyTaxID").ToString,
                .DeliveryName = row("DeliveryName").ToString, .DeliveryAddress1 = row("DeliveryAddress1").ToString,
                .DeliveryAddress2 = row("DeliveryAddress2").ToString, .DeliveryCity = row("DeliveryCity").ToString,
                .DeliveryProvince = row("DeliveryProvince").ToString, .DeliveryZipCode = row("DeliveryZipCode").ToString,
                .DeliveryTelephone = row("DeliveryTelephone").ToString, .DeliveryFax = row("DeliveryFax").ToString}
            Return True
        End Function
    End Class

    Public Class Documents
        ' The names of Document.DocumentStatus: English for LangID 1, Thai for LangID 2.
        Public Shared Function Status(ByVal langID As Integer) As List(Of ListItem_Data)
            ' Any langID other than 2, including 0 or an unknown value, gets the English names.
            Dim names() As String = If(langID = 2, {"ยกเลิก", "กำลังดำเนินการ", "อนุมัติแล้ว"}, {"Cancelled", "Working", "Approved"})
            Dim items As New List(Of ListItem_Data)
            For i As Integer = 0 To names.Length - 1
                ' Value is the array index, so the same codes 0, 1 and 2 serve both languages and
                ' only Text differs.
                items.Add(New ListItem_Data With {.Value = i, .Text = names(i)})
            Next
            Return items
        End Function
    End Class
End Namespace
