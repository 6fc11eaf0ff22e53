Namespace POSInventoryPOROModule
    'Values kept in document.DocumentStatus
    Public Enum DocumentStatus_Enum
        ''' <summary>
        ''' Documents.Status looks up its texts by these values minus one, so they must stay 1 to 3
        ''' in this order.
        ''' </summary>
        Working = 1
        Approve = 2
        Cancel = 3
    End Enum

    'Values kept in docdetail.MaterialVATType
    Public Enum DocumentItem_VATType_enum
        ''' <summary>
        ''' Read as the raw docdetail.MaterialVATType number and cast to this type.
        ''' </summary>
        NO_VAT = 0
        NOT_INCLUDE_VAT = 1
        INCLUDE_VAT = 2
    End Enum

    Public Class DocumentWithCompareMaterial_Data
        Public MainDocument As New Document_Data
        'One entry for each line of MainDocument.DocDetailList, in the same order
        Public CompareWithMaterialList As New List(Of CompareMaterial_Data)
    End Class

    Public Class Document_Data
        ''' <summary>
        ''' VendorGroupShopID is the ShopID of the vendor's group, or 0 when the vendor has none.
        ''' </summary>
        Public DocumentID, DocumentShopID, VendorID, VendorGroupShopID, TermOfPayment, CreditDay As Integer
        Public DocumentInventoryID, DocumentToInventoryID, DocumentFromInventoryID As Integer
        Public InsertStaffID, UpdateStaffID, ApproveDocStaffID, CancelStaffID As Integer
        Public DocumentTypeName, DocumentNumber, DocumentRefNumber, InvoiceRef, DocumentNote As String
        Public DocumentStatus As DocumentStatus_Enum
        Public DocumentDate, InvoicePODate, InsertDate, UpdateDate, ApproveDate, CancelDate As Date
        Public InvoicePOTotalPriceBeforeVAT, InvoicePOTotalPriceIncludeVAT As Decimal
        Public DocDetailList As New List(Of DocDetail_Data)
        Public DocSummary As New DocSummary_Data
    End Class

    Public Class DocDetail_Data
        Public MaterialCode, MaterialName, UnitName As String
        Public Amount, PricePerUnit, MaterialDiscount, MaterialVAT, MaterialNetPrice As Decimal
        'Net price and VAT of the same material's line on the compared order
        Public ReferenceNetPrice, ReferenceProductTax As Decimal
        Public MaterialVATType As DocumentItem_VATType_enum
    End Class

    Public Class DocSummary_Data
        ''' <summary>
        ''' Running totals over the document's lines; GrandTotal is NetPrice plus TotalVAT.
        ''' </summary>
        Public SubTotal, Discount, NetPrice, TotalVAT, GrandTotal As Decimal
    End Class

    Public Class CompareMaterial_Data
        'Amount of the material on the compared order, in its small unit
        Public RequestSmallAmount As Decimal
        Public MainMaterialData As New Material_Data
    End Class

    Public Class Material_Data
        'The line's unit per small unit
        Public UnitRatio As Double
    End Class

    Public Class POSInventoryPOROModule
        Private objDB As POSMySQL.POSControl.CDBUtil
        Private objCnn As MySqlConnection

        ''' <summary>
        ''' Keeps the helper and an already open connection for every later query.
        ''' </summary>
        Public Sub New(ByVal objDB As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffID As Integer, ByVal inventoryID As Integer, ByVal langID As Integer)
            Me.objDB = objDB
            Me.objCnn = objCnn
        End Sub

        'Loads a document and compares its lines with the order compareDocumentID/compareShopID, or when that is 0,
        'with the order that the document refers to
        Public Function CompareDocument_LoadDocumentDetail(ByVal documentID As Integer, ByVal shopID As Integer, ByVal forEdit As Boolean, ByVal compareDocumentID As Integer, ByVal compareShopID As Integer, ByRef docData As DocumentWithCompareMaterial_Data, ByRef resultText As String) As Boolean
            ' Joins the referenced document through DocumentIDRef/DocIDRefShopID and the vendor's
            ' group for its shop; the LEFT JOINs keep a document that has no reference or vendor.
            Dim dt As DataTable = objDB.List("SELECT d.*, t.DocumentTypeName, r.DocumentNumber AS DocumentRefNumber, g.ShopID AS VendorGroupShopID FROM document d " &
                "JOIN documenttype t ON t.DocumentTypeID=d.DocumentTypeID LEFT JOIN document r ON r.DocumentID=d.DocumentIDRef AND r.ShopID=d.DocIDRefShopID " &
                "LEFT JOIN vendors v ON v.VendorID=d.VendorID LEFT JOIN vendorgroup g ON g.VendorGroupID=v.VendorGroupID WHERE d.DocumentID=@p0 AND d.ShopID=@p1", objCnn, documentID, shopID)
            If dt.Rows.Count = 0 Then
                ' docData is not touched on this path.
                resultText = "Document " & documentID & " of shop " & shopID & " not found"
                Return False
            End If
            Dim row As DataRow = dt.Rows(0)
            With docData.MainDocument
                .DocumentID = documentID
                .DocumentShopID = shopID
                ' Columns used without a DBNull check are converted directly, so they must hold
                ' values; only the reference number, group shop and three dates handle nulls.
                .DocumentTypeName = row("DocumentTypeName")
                .DocumentNumber = row("DocumentNumber")
                ' A document with no reference gets an empty DocumentRefNumber instead of DBNull.
                .DocumentRefNumber = row("DocumentRefNumber").ToString
                .InvoiceRef = row("InvoiceRef")
                .DocumentDate = row("DocumentDate")
                .DocumentStatus = row("DocumentStatus")
                .DocumentNote = row("DocumentNote")
                .VendorID = row("VendorID")
                .VendorGroupShopID = If(IsDBNull(row("VendorGroupShopID")), 0, row("VendorGroupShopID"))
                .TermOfPayment = row("TermOfPayment")
                .CreditDay = row("CreditDay")
                .DocumentInventoryID = row("InventoryID")
                .DocumentToInventoryID = row("ToInventoryID")
                .DocumentFromInventoryID = row("FromInventoryID")
                ' ToDate turns a null date into the default Date.
                .InvoicePODate = ToDate(row("InvoicePODate"))
                .InsertStaffID = row("InsertStaffID")
                .UpdateStaffID = row("UpdateStaffID")
                .ApproveDocStaffID = row("ApproveStaffID")
                .CancelStaffID = row("CancelStaffID")
                .InsertDate = row("InsertDate")
                .UpdateDate = row("UpdateDate")
                .ApproveDate = ToDate(row("ApproveDate"))
                .CancelDate = ToDate(row("CancelDate"))
                .InvoicePOTotalPriceBeforeVAT = row("InvoicePOTotalPriceBeforeVAT")
                .InvoicePOTotalPriceIncludeVAT = row("InvoicePOTotalPriceIncludeVAT")
            End With
            ' With 0, 0 the lines are compared with the order the document refers to; for example,
            ' document 2 of shop 1 is compared with its own DocumentIDRef.
            If compareDocumentID = 0 Then
                compareDocumentID = row("DocumentIDRef")
                compareShopID = row("DocIDRefShopID")
            End If

            ' Matches the compared order's line by MaterialID; a material absent there gets 0 for
            ' reference price, VAT and requested amount. Two compared lines with one material give
            ' two rows here, repeating the main line.
            dt = objDB.List("SELECT d.*, m.MaterialCode, m.MaterialName, IFNULL(o.MaterialNetPrice, 0) AS ReferenceNetPrice, IFNULL(o.MaterialVAT, 0) AS ReferenceProductTax, " &
                "IFNULL(o.Amount * o.UnitSmallAmount, 0) AS RequestSmallAmount FROM docdetail d JOIN materials m ON m.MaterialID=d.MaterialID " &
                "LEFT JOIN docdetail o ON o.DocumentID=@p2 AND o.ShopID=@p3 AND o.MaterialID=d.MaterialID WHERE d.DocumentID=@p0 AND d.ShopID=@p1 ORDER BY d.DocDetailID",
                objCnn, documentID, shopID, compareDocumentID, compareShopID)
            ' Rows arrive in DocDetailID order, and each row adds one detail and one compare
            ' entry, keeping the lists parallel.
            For Each row In dt.Rows
                Dim detail As New DocDetail_Data With {.MaterialCode = row("MaterialCode"), .MaterialName = row("MaterialName"), .UnitName = row("UnitName"),
                    .Amount = row("Amount"), .PricePerUnit = row("PricePerUnit"), .MaterialDiscount = row("MaterialDiscount"), .MaterialVAT = row("MaterialVAT"),
                    .MaterialNetPrice = row("MaterialNetPrice"), .ReferenceNetPrice = row("ReferenceNetPrice"), .ReferenceProductTax = row("ReferenceProductTax"),
                    .MaterialVATType = row("MaterialVATType")}
                docData.MainDocument.DocDetailList.Add(detail)
                Dim compare As New CompareMaterial_Data With {.RequestSmallAmount = row("RequestSmallAmount")}
                ' RequestSmallAmount times UnitRatio gives the ordered amount in this line's unit:
                ' 24 small units on a box of 12 give 24 × 1/12 = 2 boxes.
                compare.MainMaterialData.UnitRatio = 1 / row("UnitSmallAmount")
                docData.CompareWithMaterialList.Add(compare)
                ' Totals add onto whatever docData already holds, so each call needs a fresh
                ' docData.
                With docData.MainDocument.DocSummary
                    ' SubTotal is before discount; with the test document, 360 minus discount 2
                    ' gives NetPrice 358.
                    .SubTotal += detail.Amount * detail.PricePerUnit
                    .Discount += detail.MaterialDiscount
                    .NetPrice += detail.MaterialNetPrice
                    .TotalVAT += detail.MaterialVAT
                    ' Reset on each line, so after the last it is the final net price plus VAT,
                    ' e.g. 358 + 23.8 = 381.8.
                    .GrandTotal = .NetPrice + .TotalVAT
                End With
            Next
            Return True
        End Function

        ''' <summary>
        ''' Returns Date's default value for DBNull and the column's date otherwise.
        ''' </summary>
        Private Function ToDate(ByVal value As Object) As Date
            Return If(IsDBNull(value), Nothing, value)
        End Function
    End Class
End Namespace
