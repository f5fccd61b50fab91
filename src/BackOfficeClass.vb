Imports System.Web

Namespace BackOfficeClass.Configuration

    Public Class CPreferences

        ' The texts of one screen from Language01.xml in the application's folder.
        Public Function GetLangData(ByVal intScreenID As Integer, ByVal intOption1 As Integer, ByVal intOption2 As Integer, ByVal Request As HttpRequest) As DataTable
            Return BackOfficeSettingSQL.BackOfficeSettingWebUtil.GetLanguageDataTable(Request.PhysicalApplicationPath, "Language01.xml", intScreenID, intOption2)
        End Function

    End Class

    Public Class CCategory
    End Class

End Namespace
