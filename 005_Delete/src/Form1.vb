' A Windows Forms screen that starts one program for up to six companies and maintains the SLISM
' database on a SQL Server instance. At load it reads CompanyName.txt to label and show the
' company buttons. Each of those buttons starts the same executable with its position number as
' the argument. Detach and drop run only after fGetValue confirms the database exists, through
' SqlConnection1. Restore runs through InitConn on master with a file picked in RestoreDB. Each
' handler opens and closes its own connection, so no connection stays open between clicks.
Imports System.IO
Imports System.Data.SqlClient

Partial Public Class Form1

    Dim strBDName As String = "SLISM"
    Public DbName As String = "SLISM"
    Public ServarName As String = "workstation.example"
    ''' <summary>
    ''' CurDir() is read when the form is built, so this path follows the working directory at
    ''' startup, not the executable's folder.
    ''' </summary>
    Dim strRunExePath As String = CurDir() & "\IxretoMIROVIO.exe"
    Public DSNName As String = "1"

    ''' <summary>
    ''' Field initializers run in declaration order, so ServarName and DbName must stay declared
    ''' above this line to be filled in.
    ''' </summary>
    Public StrConnString As String = "workstation id= ' " & ServarName & " ';packet size=4096;integrated security=SSPI;initial catalog = '" & DbName & "' ;persist security info=False"
    ''' <summary>
    ''' This connection targets master because SQL Server cannot restore a database while the
    ''' connection is using that database.
    ''' </summary>
    Public InitConn As New SqlConnection("workstation id= ' " & ServarName & " ';packet size=4096;integrated security=SSPI;initial catalog = 'master' ;persist security info=False")
    Dim bFileExit As Boolean = False

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        AddHandler Me.Load, AddressOf Form1_Load
        ' Button9, Button10 and Label20 are wired by Handles clauses instead; wiring any of them
        ' here as well would run its handler twice.
        AddHandler Button2.Click, AddressOf Button2_Click
        AddHandler Button1.Click, AddressOf Button1_Click
        AddHandler Button3.Click, AddressOf Button3_Click
        AddHandler Button4.Click, AddressOf Button4_Click
        AddHandler Button5.Click, AddressOf Button5_Click
        AddHandler Button6.Click, AddressOf Button6_Click
        AddHandler Button7.Click, AddressOf Button7_Click
        AddHandler Button8.Click, AddressOf Button8_Click
    End Sub

    <STAThread()> Public Shared Sub Main()
        Application.Run(New Form1)
    End Sub

    ''' <summary>
    ''' Returns 1 when sysdatabases has a row for strBDName whose first column is not null, and 0
    ''' otherwise. Exit Do checks only the first row, so the result never exceeds 1.
    ''' </summary>
    Private Function fGetValue() As Integer
        Dim i As Integer = 0
        Dim ocomm As SqlCommand = New SqlCommand
        Dim odr As SqlDataReader
        ' Closing first keeps Open from throwing on an already open connection.
        If SqlConnection1.State = ConnectionState.Open Then SqlConnection1.Close()
        SqlConnection1.Open()
        ocomm.CommandType = CommandType.Text
        ocomm.CommandText = "select * from sysdatabases where name = @name"
        ocomm.Parameters.AddWithValue("@name", strBDName)
        ocomm.Connection = SqlConnection1
        odr = ocomm.ExecuteReader
        Do While odr.Read
            If odr.IsDBNull(0) = False Then
                i = i + 1
            Else
                i = 0
            End If
            Exit Do
        Loop
        odr.Close()
        SqlConnection1.Close()
        Return i

    End Function

    ''' <summary>
    ''' CompanyName.txt, made by a click on Label20, names up to six companies, one a line; each
    ''' named company gets its Start Company button.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        bFileExit = System.IO.File.Exists(CurDir() & "\CompanyName.txt")
        If bFileExit Then
            Dim strCompanies() As String = System.IO.File.ReadAllLines(CurDir() & "\CompanyName.txt")
            Dim btnCompanies() As Button = {Button2, Button3, Button4, Button5, Button6, Button7}
            Dim i As Integer
            ' Math.Min caps the loop at the six buttons. With 8 lines, indexes 0 to 5 are used.
            ' With 3 lines, only Button2 to Button4 are shown. Blank lines still show a button
            ' with empty text.
            For i = 0 To Math.Min(strCompanies.Length, btnCompanies.Length) - 1
                btnCompanies(i).Text = strCompanies(i)
                btnCompanies(i).Visible = True
            Next
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The argument is the button's position among the company buttons, so Button3 passes "2",
        ' and so on up to Button7 passing "6".
        Process.Start(strRunExePath, "1")
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Process.Start(strRunExePath, "2")
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Process.Start(strRunExePath, "3")
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Process.Start(strRunExePath, "4")
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Process.Start(strRunExePath, "5")
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Process.Start(strRunExePath, "6")
    End Sub

    ''' <summary>
    ''' Runs one statement on SqlConnection1 with the database name as @name, only when fGetValue()
    ''' finds the database, then reports it.
    ''' </summary>
    Private Sub fnRunIfFound(ByVal strSql As String, ByVal strDone As String)
        ' fGetValue leaves SqlConnection1 closed, so the Open below needs no state check. If the
        ' database is not found, nothing runs and no message appears.
        If fGetValue() > 0 Then
            Dim cmdDB As SqlCommand = New SqlCommand(strSql, SqlConnection1)
            cmdDB.Parameters.AddWithValue("@name", strBDName)
            SqlConnection1.Open()
            cmdDB.ExecuteNonQuery()
            SqlConnection1.Close()
            MsgBox(strDone)
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        fnRunIfFound("EXEC sp_detach_db @dbname = @name", "Detach Done")
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' This statement names the database in its text, so the @name parameter added by
        ' fnRunIfFound goes unused here.
        fnRunIfFound("DROP DATABASE SLISM", "Drop Done")
    End Sub

    Private Sub Label20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label20.Click
        If Not System.IO.File.Exists(CurDir() & "\CompanyName.txt") Then
            Dim sw As New StreamWriter(CurDir() & "\CompanyName.txt")
            sw.Close()
            ' Closing the startup form ends the application. The edited file is therefore read
            ' only at the next launch, in Form1_Load.
            Me.Close()
            Process.Start(CurDir() & "\CompanyName.txt")

        Else
            Me.Close()
            Process.Start(CurDir() & "\CompanyName.txt")
        End If
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        ' Waiting for cmd blocks the form until the command exits. "Done" is shown whatever the
        ' service start returned.
        Shell("C:\Windows\System32\cmd.exe /c net start mssqlserver", AppWinStyle.MinimizedFocus, True)
        MsgBox("Done")
    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        Dim sNo As String
        sNo = InputBox("Enter No")
        If sNo = "RESTORE_CODE" Then
            RestoreDB.ShowDialog()
            ' TextBox1 is filled only by RestoreDB_FileOk. A cancelled dialog leaves it empty
            ' after the previous restore's clearing, so the length test skips the restore.
            If Len(TextBox1.Text) > 5 Then
                Dim cmdDB As SqlCommand = New SqlCommand
                If InitConn.State = ConnectionState.Open Then InitConn.Close()
                InitConn.Open()
                cmdDB.CommandType = CommandType.Text
                cmdDB.CommandText = "RESTORE DATABASE SLISM FROM DISK = @path"
                cmdDB.Parameters.AddWithValue("@path", Trim(TextBox1.Text))
                cmdDB.Connection = InitConn
                ' A failed restore shows why; the connection is closed and the box cleared
                ' either way, so the next restore needs a new file pick.
                Try
                    cmdDB.ExecuteNonQuery()
                Catch ex As Exception
                    MsgBox(ex.Message)
                    ' Exit Sub inside Catch still runs Finally, so the connection is closed and
                    ' the box cleared before returning, and the success message is skipped.
                    Exit Sub
                Finally
                    InitConn.Close()
                    TextBox1.Text = ""
                End Try
                MsgBox("Resotore Done")
            End If
        End If
    End Sub

    Private Sub RestoreDB_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles RestoreDB.FileOk
        TextBox1.Text = RestoreDB.FileName
    End Sub
End Class
