''' <summary>
''' Opens the shared OleDb connection `cn` to an Access file through the ACE provider, returning
''' False after showing the error. ExecuteSQL runs a non-query on a given connection and returns the
''' affected row count.
''' </summary>
Module DatabaseFuncties

    Public Function open_database_main(dbnaam As String) As Boolean
        Dim rv As Boolean = False

        Try
            'verbinding opzetten
            cn = New OleDb.OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;data source=" & dbnaam & ";")
            cn.Open()
            rv = True
        Catch ex As Exception
            MsgBox(ex.Message)
            rv = False
        End Try

        Return rv
    End Function

    Public Function ExecuteSQL(SQL As String, conn As OleDb.OleDbConnection) As Long
        Dim rv As Long = 0
        dbcomm = New OleDb.OleDbCommand(SQL, conn)
        Try
            rv = dbcomm.ExecuteNonQuery()
        Catch ex As Exception
            ' On failure the SQL text and base exception are logged, and -1 tells callers apart
            ' from a zero-row success.
            LogError("Register actions PSS: " & vbCrLf & SQL & vbCrLf & vbCrLf & ex.GetBaseException.ToString)
            rv = -1
        End Try
        dbcomm = Nothing
        Return rv
    End Function

End Module
