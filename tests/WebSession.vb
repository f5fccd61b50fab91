' A browser of the started site's page: keeps the session cookie and posts the page's form back.
Public Class WebSession
    Public Const PageUrl As String = "http://127.0.0.1:8080/LinkOtherSystemReports/PrepaidReportHistory.aspx"
    Private ReadOnly objCookies As New CookieContainer
    Public Response As HttpWebResponse
    Public Html As String

    Public Function Open() As String
        Return Send(Nothing)
    End Function

    ' Posts the last page's form with its hidden fields and the given name and value pairs.
    Public Function Post(ByVal ParamArray fields() As String) As String
        Dim strBody As String = ""
        For Each m As Match In Regex.Matches(Html, "<input type=""hidden"" name=""(\w+)"" id=""\w+"" value=""([^""]+)""")
            strBody &= m.Groups(1).Value & "=" & Uri.EscapeDataString(WebUtility.HtmlDecode(m.Groups(2).Value)) & "&"
        Next
        For i As Integer = 0 To fields.Length - 1 Step 2
            strBody &= fields(i) & "=" & Uri.EscapeDataString(fields(i + 1)) & "&"
        Next
        Return Send(strBody)
    End Function

    Private Function Send(ByVal strBody As String) As String
        Dim objRequest As HttpWebRequest = WebRequest.Create(PageUrl)
        objRequest.CookieContainer = objCookies
        If strBody IsNot Nothing Then
            objRequest.Method = "POST"
            objRequest.ContentType = "application/x-www-form-urlencoded"
            Using objWriter As New StreamWriter(objRequest.GetRequestStream())
                objWriter.Write(strBody)
            End Using
        End If
        Response = objRequest.GetResponse()
        Using objReader As New StreamReader(Response.GetResponseStream())
            Html = objReader.ReadToEnd()
        End Using
        Return Html
    End Function
End Class
