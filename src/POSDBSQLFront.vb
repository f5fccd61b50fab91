Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl

Namespace POSDBSQLFront

    Public Class POSUtilSQL

        Public Shared Function GetServerCurrentDateTime(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection) As DateTime
            ' NOW() returns the database server's clock, not the web server's.
            Return objDB.List("SELECT NOW()", objCnn).Rows(0)(0)
        End Function

    End Class

End Namespace
