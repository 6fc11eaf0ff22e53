''' <summary>
''' Loads vendor, staff, shop and company records and document-status lists from MySQL into plain
''' data classes, using shared functions grouped by subject. Single-record lookups all go through
''' FindRow, which runs a parameterized query via CDBUtil.List and copies the first row into a new
''' object by reflection, matching each public field to a column of the same name. So each lookup's
''' query must return, directly or by alias, a column for every field of its target class. A lookup
''' returns True on success; otherwise it sets resultText and returns False, leaving the data
''' argument as it was.
''' </summary>
Public Class ClsWebInventory
    Public Class Vendor_Data
        ''' <summary>
        ''' Filled only by FindRow through VendorInfo; VendorProvinceName exists only as the alias
        ''' in that query, the other names must be vendors columns.
        ''' </summary>
        Public VendorCode, VendorName, VendorAddress1, VendorAddress2, VendorCity, VendorProvinceName, VendorZipCode, VendorTelephone, VendorFax As String
    End Class

    Public Class Staff_Data
        Public StaffFirstName, StaffLastName As String
    End Class

    Public Class Shop_Data
        ''' <summary>
        ''' Set from ShopName, directly in InventoryDefault and through the column alias in
        ''' ShopInfo.
        ''' </summary>
        Public ProductLevelName As String
    End Class

    Public Class Company_Data
        Public DeliveryName, DeliveryAddress1, DeliveryAddress2, DeliveryCity, DeliveryProvince, DeliveryZipCode, DeliveryTelephone, DeliveryFax, CompanyTaxID As String
    End Class

    Public Class ListItem_Data
        ''' <summary>
        ''' Holds a DocumentStatus_Enum value as an Integer, so this class cannot be filled by
        ''' FindRow, which writes only strings.
        ''' </summary>
        Public Value As Integer
        Public Text As String
    End Class

    'Fills each field of data from the column of the same name in the query's first row; False when there is none
    Private Shared Function FindRow(Of T As New)(ByVal objDB As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByRef data As T, ByRef resultText As String, ByVal sql As String, ByVal ParamArray values() As Object) As Boolean
        ' The values become @p0, @p1, ... in the order given, whatever order the placeholders
        ' appear in within the SQL.
        Dim dt As DataTable = objDB.List(sql, objCnn, values)
        If dt.Rows.Count = 0 Then
            ' For example, a missing staff ID 0 gives "Staff_Data not found: 0".
            resultText = GetType(T).Name & " not found: " & String.Join(", ", values)
            Return False
        End If
        ' The object is created only after a row is found, so on failure the caller's variable
        ' keeps its old value, Nothing included.
        data = New T
        For Each field As Reflection.FieldInfo In GetType(T).GetFields
            ' Every field gets a String, and DBNull becomes an empty string through ToString; a
            ' field missing from the result set makes the row indexer throw.
            field.SetValue(data, dt.Rows(0)(field.Name).ToString)
        Next
        Return True
    End Function

    Public Class Shops
        'The inventories that the staff role may use
        Public Shared Function InventoryDefault(ByVal objDB As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffRoleID As Integer, ByVal shopList As List(Of Shop_Data), ByRef resultText As String) As Boolean
            ' Returns the role's shops in ShopID order through the staffroleinventory link table.
            Dim dt As DataTable = objDB.List("SELECT s.ShopName FROM shops s JOIN staffroleinventory r ON r.ShopID=s.ShopID WHERE r.StaffRoleID=@p0 ORDER BY s.ShopID", objCnn, staffRoleID)
            For Each row As DataRow In dt.Rows
                ' Appends to the caller's list without clearing it, so repeated calls accumulate
                ' entries.
                shopList.Add(New Shop_Data With {.ProductLevelName = row("ShopName").ToString})
            Next
            If dt.Rows.Count = 0 Then
                resultText = "No inventory for staff role " & staffRoleID
            End If
            ' True only when the role has at least one inventory.
            Return dt.Rows.Count > 0
        End Function

        Public Shared Function ShopInfo(ByVal objDB As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal shopID As Integer, ByRef shopData As Shop_Data, ByRef resultText As String) As Boolean
            Return FindRow(objDB, objCnn, shopData, resultText, "SELECT ShopName AS ProductLevelName FROM shops WHERE ShopID=@p0", shopID)
        End Function
    End Class

    Public Class Vendors
        'The province name is read in the language langID
        Public Shared Function VendorInfo(ByVal objDB As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal vendorID As Integer, ByVal langID As Integer, ByRef venData As Vendor_Data, ByRef resultText As String) As Boolean
            ' The language test sits in the ON clause, so a vendor without a province name in that
            ' language is still found and gets an empty VendorProvinceName.
            Return FindRow(objDB, objCnn, venData, resultText, "SELECT v.*, p.ProvinceName AS VendorProvinceName FROM vendors v LEFT JOIN provinces p ON p.ProvinceID=v.ProvinceID AND p.LangID=@p1 WHERE v.VendorID=@p0", vendorID, langID)
        End Function
    End Class

    Public Class Staffs
        Public Shared Function StaffInfo(ByVal objDB As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffID As Integer, ByRef staffData As Staff_Data, ByRef resultText As String) As Boolean
            ' SELECT * works only while staffs has columns named like both Staff_Data fields.
            Return FindRow(objDB, objCnn, staffData, resultText, "SELECT * FROM staffs WHERE StaffID=@p0", staffID)
        End Function
    End Class

    Public Class Company
        Public Shared Function CompanyInfo(ByVal objDB As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal shopID As Integer, ByRef companyData As Company_Data, ByRef resultText As String) As Boolean
            ' Looks up the company profile by shop, so each shop's profile row must carry
            ' field-named columns.
            Return FindRow(objDB, objCnn, companyData, resultText, "SELECT * FROM companyprofile WHERE ShopID=@p0", shopID)
        End Function
    End Class

    Public Class Documents
        'Every document status, named in English (langID 1) or Thai (2)
        Public Shared Function Status(ByVal langID As Integer) As List(Of ListItem_Data)
            ' Any langID other than 2 gets English, and statusText is indexed by status value
            ' minus one.
            Dim statusText() As String = If(langID = 2, {"รออนุมัติ", "อนุมัติ", "ยกเลิก"}, {"Working", "Approve", "Cancel"})
            Dim statusList As New List(Of ListItem_Data)
            ' GetValues yields 1, 2, 3 in value order, mapping to indexes 0, 1, 2; an enum member
            ' outside 1 to 3 would index past the array.
            For Each statusID As Integer In [Enum].GetValues(GetType(POSInventoryPOROModule.DocumentStatus_Enum))
                statusList.Add(New ListItem_Data With {.Value = statusID, .Text = statusText(statusID - 1)})
            Next
            Return statusList
        End Function
    End Class
End Class
