'Rules that the report rests on, against the database of start.sh holding tests/data.sql
Public Class ModuleTests
    ''' <summary>
    ''' Shared with ReportTests, which also uses OpenConnection.
    ''' </summary>
    Friend Shared ReadOnly objDB As New POSMySQL.POSControl.CDBUtil

    Friend Shared Function OpenConnection() As MySqlConnection
        ' Connects to a local database named inventory with the utf8mb4 character set, which holds
        ' Thai text.
        Dim objCnn As New MySqlConnection("Server=127.0.0.1;Database=inventory;Uid=root;CharSet=utf8mb4")
        objCnn.Open()
        Return objCnn
    End Function

    ''' <summary>
    ''' The cases cover zero, "เอ็ด" and "ยี่" in the tens, satang only, a remainder after the
    ''' millions and tens of millions.
    ''' </summary>
    <Theory>
    <InlineData(0, "ศูนย์บาทถ้วน"), InlineData(1, "หนึ่งบาทถ้วน"), InlineData(11, "สิบเอ็ดบาทถ้วน"), InlineData(21, "ยี่สิบเอ็ดบาทถ้วน")>
    <InlineData(101.25, "หนึ่งร้อยเอ็ดบาทยี่สิบห้าสตางค์"), InlineData(0.5, "ห้าสิบสตางค์"), InlineData(1000001, "หนึ่งล้านเอ็ดบาทถ้วน")>
    <InlineData(2500000.5, "สองล้านห้าแสนบาทห้าสิบสตางค์"), InlineData(21000000, "ยี่สิบเอ็ดล้านบาทถ้วน")>
    Public Sub ThaiMoneyText(ByVal amount As Double, ByVal expected As String)
        ' The Double amount is converted to Decimal on the call.
        Assert.Equal(expected, pRoMiSeUtil.pRoMiSeUtil.ConvertMoneyToAlphabet(amount))
    End Sub

    <Fact>
    Public Sub LoaderMatchesLinesWithTheOrderAndSumsThem()
        Using objCnn As MySqlConnection = OpenConnection()
            Dim objInv As New POSInventoryPOROModule.POSInventoryPOROModule(objDB, objCnn, 1, 1, 1)
            Dim docData As New POSInventoryPOROModule.DocumentWithCompareMaterial_Data
            ' Passing 0, 0 makes the loader compare with the order that document 2 refers to.
            Assert.True(objInv.CompareDocument_LoadDocumentDetail(2, 1, False, 0, 0, docData, ""))
            'a box of 12 ordered as 24 pieces; milk as ordered; salt not on the order
            Assert.Equal({2.0, 10.0, 0.0}, docData.CompareWithMaterialList.Select(Function(c) c.RequestSmallAmount * c.MainMaterialData.UnitRatio))
            With docData.MainDocument.DocSummary
                ' 360 subtotal less 2 discount gives 358; adding 23.8 VAT gives 381.8.
                Assert.Equal({360D, 2D, 358D, 23.8D, 381.8D}, {.SubTotal, .Discount, .NetPrice, .TotalVAT, .GrandTotal})
            End With
            Dim resultText As String = ""
            ' Document 99 does not exist, so the loader returns False and sets resultText.
            Assert.False(objInv.CompareDocument_LoadDocumentDetail(99, 1, False, 0, 0, New POSInventoryPOROModule.DocumentWithCompareMaterial_Data, resultText))
            Assert.NotEqual("", resultText)
        End Using
    End Sub

    <Fact>
    Public Sub LookupsOfMissingRowsAnswerFalse()
        Using objCnn As MySqlConnection = OpenConnection()
            Dim resultText As String = ""
            ' Nothing stays Nothing, since FindRow creates data only when a row is found.
            Assert.False(ClsWebInventory.Shops.ShopInfo(objDB, objCnn, 99, Nothing, resultText))
            Assert.False(ClsWebInventory.Vendors.VendorInfo(objDB, objCnn, 99, 2, Nothing, resultText))
            Assert.False(ClsWebInventory.Staffs.StaffInfo(objDB, objCnn, 0, Nothing, resultText))
            Assert.False(ClsWebInventory.Company.CompanyInfo(objDB, objCnn, 99, Nothing, resultText))
            ' Only the last lookup's message is checked.
            Assert.NotEqual("", resultText)
        End Using
    End Sub
End Class
