' Stand-in for the Crystal Reports renderer, which cannot be had here: the members that the report page calls.
' It reads no .rpt file and draws no PDF; the export writes, as UTF-8 plain text, the loaded report's file name,
' each parameter with its value and every row of every table of the data set. Like the engine, it keeps each loaded
' report open as a processing job until Close, and refuses to load more than its limit of open jobs.
Namespace CrystalDecisions.Web
    Public Class CrystalReportViewer
        Inherits UI.Control
    End Class
End Namespace

Namespace CrystalDecisions.Shared
    Public Enum ExportFormatType
        PortableDocFormat
    End Enum
End Namespace

Namespace CrystalDecisions.CrystalReports.Engine
    Public Class ReportDocument
        Private reportPath As String
        Private reportData As DataSet
        Private parameterList As New List(Of String)
        Private Const JobLimit As Integer = 75
        Private Shared openJobs As Integer
        Private isOpen As Boolean

        Public Sub Load(ByVal path As String)
            If Threading.Interlocked.Increment(openJobs) > JobLimit Then
                Threading.Interlocked.Decrement(openJobs)
                Throw New InvalidOperationException("The limit of " & JobLimit & " open report jobs has been reached.")
            End If
            isOpen = True
            reportPath = path
        End Sub

        Public Sub Close()
            If isOpen Then Threading.Interlocked.Decrement(openJobs)
            isOpen = False
        End Sub

        Public Sub SetDataSource(ByVal dataSet As DataSet)
            reportData = dataSet
        End Sub

        Public Sub SetParameterValue(ByVal name As String, ByVal value As Object)
            parameterList.Add(name & "=" & value)
        End Sub

        Public Sub ExportToHttpResponse(ByVal format As CrystalDecisions.Shared.ExportFormatType, ByVal response As HttpResponse, ByVal asAttachment As Boolean, ByVal name As String)
            Dim text As New System.Text.StringBuilder("Report: " & IO.Path.GetFileName(reportPath) & vbLf)
            For Each parameter As String In parameterList
                text.Append(parameter & vbLf)
            Next
            For Each table As DataTable In reportData.Tables
                For Each row As DataRow In table.Rows
                    text.Append(table.TableName & ":")
                    For Each column As DataColumn In table.Columns
                        text.Append(" " & column.ColumnName & "=" & Convert.ToString(row(column), Globalization.CultureInfo.InvariantCulture) & ";")
                    Next
                    text.Append(vbLf)
                Next
            Next
            response.ContentType = "text/plain"
            response.ContentEncoding = System.Text.Encoding.UTF8
            response.Write(text.ToString())
            response.Flush()
            response.SuppressContent = True
            response.End()
        End Sub
    End Class
End Namespace
