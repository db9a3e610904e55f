Imports System.Data.SqlClient
Imports System.Web

Partial Public Class NS_RelieveRequestList
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ' Answers the page script's LoadRequestList: the outlet's relieve requests whose request no or
    ' patient name contains Search, newest first, as an HTML table.
    <WebMethod()>
    Public Shared Function GetRelieveRequestList(ByVal OutCode As String, ByVal Search As String) As String
        ' The header row is written before any query runs, so a search with no matches still
        ' returns a table holding only its headings.
        Dim html As New StringBuilder("<table><tr><th>Request No</th><th>Request Date</th><th>Patient Name</th></tr>")
        Using con As New SqlConnection(ConfigurationManager.ConnectionStrings("EMR").ConnectionString)
            Dim cmd As New SqlCommand("SELECT RequestNo, RequestDate, PatientName FROM RelieveRequest WHERE OutletCode = @OutCode AND (RequestNo LIKE @Search OR PatientName LIKE @Search) ORDER BY RequestDate DESC", con)
            cmd.Parameters.AddWithValue("@OutCode", OutCode)
            ' One parameter is wrapped in wildcards and tested against both columns, so a single
            ' term matches anywhere in either the request no or the patient name.
            cmd.Parameters.AddWithValue("@Search", "%" & Search & "%")
            con.Open()
            Using reader As SqlDataReader = cmd.ExecuteReader()
                While reader.Read()
                    html.Append("<tr>")
                    For i As Integer = 0 To 2
                        ' Indexes 0 to 2 follow the SELECT column order, and each value is
                        ' HTML-encoded so stored text is shown as text, not markup.
                        html.Append("<td>").Append(HttpUtility.HtmlEncode(reader(i))).Append("</td>")
                    Next
                    html.Append("</tr>")
                End While
            End Using
        End Using
        ' The table is closed after the reader and connection are disposed.
        Return html.Append("</table>").ToString()
    End Function
End Class
