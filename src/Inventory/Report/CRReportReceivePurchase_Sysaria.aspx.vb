Imports System.Globalization
Imports POSInventoryPOROModule
Imports pRoMiSeUtil
Imports pRoMiSeLanguage
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Web.UI
Imports System.Data


Partial Class Inventory_Report_CRReportReceivePurchase_Sysaria
    Inherits System.Web.UI.Page

#Region "Define Variable"

    ''' <summary>
    ''' Database helper shared by every lookup on this page; its EstablishConnection result replaces
    ''' objCnn in Page_Load.
    ''' </summary>
    Private objDB As New POSMySQL.POSControl.CDBUtil
    ''' <summary>
    ''' Replaced in Page_Load by the connection from EstablishConnection, then passed to every query
    ''' and lookup, and closed in Page_Unload.
    ''' </summary>
    Private objCnn As New MySql.Data.MySqlClient.MySqlConnection
    ''' <summary>
    ''' Filled by LoadNewDocument; GenarateDataset reads the document header, its detail lines, its
    ''' summary and its compare list from here.
    ''' </summary>
    Private docData As DocumentWithCompareMaterial_Data
    Private objInv As POSInventoryPOROModule.POSInventoryPOROModule
    ''' <summary>
    ''' Every date written into the report goes through this culture, so the digits and separators
    ''' do not change with the server's regional settings.
    ''' </summary>
    Private InvC As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture

    'Event Command Argument "InventoryModule"
    Private InvId As Integer = 1
    'Query String Parameter
    Private langID As Integer = 1
    ''' <summary>
    ''' Defaults stay in force when the matching query-string value is missing or not numeric.
    ''' </summary>
    Private staffID As Integer = 2
    Private staffRoleID As Integer = 2
    Private ListLangData As New List(Of Language_Data)
    Private pms_url As String = ""
    Private msgSave As String = "", msgApprove As String = "", msgCancel As String = "", msgDelete As String = "" 'Store Message
    Private ROPOAction As Integer = 2 'ROPOAction  1 Retail Purchase Order Action 2 Purchase Order Action

    ''' <summary>
    ''' Set by the lookup calls in GenarateDataset; each lookup overwrites the previous contents.
    ''' </summary>
    Private venData As ClsWebInventory.Vendor_Data
    Private staffData As ClsWebInventory.Staff_Data
    Private companyData As ClsWebInventory.Company_Data
    Private shopData As ClsWebInventory.Shop_Data

    ''' <summary>
    ''' Receives the result text of the vendor, shop and staff lookups; nothing on this page reads
    ''' it afterwards.
    ''' </summary>
    Private strResultText As String = ""
    ''' <summary>
    ''' Set in Page_Init and read in Page_Load, so the report template is chosen before any data is
    ''' loaded.
    ''' </summary>
    Private crPath As String
    Private docHeader As String

    Dim PrinterName As String = ""
#End Region

