Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl

Namespace ClsWebInventory
    ''' <summary>
    ''' Vendor fields as Vendors.VendorInfo fills them: every string column goes through ToString,
    ''' so a NULL column arrives as an empty string, while the two integers go through CInt.
    ''' </summary>
    Public Class Vendor_Data
        Public VendorCode, VendorName, VendorAddress1, VendorAddress2, VendorCity, VendorProvinceName, VendorZipCode, VendorTelephone, VendorFax As String
        Public VendorTermOfPayment, VendorCreditDay As Integer
    End Class

    Public Class Staff_Data
        Public StaffFirstName, StaffLastName As String
    End Class

    Public Class Shop_Data
        ''' <summary>
        ''' Holds an inventory name, not a product level: both Shops methods fill it from
        ''' inventory.InventoryName.
        ''' </summary>
        Public ProductLevelName As String
    End Class

    Public Class Company_Data
    End Class

    ''' <summary>
    ''' One choice of a list, as Documents.Status builds them: Value is the stored status code and
    ''' Text is its name in the page language.
    ''' </summary>
    Public Class ListItem_Data
        Public Value As Integer
        Public Text As String
    End Class

    ''' <summary>
    ''' Shared by the lookups below, which all follow one pattern: fetch a row, return False with
    ''' resultText on a miss, or else fill a ByRef object and return True.
    ''' </summary>
    Friend Module Records
        ' The first row of a query, or Nothing with the reason in resultText.
        Function FirstRow(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal what As String, ByRef resultText As String, ByVal sql As String, ByVal ParamArray values() As Object) As DataRow
            Dim dt As DataTable = objDB.List(sql, objCnn, values)
            If dt.Rows.Count > 0 Then Return dt.Rows(0)
            ' The message names values(0), so callers must pass at least one value, with the
            ' looked-up ID first; for example, vendor 12 gives "Vendor 12 not found". resultText
            ' is left untouched when a row exists.
            resultText = what & " " & values(0) & " not found"
            Return Nothing
        End Function
    End Module

    Public Class Shops
        ' The inventories that the staff role may use.
        Public Shared Function InventoryDefault(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffRoleID As Integer, ByVal shopList As List(Of Shop_Data), ByRef resultText As String) As Boolean
            ' shopList is appended to, not cleared, so entries it already holds count toward the
            ' True result; ordering by InventoryID keeps the order the same from call to call.
            For Each row As DataRow In objDB.List("SELECT i.InventoryName FROM inventory i JOIN staffroleinventory s ON s.InventoryID=i.InventoryID WHERE s.StaffRoleID=@p0 ORDER BY i.InventoryID", objCnn, staffRoleID).Rows
                shopList.Add(New Shop_Data With {.ProductLevelName = row("InventoryName").ToString})
            Next
            If shopList.Count = 0 Then resultText = "No inventory for staff role " & staffRoleID
            Return shopList.Count > 0
        End Function

        Public Shared Function GetInventoryView(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal inventoryID As Integer, ByRef shopData As Shop_Data, ByRef resultText As String) As Boolean
            ' Only the name is read; on a miss, shopData keeps whatever it held.
            Dim row As DataRow = FirstRow(objDB, objCnn, "Inventory", resultText, "SELECT InventoryName FROM inventory WHERE InventoryID=@p0", inventoryID)
            If row Is Nothing Then Return False
            shopData = New Shop_Data With {.ProductLevelName = row("InventoryName").ToString}
            Return True
        End Function
    End Class

    Public Class Vendors
        Public Shared Function VendorInfo(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal vendorID As Integer, ByVal langID As Integer, ByRef venData As Vendor_Data, ByRef resultText As String) As Boolean
            ' LangID sits in the LEFT JOIN condition rather than in WHERE, so the vendor is still
            ' found when its province has no name in that language; ProvinceName is then DBNull
            ' and becomes an empty string.
            Dim row As DataRow = FirstRow(objDB, objCnn, "Vendor", resultText, "SELECT v.*, p.ProvinceName FROM vendors v LEFT JOIN province p ON p.ProvinceID=v.ProvinceID AND p.LangID=@p1 WHERE v.VendorID=@p0", vendorID, langID)
            If row Is Nothing Then Return False
            ' CInt on a NULL term or credit-day column throws InvalidCastException instead of
            ' returning False.
            venData = New Vendor_Data With {.VendorCode = row("VendorCode").ToString, .VendorName = row("VendorName").ToString,
                .VendorAddress1 = row("VendorAddress1").ToString, .VendorAddress2 = row("VendorAddress2").ToString, .VendorCity = row("VendorCity").ToString, .VendorProvinceName = row("ProvinceName").ToString,
                .VendorZipCode = row("VendorZipCode").ToString, .VendorTelephone = row("VendorTelephone").ToString, .VendorFax = row("VendorFax").ToString,
                .VendorTermOfPayment = CInt(row("VendorTermOfPayment")), .VendorCreditDay = CInt(row("VendorCreditDay"))}
            Return True
        End Function
    End Class

    Public Class Staffs
        Public Shared Function StaffInfo(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffID As Integer, ByRef staffData As Staff_Data, ByRef resultText As String) As Boolean
            ' On a hit both names are copied; otherwise the caller gets False and "Staff <id> not
            ' found".
            Dim row As DataRow = FirstRow(objDB, objCnn, "Staff", resultText, "SELECT StaffFirstName, StaffLastName FROM staffs WHERE StaffID=@p0", staffID)
            If row Is Nothing Then Return False
            staffData = New Staff_Data With {.StaffFirstName = row("StaffFirstName").ToString, .StaffLastName = row("StaffLastName").ToString}
            Return True
        End Function
    End Class

    Public Class Documents
        ' The document statuses, named in English (1) or Thai (any other language).
        Public Shared Function Status(ByVal langID As Integer) As List(Of ListItem_Data)
            ' Only langID 1 gets English; every other value, including unknown ones, gets the Thai
            ' names.
            Dim names() As String = If(langID = 1, {"Working", "Approved", "Cancelled"}, {"ยังไม่อนุมัติ", "อนุมัติแล้ว", "ยกเลิก"})
            ' The codes are 1, 2 and 99, not a running sequence, so the cancelled status has to be
            ' matched by 99.
            Return New List(Of ListItem_Data) From {New ListItem_Data With {.Value = 1, .Text = names(0)},
                New ListItem_Data With {.Value = 2, .Text = names(1)}, New ListItem_Data With {.Value = 99, .Text = names(2)}}
        End Function
    End Class
End Namespace
