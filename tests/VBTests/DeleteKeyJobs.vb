''' <summary>
''' Delete's and Key's jobs as their users run them: the program in a working folder, its buttons
''' clicked and its dialogs answered; the result read from sysdatabases, SLISM's rows and the files.
''' Each test puts SLISM's file back and registers it again at the end.
''' </summary>
Public Class DeleteKeyJobs
    Implements IDisposable
    Const DeleteForm As String = "05/05/2018"
    Const KeyForm As String = "MIROVIO SM Install"
    Const Label20 As String = "Example Software Services, 1st Floor , Sample Complex , Near Sample Hotel , Sample City - 0000000000 , 0000000001"

    Private ReadOnly work As String = Gui.NewWorkDir()
    Private original As String

    Public Sub Dispose() Implements IDisposable.Dispose
        IO.Directory.Delete(work, True)
    End Sub

    Private Sub Keep()
        original = SlismFile()
        IO.File.Copy(original, original & ".keep", True)
    End Sub

    Private Sub PutBack()
        SqlClient.SqlConnection.ClearAllPools()
        If SlismFile() IsNot Nothing Then Rows(Master, "EXEC sp_detach_db @dbname = @p0", "SLISM")
        IO.File.Copy(original & ".keep", original, True)
        IO.File.Delete(original & ".keep")
        Rows(Master, "EXEC sp_attach_single_file_db @dbname = @p0, @physname = @p1", "SLISM", original)
        SqlClient.SqlConnection.ClearAllPools()
    End Sub

    ''' <summary>The text as xdotool key names, then Return.</summary>
    Private Shared Function Typed(ByVal text As String) As String
        Dim names As New List(Of String)
        For Each c As Char In text
            names.Add(If(c = "/"c, "slash", If(c = "."c, "period", If(c = "-"c, "minus", If(c = "_"c, "underscore", CStr(c))))))
        Next
        Return String.Join(" ", names) & " Return"
    End Function

    ''' <summary>A backup of SLISM holding one marked row, in the working folder; SLISM is then dropped.</summary>
    Private Function BackupWithMarkThenDrop() As String
        Dim backup As String = IO.Path.Combine(work, "slism.mirovio")
        Rows(SLISM, "insert into S_ImageStorage (iSrNo, c050Remarks) values (@p0, @p1)", 905, "restore mark")
        Rows(Master, "BACKUP DATABASE SLISM TO DISK = @p0", backup)
        Rows(Master, "DROP DATABASE SLISM")
        SqlClient.SqlConnection.ClearAllPools()
        Return backup
    End Function

    Private Shared Function MarkedRows() As Integer
        SqlClient.SqlConnection.ClearAllPools()
        Return CInt(Rows(SLISM, "select count(*) from S_ImageStorage where iSrNo = @p0", 905)(0)(0))
    End Function

    <Fact>
    Public Sub DeleteDetachesAndDropsSlismOnlyWhenItIsThere()
        Keep()
        Try
            ' Detach keeps the file; with SLISM gone both buttons do nothing (the program lives on
            ' to show the code prompt).
            RunProgram("Delete.exe", "", work, "Detach Database", "click", "Delete", "Return",
                       "Detach Database", "click", "Drop Database", "click",
                       "Resore DB", "click", "Delete", "Escape", DeleteForm, "")
            SqlClient.SqlConnection.ClearAllPools()
            Assert.Null(SlismFile())
            Assert.True(IO.File.Exists(original))
            Rows(Master, "EXEC sp_attach_single_file_db @dbname = @p0, @physname = @p1", "SLISM", original)
            RunProgram("Delete.exe", "", work, "Drop Database", "click", "Delete", "Return", DeleteForm, "")
            SqlClient.SqlConnection.ClearAllPools()
            Assert.Null(SlismFile())
            Assert.False(IO.File.Exists(original))
        Finally
            PutBack()
        End Try
    End Sub

    <Fact>
    Public Sub DeleteRestoresTheBackupOnlyWithTheCode()
        Keep()
        Try
            Dim backup As String = BackupWithMarkThenDrop()
            ' A wrong code shows no file dialog, so the second prompt comes.
            RunProgram("Delete.exe", "", work, "Resore DB", "click", "Delete", "w r o n g Return",
                       "Resore DB", "click", "Delete", Typed("RESTORE_CODE"),
                       "Restore ", Typed(backup), "Delete", "Return", DeleteForm, "")
            Assert.Equal(1, MarkedRows())
        Finally
            PutBack()
        End Try
    End Sub

    <Fact>
    Public Sub DeleteMakesTheCompanyListAndStartsTheFirstSixCompanies()
        Dim list As String = IO.Path.Combine(work, "CompanyName.txt")
        ' Opening the list with the desktop fails under Mono, which ends the program after the form closed.
        RunProgram("Delete.exe", "", work, Label20, "click")
        Assert.Equal("", IO.File.ReadAllText(list))
        IO.File.WriteAllLines(list, {"Alpha", "Bravo", "Charlie", "Delta", "Echo", "Foxtrot", "Golf"})
        IO.File.Copy(IO.Path.Combine(BinDir, "IxretoMIROVIO.exe"), IO.Path.Combine(work, "IxretoMIROVIO.exe"))
        Dim output As String = RunProgram("Delete.exe", "", work, "Alpha", "click", "Bravo", "click", "Charlie", "click",
                                          "Delta", "click", "Echo", "click", "Foxtrot", "click", DeleteForm, "")
        For n As Integer = 1 To 6
            Assert.Contains("IxretoMIROVIO started with: " & n, output)
        Next
    End Sub

    <Fact>
    Public Sub KeyAttachesAndDetachesTheDataFileBothWays()
        Keep()
        Try
            Dim mdf As String = IO.Path.Combine(work, "Data", "SLISM_Data.MDF")
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(mdf))
            IO.File.Copy(original, mdf)
            IO.File.WriteAllText(IO.Path.Combine(work, "Data", "SLISM_Log.LDF"), "")
            ' Each attach needs the detach before it, each detach the attach before it.
            RunProgram("Key.exe", "", work, "Detach", "click", "Key", "Return", "Attach", "click", "Key", "Return",
                       "Detach1", "click", "Key", "Return", "Attach1", "click", "Key", "Return", KeyForm, "")
            SqlClient.SqlConnection.ClearAllPools()
            Assert.Equal(mdf, SlismFile())
            Assert.Single(Rows(SLISM, "select count(*) from S_ImageStorage"))
        Finally
            PutBack()
        End Try
    End Sub

    <Fact>
    Public Sub KeyDropsSlismAndRestoresItFromThePickedFile()
        Keep()
        Try
            Dim backup As String = BackupWithMarkThenDrop()
            Dim mdf As String = IO.Path.Combine(work, "SLISM_Data.MDF")
            IO.File.Copy(original & ".keep", mdf)
            Rows(Master, "EXEC sp_attach_single_file_db @dbname = @p0, @physname = @p1", "SLISM", mdf)
            ' A cancelled pick restores nothing; the next pick is restored.
            RunProgram("Key.exe", "", work, "Drop Database", "click", "Key", "Return",
                       "Resore DB", "click", "14", Typed("MataPita"), "Restore ", "Escape",
                       "Resore DB", "click", "14", Typed("MataPita"), "Restore ", Typed(backup), "Key", "Return", KeyForm, "")
            Assert.False(IO.File.Exists(mdf))
            Assert.Equal(1, MarkedRows())
        Finally
            PutBack()
        End Try
    End Sub
End Class
