Imports System.Data
Imports System.Data.SqlClient
Imports System.Globalization
Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl
Imports POSInventoryPOROModule
Imports CrystalDecisions.Web
Imports System.Web.UI
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.Shared
Imports ClsWebInventory
Imports pRoMiSeUtil


Partial Class Inventory_Report_CRReportReceiveFromTransfer
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Database helper shared by every lookup on this page; EstablishConnection in Page_Load
    ''' replaces objCnn, and each later query passes objDB and objCnn together.
    ''' </summary>
    Dim objDB As New POSMySQL.POSControl.CDBUtil
    Dim objCnn As New MySqlConnection
    ''' <summary>
    ''' Filled by LoadNewDocument and then read throughout GenarateDataset, so the document must
    ''' load before the dataset is built.
    ''' </summary>
    Dim docData As Document_Data
    Dim objInv As POSInventoryPOROModule.POSInventoryPOROModule

    ''' <summary>
    ''' Invariant culture keeps the date strings written into the dataset the same whatever culture
    ''' the server or request uses.
    ''' </summary>
    Dim InvC As CultureInfo = System.Globalization.CultureInfo.InvariantCulture
    ''' <summary>
    ''' These defaults apply when the matching query-string value is missing or not numeric;
    ''' Page_Load overwrites them otherwise.
    ''' </summary>
    Dim InvId As Integer = 1
    Dim toInvID As Integer = 0
    Dim langID As Integer = 1
    Dim staffID As Integer = 2
    Dim staffRoleID As Integer = 2
    Dim pms_url As String = ""
    Dim msgSave As String = "", msgApprove As String = "", msgCancel As String = "", msgDelete As String = ""

    Dim DocumentTypeID As Integer = 25
    Dim TranferDocumentTypeID As Integer = 3
    Dim venData As Vendor_Data
    Dim staffData As Staff_Data
    Dim companyData As Company_Data
    Dim shopData As Shop_Data
    ''' <summary>
    ''' This page-level variable collects error text from the lookups in GenarateDataset. Page_Load
    ''' declares its own local of the same name, so load errors are not written here.
    ''' </summary>
    Dim strResultText As String = ""

    ''' <summary>
    ''' Set in Page_Init before Page_Load runs, so the report file is already chosen when the report
    ''' is loaded.
    ''' </summary>
    Dim crPath As String
    Dim docHeader As String
    Dim PrinterName As String = ""

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        ' LangID 1 selects the English layout. Both 2 and the fallback branch select the Thai
        ' layout.
        If Request.QueryString("LangID") = 1 Then
            crPath = Server.MapPath("..\Report\CRTransferDocument-EN.rpt")
        ElseIf Request.QueryString("LangID") = 2 Then
            crPath = Server.MapPath("..\Report\CRTransferDocument-TH.rpt")
        Else
            crPath = Server.MapPath("..\Report\CRTransferDocument-TH.rpt")
        End If
    End Sub
    ''' <summary>
    ''' Reads the request parameters, loads one document, builds the dataset and streams the report
    ''' as a PDF. If the document does not load, the page writes the error text as encoded HTML
    ''' instead.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' The connection must exist before the inventory module and the lookups below are
            ' created, because they all receive objCnn.
            objCnn = objDB.EstablishConnection
            ' The value is used only when it is present and numeric; otherwise the field default
            ' stays.
            If Not Request.QueryString("LangID") Is Nothing And IsNumeric(Request.QueryString("LangID")) Then
                langID = CInt(Request.QueryString("LangID"))
            End If
            If Not Request.QueryString("StaffID") Is Nothing And IsNumeric(Request.QueryString("StaffID")) Then
                staffID = CInt(Request.QueryString("StaffID"))
            End If
            If Not Request.QueryString("StaffRoleID") Is Nothing And IsNumeric(Request.QueryString("StaffRoleID")) Then
                staffRoleID = CInt(Request.QueryString("StaffRoleID"))
            End If

            If Not Request.QueryString("DocumentTypeID") Is Nothing And IsNumeric(Request.QueryString("DocumentTypeID")) Then
                DocumentTypeID = CInt(Request.QueryString("DocumentTypeID"))
            End If
            If Not Request.QueryString("TranferDocumentTypeID") Is Nothing And IsNumeric(Request.QueryString("TranferDocumentTypeID")) Then
                TranferDocumentTypeID = CInt(Request.QueryString("TranferDocumentTypeID"))
            End If

            pms_url = "&LangID=" & langID & "&StaffID=" & staffID & "&StaffRoleID=" & staffRoleID & "&DocumentTypeID=" & DocumentTypeID & "&TranferDocumentTypeID=" & TranferDocumentTypeID & "&InvenID=" & Request.QueryString("InvenID")

            ' This local, not the page field, receives messages from InventoryDefault and
            ' LoadNewDocument, and its text is what the Else branch shows.
            Dim strResultText As String = ""
            Dim shopList As New List(Of Shop_Data)
            ClsWebInventory.Shops.InventoryDefault(objDB, objCnn, staffRoleID, shopList, strResultText)

            ' InvenID, DocumentShopID and DocumentID are converted with CInt and no check. A
            ' missing or non-numeric value throws, and the Catch below writes the exception
            ' message instead of a report.
            InvId = CInt(Request.QueryString("InvenID"))
            docData = New Document_Data
            ' The module is built with the staff, inventory and language values parsed above, so
            ' those values must be set before this line.
            objInv = New POSInventoryPOROModule.POSInventoryPOROModule(objDB, objCnn, staffID, InvId, langID)

            ' The two zeros are passed as the old document and shop IDs.
            If LoadNewDocument(CInt(Request.QueryString("DocumentShopID")), CInt(Request.QueryString("DocumentID")), 0, 0, strResultText) Then
                Dim ds As DataSet
                ds = GenarateDataset()
                Using report As New ReportDocument

                    ' Hides the page's viewer control, because the output goes straight to the
                    ' response as a PDF.
                    CrReport.Visible = False
                    report.Load(crPath)
                    report.SetDataSource(ds)
                    ' Writes the PDF inline, not as an attachment, under the name "Document". This
                    ' call ends the response, which raises ThreadAbortException; the Catch filter
                    ' lets that exception pass so it is not reported as an error.
                    report.ExportToHttpResponse(ExportFormatType.PortableDocFormat, Response, False, "Document")
                End Using
            Else
                Response.Write(Server.HtmlEncode(strResultText))
            End If

        Catch ex As Exception When Not TypeOf ex Is Threading.ThreadAbortException
            ' Reached only for exceptions other than ThreadAbortException. The message is
            ' HTML-encoded before it is written into the response.
            Response.Write(Server.HtmlEncode(ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Fills docData through the inventory module and returns its success flag. On failure,
    ''' resultText carries the module's message back to the caller.
    ''' </summary>
    Function LoadNewDocument(ShopID As Integer, DocID As Integer, oldShopID As Integer, oldDocID As Integer, ByRef resultText As String) As Boolean
        If objInv.LoadDocumentDetail(DocID, ShopID, False, oldDocID, oldShopID, docData, resultText) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Builds four tables, each with at most one row except the detail table, from docData and
    ''' extra lookups. The table names and column names must match what the report files expect,
    ''' because SetDataSource binds by name.
    ''' </summary>
    Function GenarateDataset() As DataSet
        Dim ds As New DataSet
        Dim dtDocumentHeader As New DataTable
        Dim dtDocumentDetail As New DataTable
        Dim dtDocumentSummary As New DataTable
        Dim dtCompany As New DataTable

        '----------- Document Header ----------
        dtDocumentHeader.Clear()
        ' Each header column gets a value below, except CancelBy, which is never assigned and
        ' stays DBNull.
        dtDocumentHeader.TableName = "dtDocHeader"
        dtDocumentHeader.Columns.Add("DocumentTypeName", GetType(String))
        dtDocumentHeader.Columns.Add("DocumentNumber", GetType(String))
        dtDocumentHeader.Columns.Add("DocumentRefNumber", GetType(String))
        dtDocumentHeader.Columns.Add("InvoiceRef", GetType(String))
        dtDocumentHeader.Columns.Add("DocumentDate", GetType(DateTime))
        dtDocumentHeader.Columns.Add("DocumentNote", GetType(String))
        dtDocumentHeader.Columns.Add("VendorCode", GetType(String))
        dtDocumentHeader.Columns.Add("VendorName", GetType(String))
        dtDocumentHeader.Columns.Add("VendorAddress1", GetType(String))
        dtDocumentHeader.Columns.Add("VendorAddress2", GetType(String))
        dtDocumentHeader.Columns.Add("VendorCity", GetType(String))
        dtDocumentHeader.Columns.Add("ProvinceName", GetType(String))
        dtDocumentHeader.Columns.Add("VendorZipCode", GetType(String))
        dtDocumentHeader.Columns.Add("VendorTelephone", GetType(String))
        dtDocumentHeader.Columns.Add("VendorTermOfPayment", GetType(String))
        dtDocumentHeader.Columns.Add("VendorCreditDay", GetType(String))
        dtDocumentHeader.Columns.Add("InventoryName", GetType(String))
        dtDocumentHeader.Columns.Add("ToInventoryName", GetType(String))
        dtDocumentHeader.Columns.Add("FromInventoryName", GetType(String))
        dtDocumentHeader.Columns.Add("VendorFax", GetType(String))
        dtDocumentHeader.Columns.Add("DueDate", GetType(String))
        dtDocumentHeader.Columns.Add("InsertBy", GetType(String))
        dtDocumentHeader.Columns.Add("UpdateBy", GetType(String))
        dtDocumentHeader.Columns.Add("ApproveBy", GetType(String))
        dtDocumentHeader.Columns.Add("CancelBy", GetType(String))
        dtDocumentHeader.Columns.Add("InsertDate", GetType(String))
        dtDocumentHeader.Columns.Add("UpdateDate", GetType(String))
        dtDocumentHeader.Columns.Add("ApproveDate", GetType(String))
        dtDocumentHeader.Columns.Add("CancelDate", GetType(String))

        '----------- Doucment Detail ----------
        dtDocumentDetail.Clear()
        dtDocumentDetail.TableName = "dtDocDetail"
        dtDocumentDetail.Columns.Add("No", GetType(String))
        dtDocumentDetail.Columns.Add("MaterialCode", GetType(String))
        dtDocumentDetail.Columns.Add("MaterialName", GetType(String))
        dtDocumentDetail.Columns.Add("Amount", GetType(Decimal))
        dtDocumentDetail.Columns.Add("PricePerUnit", GetType(Decimal))
        dtDocumentDetail.Columns.Add("UnitName", GetType(String))
        dtDocumentDetail.Columns.Add("MaterialDiscount", GetType(Decimal))
        dtDocumentDetail.Columns.Add("MaterialVAT", GetType(Decimal))
        dtDocumentDetail.Columns.Add("MaterialNetPrice", GetType(Decimal))

        '----------- Document Sum ----------
        dtDocumentSummary.Clear()
        dtDocumentSummary.TableName = "dtDocSum"
        dtDocumentSummary.Columns.Add("SubTotal", GetType(Decimal))
        dtDocumentSummary.Columns.Add("Discount", GetType(Decimal))
        dtDocumentSummary.Columns.Add("NetPrice", GetType(Decimal))
        dtDocumentSummary.Columns.Add("TotalVAT", GetType(Decimal))
        dtDocumentSummary.Columns.Add("GrandTotal", GetType(Decimal))
        dtDocumentSummary.Columns.Add("GrandTotalText", GetType(String))

        '----------- CompanyProFile ----------
        dtCompany.Clear()
        dtCompany.TableName = "dtCompanyprofile"
        dtCompany.Columns.Add("CompanyName", GetType(String))
        dtCompany.Columns.Add("CompanyAddress", GetType(String))
        dtCompany.Columns.Add("CompanyTelephone", GetType(String))
        dtCompany.Columns.Add("CompanyFax", GetType(String))
        dtCompany.Columns.Add("CompanyTaxId", GetType(String))

        '----------------- Insert To DataTable -------
        Dim rowHeader As DataRow
        Dim rowDetail As DataRow
        Dim rowSummary As DataRow
        Dim rowCmp As DataRow

        '--------- For Document Header ---------
        rowHeader = dtDocumentHeader.NewRow
        ' The header table always gets exactly one row. Lookups that fail leave their columns as
        ' empty strings, not missing values.
        rowHeader("DocumentTypeName") = docData.DocumentTypeName
        rowHeader("DocumentNumber") = docData.DocumentNumber
        rowHeader("DocumentRefNumber") = docData.DocumentRefNumber
        rowHeader("InvoiceRef") = docData.InvoiceRef
        rowHeader("DocumentDate") = docData.DocumentDate
        ' Only status 1 appends the status name. For example, a note "Urgent" with status name "X"
        ' becomes "Urgent(Document Status : X)", with no space before the parenthesis.
        If docData.DocumentStatus = 1 Then
            rowHeader("DocumentNote") = docData.DocumentNote & "(Document Status : " & ShowStatusName(docData.DocumentStatus) & ")"
        Else
            rowHeader("DocumentNote") = docData.DocumentNote
        End If


        ' When the vendor lookup succeeds, venData holds the vendor record. The constant 2 is
        ' passed as given.
        If ClsWebInventory.Vendors.VendorInfo(objDB, objCnn, docData.VendorID, 2, venData, strResultText) Then
            Dim str1 As String = ""
            rowHeader("VendorCode") = venData.VendorCode
            rowHeader("VendorName") = venData.VendorName
            ' Every address part is put into VendorAddress1, each with two leading spaces and with
            ' semicolons turned into spaces. For example, "12;Main" and "Suite 4" give "  12 Main
            ' Suite 4" so far. The other address columns are then set blank.
            str1 = str1 & "  " & venData.VendorAddress1.Replace(";", " ")
            str1 = str1 & "  " & venData.VendorAddress2.Replace(";", " ")
            str1 = str1 & "  " & venData.VendorCity.Replace(";", " ")
            str1 = str1 & "  " & venData.VendorProvinceName.Replace(";", " ")
            str1 = str1 & "  " & venData.VendorZipCode.Replace(";", " ")
            rowHeader("VendorAddress1") = str1
            rowHeader("VendorAddress2") = ""
            rowHeader("VendorCity") = ""
            rowHeader("ProvinceName") = ""
            rowHeader("VendorZipCode") = ""
            rowHeader("VendorTelephone") = venData.VendorTelephone
            rowHeader("VendorFax") = venData.VendorFax
            ' Term 1 gets the first fixed label; every other value gets the second.
            If venData.VendorTermOfPayment = 1 Then
                rowHeader("VendorTermOfPayment") = "เงินสด"
            Else
                rowHeader("VendorTermOfPayment") = "เครดิต"
            End If
            rowHeader("VendorCreditDay") = venData.VendorCreditDay
        Else
            rowHeader("VendorCode") = ""
            rowHeader("VendorName") = ""
            rowHeader("VendorAddress1") = ""
            rowHeader("VendorAddress2") = ""
            rowHeader("VendorCity") = ""
            rowHeader("ProvinceName") = ""
            rowHeader("VendorZipCode") = ""
            rowHeader("VendorTelephone") = ""
            rowHeader("VendorFax") = ""
            rowHeader("VendorTermOfPayment") = ""
            rowHeader("VendorCreditDay") = ""
        End If

        ' The same shopData variable is reused for all three inventory lookups. Each column takes
        ' ProductLevelName only from its own successful lookup, and a failed lookup gives an empty
        ' string.
        If ClsWebInventory.Shops.GetInventoryView(objDB, objCnn, docData.DocumentShopID, shopData, strResultText) Then
            rowHeader("InventoryName") = shopData.ProductLevelName
        Else
            rowHeader("InventoryName") = ""
        End If
        ' The "to" inventory comes from DocumentToInventoryID, and the "from" inventory below
        ' comes from DocumentRefShopID.
        If ClsWebInventory.Shops.GetInventoryView(objDB, objCnn, docData.DocumentToInventoryID, shopData, strResultText) Then
            rowHeader("ToInventoryName") = shopData.ProductLevelName
        Else
            rowHeader("ToInventoryName") = ""
        End If
        If ClsWebInventory.Shops.GetInventoryView(objDB, objCnn, docData.DocumentRefShopID, shopData, strResultText) Then
            rowHeader("FromInventoryName") = shopData.ProductLevelName
        Else
            rowHeader("FromInventoryName") = ""
        End If
        ' Comparing a Date to Nothing tests for DateTime.MinValue, so an unset due date becomes an
        ' empty string. A set date gets a two-digit day, the full English month name and a
        ' four-digit year.
        If docData.DueDate = Nothing Then
            rowHeader("DueDate") = ""
        Else
            rowHeader("DueDate") = docData.DueDate.ToString("dd MMMM yyyy", InvC)
        End If

        ' Staff names are first and last name joined by two spaces. A failed lookup gives an empty
        ' string.
        If ClsWebInventory.Staffs.StaffInfo(objDB, objCnn, docData.InsertStaffID, staffData, strResultText) Then
            rowHeader("InsertBy") = staffData.StaffFirstName & "  " & staffData.StaffLastName
        Else
            rowHeader("InsertBy") = ""
        End If
        If ClsWebInventory.Staffs.StaffInfo(objDB, objCnn, docData.UpdateStaffID, staffData, strResultText) Then
            rowHeader("UpdateBy") = staffData.StaffFirstName & "  " & staffData.StaffLastName
        Else
            rowHeader("UpdateBy") = ""
        End If
        If ClsWebInventory.Staffs.StaffInfo(objDB, objCnn, docData.ApproveDocStaffID, staffData, strResultText) Then
            rowHeader("ApproveBy") = staffData.StaffFirstName & "  " & staffData.StaffLastName
        Else
            rowHeader("ApproveBy") = ""
        End If


        ' The insert and update dates are formatted with no unset check, using a day without a
        ' leading zero, a two-digit month and 24-hour time.
        rowHeader("InsertDate") = docData.InsertDate.ToString("d/MM/yyyy HH:mm:ss", InvC)
        rowHeader("UpdateDate") = docData.UpdateDate.ToString("d/MM/yyyy HH:mm:ss", InvC)

        ' As with DueDate, DateTime.MinValue means no approval, so the column is left blank.
        If docData.ApproveDate = Nothing Then
            rowHeader("ApproveDate") = ""
        Else
            rowHeader("ApproveDate") = docData.ApproveDate.ToString("d/MM/yyyy HH:mm:ss", InvC)
        End If

        If docData.CancelDate = Nothing Then
            rowHeader("CancelDate") = ""
        Else
            rowHeader("CancelDate") = docData.CancelDate.ToString("d/MM/yyyy HH:mm:ss", InvC)
        End If

        ' The header row is added before the table goes into the dataset, so the report sees
        ' exactly one header record.
        dtDocumentHeader.Rows.Add(rowHeader)
        ds.Tables.Add(dtDocumentHeader)

        '--------- For Document Detail ---------
        If docData.DocDetailList.Count > 0 Then
            ' Runs only when there are detail lines. An empty list still adds the detail table,
            ' with no rows.
            For i = 0 To docData.DocDetailList.Count - 1
                rowDetail = dtDocumentDetail.NewRow
                ' Line numbers start at 1 and are stored as text, because the column is typed
                ' String.
                rowDetail("No") = i + 1
                rowDetail("MaterialCode") = docData.DocDetailList(i).MaterialCode
                rowDetail("MaterialName") = docData.DocDetailList(i).MaterialName
                rowDetail("Amount") = docData.DocDetailList(i).Amount
                rowDetail("PricePerUnit") = docData.DocDetailList(i).PricePerUnit
                rowDetail("UnitName") = docData.DocDetailList(i).UnitName
                rowDetail("MaterialDiscount") = docData.DocDetailList(i).MaterialDiscount
                rowDetail("MaterialVAT") = docData.DocDetailList(i).MaterialVAT
                rowDetail("MaterialNetPrice") = docData.DocDetailList(i).MaterialNetPrice
                dtDocumentDetail.Rows.Add(rowDetail)
            Next
        End If
        ds.Tables.Add(dtDocumentDetail)

        '--------- For Document Summary ---------
        rowSummary = dtDocumentSummary.NewRow
        ' The totals are copied as stored in DocSummary; nothing is recalculated here.
        rowSummary("SubTotal") = docData.DocSummary.SubTotal
        rowSummary("Discount") = docData.DocSummary.Discount
        rowSummary("NetPrice") = docData.DocSummary.NetPrice
        rowSummary("TotalVAT") = docData.DocSummary.TotalVAT
        rowSummary("GrandTotal") = docData.DocSummary.GrandTotal
        ' The grand total is also written as text by ConvertMoneyToAlphabet, for printing beside
        ' the figure.
        rowSummary("GrandTotalText") = pRoMiSeUtil.pRoMiSeUtil.ConvertMoneyToAlphabet(docData.DocSummary.GrandTotal)
        dtDocumentSummary.Rows.Add(rowSummary)
        ds.Tables.Add(dtDocumentSummary)

        '--------- For Company -------------
        Dim cmpData As New Company_Data
        Dim dtCmpProperty As DataTable
        Dim intKeyID As Integer = 0
        Dim cmpSameAsShop As Boolean = False


        ' Reads one setting that decides which ID is used for the company block. If no row comes
        ' back, intKeyID stays 0.
        dtCmpProperty = objDB.List("SELECT PropertyValue FROM ProgramPropertyValue WHERE ProgramTypeID=3 AND PropertyID=16 AND KeyID=1", objCnn)
        If dtCmpProperty.Rows.Count > 0 Then
            intKeyID = dtCmpProperty.Rows(0)("PropertyValue")
        End If


        Dim companyID As Integer
        ' A nonzero setting uses the document's VendorGroupShopID as the company ID instead.
        If intKeyID = 0 Then  '0 is Same as Shop
            companyID = docData.DocumentShopID
        Else
            companyID = docData.VendorGroupShopID
        End If

        ' cmpSameAsShop is never set to True in this method, so this test always takes the
        ' company-field branch.
        If ClsWebInventory.Company.CompanyInfo(objDB, objCnn, companyID, cmpData, strResultText) Then
            rowCmp = dtCompany.NewRow
            If cmpSameAsShop = False Then
                rowCmp("CompanyName") = cmpData.CompanyName
                rowCmp("CompanyAddress") = cmpData.CompanyAddress1 & " " & cmpData.CompanyAddress2 & " " & cmpData.CompanyCity & " " & cmpData.CompanyProvinceName & " " & cmpData.CompanyZipCode
                rowCmp("CompanyTelephone") = cmpData.CompanyTelephone
                rowCmp("CompanyFax") = cmpData.CompanyFax
                rowCmp("CompanyTaxId") = cmpData.CompanyTaxID
            Else
                rowCmp("CompanyName") = cmpData.DeliveryName
                rowCmp("CompanyAddress") = cmpData.DeliveryAddress1 & " " & cmpData.DeliveryAddress2 & " " & cmpData.DeliveryCity & " " & cmpData.DeliveryProvince & " " & cmpData.DeliveryZipCode
                rowCmp("CompanyTelephone") = cmpData.DeliveryTelephone
                rowCmp("CompanyFax") = cmpData.DeliveryFax
                rowCmp("CompanyTaxId") = cmpData.CompanyTaxID
            End If

            dtCompany.Rows.Add(rowCmp)
        Else
            ' A failed company lookup still adds one row of empty strings, so the company table
            ' always holds a single record.
            rowCmp = dtCompany.NewRow
            rowCmp("CompanyName") = ""
            rowCmp("CompanyAddress") = ""
            rowCmp("CompanyTelephone") = ""
            rowCmp("CompanyFax") = ""
            rowCmp("CompanyTaxId") = ""
            dtCompany.Rows.Add(rowCmp)
        End If
        ds.Tables.Add(dtCompany)

        ' Assigning to the function name sets the return value to the finished dataset.
        GenarateDataset = ds
    End Function


    ''' <summary>
    ''' Returns the display text for a status ID in the page's language. It returns an empty string
    ''' if no item matches or if reading the list throws.
    ''' </summary>
    Public Function ShowStatusName(ByVal statusID As Integer) As String
        Dim strStatusName As String = ""
        Try
            Dim statusItems As List(Of ListItem_Data) = ClsWebInventory.Documents.Status(langID)
            If statusItems.Count > 0 Then
                For i = 0 To statusItems.Count - 1
                    ' The loop does not stop at a match, so if several items share the value, the
                    ' last one's text is kept.
                    If statusItems(i).Value = statusID Then
                        strStatusName = statusItems(i).Text
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
        ' The Catch above swallows every error, so callers always get a string, possibly empty.
        Return strStatusName
    End Function

    ''' <summary>
    ''' Closes the page's connection after the response is done. Every database call on the page
    ''' uses it, so it must stay open until then.
    ''' </summary>
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Unload
        objCnn.Close()
    End Sub

End Class
