Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl
Imports System.Globalization
Imports System.IO
Imports System.Web.UI.WebControls

Namespace BackOfficeSettingSQL

    ''' <summary>
    ''' Static queries for the settings screens; each takes a CDBUtil and an already opened
    ''' connection from the caller, which keeps ownership of that connection.
    ''' </summary>
    Public Class BackOfficeSettingSQL

        Public Shared Function GetCultureStringFromLanguage(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal langID As Integer) As String
            ' langID goes in as @p0 through CDBUtil.List, and the first row is read without a
            ' check, so the language must exist in Languages.
            Return objDB.List("SELECT CultureString FROM Languages WHERE LangID = @p0", objCnn, langID).Rows(0)("CultureString")
        End Function

        ''' <summary>
        ''' Returns every member group with no filter, ordered by MemberGroupCode, so a list filled
        ''' from it shows the groups in code order.
        ''' </summary>
        Public Shared Function ListMemberGroup(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection) As DataTable
            Return objDB.List("SELECT MemberGroupID, MemberGroupCode, MemberGroupName FROM MemberGroup ORDER BY MemberGroupCode", objCnn)
        End Function

    End Class

    Public Class BackOfficeSettingWebUtil

        ' The rows of one screen in a language file whose rows hold ScreenID, TextID and a column for
        ' each language (Lang1, Lang2, ...).
        Public Shared Function GetLanguageDataTable(ByVal strFolder As String, ByVal strFileName As String, ByVal intScreenID As Integer, ByVal intOption As Integer) As DataTable
            Dim dsLang As New DataSet
            ' ReadXml infers the tables from the file, and only the first table is filtered below,
            ' so the language rows must form the file's first table.
            dsLang.ReadXml(Path.Combine(strFolder, strFileName))
            ' The row filter keeps only the rows of the given ScreenID, and ToTable turns the view
            ' into a new DataTable that callers search with GetLanguageText.
            Return New DataView(dsLang.Tables(0), "ScreenID = '" & intScreenID & "'", "", DataViewRowState.CurrentRows).ToTable()
        End Function

        Public Shared Function GetLanguageText(ByVal dtLang As DataTable, ByVal intTextID As Integer, ByVal strColumnName As String, ByVal strDefaultText As String) As String
            ' Looks the text up by TextID, and when several rows share an ID only the first
            ' counts; for example, header ID 21 in column Lang1 gives that row's Lang1 text, or
            ' the default when absent.
            Dim foundRows() As DataRow = dtLang.Select("TextID = '" & intTextID & "'")
            ' A missing row and an empty (DBNull) cell both fall back to the default; a column
            ' name that is not in the table makes the DataRow indexer throw instead.
            If foundRows.Length = 0 OrElse IsDBNull(foundRows(0)(strColumnName)) Then
                Return strDefaultText
            End If
            Return foundRows(0)(strColumnName)
        End Function

        Public Shared Sub SetDisplayDayCombo(ByVal cboDay As DropDownList, ByVal dtLang As DataTable, ByVal langID As Integer, ByVal strCultureString As String)
            ' Days run from 1 to 31 whatever the month, so a choice such as 31 February can be
            ' made; the page tests expect an error message for it.
            FillDateCombo(cboDay, 1, 31, Today.Day, Function(i) i.ToString)
        End Sub

        Public Shared Sub SetDisplayMonthCombo(ByVal cboMonth As DropDownList, ByVal dtLang As DataTable, ByVal langID As Integer, ByVal strCultureString As String)
            ' Month names come in the given culture's language while the values stay 1 to 12; an
            ' unknown culture name makes the CultureInfo constructor throw.
            Dim objCulture As New CultureInfo(strCultureString)
            FillDateCombo(cboMonth, 1, 12, Today.Month, Function(i) objCulture.DateTimeFormat.GetMonthName(i))
        End Sub

        Public Shared Sub SetDisplayYearCombo(ByVal cboYear As DropDownList, ByVal dtLang As DataTable, ByVal langID As Integer, ByVal strCultureString As String)
            ' Six entries, from five years before the current year up to the current year, with
            ' the current year selected.
            FillDateCombo(cboYear, Today.Year - 5, Today.Year, Today.Year, Function(i) i.ToString)
        End Sub

        ' An empty entry of value 0 first, then the numbers from intFirst to intLast, today's selected.
        Private Shared Sub FillDateCombo(ByVal cboDate As DropDownList, ByVal intFirst As Integer, ByVal intLast As Integer, ByVal intToday As Integer, ByVal getText As Func(Of Integer, String))
            ' Clearing first makes a repeated call replace the entries rather than append to them.
            cboDate.Items.Clear()
            ' The blank entry's value "0" can't clash with a real entry, since days and months
            ' start at 1 and years are recent.
            cboDate.Items.Add(New ListItem("", "0"))
            For i As Integer = intFirst To intLast
                cboDate.Items.Add(New ListItem(getText(i), i.ToString))
            Next
            ' Today's number always lies inside the range added above, so this selects an existing
            ' entry.
            cboDate.SelectedValue = intToday.ToString
        End Sub

        ''' <summary>
        ''' Fixed background colours; the report tests pass these same values as the gray row and
        ''' header colours.
        ''' </summary>
        Public Shared Function GrayBGColor() As String
            Return "#EEEEEE"
        End Function

        Public Shared Function AdminBGColor() As String
            Return "#CCCCFF"
        End Function

        ''' <summary>
        ''' Given to UtilityFunction.ExportData, which sets it as the response charset and also uses
        ''' it to pick the response encoding.
        ''' </summary>
        Public Shared Function GetExportCharSetWhenExportToExcel() As String
            Return "utf-8"
        End Function

    End Class

End Namespace
