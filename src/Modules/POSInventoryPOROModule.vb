Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl
Imports ClsWebInventory

Namespace POSInventoryPOROModule
    Public Class DocDetail_Data
        ''' <summary>
        ''' MaterialVATType decides how MaterialVAT enters the grand total: type 2 adds it, and any
        ''' other type leaves it out.
        ''' </summary>
        Public MaterialID, MaterialVATType As Integer
        Public MaterialCode, MaterialName, UnitName As String
        ''' <summary>
        ''' Amount is the line quantity; MaterialNetPrice is Amount times PricePerUnit less
        ''' MaterialDiscount, without VAT.
        ''' </summary>
        Public Amount, PricePerUnit, MaterialDiscount, MaterialVAT, MaterialNetPrice As Decimal
    End Class

    Public Class DocSummary_Data
        ''' <summary>
        ''' Totals over DocDetailList as LoadDocumentDetail sums them; a new instance starts at
        ''' zero.
        ''' </summary>
        Public SubTotal, Discount, NetPrice, TotalVAT, GrandTotal As Decimal
    End Class

    Public Class Document_Data
        Public DocumentType, DocumentStatus, VendorID, DocumentInventoryID, DocumentToInventoryID As Integer
        ' The transfer document that this one was received from.
        Public DocumentRefID, DocumentRefShopID As Integer
        Public InsertStaffID, UpdateStaffID, ApproveDocStaffID, CancelStaffID As Integer
        Public DocumentTypeName, DocumentNumber, DocumentRefNumber, InvoiceRef, DocumentNote As String
        ''' <summary>
        ''' A NULL date column loads as the default Date value (Date.MinValue), by way of ToDate.
        ''' </summary>
        Public DocumentDate, DueDate, InsertDate, UpdateDate, ApproveDate, CancelDate As Date
        Public DocDetailList As New List(Of DocDetail_Data)
        Public DocSummary As New DocSummary_Data
    End Class

    Public Class CompareMaterial_Data
        ''' <summary>
        ''' The sum of Amount over the transfer lines with the same MaterialID, or 0 when the
        ''' transfer has none.
        ''' </summary>
        Public OriginalDisplayAmount As Decimal
    End Class

    Public Class DocumentWithCompareMaterial_Data
        Public MainDocument As New Document_Data
        ' One entry for each line of MainDocument, in the same order.
        Public CompareWithMaterialList As New List(Of CompareMaterial_Data)
    End Class

    Public Class POSInventoryPOROModule
        Private ReadOnly objDB As CDBUtil
        Private ReadOnly objCnn As MySqlConnection
        Private ReadOnly langID As Integer

        ''' <summary>
        ''' Every query goes through objDB on objCnn; langID chooses the language of document type
        ''' names when a document is loaded.
        ''' </summary>
        Public Sub New(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffID As Integer, ByVal inventoryID As Integer, ByVal langID As Integer)
            Me.objDB = objDB
            Me.objCnn = objCnn
            Me.langID = langID
        End Sub

        Public Function LoadDocumentDetail(ByVal docID As Integer, ByVal shopID As Integer, ByVal loadFromOldDocument As Boolean, ByVal oldDocID As Integer, ByVal oldShopID As Integer,
                                           ByRef docData As Document_Data, ByRef resultText As String) As Boolean
            ' A document is keyed by DocumentID and ShopID together, so the reference is joined on
            ' both DocumentIDRef and DocIDRefShopID. The LEFT JOINs keep the document when no type
            ' row exists in langID (@p2) or no reference exists; DocumentTypeName and
            ' DocumentRefNumber then become empty strings.
            Dim row As DataRow = FirstRow(objDB, objCnn, "Document", resultText, "SELECT d.*, t.DocumentTypeName, r.DocumentNumber AS DocumentRefNumber FROM document d " &
                "LEFT JOIN documenttype t ON t.DocumentTypeID=d.DocumentTypeID AND t.LangID=@p2 LEFT JOIN document r ON r.DocumentID=d.DocumentIDRef AND r.ShopID=d.DocIDRefShopID " &
                "WHERE d.DocumentID=@p0 AND d.ShopID=@p1", docID, shopID, langID)
            If row Is Nothing Then Return False
            ' docData is replaced by a new object. Integer columns go through CInt, so a NULL in
            ' any of them throws InvalidCastException; date columns go through ToDate instead.
            docData = New Document_Data With {.DocumentType = CInt(row("DocumentTypeID")), .DocumentStatus = CInt(row("DocumentStatus")), .VendorID = CInt(row("VendorID")),
                .DocumentInventoryID = CInt(row("InventoryID")), .DocumentToInventoryID = CInt(row("ToInventoryID")),
                .DocumentRefID = CInt(row("DocumentIDRef")), .DocumentRefShopID = CInt(row("DocIDRefShopID")),
                .InsertStaffID = CInt(row("InsertStaffID")), .UpdateStaffID = CInt(row("UpdateStaffID")), .ApproveDocStaffID = CInt(row("ApproveStaffID")), .CancelStaffID = CInt(row("CancelStaffID")),
                .DocumentTypeName = row("DocumentTypeName").ToString, .DocumentNumber = row("DocumentNumber").ToString, .DocumentRefNumber = row("DocumentRefNumber").ToString,
                .InvoiceRef = row("InvoiceRef").ToString, .DocumentNote = row("DocumentNote").ToString,
                .DocumentDate = ToDate(row("DocumentDate")), .DueDate = ToDate(row("DueDate")), .InsertDate = ToDate(row("InsertDate")),
                .UpdateDate = ToDate(row("UpdateDate")), .ApproveDate = ToDate(row("ApproveDate")), .CancelDate = ToDate(row("CancelDate")),
                .DocDetailList = LoadLines(docID, shopID)}
            ' DocSummary is fresh from the new Document_Data, so the sums start at zero. Example:
            ' a line of 5 at 10 less 2, plus a line of 4 at 25 less 10 with VAT 6.3 of type 2,
            ' gives SubTotal 150, Discount 12, NetPrice 138 and GrandTotal 144.3.
            With docData.DocSummary
                For Each line As DocDetail_Data In docData.DocDetailList
                    .SubTotal += line.Amount * line.PricePerUnit
                    .Discount += line.MaterialDiscount
                    .TotalVAT += line.MaterialVAT
                    ' VAT of type 2 comes on top of the price; type 1 is already inside it.
                    If line.MaterialVATType = 2 Then .GrandTotal += line.MaterialVAT
                Next
                .NetPrice = .SubTotal - .Discount
                ' GrandTotal already holds the type-2 VAT from the loop, so NetPrice must be added
                ' to it after the loop, not assigned.
                .GrandTotal += .NetPrice
            End With
            Return True
        End Function

        ' The document into MainDocument, each of its lines compared with the amount of that material in the transfer document.
        Public Function CompareDocument_LoadDocumentDetail(ByVal docID As Integer, ByVal shopID As Integer, ByVal loadFromOldDocument As Boolean, ByVal oldDocID As Integer, ByVal oldShopID As Integer,
                                                           ByRef compareData As DocumentWithCompareMaterial_Data, ByRef resultText As String) As Boolean
            ' compareData must not be Nothing; its MainDocument field is passed ByRef and replaced
            ' by the loaded document.
            If Not LoadDocumentDetail(docID, shopID, loadFromOldDocument, oldDocID, oldShopID, compareData.MainDocument, resultText) Then Return False
            ' The transfer lines come from the reference pair read from the document; when no
            ' lines match it, the list is empty and every compared amount is 0.
            Dim transfer As List(Of DocDetail_Data) = LoadLines(compareData.MainDocument.DocumentRefID, compareData.MainDocument.DocumentRefShopID)
            ' One entry per received line, in the same order; repeated transfer lines of one
            ' material add up, so transfer lines of 4 and 2 for that material give 6.
            compareData.CompareWithMaterialList = compareData.MainDocument.DocDetailList.Select(Function(line) New CompareMaterial_Data With {
                .OriginalDisplayAmount = transfer.Where(Function(t) t.MaterialID = line.MaterialID).Sum(Function(t) t.Amount)}).ToList
            Return True
        End Function

        Public Function GetPrintDocumentFormFileNameFromDocumentTypeProperty(ByVal documentType As Integer, ByVal langID As Integer) As String
            Dim dt As DataTable = objDB.List("SELECT PrintFormFileName FROM documenttype WHERE DocumentTypeID=@p0 AND LangID=@p1", objCnn, documentType, langID)
            ' Gives an empty string when the type has no row in that language.
            Return If(dt.Rows.Count = 0, "", dt.Rows(0)("PrintFormFileName").ToString)
        End Function

        Public Function PrintDocument_GetCompanyAddressDataTable(ByVal docData As Document_Data) As DataTable
            ' The company is found through the document's own inventory; the table holds one row
            ' per match, so it may have no rows or several.
            Return objDB.List("SELECT c.CompanyName, c.CompanyAddress, c.CompanyTelephone, c.CompanyTaxID FROM company c " &
                "JOIN inventory i ON i.CompanyID=c.CompanyID WHERE i.InventoryID=@p0", objCnn, docData.DocumentInventoryID)
        End Function

        Private Function LoadLines(ByVal docID As Integer, ByVal shopID As Integer) As List(Of DocDetail_Data)
            Dim lines As New List(Of DocDetail_Data)
            ' Lines come in DocDetailID order. The LEFT JOIN keeps a line whose material row is
            ' gone, with an empty code, name and unit.
            For Each row As DataRow In objDB.List("SELECT d.*, m.MaterialCode, m.MaterialName, m.UnitName FROM docdetail d LEFT JOIN materials m ON m.MaterialID=d.MaterialID " &
                                                  "WHERE d.DocumentID=@p0 AND d.ShopID=@p1 ORDER BY d.DocDetailID", objCnn, docID, shopID).Rows
                ' Numeric columns go through CInt and CDec, so a NULL throws. MaterialNetPrice
                ' leaves out VAT: 4 at 25 less 10 gives 90.
                lines.Add(New DocDetail_Data With {.MaterialID = CInt(row("MaterialID")), .MaterialCode = row("MaterialCode").ToString, .MaterialName = row("MaterialName").ToString,
                    .UnitName = row("UnitName").ToString, .Amount = CDec(row("Amount")), .PricePerUnit = CDec(row("PricePerUnit")), .MaterialDiscount = CDec(row("Discount")),
                    .MaterialVAT = CDec(row("VAT")), .MaterialVATType = CInt(row("VATType")),
                    .MaterialNetPrice = CDec(row("Amount")) * CDec(row("PricePerUnit")) - CDec(row("Discount"))})
            Next
            Return lines
        End Function

        Private Shared Function ToDate(ByVal value As Object) As Date
            ' A NULL column becomes Nothing, which for Date is Date.MinValue; any other value must
            ' convert with CDate.
            Return If(IsDBNull(value), Nothing, CDate(value))
        End Function
    End Class
End Namespace
