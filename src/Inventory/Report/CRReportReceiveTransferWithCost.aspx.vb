Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports CrystalDecisions.ReportSource

Partial Class Inventory_Report_CRReportReceiveTransferWithCost
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Database helper whose EstablishConnection call in Page_Load supplies the connection that
    ''' every later lookup on this page uses.
    ''' </summary>
    Dim objDB As New POSMySQL.POSControl.CDBUtil
    ''' <summary>
    ''' Connection opened at the start of Page_Load, shared by all vendor, shop, staff and document
    ''' lookups, and closed in Page_Unload.
    ''' </summary>
    Dim objCnn As New MySql.Data.MySqlClient.MySqlConnection
    ''' <summary>
    ''' Holds the loaded document when isUseCompoareForm is 0; it stays empty on the compare path.
    ''' </summary>
    Dim docROData As POSInventoryPOROModule.Document_Data
    ''' <summary>
    ''' Holds the loaded document on the compare path; its MainDocument stands in for docROData when
    ''' the report file is chosen and when the dataset is built.
    ''' </summary>
    Dim docROCompareData As POSInventoryPOROModule.DocumentWithCompareMaterial_Data
    ''' <summary>
    ''' Built in Page_Load from the staff, inventory and language values, so those must be read from
    ''' the query string before it is created.
    ''' </summary>
    Dim objInv As POSInventoryPOROModule.POSInventoryPOROModule
    Dim InvC As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
    ''' <summary>
    ''' The defaults of this field and the next four apply when the matching query-string value is
    ''' absent or not numeric.
    ''' </summary>
    Dim InvId As Integer = 1
    Dim toInvID As Integer = 0
    Dim langID As Integer = 1
    Dim staffID As Integer = 2
    Dim staffRoleID As Integer = 2
    Dim pms_url As String = ""
    Dim msgSave As String = ""
    Dim msgApprove As String = ""
    Dim msgCancel As String = ""
    Dim msgDelete As String = ""
    Dim DocumentTypeID As Integer = 25
    Dim TranferDocumentTypeID As Integer = 3
    ''' <summary>
    ''' A value of 0 selects the plain document path in LoadNewDocument,
    ''' SetCrystalReporPrintFileName and GenarateDataset, and any other value selects the compare
    ''' path in all three.
    ''' </summary>
    Dim isUseCompoareForm As Integer = 0
    ''' <summary>
    ''' venData, staffData, companyData and shopData are filled ByRef by the lookups in
    ''' GenarateDataset; shopData and staffData are overwritten by each successive lookup.
    ''' </summary>
    Dim venData As ClsWebInventory.Vendor_Data
    Dim staffData As ClsWebInventory.Staff_Data
    Dim companyData As ClsWebInventory.Company_Data
    Dim shopData As ClsWebInventory.Shop_Data
    ''' <summary>
    ''' Receives the result text from each lookup in GenarateDataset and is overwritten every time.
    ''' </summary>
    Dim strResultText As String = ""
    Dim crPath As String
    Dim docHeader As String
    Dim PrinterName As String = ""

    ''' <summary>
    ''' Reads the request parameters, loads one document, turns it into a DataSet and streams it to
    ''' the response as a PDF rendered from a Crystal Reports file.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' The connection must be open before objInv is built and before any lookup runs.
            objCnn = objDB.EstablishConnection
            ' Each numeric parameter overrides its default only when it is present and numeric, so
            ' LangID=2 gives langID 2 while LangID=x keeps 1.
            If Request.QueryString("LangID") IsNot Nothing And IsNumeric(Request.QueryString("LangID")) Then
                langID = Request.QueryString("LangID")
            End If
            If Request.QueryString("StaffID") IsNot Nothing And IsNumeric(Request.QueryString("StaffID")) Then
                staffID = Request.QueryString("StaffID")
            End If
            If Request.QueryString("StaffRoleID") IsNot Nothing And IsNumeric(Request.QueryString("StaffRoleID")) Then
                staffRoleID = Request.QueryString("StaffRoleID")
            End If
            If Request.QueryString("DocumentTypeID") IsNot Nothing And IsNumeric(Request.QueryString("DocumentTypeID")) Then
                DocumentTypeID = Request.QueryString("DocumentTypeID")
            End If
            If Request.QueryString("TranferDocumentTypeID") IsNot Nothing And IsNumeric(Request.QueryString("TranferDocumentTypeID")) Then
                TranferDocumentTypeID = Request.QueryString("TranferDocumentTypeID")
            End If

            ' Gathers the current parameters into a query-string fragment that begins with "&",
            ' such as "&LangID=1&StaffID=2&...".
            pms_url = "&LangID=" & langID & "&StaffID=" & staffID & "&StaffRoleID=" & staffRoleID & "&DocumentTypeID=" & DocumentTypeID & "&TranferDocumentTypeID=" & TranferDocumentTypeID & "&InvenID=" & Request.QueryString("InvenID")
            Dim resultText As String = ""
            Dim shoplst As New List(Of ClsWebInventory.Shop_Data)
            ' Fills shoplst and resultText with the default inventories for the staff role.
            ClsWebInventory.Shops.InventoryDefault(objDB, objCnn, staffRoleID, shoplst, resultText)
            ' InvenID and UseCompareForm are converted implicitly from the query string, and both
            ' must be set before objInv is created and LoadNewDocument reads isUseCompoareForm.
            InvId = Request.QueryString("InvenID")
            isUseCompoareForm = Request.QueryString("UseCompareForm")

            ' Both holders are created so that whichever branch LoadNewDocument takes has an
            ' object to fill.
            docROData = New POSInventoryPOROModule.Document_Data
            docROCompareData = New POSInventoryPOROModule.DocumentWithCompareMaterial_Data
            objInv = New POSInventoryPOROModule.POSInventoryPOROModule(objDB, objCnn, staffID, InvId, langID)

            ' The old shop and document IDs are passed as 0, and a report is produced only when
            ' the load returns True; otherwise nothing is written to the response.
            If Me.LoadNewDocument(Request.QueryString("DocumentShopID"), Request.QueryString("DocumentID"), 0, 0, resultText) Then
                Dim ds As DataSet = GenarateDataset()
                Dim crDoc As New CrystalDecisions.CrystalReports.Engine.ReportDocument
                Try
                    ' The page's viewer control is hidden because the output is written straight
                    ' to the response as a PDF.
                    CrReport.Visible = False
                    crPath = SetCrystalReporPrintFileName()
                    crDoc.Load(crPath)
                    crDoc.SetDataSource(ds)
                    ' Writes the PDF into the response inline, not as an attachment, under the
                    ' name "Document".
                    crDoc.ExportToHttpResponse(ExportFormatType.PortableDocFormat, Response, False, "Document")
                Finally
                    ' Runs even when loading or exporting fails, so the report document is always
                    ' closed and disposed.
                    crDoc.Close()
                    crDoc.Dispose()
                End Try
            End If
        Catch ex As Exception
            ' Any failure in the steps above is reported by writing the exception text into the
            ' response.
            Response.Write(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Fills docROData, or docROCompareData on the compare path, through objInv and returns that
    ''' call's success flag; resultText is passed through to it.
    ''' </summary>
    Function LoadNewDocument(ByVal ShopID As Integer, ByVal DocID As Integer, ByVal oldShopID As Integer, ByVal oldDocID As Integer, ByRef resultText As String) As Boolean
        Dim result As Boolean = False
        If isUseCompoareForm = 0 Then
            result = objInv.LoadDocumentDetail(DocID, ShopID, False, oldDocID, oldShopID, docROData, resultText)
        Else
            result = objInv.CompareDocument_LoadDocumentDetail(DocID, ShopID, False, oldDocID, oldShopID, docROCompareData, resultText)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns the physical path of the .rpt file, preferring the file name that objInv reports for
    ''' the document type and language and otherwise falling back to a fixed name.
    ''' </summary>
    Private Function SetCrystalReporPrintFileName() As String
        Dim docData As POSInventoryPOROModule.Document_Data
        If isUseCompoareForm = 0 Then
            docData = docROData
        Else
            docData = docROCompareData.MainDocument
        End If
        ' For example, an empty name with langID 1 on the compare path falls through to
        ' "CRReceiveFromTransferWithCost_Compare-EN.rpt", while langID 2 or any other value picks
        ' the TH file.
        Dim documnetName As String = objInv.GetPrintDocumentFormFileNameFromDocumentTypeProperty(docData.DocumentType, langID)
        If documnetName = "" Then
            If isUseCompoareForm = 0 Then
                Select Case langID
                    Case 1
                        documnetName = "CRReceiveFromTransferWithCostDocument-EN.rpt"
                    Case 2
                        documnetName = "CRReceiveFromTransferWithCostDocument-TH.rpt"
                    Case Else
                        documnetName = "CRReceiveFromTransferWithCostDocument-TH.rpt"
                End Select
            Else
                Select Case langID
                    Case 1
                        documnetName = "CRReceiveFromTransferWithCost_Compare-EN.rpt"
                    Case 2
                        documnetName = "CRReceiveFromTransferWithCost_Compare-TH.rpt"
                    Case Else
                        documnetName = "CRReceiveFromTransferWithCost_Compare-TH.rpt"
                End Select
            End If

        End If
        ' The path is resolved against the Report folder one level above this page's folder.
        Return Server.MapPath("..\Report\" & documnetName)
    End Function

    ''' <summary>
    ''' Builds the four tables dtDocHeader, dtDocDetail, dtDocSum and dtCompanyprofile whose table
    ''' and column names the loaded report binds to when SetDataSource is called.
    ''' </summary>
    Function GenarateDataset() As DataSet
        Dim genDs As New DataSet
        Dim dtHeader As New DataTable
        Dim rowHeader As DataRow
        Dim dtDocDetail As New DataTable
        Dim rowDocDetail As DataRow
        Dim dtDocSum As New DataTable
        Dim rowDocSum As DataRow
        Dim dtCompany As New DataTable
        Dim strVenAddress As String = ""

        ' The header gets exactly one row, and apart from DocumentDate its date columns hold text
        ' that is already formatted.
        dtHeader.Clear()
        dtHeader.TableName = "dtDocHeader"
        dtHeader.Columns.Add("DocumentTypeName", GetType(String))
        dtHeader.Columns.Add("DocumentNumber", GetType(String))
        dtHeader.Columns.Add("DocumentRefNumber", GetType(String))
        dtHeader.Columns.Add("InvoiceRef", GetType(String))
        dtHeader.Columns.Add("DocumentDate", GetType(Date))
        dtHeader.Columns.Add("DocumentNote", GetType(String))
        dtHeader.Columns.Add("VendorCode", GetType(String))
        dtHeader.Columns.Add("VendorName", GetType(String))
        dtHeader.Columns.Add("VendorAddress1", GetType(String))
        dtHeader.Columns.Add("VendorAddress2", GetType(String))
        dtHeader.Columns.Add("VendorCity", GetType(String))
        dtHeader.Columns.Add("ProvinceName", GetType(String))
        dtHeader.Columns.Add("VendorZipCode", GetType(String))
        dtHeader.Columns.Add("VendorTelephone", GetType(String))
        dtHeader.Columns.Add("VendorTermOfPayment", GetType(String))
        dtHeader.Columns.Add("VendorCreditDay", GetType(String))
        dtHeader.Columns.Add("InventoryName", GetType(String))
        dtHeader.Columns.Add("ToInventoryName", GetType(String))
        dtHeader.Columns.Add("FromInventoryName", GetType(String))
        dtHeader.Columns.Add("VendorFax", GetType(String))
        dtHeader.Columns.Add("DueDate", GetType(String))
        dtHeader.Columns.Add("InsertBy", GetType(String))
        dtHeader.Columns.Add("UpdateBy", GetType(String))
        dtHeader.Columns.Add("ApproveBy", GetType(String))
        dtHeader.Columns.Add("CancelBy", GetType(String))
        dtHeader.Columns.Add("InsertDate", GetType(String))
        dtHeader.Columns.Add("UpdateDate", GetType(String))
        dtHeader.Columns.Add("ApproveDate", GetType(String))
        dtHeader.Columns.Add("CancelDate", GetType(String))

        dtDocDetail.Clear()
        dtDocDetail.TableName = "dtDocDetail"
        dtDocDetail.Columns.Add("No", GetType(String))
        dtDocDetail.Columns.Add("MaterialCode", GetType(String))
        dtDocDetail.Columns.Add("MaterialName", GetType(String))
        dtDocDetail.Columns.Add("Amount", GetType(Decimal))
        dtDocDetail.Columns.Add("POAmount", GetType(Decimal))
        dtDocDetail.Columns.Add("PricePerUnit", GetType(Decimal))
        dtDocDetail.Columns.Add("UnitName", GetType(String))
        dtDocDetail.Columns.Add("MaterialDiscount", GetType(Decimal))
        dtDocDetail.Columns.Add("MaterialVAT", GetType(Decimal))
        dtDocDetail.Columns.Add("MaterialVATType", GetType(String))
        dtDocDetail.Columns.Add("MaterialNetPrice", GetType(Decimal))

        dtDocSum.Clear()
        dtDocSum.TableName = "dtDocSum"
        dtDocSum.Columns.Add("SubTotal", GetType(Decimal))
        dtDocSum.Columns.Add("Discount", GetType(Decimal))
        dtDocSum.Columns.Add("NetPrice", GetType(Decimal))
        dtDocSum.Columns.Add("TotalVAT", GetType(Decimal))
        dtDocSum.Columns.Add("GrandTotal", GetType(Decimal))
        dtDocSum.Columns.Add("GrandTotalText", GetType(String))

        ' Takes the same source document that SetCrystalReporPrintFileName took, so the data
        ' matches the chosen report file.
        Dim docData As POSInventoryPOROModule.Document_Data
        If isUseCompoareForm = 0 Then
            docData = docROData
        Else
            docData = docROCompareData.MainDocument
        End If

        rowHeader = dtHeader.NewRow
        rowHeader("DocumentTypeName") = docData.DocumentTypeName
        rowHeader("DocumentNumber") = docData.DocumentNumber
        rowHeader("DocumentRefNumber") = docData.DocumentRefNumber
        rowHeader("InvoiceRef") = docData.InvoiceRef
        rowHeader("DocumentDate") = docData.DocumentDate
        ' Only status 1 appends its status name to the note, so a note "abc" becomes "abc(Document
        ' Status : name)".
        If docData.DocumentStatus = 1 Then
            rowHeader("DocumentNote") = docData.DocumentNote & "(Document Status : " & ShowStatusName(docData.DocumentStatus) & ")"
        Else
            rowHeader("DocumentNote") = docData.DocumentNote
        End If

        ' On success the address parts are joined with two spaces, any semicolons are replaced by
        ' spaces, and the whole address goes into VendorAddress1 while the other address columns
        ' are left blank.
        If ClsWebInventory.Vendors.VendorInfo(objDB, objCnn, docData.VendorID, langID, venData, strResultText) Then
            rowHeader("VendorCode") = venData.VendorCode

            rowHeader("VendorName") = venData.VendorName
            strVenAddress = venData.VendorAddress1.Replace(";", " ")
            strVenAddress = strVenAddress & "  " & venData.VendorAddress2.Replace(";", " ")
            strVenAddress = strVenAddress & "  " & venData.VendorCity.Replace(";", " ")
            strVenAddress = strVenAddress & "  " & venData.VendorProvinceName.Replace(";", " ")
            strVenAddress = strVenAddress & "  " & venData.VendorZipCode.Replace(";", " ")

            rowHeader("VendorAddress1") = strVenAddress
            rowHeader("VendorAddress2") = ""
            rowHeader("VendorCity") = ""
            rowHeader("ProvinceName") = ""
            rowHeader("VendorZipCode") = ""

            rowHeader("VendorTelephone") = venData.VendorTelephone
            rowHeader("VendorFax") = venData.VendorFax
            ' Term of payment 1 maps to the first label and any other value to the second.
            If venData.VendorTermOfPayment = 1 Then
                rowHeader("VendorTermOfPayment") = "เงินสด"
            Else
                rowHeader("VendorTermOfPayment") = "เครดิต"
            End If

            rowHeader("VendorCreditDay") = venData.VendorCreditDay
        Else
            ' When the vendor lookup fails, every vendor column is set to an empty string rather
            ' than left null.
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

        ' The three inventory lookups reuse shopData; the "from" name comes from
        ' DocumentRefShopID, not from an inventory ID field.
        If ClsWebInventory.Shops.GetInventoryView(objDB, objCnn, docData.DocumentInventoryID, shopData, strResultText) Then
            rowHeader("InventoryName") = shopData.ProductLevelName
        Else
            rowHeader("InventoryName") = ""
        End If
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
        ' In VB, comparing a Date with Nothing tests for the default date, which leaves the column
        ' blank; otherwise the format gives a two-digit day, an invariant English month name and a
        ' four-digit year.
        If docData.DueDate = Nothing Then
            rowHeader("DueDate") = ""
        Else
            rowHeader("DueDate") = docData.DueDate.ToString("dd MMMM yyyy", InvC)
        End If

        ' The four staff lookups reuse staffData, and each name is the first and last name joined
        ' by two spaces, or blank when the lookup fails.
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

        If ClsWebInventory.Staffs.StaffInfo(objDB, objCnn, docData.CancelStaffID, staffData, strResultText) Then
            rowHeader("CancelBy") = staffData.StaffFirstName & "  " & staffData.StaffLastName
        Else
            rowHeader("CancelBy") = ""
        End If
        ' The insert and update times are always formatted, while the approve and cancel times
        ' below are blank when they hold the default date.
        rowHeader("InsertDate") = docData.InsertDate.ToString("d/MM/yyyy HH:mm:ss", InvC)
        rowHeader("UpdateDate") = docData.UpdateDate.ToString("d/MM/yyyy HH:mm:ss", InvC)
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

        dtHeader.Rows.Add(rowHeader)
        genDs.Tables.Add(dtHeader)

        ' dtDocDetail
        If docData.DocDetailList.Count > 0 Then

            ' Rows are numbered from 1, so the third detail line gets No = 3.
            Dim index As Integer
            For index = 0 To docData.DocDetailList.Count - 1
                rowDocDetail = dtDocDetail.NewRow

                rowDocDetail("No") = index + 1
                rowDocDetail("MaterialCode") = docData.DocDetailList(index).MaterialCode.ToString
                rowDocDetail("MaterialName") = docData.DocDetailList(index).MaterialName.ToString
                rowDocDetail("Amount") = docData.DocDetailList(index).Amount
                ' On the compare path POAmount is read from CompareWithMaterialList at the same
                ' position, so that list needs an entry for each detail index.
                If isUseCompoareForm = 0 Then
                    rowDocDetail("POAmount") = docData.DocDetailList(index).Amount
                Else
                    rowDocDetail("POAmount") = docROCompareData.CompareWithMaterialList(index).OriginalDisplayAmount
                End If
                rowDocDetail("PricePerUnit") = docData.DocDetailList(index).PricePerUnit
                rowDocDetail("UnitName") = docData.DocDetailList(index).UnitName.ToString
                rowDocDetail("MaterialDiscount") = docData.DocDetailList(index).MaterialDiscount

                rowDocDetail("MaterialVAT") = docData.DocDetailList(index).MaterialVAT
                ' VAT type 0 gives an empty string, 1 gives "E" and 2 gives "V"; any other code
                ' leaves the column DBNull.
                Select Case docData.DocDetailList(index).MaterialVATType
                    Case 0
                        rowDocDetail("MaterialVATType") = ""
                    Case 1
                        rowDocDetail("MaterialVATType") = "E"
                    Case 2
                        rowDocDetail("MaterialVATType") = "V"
                End Select

                ' Only type 2 adds the line VAT to the net price, so a net of 100 with VAT 7
                ' prints 107.
                If docData.DocDetailList(index).MaterialVATType = 2 Then
                    rowDocDetail("MaterialNetPrice") = docData.DocDetailList(index).MaterialNetPrice + docData.DocDetailList(index).MaterialVAT
                Else
                    rowDocDetail("MaterialNetPrice") = docData.DocDetailList(index).MaterialNetPrice
                End If

                dtDocDetail.Rows.Add(rowDocDetail)

            Next
        End If
        ' The detail table is added even when there are no detail lines, so the report always
        ' finds it.
        genDs.Tables.Add(dtDocDetail)


        ' dtDocSum
        rowDocSum = dtDocSum.NewRow
        rowDocSum("SubTotal") = docData.DocSummary.SubTotal
        rowDocSum("Discount") = docData.DocSummary.Discount
        rowDocSum("NetPrice") = docData.DocSummary.NetPrice
        rowDocSum("TotalVAT") = docData.DocSummary.TotalVAT
        rowDocSum("GrandTotal") = docData.DocSummary.GrandTotal
        ' The text column holds the result of that utility call on the grand total.
        rowDocSum("GrandTotalText") = pRoMiSeUtil.pRoMiSeUtil.ConvertMoneyToAlphabet(docData.DocSummary.GrandTotal)


        dtDocSum.Rows.Add(rowDocSum)
        genDs.Tables.Add(dtDocSum)

        ' The company table comes from objInv and is renamed so the report can bind to it under
        ' that name.
        dtCompany = objInv.PrintDocument_GetCompanyAddressDataTable(docData)
        dtCompany.TableName = "dtCompanyprofile"
        genDs.Tables.Add(dtCompany)


        Return genDs

    End Function

    ''' <summary>
    ''' Scans the status list for the current language and returns the text of the last entry whose
    ''' value equals statusID; it returns an empty string when nothing matches or when the lookup
    ''' throws.
    ''' </summary>
    Function ShowStatusName(ByVal statusID As Integer) As String

        Dim strStatusName As String = ""
        Try
            Dim lst As List(Of ClsWebInventory.ListItem_Data) = ClsWebInventory.Documents.Status(langID)
            If lst.Count > 0 Then
                For i As Integer = 0 To lst.Count - 1
                    If lst(i).Value = statusID Then
                        strStatusName = lst(i).Text
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
        Return strStatusName

    End Function

    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        ' Closes the connection opened in Page_Load once the response has been produced.
        objCnn.Close()
    End Sub

End Class
