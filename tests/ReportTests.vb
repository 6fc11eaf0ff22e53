'One test for each use of the report page, asked of the site that start.sh serves, with the rows of tests/data.sql
Public Class ReportTests
    ''' <summary>
    ''' Staff, role, inventory and shop are fixed at 1; UTF-8 decoding keeps the Thai text intact.
    ''' </summary>
    Private Function GetReport(ByVal langID As Integer, ByVal documentQuery As String) As String
        Using client As New Net.WebClient With {.Encoding = Text.Encoding.UTF8}
            Return client.DownloadString("http://127.0.0.1:8080/Inventory/Report/CRReportReceivePurchase_Sysaria.aspx?LangID=" & langID & "&StaffID=1&StaffRoleID=1&InvenID=1&DocumentShopID=1" & documentQuery)
        End Using
    End Function

    <Fact>
    Public Sub EnglishReport()
        Dim report As String = GetReport(1, "&DocumentID=2")
        ' The report file name follows the language: -EN for langID 1, -TH for 2.
        Assert.StartsWith("Report: CRRecievePurchase_Sysaria-EN.rpt", report)
        ' Each data set row is written as its table name followed by column=value pairs.
        Assert.Contains("VendorCode=V001; VendorName=Siam Supply; VendorAddress1=  9 Silom Bangrak Soi 3  Bangkok  กรุงเทพมหานคร  10500;", report)
        Assert.Contains("VendorTermOfPayment=Cash; VendorCreditDay=0; InventoryName=Main Store;", report)
        Assert.Contains("DueDate=3/08/2026; InsertBy=Somchai  Jaidee; UpdateBy=Somchai  Jaidee; ApproveBy=Somchai  Jaidee; CancelBy=; InsertDate=3/08/2026 09:00:00;", report)
        ' The first line's net price is 2 × 120 = 240, and its ordered amount matches at 2.
        Assert.Contains("No=1; MaterialCode=M001; MaterialName=Sugar; Amount=2.0000; PricePerUnit=120.0000; UnitName=Box; MaterialDiscount=0.0000; MaterialVAT=16.8000; MaterialVATType=E; MaterialNetPrice=240.0000; POAmount=2; PONetPrice=240.0000;", report)
        Assert.Contains("MaterialVATType=V; MaterialNetPrice=107.0000; POAmount=10; PONetPrice=107.0000;", report)
        ' A material not on the order shows 0 ordered and a 0 order price.
        Assert.Contains("MaterialVATType=; MaterialNetPrice=18.0000; POAmount=0; PONetPrice=0.0000;", report)
        Assert.Contains("dtDocSum: SubTotal=360.00000000; Discount=2.0000; NetPrice=358.0000; TotalVAT=23.8000; GrandTotal=381.8000; GrandTotalText=; Diff=3.8000;", report)
        'each request closes its report, so the engine's limit of open report jobs is never reached
        For i As Integer = 1 To 80
            ' 80 requests exceed the limit of 75 open jobs, so any request that left its report
            ' open would make a later one fail.
            Assert.StartsWith("Report:", GetReport(1, "&DocumentID=2"))
        Next
    End Sub

    <Fact>
    Public Sub ThaiReport()
        Dim report As String = GetReport(2, "&DocumentID=2")
        Assert.StartsWith("Report: CRRecievePurchase_Sysaria-TH.rpt", report)
        Assert.Contains("VendorTermOfPayment=เงินสด;", report)
        ' GrandTotalText is the Thai reading of 381.80 produced by ConvertMoneyToAlphabet.
        Assert.Contains("GrandTotalText=สามร้อยแปดสิบเอ็ดบาทแปดสิบสตางค์;", report)
        Assert.Contains("VendorTermOfPayment=เครดิต;", GetReport(2, "&DocumentID=3"))
    End Sub

    <Fact>
    Public Sub ReceiptCount()
        ' Documents 2 and 3 expect different receipt counts and header texts, each written as its
        ' own parameter line.
        Assert.Contains("ReceiptNo=ครั้งที่  1" & vbLf & "HeaderFied=สั่งซื้อ" & vbLf, GetReport(1, "&DocumentID=2"))
        Assert.Contains("ReceiptNo=ครั้งที่  2" & vbLf & "HeaderFied=ค้างรับ" & vbLf, GetReport(1, "&DocumentID=3"))
    End Sub

    <Fact>
    Public Sub CancelledDocumentNote()
        ' The status name appended to a cancelled document's note follows the page language.
        Assert.Contains("DocumentNote=Wrong vendor(Document Status : Cancel);", GetReport(1, "&DocumentID=4"))
        Assert.Contains("DocumentNote=Wrong vendor(Document Status : ยกเลิก);", GetReport(2, "&DocumentID=4"))
    End Sub

    <Fact>
    Public Sub CompanyBlockFromTheVendorGroupShop()
        Assert.Contains("dtCompanyprofile: CompanyName=Main Store Co.; CompanyAddress=1 Rama IV Floor 2 Bangkok Bangkok 10110;", GetReport(1, "&DocumentID=2"))
        Using objCnn As MySqlConnection = ModuleTests.OpenConnection()
            ' The property row makes the company block come from another shop's profile.
            ModuleTests.objDB.List("REPLACE INTO ProgramPropertyValue VALUES (3, 16, 1, '1')", objCnn)
            Try
                Assert.Contains("dtCompanyprofile: CompanyName=Head Office Co.;", GetReport(1, "&DocumentID=2"))
            Finally
                ' Deletes every row of the table, so it assumes no other rows were there before
                ' the test.
                ModuleTests.objDB.List("DELETE FROM ProgramPropertyValue", objCnn)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub NoReportForAnUnknownOrMissingDocument()
        ' An unknown ID and a missing DocumentID must both return the page's form instead of a
        ' report.
        For Each documentQuery As String In {"&DocumentID=99", ""}
            Dim page As String = GetReport(1, documentQuery)
            Assert.DoesNotContain("Report:", page)
            Assert.Contains("<form", page)
        Next
    End Sub
End Class
