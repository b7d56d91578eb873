''' <summary>Reads and sets up the test's data through the SQL Server stand-in, as the programs reach it.</summary>
Module Db
    Public Const Master As String = "integrated security=SSPI;initial catalog=master"
    Public Const SLISM As String = "integrated security=SSPI;initial catalog=SLISM"

    Public Function Rows(ByVal connection As String, ByVal sql As String, ByVal ParamArray values() As Object) As List(Of Object())
        Dim result As New List(Of Object())
        Using cn As New SqlClient.SqlConnection(connection), cmd As New SqlClient.SqlCommand(sql, cn)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            cn.Open()
            Using r = cmd.ExecuteReader()
                Do
                    While r.Read()
                        Dim row(r.FieldCount - 1) As Object
                        r.GetValues(row)
                        result.Add(row)
                    End While
                Loop While r.NextResult()
            End Using
        End Using
        Return result
    End Function

    ''' <summary>The file that sysdatabases names for SLISM, or Nothing when it is not there.</summary>
    Public Function SlismFile() As String
        Dim found = Rows(Master, "select filename from sysdatabases where name = @p0", "SLISM")
        Return If(found.Count = 0, Nothing, CStr(found(0)(0)))
    End Function
End Module
