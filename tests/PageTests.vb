' Through the started site, as a browser would use the page.
Public Class PageTests
    ''' <summary>
    ''' Each test gets its own instance and therefore its own freshly inserted cards under a new
    ''' tag.
    ''' </summary>
    Private ReadOnly Cards As New TestCards
    Private ReadOnly Web As New WebSession

    ' The form's fields as a browser posts them, with the button or link that posts it.
    Private Function ReportForm(ByVal intStartDay As Integer, ByVal intStartMonth As Integer, ByVal strActionName As String, ByVal strActionValue As String) As String()
        ' The range end is fixed at 20 January of this year, which matches TestCards.EndDate,
        ' while the start day and month vary so that a test can ask for 10 January or for 31
        ' February.
        Return {"cboMemberGroup", Cards.GroupID, "cboOrderBy", "Card No.",
                "cboRangeStartDay", intStartDay, "cboRangeStartMonth", intStartMonth, "cboRangeStartYear", Today.Year,
                "cboRangeEndDay", 20, "cboRangeEndMonth", 1, "cboRangeEndYear", Today.Year,
                "ShowResult", "optShowResultAll", "chkDisplayZeroCurrentAmount", "on", "DisplayAs", "optDisplayAsPrice",
                strActionName, strActionValue}
    End Function

    Private Function Selected(ByVal strList As String) As String
        ' Returns the value of the first selected option found after the list's name, where (?s)
        ' lets .*? cross line breaks; it returns "" when nothing matches.
        Return Regex.Match(Web.Html, "(?s)name=""" & strList & """.*?selected=""selected"" value=""(\d+)""").Groups(1).Value
    End Function

    <Fact>
    Public Sub OpensWithLabelsMemberGroupsAndToday()
        Dim strHtml As String = Web.Open()
        Assert.Contains("<span id=""lblHeader"">Prepaid Summary Of History Report</span>", strHtml)
        Assert.Matches("id=""cboMemberGroup"">\s*<option selected=""selected"" value=""0"">---- All ----</option>", strHtml)
        Assert.Contains("<option value=""" & Cards.GroupID & """>G" & Cards.Tag & " : Group G" & Cards.Tag & "</option>", strHtml)
        ' On first opening, the start day defaults to 1 while the end day, month and year default
        ' to today.
        Assert.Equal({"1", Today.Day.ToString, Today.Month.ToString, Today.Year.ToString},
                     {Selected("cboRangeStartDay"), Selected("cboRangeEndDay"), Selected("cboRangeEndMonth"), Selected("cboRangeEndYear")})
    End Sub

    <Fact>
    Public Sub GeneratesTheReportOfTheChosenGroupAndDates()
        Web.Open()
        Dim strHtml As String = Web.Post(ReportForm(10, 1, "cmdDisplayReport", "Generate Report"))
        Assert.Contains("Prepaid Summary Of History Report(10 January " & Today.Year & "-20 January " & Today.Year & ")", strHtml)
        Assert.Matches("<div id=""CreateReportDate"">Report Date \d\d \w+ \d{4} \d\d:\d\d:\d\d</div>", strHtml)
        ' Only the history inside the range counts: top-ups of 100 + 50 + 7 give 157.00 and the
        ' single refund gives 30.00, while the 999 and 888 entries just outside are left out.
        Assert.Equal(Cards.Card1 & "|A" & Cards.Tag & "|Member A" & Cards.Tag & "|157.00|30.00|40.00", TestCards.Row(strHtml, Cards.Card1))
        ' Card4 belongs to the other group, so the report has no row for it.
        Assert.Equal("", TestCards.Row(strHtml, Cards.Card4))
    End Sub

    <Fact>
    Public Sub RefusesAnImpossibleDate()
        Web.Open()
        ' February never has 31 days, so no report rows are expected, only the error.
        Dim strHtml As String = Web.Post(ReportForm(31, 2, "cmdDisplayReport", "Generate Report"))
        Assert.Contains("<div id=""errorMsg"">Invalid Select Date</div>", strHtml)
        Assert.Equal("", TestCards.Row(strHtml, Cards.Card1))
    End Sub

    <Fact>
    Public Sub ExportsTheGeneratedReport()
        Web.Open()
        Web.Post(ReportForm(10, 1, "cmdDisplayReport", "Generate Report"))
        ' The export is posted through __EVENTTARGET, as a link would post it, after a report has
        ' been generated in the same session.
        Dim strFile As String = Web.Post(ReportForm(10, 1, "__EVENTTARGET", "cmdExportData"))
        Assert.StartsWith("application/vnd.ms-excel", Web.Response.ContentType)
        Assert.Matches("^attachment; filename=PrepaidHistoryReport\d{8}_\d{6}\.xls$", Web.Response.Headers("Content-Disposition"))
        Assert.Contains("Prepaid Summary Of History Report(10 January", strFile)
        Assert.Equal(Cards.Card1 & "|A" & Cards.Tag & "|Member A" & Cards.Tag & "|157.00|30.00|40.00", TestCards.Row(strFile, Cards.Card1))
        ' The downloaded file holds the report alone, without the page's form.
        Assert.DoesNotContain("<form", strFile)
    End Sub
End Class
