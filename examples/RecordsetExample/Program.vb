' Walks the rows of S_ImageStorage in SLISM through a scroll cursor and prints each row's number
' and remarks.
Module Program
    Sub Main()
        Dim rs As New Recordset.Recordset
        rs.Open("SELECT iSrNo, c050Remarks FROM S_ImageStorage", "integrated security=SSPI;initial catalog=SLISM")
        Console.WriteLine(rs.RecordCount & " rows")
        Do While rs.MoveNext()
            Console.WriteLine(rs.AbsolutePosition & ": " & rs("iSrNo") & " " & rs("c050Remarks"))
        Loop
        rs.Close()
    End Sub
End Module
