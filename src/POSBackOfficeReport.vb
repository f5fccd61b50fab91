Imports BackOfficeSettingSQL.BackOfficeSettingWebUtil
Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl
Imports System.Text

Namespace POSBackOfficeReport

    Public Class BackOfficeReport

        ' Top-ups and refunds of each prepaid card between the two dates, as an HTML table. With
        ' bDisplayAsPrice they are summed amounts, else the number of top-ups and of refunds.
        ' Order 0 is by card number, 1 by current amount, highest first. A limit of 0 keeps all rows.
        Public Function Prepaid_SummaryOfHistoryReport(ByVal objCnn As MySqlConnection, ByVal strGrayBGColor As String, ByVal strHeaderBGColor As String,
                                                       ByVal langID As Integer, ByVal intMemberGroupID As Integer, ByVal dtmStartDate As DateTime,
                                                       ByVal dtmEndDate As DateTime, ByVal strCardNo As String, ByVal decFromAmount As Decimal,
                                                       ByVal decToAmount As Decimal, ByVal bIncludeZeroAmount As Boolean, ByVal bDisplayAsPrice As Boolean,
                                                       ByVal intOrderBy As Integer, ByVal intMaximumResult As Integer, ByVal strLangPath As String,
                                                       ByVal intStaffRole As Integer) As String
            ' In price mode each history row adds its Amount, otherwise 1, so the same SUM
            ' expressions yield either totals or counts: top-ups of 100, 50 and 7 give 157.00 or
            ' 3.
            Dim strValue As String = IIf(bDisplayAsPrice, "h.Amount", "1")
            ' The date condition sits in the LEFT JOIN, so cards without history in the range
            ' still appear, and because CASE turns their null rows into 0, their sums are 0 rather
            ' than null. Group 0, an empty card number and both amount bounds 0 each disable their
            ' filter, BETWEEN includes both bounds, and a false @p6 drops cards whose current
            ' amount is 0.
            Dim strSQL As String = "SELECT c.CardNo, m.MemberCode, m.MemberName, " &
                "SUM(CASE WHEN h.HistoryType = 1 THEN " & strValue & " ELSE 0 END) AS TopUp, " &
                "SUM(CASE WHEN h.HistoryType = 0 THEN " & strValue & " ELSE 0 END) AS Refund, c.CurrentAmount " &
                "FROM PrepaidCard c INNER JOIN Members m ON m.MemberID = c.MemberID " &
                "LEFT JOIN PrepaidCardHistory h ON h.CardNo = c.CardNo AND h.HistoryDateTime >= @p0 AND h.HistoryDateTime < @p1 " &
                "WHERE (@p2 = 0 OR m.MemberGroupID = @p2) AND (@p3 = '' OR c.CardNo = @p3) " &
                "AND ((@p4 = 0 AND @p5 = 0) OR c.CurrentAmount BETWEEN @p4 AND @p5) AND (@p6 OR c.CurrentAmount <> 0) " &
                "GROUP BY c.CardNo, m.MemberCode, m.MemberName, c.CurrentAmount " &
                "ORDER BY " & IIf(intOrderBy = 1, "c.CurrentAmount DESC, c.CardNo", "c.CardNo")
            ' @p7 is always passed as the eighth value but is referenced only when this clause is
            ' added.
            If intMaximumResult > 0 Then
                strSQL &= " LIMIT @p7"
            End If
            ' The end bound is midnight after the end day, compared with <, so the whole end day
            ' counts: history at 23:59:59 on that day is included and history at the next midnight
            ' is not.
            Dim dtReport As DataTable = New CDBUtil().List(strSQL, objCnn, dtmStartDate.Date, dtmEndDate.Date.AddDays(1), intMemberGroupID,
                                                             strCardNo, decFromAmount, decToAmount, bIncludeZeroAmount, intMaximumResult)

            ' Screen 207 of Language01.xml; the header texts are read from column "Lang" & langID.
            Dim dtLang As DataTable = GetLanguageDataTable(strLangPath, "Language01.xml", 207, 1)
            Dim strHeaders() As String = {"Card No.", "Member Code", "Member Name", "Top Up", "Refund", "Current Amount"}
            Dim strFigureFormat As String = IIf(bDisplayAsPrice, "#,##0.00", "#,##0")
            Dim sbResult As New StringBuilder("<table><tr bgcolor=""" & strHeaderBGColor & """>")
            For i As Integer = 0 To strHeaders.Length - 1
                ' Header i uses text ID 17 + i and falls back to its English label, so "Refund" is
                ' ID 21.
                sbResult.Append("<td>" & GetLanguageText(dtLang, 17 + i, "Lang" & langID, strHeaders(i)) & "</td>")
            Next
            sbResult.Append("</tr>")
            For i As Integer = 0 To dtReport.Rows.Count - 1
                Dim dr As DataRow = dtReport.Rows(i)
                ' Rows with an odd index, that is the second, fourth and so on, get the gray
                ' background, so the rows alternate.
                sbResult.Append(IIf(i Mod 2 = 1, "<tr bgcolor=""" & strGrayBGColor & """>", "<tr>"))
                sbResult.Append("<td>" & dr("CardNo") & "</td><td>" & dr("MemberCode") & "</td><td>" & dr("MemberName") & "</td>")
                sbResult.Append("<td>" & CDec(dr("TopUp")).ToString(strFigureFormat) & "</td><td>" & CDec(dr("Refund")).ToString(strFigureFormat) & "</td>")
                ' The current amount is always shown with two decimals, even when top-ups and
                ' refunds are shown as counts.
                sbResult.Append("<td>" & CDec(dr("CurrentAmount")).ToString("#,##0.00") & "</td></tr>")
            Next
            sbResult.Append("</table>")
            Return sbResult.ToString
        End Function

    End Class

End Namespace
