' Code-behind for the prepaid history report page: each request opens a MySQL connection and loads
' the language tables, and first visits also fill the labels, date combos and member group list.
' Generating the report reads the filter controls and passes them to
' BackOfficeReport.Prepaid_SummaryOfHistoryReport, which returns HTML. That HTML, wrapped with the
' title and creation time, is kept in Session("ReportResult"). The export button later sends that
' stored HTML as an .xls file, so export reflects the most recent successful generation in the
' session.
Imports POSBackOfficeReport.BackOfficeReport
Imports BackOfficeClass.Configuration
Imports BackOfficeSettingSQL.BackOfficeSettingSQL
Imports POSDBSQLFront.POSUtilSQL
Imports BackOfficeSettingSQL.BackOfficeSettingWebUtil
Imports POSMySQL.POSControl
Imports System.Data
Imports MySql.Data.MySqlClient
Imports System.Web.UI.WebControls
Imports System.IO
Imports System.Web
Imports System.Web.UI

Partial Public Class ReportPrepaid_PrepaidReportHistory
    Inherits System.Web.UI.Page

    Dim objDB As New CDBUtil
    ''' <summary>
    ''' Opened in Page_Load on every request and closed in Page_Unload, so it is only usable between
    ''' those two events.
    ''' </summary>
    Dim objCnn As New MySqlConnection
    ''' <summary>
    ''' Invariant culture, used for the export file name timestamp so its digits do not depend on
    ''' the user's language.
    ''' </summary>
    Dim invc As System.Globalization.CultureInfo
    ''' <summary>
    ''' Culture from the session language, used for dates shown to the user.
    ''' </summary>
    Private displayInvc As System.Globalization.CultureInfo
    Dim strCultureString As String
    Dim langID As Integer

    Dim getProp As New CPreferences
    Dim getInfo As New CCategory
    Dim Util As New UtilityFunction
    Dim dtLangDefault As DataTable
    Dim dtLangData As DataTable

    ''' <summary>
    ''' Replaced in SetLangaugeDataTable with "lang" plus the session language ID, so this initial
    ''' value only lasts until that call.
    ''' </summary>
    Dim strLangColumnName As String = "Lang2"

    Dim FormatObject As New POSMySQL.POSControl.FormatClass
    Const REPORTTYPE_REFUND = 0
    Const REPORTTYPE_TOPUP = 1

    'Order By
    Const REPORTORDER_DATE = 0
    Const REPORTORDER_CARDNO = 1

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Access is granted to an authenticated user whose session flag for this page is set, or
        ' to anyone when the ForTestData app setting is "1".
        If (User.Identity.IsAuthenticated = True And Session("ReportPrepaid_PrepaidReportHistory")) Or System.Configuration.ConfigurationManager.AppSettings.Item("ForTestData") = "1" Then
            Try
                ' In test mode a staff role of 1 is forced, and this role is later passed into the
                ' report builder.
                If (System.Configuration.ConfigurationManager.AppSettings.Item("ForTestData") = 1) Then
                    Session("StaffRole") = 1
                End If
                ' Defaulting the language to 1 before reading it keeps langID and the culture
                ' lookup from failing on a new session.
                If Session("LangID") Is Nothing Then
                    Session("LangID") = 1
                End If
                objCnn = objDB.EstablishConnection
                langID = Session("LangID")
                strCultureString = GetCultureStringFromLanguage(objDB, objCnn, langID)
                displayInvc = New System.Globalization.CultureInfo(strCultureString)
                invc = System.Globalization.CultureInfo.InvariantCulture

                ' These language tables are rebuilt on every request, postbacks included, because
                ' button handlers read dtLangData and dtLangDefault.
                dtLangDefault = getProp.GetLangData(999, 2, -1, Request)
                SetLangaugeDataTable()

                ' Control defaults are set only on the first load, so postbacks keep the user's
                ' selections.
                If Not Page.IsPostBack Then
                    SetTextInLabel()
                    InitialDateCombo()
                    LoadMemberGroupAndOrderingIntoCombo()
                    txtMemberCode.Text = ""
                    txtPrepaidCardNo.Text = ""
                    optShowResultAll.Checked = True
                    chkDisplayCurrentAmountRange.Checked = False
                    chkDisplayZeroCurrentAmount.Checked = True
                    optDisplayAsNumberTime.Checked = True
                    HeaderResult.InnerHtml = ""
                    CreateReportDate.InnerHtml = ""

                End If
            Catch ex As Exception
                ' Any failure during setup is reported on the page as the full exception text.
                errorMsg.InnerHtml = ex.ToString
            End Try
        Else
            showPage.Visible = False
            errorMsg.InnerHtml = "Access Denied"
        End If
    End Sub

    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Unload
        ' Closes the connection opened in Page_Load; on a denied request the connection was never
        ' opened.
        objCnn.Close()
    End Sub

    Private Sub InitialDateCombo()
        SetDisplayDayCombo(cboRangeStartDay, dtLangDefault, langID, strCultureString)
        SetDisplayMonthCombo(cboRangeStartMonth, dtLangDefault, langID, strCultureString)
        SetDisplayYearCombo(cboRangeStartYear, dtLangDefault, langID, strCultureString)
        SetDisplayDayCombo(cboRangeEndDay, dtLangDefault, langID, strCultureString)
        SetDisplayMonthCombo(cboRangeEndMonth, dtLangDefault, langID, strCultureString)
        SetDisplayYearCombo(cboRangeEndYear, dtLangDefault, langID, strCultureString)
        ' The start-day combo is moved to its second entry, and the end-day combo keeps whatever
        ' SetDisplayDayCombo selected.
        cboRangeStartDay.SelectedIndex = 1
    End Sub

    Private Sub SetLangaugeDataTable()
        Dim ralFolderPath As String = Request.PhysicalApplicationPath
        Dim ralFileName As String = "Language01.xml"
        Dim mainScreenID As Integer = 207
        If Session("LangID") Is Nothing Then
            Session("LangID") = 1
        End If
        ' For example, language ID 2 gives the column name "lang2", which GetLanguageText then
        ' looks up.
        strLangColumnName = "lang" & Session("LangID").ToString
        dtLangData = GetLanguageDataTable(ralFolderPath, ralFileName, mainScreenID, 1)
    End Sub

    Private Sub SetTextInLabel()

        ' Each label uses a numbered text entry from dtLangData in the current language column,
        ' with the English string passed as the fallback.
        lblHeader.Text = GetLanguageText(dtLangData, 1, strLangColumnName, "Prepaid Summary Of History Report")
        cmdDisplayReport.Text = GetLanguageText(dtLangData, 2, strLangColumnName, "Generate Report")

        cmdExportData.Text = GetLanguageText(dtLangData, 3, strLangColumnName, "Export To Excel")
        lblMemberGroup.Text = GetLanguageText(dtLangData, 4, strLangColumnName, "Member Group")
        lblMemberCode.Text = GetLanguageText(dtLangData, 5, strLangColumnName, "Member Code")
        lblPrepaidCardNo.Text = GetLanguageText(dtLangData, 6, strLangColumnName, "Prepaid Card No.")
        lblOrderBy.Text = GetLanguageText(dtLangData, 7, strLangColumnName, "Order By")
        lblStartDate.Text = GetLanguageText(dtLangData, 8, strLangColumnName, "From Date")
        lblEndDate.Text = GetLanguageText(dtLangData, 9, strLangColumnName, "To Date ")

        optShowResultOnlyRow.Text = GetLanguageText(dtLangData, 10, strLangColumnName, "Display Data Only (Rows)")
        optShowResultAll.Text = GetLanguageText(dtLangData, 11, strLangColumnName, "Display All Data")
        chkDisplayCurrentAmountRange.Text = GetLanguageText(dtLangData, 12, strLangColumnName, "Prepaid Amount Between")
        lblCurrentAmountRangeTo.Text = GetLanguageText(dtLangData, 13, strLangColumnName, "To")
        chkDisplayZeroCurrentAmount.Text = GetLanguageText(dtLangData, 14, strLangColumnName, "Inclue Zero Amount")

        optDisplayAsPrice.Text = GetLanguageText(dtLangData, 15, strLangColumnName, "Price")
        optDisplayAsNumberTime.Text = GetLanguageText(dtLangData, 16, strLangColumnName, "# Amount")


    End Sub

    Private Sub LoadMemberGroupAndOrderingIntoCombo()
        Dim dtMemberGroup As DataTable
        Dim userItem As ListItem
        Dim i As Integer

        cboMemberGroup.Items.Clear()
        dtMemberGroup = ListMemberGroup(objDB, objCnn)

        ' The leading "All" entry has value 0, and that value reaches the report as the member
        ' group when nothing else is picked.
        userItem = New ListItem
        userItem.Text = "---- All ----"
        userItem.Value = REPORTTYPE_REFUND 'Refund

        cboMemberGroup.Items.Add(userItem)

        For i = 0 To dtMemberGroup.Rows.Count - 1
            userItem = New ListItem
            userItem.Text = dtMemberGroup.Rows(i).Item("MemberGroupCode") & " : " & dtMemberGroup.Rows(i).Item("MemberGroupName")
            ' Each other entry carries the MemberGroupID as its value and shows "code : name".
            userItem.Value = dtMemberGroup.Rows(i).Item("MemberGroupID")

            cboMemberGroup.Items.Add(userItem)
        Next
        cboMemberGroup.SelectedIndex = 0

        cboOrderBy.Items.Clear()
        ' The order choice is passed to the report as SelectedIndex, so 0 and 1 depend on the
        ' order these two items are added.
        cboOrderBy.Items.Add("Card No.")
        cboOrderBy.Items.Add("Current Amount")
        cboOrderBy.SelectedIndex = 0
    End Sub
    Protected Sub cmdDisplayReport_Click(sender As Object, e As EventArgs) Handles cmdDisplayReport.Click
        Dim strReportTitle As String
        Dim dtmCurDate As DateTime
        Dim strCardNo As String
        Dim decFromPrepaidAmount As Decimal
        Dim decToPrepaidAmount As Decimal
        Dim intMaximumResult As Integer
        Dim bReportUITypeIsPrice As Boolean
        Dim dtmEndDate As DateTime
        Dim dtmStartDate As DateTime

        Dim BOR As POSBackOfficeReport.BackOfficeReport

        Dim strPhyFolderPath As String

        ' Cleared first so a run that stops on a bad date leaves an empty result for export, not a
        ' stale one.
        Session("ReportResult") = ""
        strReportTitle = GetLanguageText(dtLangData, 1, strLangColumnName, "Prepaid Summary Of History Report")

        Try
            ' Building the DateTime throws for impossible combinations such as day 31 in a 30-day
            ' month, and the handler stops with a message.
            dtmStartDate = New DateTime(cboRangeStartYear.SelectedValue, cboRangeStartMonth.SelectedValue, cboRangeStartDay.SelectedValue)
        Catch ex As Exception
            cboRangeStartDay.Focus()
            errorMsg.InnerHtml = "Invalid Select Date"
            Return
        End Try

        Try
            dtmEndDate = New DateTime(cboRangeEndYear.SelectedValue, cboRangeEndMonth.SelectedValue, cboRangeEndDay.SelectedValue)
        Catch ex As Exception
            cboRangeEndDay.Focus()
            errorMsg.InnerHtml = "Invalid Select Date"
            Return
        End Try

        ' The title gets one date when start equals end and a "start-end" range otherwise, both in
        ' "dd MMMM yyyy" with the display culture.
        If dtmStartDate <> dtmEndDate Then
            strReportTitle = strReportTitle & "(" & dtmStartDate.ToString("dd MMMM yyyy", displayInvc) & "-" & dtmEndDate.ToString("dd MMMM yyyy", displayInvc) & ")"
        Else
            strReportTitle = strReportTitle & "(" & dtmStartDate.ToString("dd MMMM yyyy", displayInvc) & ")"
        End If

        strCardNo = Trim(txtPrepaidCardNo.Text)

        HeaderResult.InnerHtml = strReportTitle


        ' The row limit is 0 for "Display All Data", and also for a blank or non-numeric entry.
        ' For example, "25" gives 25, while "abc" or "" gives 0.
        If optShowResultAll.Checked = True Then
            intMaximumResult = REPORTORDER_DATE
        Else
            If Trim(txtShowRow.Text) = "" Then
                intMaximumResult = REPORTORDER_DATE
            ElseIf IsNumeric(txtShowRow.Text) Then
                ' IsNumeric also accepts values like "2.7", which CInt rounds to 3.
                intMaximumResult = CInt(txtShowRow.Text)
            Else
                intMaximumResult = REPORTORDER_DATE
            End If
        End If

        ' Both bounds stay 0 unless the range box is ticked. A non-numeric bound also stays 0, so
        ' "100" and "" give from 100 and to 0.
        decFromPrepaidAmount = 0
        decToPrepaidAmount = 0
        If chkDisplayCurrentAmountRange.Checked = True Then
            If IsNumeric(txtPrepaidAmountFrom.Text) Then
                decFromPrepaidAmount = CDec(txtPrepaidAmountFrom.Text)
            End If
            If IsNumeric(txtPrepaidAmountTo.Text) Then
                decToPrepaidAmount = CDec(txtPrepaidAmountTo.Text)
            End If
        End If

        bReportUITypeIsPrice = optDisplayAsPrice.Checked

        BOR = New POSBackOfficeReport.BackOfficeReport
        strPhyFolderPath = Util.GetLangPath(Request.PhysicalApplicationPath)
        ' The report builder receives the open connection, the colours, all filter values and the
        ' staff role, and returns HTML placed directly into ResultData.
        ResultData.InnerHtml = BOR.Prepaid_SummaryOfHistoryReport(objCnn, GrayBGColor(), AdminBGColor(), Session("LangID"),
                                                                  cboMemberGroup.SelectedValue, dtmStartDate, dtmEndDate,
                                                                  strCardNo, decFromPrepaidAmount, decToPrepaidAmount,
                                                                  chkDisplayZeroCurrentAmount.Checked, bReportUITypeIsPrice,
                                                                  cboOrderBy.SelectedIndex, intMaximumResult,
                                                                  strPhyFolderPath, Session("StaffRole"))
        ' The creation time comes from the database server clock, not the web server.
        dtmCurDate = GetServerCurrentDateTime(objDB, objCnn)

        ' The prefix is the third row of dtLangDefault in the current language column, followed by
        ' the server time in the full date-time format.
        CreateReportDate.InnerHtml = dtLangDefault.Rows(2)(strLangColumnName) & " " & dtmCurDate.ToString(FormatObject.FullDateTimeFormat, displayInvc)

        ' The stored HTML stacks the title, the creation line and the report body in a one-column
        ' table, and the export handler sends exactly this markup.
        Session("ReportResult") = "<table>" & _
            "<tr><td align=""center"">" & HeaderResult.InnerHtml & "</td></tr>" & _
            "<tr><td align=""right"">" & CreateReportDate.InnerHtml & "</td></tr>" & _
            "<tr><td>" & ResultData.InnerHtml & "</td></tr>" & _
            "</table>"

    End Sub


    Protected Sub cmdExportData_Click(sender As Object, e As EventArgs) Handles cmdExportData.Click

        ' The timestamp uses the pattern yyyyMMdd_HHmmss from the web server clock, so exports
        ' made in different seconds get different names.
        Dim strExportFileName As String = "PrepaidHistoryReport" & DateTime.Now.ToString("yyyyMMdd_HHmmss", invc) & ".xls"
        ' The stylesheet lies in the application's folder, e.g. C:\App\StyleSheet\admin.css.
        Dim strStyleSheet As String = Path.Combine(Request.PhysicalApplicationPath, "StyleSheet", "admin.css")
        Dim strCharSet As String = GetExportCharSetWhenExportToExcel()
        ' Exports whatever HTML is currently in Session("ReportResult"), which is empty if the
        ' last generation failed on a date.
        Util.ExportData(Session("ReportResult"), strExportFileName, strStyleSheet, strCharSet, -1)

    End Sub

End Class
