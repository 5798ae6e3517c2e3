Imports System.Configuration
Imports MySqlConnector

Namespace Cylaza.Sysatro.CAS.Core

    'The database named by web.config's connection string "CAS"; values go in as @p0, @p1, ...
    Friend Module Db

        ''' <summary>
        ''' Each call opens a new connection that the caller owns. Table and Value dispose theirs,
        ''' and InsuranceBLL keeps one open for a transaction.
        ''' </summary>
        Function Open() As MySqlConnection
            Dim con As New MySqlConnection(ConfigurationManager.ConnectionStrings("CAS").ConnectionString)
            con.Open()
            Return con
        End Function

        Function Command(con As MySqlConnection, tran As MySqlTransaction, sql As String, args() As Object) As MySqlCommand
            Dim cmd As New MySqlCommand(sql, con, tran)
            For i As Integer = 0 To args.Length - 1
                ' Arguments bind by position, so args(0) is @p0. Nothing binds as SQL NULL. A name
                ' used twice in the SQL gets one value, which the "@p0 = '' OR col = @p0" filters
                ' rely on.
                cmd.Parameters.AddWithValue("@p" & i, If(args(i), DBNull.Value))
            Next
            Return cmd
        End Function

        Function Table(sql As String, ParamArray args() As Object) As DataTable
            Dim dt As New DataTable
            Using con As MySqlConnection = Open()
                Using reader As MySqlDataReader = Command(con, Nothing, sql, args).ExecuteReader()
                    ' Load reads every row before the Using blocks close the reader and the
                    ' connection.
                    dt.Load(reader)
                End Using
            End Using
            Return dt
        End Function

        Function Value(sql As String, ParamArray args() As Object) As Object
            Using con As MySqlConnection = Open()
                ' ExecuteScalar returns the first column of the first row: Nothing when there are
                ' no rows, and DBNull when the value is NULL.
                Return Command(con, Nothing, sql, args).ExecuteScalar()
            End Using
        End Function

        Function Setting(key As String) As String
            ' Concatenating with "" turns both Nothing and DBNull into "", so a missing key reads
            ' as empty.
            Return "" & Value("SELECT ST_VALUE FROM SETTINGS WHERE ST_KEY = @p0", key)
        End Function

    End Module

End Namespace
