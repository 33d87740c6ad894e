' Stand-in for the Crystal Reports engine and its web viewer, a renderer that can't be had here.
' It draws no report: ExportToHttpResponse answers with the report's data set as XML and the
' file name of the report form that was loaded.
Namespace CrystalDecisions.Shared
    Public Enum ExportFormatType
        PortableDocFormat
    End Enum
End Namespace

Namespace CrystalDecisions.CrystalReports.Engine
    Public Class ReportDocument
        Inherits System.ComponentModel.Component
        Private formPath As String
        Private data As DataSet

        Public Sub Load(ByVal path As String)
            If Not IO.File.Exists(path) Then Throw New IO.FileNotFoundException("Load report failed.", path)
            formPath = path
        End Sub

        Public Sub SetDataSource(ByVal dataSet As DataSet)
            data = dataSet
        End Sub

        Public Sub ExportToHttpResponse(ByVal format As CrystalDecisions.Shared.ExportFormatType, ByVal response As System.Web.HttpResponse, ByVal asAttachment As Boolean, ByVal attachmentName As String)
            response.ContentType = "text/xml"
            response.Write(New XElement("Report", New XAttribute("Form", IO.Path.GetFileName(formPath)), XElement.Parse(data.GetXml())).ToString())
            response.Flush()
            response.SuppressContent = True
            System.Web.HttpContext.Current.ApplicationInstance.CompleteRequest()
        End Sub

        Public Sub Close()
            formPath = Nothing
            data = Nothing
        End Sub
    End Class
End Namespace

Namespace CrystalDecisions.Web
    Public Class CrystalReportViewer
        Inherits System.Web.UI.WebControls.WebControl
    End Class
End Namespace
