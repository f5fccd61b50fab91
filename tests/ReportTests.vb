Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl

' Direct calls of the report on the test's own cards (see TestCards).
Public Class ReportTests
    Private ReadOnly Cards As New TestCards

    Private Function Report(Optional ByVal intGroupID As Integer = -1, Optional ByVal strCardNo As String = "",
                            Optional ByVal decFromAmount As Decimal = 0, Optional ByVal decToAmount As Decimal = 0,
                            Optional ByVal bIncludeZero As Boolean = True, Optional ByVal bDisplayAsPrice As Boolean = True,
                            Optional ByVal intOrderBy As Integer = 0, Optional ByVal intMaximumResult As Integer = 0) As String
        Using objCnn As MySqlConnection = New CDBUtil().EstablishConnection()
            ' Group -1 stands for the test's own group, while 0 is passed on unchanged and means
            ' all groups; Language01.xml is read from the test's base directory, with langID 1.
            Return New POSBackOfficeReport.BackOfficeReport().Prepaid_SummaryOfHistoryReport(objCnn, "#EEEEEE", "#CCCCFF", 1,
                IIf(intGroupID = -1, Cards.GroupID, intGroupID), Cards.StartDate, Cards.EndDate, strCardNo, decFromAmount, decToAmount,
                bIncludeZero, bDisplayAsPrice, intOrderBy, intMaximumResult, AppDomain.CurrentDomain.BaseDirectory, 1)
        End Using
    End Function

    <Fact>
    Public Sub MemberGroupAndCardNumberChooseTheCards()
        Dim strGroup As String = Report()
        Assert.All({Cards.Card1, Cards.Card2, Cards.Card3}, Sub(strCardNo) Assert.NotEqual("", TestCards.Row(strGroup, strCardNo)))
        Assert.Equal("", TestCards.Row(strGroup, Cards.Card4))
        ' Group 0 removes the group filter, so the other group's Card4 appears.
        Assert.NotEqual("", TestCards.Row(Report(intGroupID:=0), Cards.Card4))
        Dim strOneCard As String = Report(strCardNo:=Cards.Card3)
        Assert.NotEqual("", TestCards.Row(strOneCard, Cards.Card3))
        Assert.Equal("", TestCards.Row(strOneCard, Cards.Card1))
    End Sub

    <Fact>
    Public Sub SumsOrCountsTheWholeDaysOfTheRange()
        Dim strMember As String = "|A" & Cards.Tag & "|Member A" & Cards.Tag
        ' 157.00 = 100 + 50 + 7 and the refund is 30.00; the 999 top-up a second before the start
        ' and the 888 refund at midnight after the end day are excluded.
        Assert.Equal(Cards.Card1 & strMember & "|157.00|30.00|40.00", TestCards.Row(Report(), Cards.Card1))
        ' In count mode Card1 has three top-ups and one refund, and Card3 has one top-up and no
        ' refund.
        Assert.Equal(Cards.Card1 & strMember & "|3|1|40.00", TestCards.Row(Report(bDisplayAsPrice:=False), Cards.Card1))
        Assert.Equal(Cards.Card3 & strMember & "|1|0|150.00", TestCards.Row(Report(bDisplayAsPrice:=False), Cards.Card3))
    End Sub

    <Fact>
    Public Sub AmountRangeIncludesItsBoundsAndZeroAmountsAreOptional()
        ' The bounds are inclusive: Card1 at 40 and Card3 at 150 are kept, while Card2 at 0 is
        ' dropped.
        Dim strRange As String = Report(decFromAmount:=40, decToAmount:=150)
        Assert.NotEqual("", TestCards.Row(strRange, Cards.Card1))
        Assert.NotEqual("", TestCards.Row(strRange, Cards.Card3))
        Assert.Equal("", TestCards.Row(strRange, Cards.Card2))
        ' Raising the lower bound to 41 leaves Card1, at 40, out.
        Assert.Equal("", TestCards.Row(Report(decFromAmount:=41, decToAmount:=150), Cards.Card1))
        ' Card2's current amount is 0, so it disappears once zero amounts are excluded.
        Assert.Equal("", TestCards.Row(Report(bIncludeZero:=False), Cards.Card2))
    End Sub

    <Fact>
    Public Sub OrdersByCardNumberOrAmountAndLimitsTheRows()
        Dim strByCard As String = Report()
        ' The card numbers share the tag and end in -1, -2 and -3, so ordering by card number
        ' gives exactly that order.
        Assert.True(strByCard.IndexOf(Cards.Card1) < strByCard.IndexOf(Cards.Card2) AndAlso strByCard.IndexOf(Cards.Card2) < strByCard.IndexOf(Cards.Card3))
        Dim strByAmount As String = Report(intOrderBy:=1)
        ' Ordering by current amount, highest first, gives 150, 40 and 0, that is Card3, Card1 and
        ' Card2.
        Assert.True(strByAmount.IndexOf(Cards.Card3) < strByAmount.IndexOf(Cards.Card1) AndAlso strByAmount.IndexOf(Cards.Card1) < strByAmount.IndexOf(Cards.Card2))
        ' The limit applies after the ordering, so only the highest card, Card3, remains.
        Dim strLimited As String = Report(intOrderBy:=1, intMaximumResult:=1)
        Assert.NotEqual("", TestCards.Row(strLimited, Cards.Card3))
        Assert.Equal("", TestCards.Row(strLimited, Cards.Card1))
    End Sub
End Class
