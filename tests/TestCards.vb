Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl

' A member group of the test's own with three cards (Card1 40.00, Card2 0, Card3 150.00) and a card
' of another group (Card4 500.00). Between 10 and 20 January of this year Card1 has top-ups of
' 100, 50 and 7 and a refund of 30, Card3 a top-up of 40; Card1's history just outside those days
' must not count.
Public Class TestCards
    Public ReadOnly Tag As String = Guid.NewGuid().ToString("N").Substring(0, 13)
    Public ReadOnly GroupID As Integer
    Public ReadOnly Card1 As String = Tag & "-1", Card2 As String = Tag & "-2", Card3 As String = Tag & "-3", Card4 As String = Tag & "-4"
    Public ReadOnly StartDate As New DateTime(Today.Year, 1, 10), EndDate As New DateTime(Today.Year, 1, 20)

    Public Sub New()
        Using objCnn As MySqlConnection = New CDBUtil().EstablishConnection()
            Dim strGroup As String = "INSERT INTO MemberGroup (MemberGroupCode, MemberGroupName) VALUES (@p0, CONCAT('Group ', @p0))"
            Dim strMember As String = "INSERT INTO Members (MemberCode, MemberName, MemberGroupID) VALUES (@p0, CONCAT('Member ', @p0), @p1)"
            Dim strCard As String = "INSERT INTO PrepaidCard (CardNo, MemberID, CurrentAmount) VALUES (@p0, @p1, @p2)"
            GroupID = Execute(objCnn, strGroup, "G" & Tag)
            Dim intMember1 As Integer = Execute(objCnn, strMember, "A" & Tag, GroupID)
            Execute(objCnn, strCard, Card1, intMember1, 40)
            Execute(objCnn, strCard, Card2, Execute(objCnn, strMember, "B" & Tag, GroupID), 0)
            Execute(objCnn, strCard, Card3, intMember1, 150)
            Execute(objCnn, strCard, Card4, Execute(objCnn, strMember, "C" & Tag, Execute(objCnn, strGroup, "H" & Tag)), 500)
            Dim addHistory = Sub(strCardNo As String, dtmWhen As DateTime, intType As Integer, decAmount As Decimal) Execute(objCnn,
                "INSERT INTO PrepaidCardHistory (CardNo, HistoryDateTime, HistoryType, Amount) VALUES (@p0, @p1, @p2, @p3)", strCardNo, dtmWhen, intType, decAmount)
            addHistory(Card1, StartDate.AddSeconds(-1), 1, 999)
            addHistory(Card1, StartDate, 1, 100)
            addHistory(Card1, StartDate.AddDays(2), 0, 30)
            addHistory(Card1, StartDate.AddDays(5.5), 1, 50)
            addHistory(Card1, EndDate.AddDays(1).AddSeconds(-1), 1, 7)
            addHistory(Card1, EndDate.AddDays(1), 0, 888)
            addHistory(Card3, StartDate.AddDays(1), 1, 40)
        End Using
    End Sub

    ' The cells of the card's row in the report, joined by "|", or "" when it has no row.
    Public Shared Function Row(ByVal strHtml As String, ByVal strCardNo As String) As String
        Dim strRow As String = Regex.Match(strHtml, "<td>" & strCardNo & "</td>.*?</tr>").Value
        Return Regex.Replace(strRow.Replace("</td><td>", "|"), "<[^>]+>", "")
    End Function

    ' Runs an INSERT with its values as @p0, @p1, ... and returns the new row's id.
    Private Function Execute(ByVal objCnn As MySqlConnection, ByVal strSQL As String, ByVal ParamArray values() As Object) As Integer
        Return New CDBUtil().List(strSQL & "; SELECT LAST_INSERT_ID()", objCnn, values).Rows(0)(0)
    End Function

End Class
