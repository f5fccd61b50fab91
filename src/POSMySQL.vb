Imports MySql.Data.MySqlClient
Imports System.IO
Imports System.Web

Namespace POSMySQL.POSControl

    Public Class CDBUtil

        ' Opens a connection on the connection string "POS" of Web.config.
        Public Function EstablishConnection() As MySqlConnection
            Dim objCnn As New MySqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("POS").ConnectionString)
            objCnn.Open()
            Return objCnn
        End Function

        ' Runs the SQL with its values as the parameters @p0, @p1, ... and returns its rows.
        Public Function List(ByVal strSQL As String, ByVal objCnn As MySqlConnection, ByVal ParamArray values() As Object) As DataTable
            Dim objCmd As New MySqlCommand(strSQL, objCnn)
            For i As Integer = 0 To values.Length - 1
                objCmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Dim dtResult As New DataTable
            Dim objAdapter As New MySqlDataAdapter(objCmd)
            objAdapter.Fill(dtResult)
            Return dtResult
        End Function

    End Class

    Public Class FormatClass
        Public ReadOnly FullDateTimeFormat As String = "dd MMMM yyyy HH:mm:ss"
    End Class

    Public Class UtilityFunction

        ' The language files lie in the application's folder.
        Public Function GetLangPath(ByVal strAppPath As String) As String
            Return strAppPath
        End Function

        ' Sends the HTML to the browser as an Excel file to save, with the stylesheet's rules when
        ' that file exists, and ends the response.
        Public Sub ExportData(ByVal strHtml As String, ByVal strFileName As String, ByVal strStyleSheet As String, ByVal strCharSet As String, ByVal intOption As Integer)
            Dim objResponse As HttpResponse = HttpContext.Current.Response
            objResponse.Clear()
            objResponse.ContentType = "application/vnd.ms-excel"
            objResponse.Charset = strCharSet
            objResponse.ContentEncoding = System.Text.Encoding.GetEncoding(strCharSet)
            objResponse.AddHeader("Content-Disposition", "attachment; filename=" & strFileName)
            If File.Exists(strStyleSheet) Then
                objResponse.Write("<style>" & File.ReadAllText(strStyleSheet) & "</style>")
            End If
            objResponse.Write(strHtml)
            objResponse.End()
        End Sub

    End Class

End Namespace
