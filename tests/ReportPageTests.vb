Imports Xunit

' Requests to the page in its host (bash start.sh test), over the data of data.sql.
Public Class ReportPageTests
    ''' <summary>
    ''' Query parameters shared by every request; each test appends DocumentID, LangID and sometimes
    ''' UseCompareForm, hence the trailing &amp;.
    ''' </summary>
    Private Const Page As String = "http://127.0.0.1:8080/Inventory/Report/CRReportReceiveTransferWithCost.aspx?DocumentShopID=1&InvenID=1&StaffID=2&StaffRoleID=2&"

    Private Shared Function Fetch(ByVal query As String) As String
        Using client As New Net.WebClient With {.Encoding = Text.Encoding.UTF8}
            ' DownloadString throws WebException on an error status, so the failure cases in
            ' MistakesInTheRequest rely on the page answering with a success status.
            Return client.DownloadString(Page & query)
        End Using
    End Function

    ''' <summary>
    ''' Descendants finds elements at any depth; each element named after a table is one row of that
    ''' table in the report data.
    ''' </summary>
    Private Shared Function Rows(ByVal report As XElement, ByVal table As String) As List(Of XElement)
        Return report.Descendants(table).ToList
    End Function

    ''' <summary>
    ''' XmlConvert reads the invariant XML number format, so values like 96.3 parse the same under
    ''' any culture.
    ''' </summary>
    Private Shared Function Num(ByVal row As XElement, ByVal column As String) As Decimal
        Return Xml.XmlConvert.ToDecimal(row.Element(column).Value)
    End Function

    <Fact>
    Public Sub NormalFormPrintsTheWholeDocument()
        Dim report As XElement = XElement.Parse(Fetch("DocumentID=1&LangID=1&UseCompareForm=0"))
        Assert.Equal("CRReceiveFromTransferWithCostDocument-EN.rpt", report.Attribute("Form").Value)
        Dim header As XElement = Rows(report, "dtDocHeader").Single
        Dim expected As New Dictionary(Of String, String) From {
            {"DocumentTypeName", "Receive From Transfer"}, {"DocumentNumber", "RT-0001"}, {"DocumentRefNumber", "TR-0005"}, {"InvoiceRef", "INV-77"},
            {"DocumentNote", "Weekly stock(Document Status : Working)"}, {"VendorCode", "V007"}, {"VendorName", "Fresh Farm"},
            {"VendorAddress1", "Fresh Farm Building Floor 2  12 Soi 5 Sukhumvit  Khlong Toei  Bangkok  10110"}, {"VendorTelephone", "02-555-0101"}, {"VendorFax", "02-555-0102"},
            {"VendorTermOfPayment", "เครดิต"}, {"VendorCreditDay", "30"}, {"InventoryName", "Central Kitchen"}, {"ToInventoryName", "Branch Silom"},
            {"FromInventoryName", "Main Warehouse"}, {"DueDate", "30 November 2026"}, {"InsertBy", "Somchai  Dee"}, {"UpdateBy", "Malee  Suk"},
            {"ApproveBy", ""}, {"CancelBy", ""}, {"InsertDate", "2/11/2026 10:30:00"}, {"UpdateDate", "3/11/2026 08:05:09"}, {"ApproveDate", ""}, {"CancelDate", ""}}
        For Each pair As KeyValuePair(Of String, String) In expected
            ' Both sides carry the key, so a failed assertion names the column that differs.
            Assert.Equal(pair.Key & "=" & pair.Value, pair.Key & "=" & header.Element(pair.Key).Value)
        Next
        Assert.Equal(New Date(2026, 11, 2, 10, 30, 0), Date.Parse(header.Element("DocumentDate").Value))

        Dim lines As List(Of XElement) = Rows(report, "dtDocDetail")
        Assert.Equal({"M001|Rice|kg|", "M002|Fish Sauce|bottle|E", "M003|Sugar|kg|V"},
                     lines.Select(Function(l) l.Element("MaterialCode").Value & "|" & l.Element("MaterialName").Value & "|" & l.Element("UnitName").Value & "|" & l.Element("MaterialVATType").Value))
        Assert.Equal({5D, 2D, 4D}, lines.Select(Function(l) Num(l, "POAmount")))
        Assert.Equal({48D, 40D, 96.3D}, lines.Select(Function(l) Num(l, "MaterialNetPrice")))
        Assert.Equal(25D, Num(lines(2), "PricePerUnit"))
        Assert.Equal(10D, Num(lines(2), "MaterialDiscount"))
        Assert.Equal(6.3D, Num(lines(2), "MaterialVAT"))

        Dim sum As XElement = Rows(report, "dtDocSum").Single
        ' NetPrice 178 is SubTotal 190 less Discount 12, and GrandTotal 184.3 is 178 plus the
        ' third line's VAT of 6.3.
        Assert.Equal({190D, 12D, 178D, 8.92D, 184.3D}, {"SubTotal", "Discount", "NetPrice", "TotalVAT", "GrandTotal"}.Select(Function(c) Num(sum, c)))
        ' 184.3 becomes 18430 satang: Words(184) gives "One Hundred" plus "Eighty Four", and the
        ' 30 satang give "Thirty".
        Assert.Equal("One Hundred Eighty Four Baht Thirty Satang", sum.Element("GrandTotalText").Value)
        Dim company As XElement = Rows(report, "dtCompanyprofile").Single
        Assert.Equal("Siam Foods Co., Ltd.|0105551234567", company.Element("CompanyName").Value & "|" & company.Element("CompanyTaxID").Value)
    End Sub

    <Fact>
    Public Sub CompareFormTakesTheTransferAmounts()
        Dim report As XElement = XElement.Parse(Fetch("DocumentID=1&LangID=2&UseCompareForm=1"))
        ' LangID=2 picks the TH form and the Thai document type name.
        Assert.Equal("CRReceiveFromTransferWithCost_Compare-TH.rpt", report.Attribute("Form").Value)
        Assert.Equal("รับโอนสินค้า", Rows(report, "dtDocHeader").Single.Element("DocumentTypeName").Value)
        ' In the compare form, POAmount carries the transfer amounts, with 0 for a material the
        ' transfer lacks, while Amount keeps the received 5, 2 and 4.
        Assert.Equal({6D, 2D, 0D}, Rows(report, "dtDocDetail").Select(Function(l) Num(l, "POAmount")))
        Assert.Equal({5D, 2D, 4D}, Rows(report, "dtDocDetail").Select(Function(l) Num(l, "Amount")))
    End Sub

    <Fact>
    Public Sub DocumentTypeNamesItsOwnForm()
        ' No UseCompareForm is sent, yet document 2 is expected to print with the compare form.
        Dim report As XElement = XElement.Parse(Fetch("DocumentID=2&LangID=1"))
        Assert.Equal("CRReceiveFromTransferWithCost_Compare-EN.rpt", report.Attribute("Form").Value)
    End Sub

    <Fact>
    Public Sub MistakesInTheRequest()
        ' A LangID that isn't a number falls back to the English form.
        Assert.Equal("CRReceiveFromTransferWithCostDocument-EN.rpt", XElement.Parse(Fetch("DocumentID=1&LangID=abc")).Attribute("Form").Value)
        ' An unknown document yields the page markup with its CrReport viewer and no report XML.
        Dim unknown As String = Fetch("DocumentID=999&LangID=1")
        Assert.DoesNotContain("<Report", unknown)
        Assert.Contains("id=""CrReport""", unknown)
        ' A non-numeric DocumentID gives a response whose text starts with the exception's type
        ' name.
        Assert.StartsWith("System.InvalidCastException", Fetch("DocumentID=abc&LangID=1"))
    End Sub

    <Fact>
    Public Sub AmountInWords()
        ' 1234.5 is 123450 satang: 1234 baht in words, then 50 satang as "Fifty".
        Assert.Equal("One Thousand Two Hundred Thirty Four Baht Fifty Satang", pRoMiSeUtil.pRoMiSeUtil.ConvertMoneyToAlphabet(1234.5D))
        ' A whole amount ends in "Only" instead of a satang part.
        Assert.Equal("One Hundred Baht Only", pRoMiSeUtil.pRoMiSeUtil.ConvertMoneyToAlphabet(100D))
        Assert.Equal("Two Million Five Hundred Thousand Baht Five Satang", pRoMiSeUtil.pRoMiSeUtil.ConvertMoneyToAlphabet(2500000.05D))
        Assert.Equal("Zero Baht Only", pRoMiSeUtil.pRoMiSeUtil.ConvertMoneyToAlphabet(0D))
        ' 19.005 rounds away from zero to 19.01, so one satang remains.
        Assert.Equal("Nineteen Baht One Satang", pRoMiSeUtil.pRoMiSeUtil.ConvertMoneyToAlphabet(19.005D))
    End Sub

    <Fact>
    Public Sub StatusNameOnlyForWorkingDocuments()
        Dim cancelled As XElement = XElement.Parse(Fetch("DocumentID=2&LangID=1")).Descendants("dtDocHeader").Single
        ' A cancelled document's note has no status suffix; only working ones get "(Document
        ' Status : ...)".
        Assert.Equal("Wrong shop", cancelled.Element("DocumentNote").Value)
        ' CancelBy joins the first and last name with two spaces, as InsertBy does in the first
        ' test.
        Assert.Equal("Malee  Suk|5/11/2026 11:00:00", cancelled.Element("CancelBy").Value & "|" & cancelled.Element("CancelDate").Value)
        Dim working As XElement = XElement.Parse(Fetch("DocumentID=1&LangID=2")).Descendants("dtDocHeader").Single
        ' The Thai suffix is the Thai name that Documents.Status gives to value 1.
        Assert.Equal("Weekly stock(Document Status : ยังไม่อนุมัติ)", working.Element("DocumentNote").Value)
    End Sub
End Class