#Region "Page  Event"
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        ' LangID 1 picks the English template; 2 and every other value fall through to the Thai
        ' one.
        If Request.QueryString("LangID") = 1 Then
            crPath = Server.MapPath("..\Report\CRRecievePurchase_Sysaria-EN.rpt")
        ElseIf Request.QueryString("LangID") = 2 Then
            crPath = Server.MapPath("..\Report\CRRecievePurchase_Sysaria-TH.rpt")
        Else
            crPath = Server.MapPath("..\Report\CRRecievePurchase_Sysaria-TH.rpt")
        End If
    End Sub

    ''' <summary>
    ''' Loads one document, builds the report DataSet, and streams the filled report to the response
    ''' as a PDF; if the load fails, nothing is written.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' The connection must be open before the inventory module and the lookups are created
            ' below, because they all receive objCnn.
            objCnn = objDB.EstablishConnection
            'LangID -> 1= English , 2= Thai
            If Request.QueryString("LangID") IsNot Nothing And IsNumeric(Request.QueryString("LangID")) Then
                langID = Request.QueryString("LangID")
            End If
            If Request.QueryString("StaffID") IsNot Nothing And IsNumeric(Request.QueryString("StaffID")) Then
                staffID = Request.QueryString("StaffID")
            End If
            If Request.QueryString("StaffRoleID") IsNot Nothing And IsNumeric(Request.QueryString("StaffRoleID")) Then
                staffRoleID = Request.QueryString("StaffRoleID")
            End If

            ' Builds a query-string fragment that starts with "&" from the resolved values plus
            ' the raw InvenID text.
            pms_url = "&LangID=" & langID & "&StaffID=" & staffID & "&StaffRoleID=" & staffRoleID & "&InvenID=" & Request.QueryString("InvenID")
            Dim resultText As String = ""

            Dim shoplist As New List(Of ClsWebInventory.Shop_Data)
            ClsWebInventory.Shops.InventoryDefault(objDB, objCnn, staffRoleID, shoplist, resultText)

            ' CInt on a non-numeric InvenID throws, and the outer Catch writes the message instead
            ' of a report.
            InvId = CInt(Request.QueryString("InvenID"))
            docData = New DocumentWithCompareMaterial_Data
            ' The module is created with the resolved staff, inventory and language, so
            ' LoadNewDocument must run after this line.
            objInv = New POSInventoryPOROModule.POSInventoryPOROModule(objDB, objCnn, staffID, InvId, langID)

            ' The query-string IDs are converted to Integer when passed in, and both old IDs are
            ' 0; a False result leaves the response empty, because resultText is not written
            ' anywhere.
            If LoadNewDocument(Request.QueryString("DocumentShopID"), Request.QueryString("DocumentID"), 0, 0, resultText) Then
                Dim ds As DataSet = GenarateDataset()
                Dim dt As New DataTable
                Dim issmallunit As Integer = 0
                ' Reads one value from the document row; if no row matches, Rows(0) throws and the
                ' outer Catch reports the error.
                dt = objDB.List("SELECT issmallunit FROM document WHERE documentid=" & docData.MainDocument.DocumentID & " AND shopid=" & docData.MainDocument.DocumentShopID, objCnn)
                ' This number is printed after the fixed Thai label in the ReceiptNo parameter,
                ' and any value above 1 switches the header text below.
                issmallunit = CInt(dt.Rows(0)("issmallunit"))

                Dim report As ReportDocument = New ReportDocument()
                Try
                    Dim headerField As String = "สั่งซื้อ"

                    CrReport.Visible = False
                    ' The template must be loaded before the data source and parameters are set,
                    ' because both act on the loaded report.
                    report.Load(crPath)
                    report.SetDataSource(ds)
                    report.SetParameterValue("ReceiptNo", "ครั้งที่  " & issmallunit)
                    ' For example, issmallunit 1 keeps the first Thai header, while 2 or higher
                    ' uses the second one.
                    If issmallunit > 1 Then
                        headerField = "ค้างรับ"
                    End If
                    report.SetParameterValue("HeaderFied", headerField)
                    ' Writes the PDF straight into the current response under the name "Document",
                    ' with the attachment flag off.
                    report.ExportToHttpResponse(ExportFormatType.PortableDocFormat, Response, False, "Document")
                Finally
                    ' Runs even when the export throws, so the report engine's resources are
                    ' released on every path.
                    report.Close()
                End Try
            End If
        Catch ex As Exception
            ' Ending the response during the export can raise ThreadAbortException, so that
            ' exception is not echoed; every other message is HTML-encoded before it is written.
            If Not TypeOf ex Is Threading.ThreadAbortException Then Response.Write(Server.HtmlEncode(ex.Message))
        End Try
    End Sub
#End Region

#Region "Load Data"
    ''' <summary>
    ''' Passes the old IDs and the False flag through to the module, which fills docData and
    ''' resultText; the module's Boolean becomes this function's result.
    ''' </summary>
    Function LoadNewDocument(ByVal ShopID As Integer, ByVal DocID As Integer, ByVal oldShopID As Integer, ByVal oldDocID As Integer, ByRef resultText As String) As Boolean
        If objInv.CompareDocument_LoadDocumentDetail(DocID, ShopID, False, oldDocID, oldShopID, docData, resultText) Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region

#Region "Report"

    ''' <summary>
    ''' Builds four tables, each holding header, detail, summary or company data, and the report
    ''' matches them by their TableName when SetDataSource binds the DataSet; header, summary and
    ''' company each get exactly one row.
    ''' </summary>
    Function GenarateDataset() As DataSet
        Dim ds As New DataSet()
        Dim dtDocHeader As New DataTable
        Dim dtDocDetail As New DataTable
        Dim dtDocSum As New DataTable
        Dim dtCompany As New DataTable
        Dim rowDocHeader As DataRow
        Dim rowDocDetail As DataRow
        Dim rowDocSum As DataRow
        Dim rowDocCompany As DataRow
        Dim dt As New DataTable
        Dim defaultCompany As Integer = 0
        Dim CompanyShopID As Integer = 0
        Dim countDetailRow As Integer = 40
        Dim lblHeader As String = ""
        Dim j As Integer = 0

        'dtDocHeader Column
        dtDocHeader.Clear()
        ' The table and column names must stay as written, because the loaded template refers to
        ' them by name.
        dtDocHeader.TableName = "dtDocHeader"
        dtDocHeader.Columns.Add("DocumentTypeName", GetType(String))
        dtDocHeader.Columns.Add("DocumentNumber", GetType(String))
        dtDocHeader.Columns.Add("DocumentRefNumber", GetType(String))
        dtDocHeader.Columns.Add("InvoiceRef", GetType(String))
        dtDocHeader.Columns.Add("DocumentDate", GetType(DateTime))
        dtDocHeader.Columns.Add("DocumentNote", GetType(String))
        dtDocHeader.Columns.Add("VendorCode", GetType(String))
        dtDocHeader.Columns.Add("VendorName", GetType(String))
        dtDocHeader.Columns.Add("VendorAddress1", GetType(String))
        dtDocHeader.Columns.Add("VendorAddress2", GetType(String))
        dtDocHeader.Columns.Add("VendorCity", GetType(String))
        dtDocHeader.Columns.Add("ProvinceName", GetType(String))
        dtDocHeader.Columns.Add("VendorZipCode", GetType(String))
        dtDocHeader.Columns.Add("VendorTelephone", GetType(String))
        dtDocHeader.Columns.Add("VendorTermOfPayment", GetType(String))
        dtDocHeader.Columns.Add("VendorCreditDay", GetType(String))
        dtDocHeader.Columns.Add("InventoryName", GetType(String))
        dtDocHeader.Columns.Add("ToInventoryName", GetType(String))
        dtDocHeader.Columns.Add("FromInventoryName", GetType(String))
        dtDocHeader.Columns.Add("VendorFax", GetType(String))
        dtDocHeader.Columns.Add("DueDate", GetType(String))
        dtDocHeader.Columns.Add("InsertBy", GetType(String))
        dtDocHeader.Columns.Add("UpdateBy", GetType(String))
        dtDocHeader.Columns.Add("ApproveBy", GetType(String))
        dtDocHeader.Columns.Add("CancelBy", GetType(String))
        dtDocHeader.Columns.Add("InsertDate", GetType(String))
        dtDocHeader.Columns.Add("UpdateDate", GetType(String))
        dtDocHeader.Columns.Add("ApproveDate", GetType(String))
        dtDocHeader.Columns.Add("CancelDate", GetType(String))
        dtDocHeader.Columns.Add("SupplierInvoiceRef", GetType(String))
        dtDocHeader.Columns.Add("InvoiceBeforeVAT", GetType(Decimal))
        dtDocHeader.Columns.Add("InvoiceVAT", GetType(Decimal))

        ' dtDocDetail Column
        dtDocDetail.Clear()
        dtDocDetail.TableName = "dtDocDetail"
        dtDocDetail.Columns.Add("No", GetType(String))
        dtDocDetail.Columns.Add("MaterialCode", GetType(String))
        dtDocDetail.Columns.Add("MaterialName", GetType(String))
        dtDocDetail.Columns.Add("Amount", GetType(Decimal))
        dtDocDetail.Columns.Add("PricePerUnit", GetType(Decimal))
        dtDocDetail.Columns.Add("UnitName", GetType(String))
        dtDocDetail.Columns.Add("MaterialDiscount", GetType(Decimal))
        dtDocDetail.Columns.Add("MaterialVAT", GetType(Decimal))
        dtDocDetail.Columns.Add("MaterialVATType", GetType(String))
        dtDocDetail.Columns.Add("MaterialNetPrice", GetType(Decimal))
        dtDocDetail.Columns.Add("POAmount", GetType(Decimal))
        dtDocDetail.Columns.Add("PONetPrice", GetType(Decimal))

        ' dtDocSum Column
        dtDocSum.Clear()
        dtDocSum.TableName = "dtDocSum"
        dtDocSum.Columns.Add("SubTotal", GetType(Decimal))
        dtDocSum.Columns.Add("Discount", GetType(Decimal))
        dtDocSum.Columns.Add("NetPrice", GetType(Decimal))
        dtDocSum.Columns.Add("TotalVAT", GetType(Decimal))
        dtDocSum.Columns.Add("GrandTotal", GetType(Decimal))
        dtDocSum.Columns.Add("GrandTotalText", GetType(String))
        dtDocSum.Columns.Add("Diff", GetType(Decimal))

        'Company
        dtCompany.Clear()
        dtCompany.TableName = "dtCompanyprofile"
        dtCompany.Columns.Add("CompanyName", GetType(String))
        dtCompany.Columns.Add("CompanyAddress", GetType(String))
        dtCompany.Columns.Add("CompanyTelephone", GetType(String))
        dtCompany.Columns.Add("CompanyFax", GetType(String))
        dtCompany.Columns.Add("CompanyTaxId", GetType(String))


        ' The single header row gathers the document fields plus the vendor, inventory and staff
        ' lookups below.
        rowDocHeader = dtDocHeader.NewRow()

        rowDocHeader("DocumentTypeName") = docData.MainDocument.DocumentTypeName
        rowDocHeader("DocumentNumber") = docData.MainDocument.DocumentNumber
        rowDocHeader("DocumentRefNumber") = docData.MainDocument.DocumentRefNumber
        rowDocHeader("InvoiceRef") = docData.MainDocument.InvoiceRef
        rowDocHeader("SupplierInvoiceRef") = docData.MainDocument.InvoiceRef
        rowDocHeader("DocumentDate") = docData.MainDocument.DocumentDate
        ' A cancelled document gets its status name appended in parentheses after the note; every
        ' other status shows the note alone.
        If docData.MainDocument.DocumentStatus = DocumentStatus_Enum.Cancel Then
            rowDocHeader("DocumentNote") = docData.MainDocument.DocumentNote & "(Document Status : " & ShowStatusName(docData.MainDocument.DocumentStatus) & ")"
        Else
            rowDocHeader("DocumentNote") = docData.MainDocument.DocumentNote
        End If
        Dim newAdd As String = ""
        ' On success, all address parts are joined into VendorAddress1 and the other address
        ' columns are blanked, so the template shows a single address line.
        If ClsWebInventory.Vendors.VendorInfo(objDB, objCnn, docData.MainDocument.VendorID, 2, venData, strResultText) = True Then
            rowDocHeader("VendorCode") = venData.VendorCode
            rowDocHeader("VendorName") = venData.VendorName
            ' Semicolons become spaces, and Address1 and Address2 are joined with no separator:
            ' "12;Moo 3" and "Road" give "  12 Moo 3Road".
            newAdd &= "  " & venData.VendorAddress1.Replace(";", " ") & venData.VendorAddress2.Replace(";", " ")
            newAdd &= "  " & venData.VendorCity.Replace(";", " ")
            newAdd &= "  " & venData.VendorProvinceName.Replace(";", " ")
            newAdd &= "  " & venData.VendorZipCode.Replace(";", " ")
            rowDocHeader("VendorAddress1") = newAdd
            rowDocHeader("VendorAddress2") = ""
            rowDocHeader("VendorCity") = ""
            rowDocHeader("ProvinceName") = ""
            rowDocHeader("VendorZipCode") = ""
            rowDocHeader("VendorTelephone") = venData.VendorTelephone
            rowDocHeader("VendorFax") = venData.VendorFax
            ' TermOfPayment 1 prints as cash and any other value as credit, in English for langID
            ' 1 and in Thai otherwise.
            If langID = 1 Then
                If docData.MainDocument.TermOfPayment = 1 Then
                    rowDocHeader("VendorTermOfPayment") = "Cash"
                Else
                    rowDocHeader("VendorTermOfPayment") = "Credit"
                End If
            Else
                If docData.MainDocument.TermOfPayment = 1 Then
                    rowDocHeader("VendorTermOfPayment") = "เงินสด"
                Else
                    rowDocHeader("VendorTermOfPayment") = "เครดิต"
                End If
            End If
            rowDocHeader("VendorCreditDay") = docData.MainDocument.CreditDay
        Else
            rowDocHeader("VendorCode") = ""
            rowDocHeader("VendorName") = ""
            rowDocHeader("VendorAddress1") = ""
            rowDocHeader("VendorAddress2") = ""
            rowDocHeader("VendorCity") = ""
            rowDocHeader("ProvinceName") = ""
            rowDocHeader("VendorZipCode") = ""
            rowDocHeader("VendorTelephone") = ""
            rowDocHeader("VendorFax") = ""
            rowDocHeader("VendorTermOfPayment") = ""
            rowDocHeader("VendorCreditDay") = ""
        End If
        ' The three shop lookups reuse shopData, so each one overwrites the last; a failed lookup
        ' leaves its own column blank.
        If ClsWebInventory.Shops.ShopInfo(objDB, objCnn, docData.MainDocument.DocumentInventoryID, shopData, strResultText) = True Then
            rowDocHeader("InventoryName") = shopData.ProductLevelName
        Else
            rowDocHeader("InventoryName") = ""
        End If
        If ClsWebInventory.Shops.ShopInfo(objDB, objCnn, docData.MainDocument.DocumentToInventoryID, shopData, strResultText) = True Then
            rowDocHeader("ToInventoryName") = shopData.ProductLevelName
        Else
            rowDocHeader("ToInventoryName") = ""
        End If
        If ClsWebInventory.Shops.ShopInfo(objDB, objCnn, docData.MainDocument.DocumentFromInventoryID, shopData, strResultText) = True Then
            rowDocHeader("FromInventoryName") = shopData.ProductLevelName
        Else
            rowDocHeader("FromInventoryName") = ""
        End If

        ' Comparing a Date to Nothing tests for the default, unset value, which prints as blank
        ' instead of the minimum date.
        If docData.MainDocument.InvoicePODate = Nothing Then
            rowDocHeader("DueDate") = ""
        Else
            ' The day is printed without padding and the month with two digits.
            rowDocHeader("DueDate") = docData.MainDocument.InvoicePODate.ToString("d/MM/yyyy", InvC)
        End If

        ' Each staff ID is resolved separately through the shared staffData; a failed lookup
        ' leaves that name empty, and the two name parts are joined by two spaces.
        If ClsWebInventory.Staffs.StaffInfo(objDB, objCnn, docData.MainDocument.InsertStaffID, staffData, strResultText) = True Then
            rowDocHeader("InsertBy") = staffData.StaffFirstName & "  " & staffData.StaffLastName
        Else
            rowDocHeader("InsertBy") = ""
        End If
        If ClsWebInventory.Staffs.StaffInfo(objDB, objCnn, docData.MainDocument.UpdateStaffID, staffData, strResultText) = True Then
            rowDocHeader("UpdateBy") = staffData.StaffFirstName & "  " & staffData.StaffLastName
        Else
            rowDocHeader("UpdateBy") = ""
        End If
        If ClsWebInventory.Staffs.StaffInfo(objDB, objCnn, docData.MainDocument.ApproveDocStaffID, staffData, strResultText) = True Then
            rowDocHeader("ApproveBy") = staffData.StaffFirstName & "  " & staffData.StaffLastName
        Else
            rowDocHeader("ApproveBy") = ""
        End If
        If ClsWebInventory.Staffs.StaffInfo(objDB, objCnn, docData.MainDocument.CancelStaffID, staffData, strResultText) = True Then
            ' DataRow column lookup ignores case here, so "Cancelby" writes to the CancelBy
            ' column.
            rowDocHeader("Cancelby") = staffData.StaffFirstName & "  " & staffData.StaffLastName
        Else
            rowDocHeader("Cancelby") = ""
        End If
        rowDocHeader("InsertDate") = docData.MainDocument.InsertDate.ToString("d/MM/yyyy HH:mm:ss", InvC)
        rowDocHeader("UpdateDate") = docData.MainDocument.UpdateDate.ToString("d/MM/yyyy HH:mm:ss", InvC)
        If docData.MainDocument.ApproveDate = Nothing Then
            rowDocHeader("ApproveDate") = ""
        Else
            rowDocHeader("ApproveDate") = docData.MainDocument.ApproveDate.ToString("d/MM/yyyy HH:mm:ss", InvC)
        End If

        If docData.MainDocument.CancelDate = Nothing Then
            rowDocHeader("CancelDate") = ""
        Else
            rowDocHeader("CancelDate") = docData.MainDocument.CancelDate.ToString("d/MM/yyyy HH:mm:ss", InvC)
        End If
        ' Overwrites the InvoiceRef value assigned earlier, so this column always reaches the
        ' report empty.
        rowDocHeader("SupplierInvoiceRef") = ""
        rowDocHeader("InvoiceBeforeVAT") = docData.MainDocument.InvoicePOTotalPriceBeforeVAT
        ' Both invoice totals are copied as stored; the Diff column in the summary uses the same
        ' two fields.
        rowDocHeader("InvoiceVAT") = docData.MainDocument.InvoicePOTotalPriceIncludeVAT

        dtDocHeader.Rows.Add(rowDocHeader)
        ds.Tables.Add(dtDocHeader)

        Dim MaterialPrice, VATPrice As Decimal
        Dim i As Integer
        MaterialPrice = 0
        VATPrice = 0

        ' The loop runs over CompareWithMaterialList but reads DocDetailList at the same index, so
        ' the two lists must line up entry for entry, and DocDetailList must be at least as long.
        If docData.CompareWithMaterialList.Count > 0 Then
            For i = 0 To docData.CompareWithMaterialList.Count - 1
                rowDocDetail = dtDocDetail.NewRow()
                ' Line numbers start at 1 and follow list order.
                rowDocDetail("No") = i + 1
                rowDocDetail("MaterialCode") = docData.MainDocument.DocDetailList(i).MaterialCode.ToString
                rowDocDetail("MaterialName") = docData.MainDocument.DocDetailList(i).MaterialName.ToString
                rowDocDetail("Amount") = docData.MainDocument.DocDetailList(i).Amount
                rowDocDetail("PricePerUnit") = docData.MainDocument.DocDetailList(i).PricePerUnit
                rowDocDetail("UnitName") = docData.MainDocument.DocDetailList(i).UnitName.ToString
                rowDocDetail("MaterialDiscount") = docData.MainDocument.DocDetailList(i).MaterialDiscount
                rowDocDetail("MaterialVAT") = docData.MainDocument.DocDetailList(i).MaterialVAT
                ' NO_VAT prints blank, NOT_INCLUDE_VAT prints "E" and INCLUDE_VAT prints "V"; any
                ' other value leaves the column DBNull.
                Select Case docData.MainDocument.DocDetailList(i).MaterialVATType
                    Case DocumentItem_VATType_enum.NO_VAT
                        rowDocDetail("MaterialVATType") = ""
                    Case DocumentItem_VATType_enum.NOT_INCLUDE_VAT
                        rowDocDetail("MaterialVATType") = "E"
                    Case DocumentItem_VATType_enum.INCLUDE_VAT
                        rowDocDetail("MaterialVATType") = "V"
                End Select

                ' For example, a RequestSmallAmount of 24 with a UnitRatio of 0.5 gives a POAmount
                ' of 12.
                rowDocDetail("POAmount") = docData.CompareWithMaterialList(i).RequestSmallAmount * docData.CompareWithMaterialList(i).MainMaterialData.UnitRatio
                ' For INCLUDE_VAT lines, the VAT is added back into both prices, so a net price of
                ' 100 with VAT 7 shows 107; other types show the net price alone.
                If docData.MainDocument.DocDetailList(i).MaterialVATType = DocumentItem_VATType_enum.INCLUDE_VAT Then
                    rowDocDetail("MaterialNetPrice") = docData.MainDocument.DocDetailList(i).MaterialNetPrice + docData.MainDocument.DocDetailList(i).MaterialVAT
                    rowDocDetail("PONetPrice") = docData.MainDocument.DocDetailList(i).ReferenceNetPrice + docData.MainDocument.DocDetailList(i).ReferenceProductTax
                Else
                    rowDocDetail("MaterialNetPrice") = docData.MainDocument.DocDetailList(i).MaterialNetPrice
                    rowDocDetail("PONetPrice") = docData.MainDocument.DocDetailList(i).ReferenceNetPrice
                End If
                dtDocDetail.Rows.Add(rowDocDetail)

            Next
        End If
        ' The detail table is added even when the compare list is empty, so the report always
        ' finds its detail table.
        ds.Tables.Add(dtDocDetail)

        'dtDocSum

        rowDocSum = dtDocSum.NewRow()
        rowDocSum("SubTotal") = docData.MainDocument.DocSummary.SubTotal
        rowDocSum("Discount") = docData.MainDocument.DocSummary.Discount
        rowDocSum("NetPrice") = docData.MainDocument.DocSummary.NetPrice
        rowDocSum("TotalVAT") = docData.MainDocument.DocSummary.TotalVAT
        rowDocSum("GrandTotal") = docData.MainDocument.DocSummary.GrandTotal
        ' For example, a GrandTotal of 1070 against invoice totals of 1000 and 70 gives a Diff of
        ' 0; a positive value means the document total is higher.
        rowDocSum("Diff") = docData.MainDocument.DocSummary.GrandTotal - (docData.MainDocument.InvoicePOTotalPriceBeforeVAT + docData.MainDocument.InvoicePOTotalPriceIncludeVAT)
        ' Only Thai output gets the grand total written out in words; every other language leaves
        ' the text blank.
        If langID = 2 Then '  Thai
            rowDocSum("GrandTotalText") = pRoMiSeUtil.pRoMiSeUtil.ConvertMoneyToAlphabet(docData.MainDocument.DocSummary.GrandTotal)
        Else
            rowDocSum("GrandTotalText") = ""
        End If

        dtDocSum.Rows.Add(rowDocSum)
        ds.Tables.Add(dtDocSum)


        Dim dtcom As New DataTable
        defaultCompany = 0
        ' A missing setting row keeps defaultCompany at 0, and a non-numeric value makes CInt
        ' throw, which ends in the Catch in Page_Load.
        dtcom = objDB.List("SELECT PropertyValue FROM ProgramPropertyValue WHERE ProgramTypeID=3 AND PropertyID=16 AND KeyID=1", objCnn)
        If dtcom.Rows.Count > 0 Then
            defaultCompany = CInt(dtcom.Rows(0)("PropertyValue"))
        End If
        ' Zero takes the company from the document's own shop, and any other value takes it from
        ' the vendor group shop.
        If defaultCompany = 0 Then
            CompanyShopID = docData.MainDocument.DocumentShopID
        Else
            CompanyShopID = docData.MainDocument.VendorGroupShopID
        End If
        If ClsWebInventory.Company.CompanyInfo(objDB, objCnn, CompanyShopID, companyData, "") = True Then
            rowDocCompany = dtCompany.NewRow()
            rowDocCompany("CompanyName") = companyData.DeliveryName
            ' The delivery address parts are joined with single spaces, so an empty part leaves a
            ' double space.
            rowDocCompany("CompanyAddress") = companyData.DeliveryAddress1 & " " & companyData.DeliveryAddress2 & " " & companyData.DeliveryCity & " " & companyData.DeliveryProvince & " " & companyData.DeliveryZipCode
            rowDocCompany("CompanyTelephone") = companyData.DeliveryTelephone
            rowDocCompany("CompanyFax") = companyData.DeliveryFax
            rowDocCompany("CompanyTaxId") = companyData.CompanyTaxID
            dtCompany.Rows.Add(rowDocCompany)
        Else
            ' A failed company lookup still adds one blank row, so the company table always has
            ' exactly one row.
            rowDocCompany = dtCompany.NewRow()
            rowDocCompany("CompanyName") = ""
            rowDocCompany("CompanyAddress") = ""
            rowDocCompany("CompanyTelephone") = ""
            rowDocCompany("CompanyFax") = ""
            rowDocCompany("CompanyTaxId") = ""
            dtCompany.Rows.Add(rowDocCompany)
        End If
        ds.Tables.Add(dtCompany)
        Return ds
    End Function
#End Region

#Region "Document List"
    ''' <summary>
    ''' Returns the text for a status ID in the current language, or an empty string when no entry
    ''' matches.
    ''' </summary>
    Function ShowStatusName(ByVal statusID As Integer) As String
        Dim strStatus As String = ""
        Try
            Dim statusList As List(Of ClsWebInventory.ListItem_Data) = ClsWebInventory.Documents.Status(langID)
            If statusList.Count > 0 Then
                ' The loop does not stop at a match, so with duplicate values the last matching
                ' entry wins.
                For i As Integer = 0 To statusList.Count - 1
                    If statusList(i).Value = statusID Then
                        strStatus = statusList(i).Text
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
        Return strStatus
    End Function
#End Region
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        ' Closes the connection that Page_Load opened, after the response has been produced.
        objCnn.Close()
    End Sub
End Class
