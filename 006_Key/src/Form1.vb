' Prepares a machine to run the SLISM program and manages its SQL Server database from one form of
' buttons. Button1 and Button2 copy the DLL and OCX files from the dll folder under CurDir() into
' a Windows folder, register three of them with regsvr32, and launch a .reg file and a helper
' program. Button3 copies the fonts, and Button9 starts the MSSQLSERVER service. Button5 creates
' an ODBC data source. The remaining buttons attach, detach, drop or restore the database on
' SqlConnection1. The batch-file steps each write a .bat file and then run it through the shell.
Imports System.IO
Imports System.Data.SqlClient
Imports System.ServiceProcess

Public Class Form1

    ''' <summary>
    ''' Button4, 6, 7, 8 and 11 have no Handles clause, so the AddHandler calls below are the only
    ''' thing wiring their clicks.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        AddHandler Button4.Click, AddressOf Button4_Click
        AddHandler Button6.Click, AddressOf Button6_Click
        AddHandler Button7.Click, AddressOf Button7_Click
        AddHandler Button8.Click, AddressOf Button8_Click
        AddHandler Button11.Click, AddressOf Button11_Click
    End Sub

    ''' <summary>
    ''' A zero window handle means the ODBC call shows no dialog. A nonzero return means success.
    ''' </summary>
    Private Declare Function SQLConfigDataSource Lib "ODBCCP32.DLL" (ByVal hwndParent As Integer, ByVal fRequest As Integer, ByVal lpszDriver As String, ByVal lpszAttributes As String) As Integer

    Const vbAPINull As Integer = &O0
    Const ODBC_ADD_DSN As Short = 1
    Private strBDName As String = "SLISM"

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim SW As New StreamWriter("c:\Rpt.bat")
        ' The source folder is quoted, so a path with spaces stays one argument.
        SW.WriteLine("COPY """ + CurDir() + "\dll\*.*"" C:\WINDOWS\system32\*.*")
        SW.Close()
        ' Shell waits for the batch to finish, so the regsvr32 calls below find the files in
        ' system32.
        Shell("c:\Rpt.bat", vbHide, True)
        MsgBox("Copy done")
        ' Shell without a wait flag returns at once, so the three regsvr32 runs and the two
        ' Process.Start calls can overlap.
        Shell("regsvr32.exe C:\WINDOWS\system32\HDSNLib.dll ", vbMinimizedFocus)
        Shell("regsvr32.exe C:\WINDOWS\system32\MSFLXGRD.OCX ", vbMinimizedFocus)
        Shell("regsvr32.exe C:\WINDOWS\system32\MSCOMM32.OCX ", vbMinimizedFocus)

        ' Process.Start on a .reg file opens it through its shell file association.
        System.Diagnostics.Process.Start("C:\WINDOWS\system32\VB6CONTROLS.REG")
        System.Diagnostics.Process.Start("C:\WINDOWS\system32\ChangeDateFormat.exe")

    End Sub
    ''' <summary>
    ''' Does the same as Button2, but the target is C:\WINDOWS plus the trimmed TextBox1 text. For
    ''' example, "SysWOW64" gives C:\WINDOWS\SysWOW64. TextBox1 is made visible only by Button10.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim SW As New StreamWriter("c:\Rpt.bat")
        SW.WriteLine("COPY """ + CurDir() + "\dll\*.*"" C:\WINDOWS\" + Trim(TextBox1.Text) + "\*.*")
        SW.Close()
        Shell("c:\Rpt.bat", vbHide, True)
        MsgBox("Copy done")
        Shell("regsvr32.exe C:\WINDOWS\" + Trim(TextBox1.Text) + "\HDSNLib.dll ", vbMinimizedFocus)
        Shell("regsvr32.exe C:\WINDOWS\" + Trim(TextBox1.Text) + "\MSFLXGRD.OCX ", vbMinimizedFocus)
        Shell("regsvr32.exe C:\WINDOWS\" + Trim(TextBox1.Text) + "\MSCOMM32.OCX ", vbMinimizedFocus)

        System.Diagnostics.Process.Start("C:\WINDOWS\" + Trim(TextBox1.Text) + "\VB6CONTROLS.REG")
        System.Diagnostics.Process.Start("C:\WINDOWS\" + Trim(TextBox1.Text) + "\ChangeDateFormat.exe")
    End Sub


    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim SW As New StreamWriter("c:\RptFont.bat")
        SW.WriteLine("COPY """ + CurDir() + "\font\*.*"" C:\WINDOWS\Fonts\*.*")
        SW.Close()
        ' The False flag means the handler returns before the font copy ends. Using its own .bat
        ' name keeps it from overwriting Rpt.bat.
        Shell("c:\RptFont.bat", vbHide, False)
    End Sub
    Private Sub StartStop()


        Dim sc As New ServiceProcess.ServiceController("MSSQLSERVER")

        ' Only Stopped or StopPending lead to a start. Running, StartPending and paused states
        ' leave the service alone.
        If sc.Status = ServiceProcess.ServiceControllerStatus.Stopped Or sc.Status = ServiceProcess.ServiceControllerStatus.StopPending Then
            Dim SW As New StreamWriter(CurDir() + "\StartSQLSer.bat")
            SW.WriteLine("net start MSSQLSERVER")
            SW.Close()
            MsgBox("File Created")
            Dim p As New Diagnostics.Process
            p.StartInfo.FileName = CurDir() + "\StartSQLSer.bat"
            ' The runas verb requests elevation, and it takes effect only because UseShellExecute
            ' is True below.
            p.StartInfo.Verb = "runas"
            p.StartInfo.Arguments = ""
            p.StartInfo.WindowStyle = ProcessWindowStyle.Normal
            p.StartInfo.UseShellExecute = True
            p.Start()
            MsgBox("Now Start")

        End If
    End Sub
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click

        Dim strDriver As String = "SQL Server"
        Dim lResult As Integer
        ' Each key=value pair ends in Chr(0), which is how SQLConfigDataSource separates
        ' attributes in this string.
        Dim strAttr As String = "SERVER=(local)" & Chr(0)
        strAttr = strAttr & String.Concat("DESCRIPTION=New DSN", Chr(0))
        strAttr = strAttr & "DSN=" & strBDName & Chr(0)
        strAttr = strAttr & "DATABASE=" & strBDName & Chr(0)
        ' Yes here makes the data source use Windows authentication rather than a SQL login.
        strAttr = strAttr & String.Concat("Trusted_Connection=Yes", Chr(0))

        lResult = SQLConfigDataSource(vbAPINull, ODBC_ADD_DSN, strDriver, strAttr)
        ' The Integer result is tested as a Boolean, so any nonzero value counts as success.
        If lResult Then
            MsgBox("DSN Created")
        Else
            MsgBox("Create Failed")
        End If

    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        StartStop()
    End Sub


    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Runs one statement on SqlConnection1 (catalog master) with the database name as @name and
    ''' the data files under CurDir() & "\Data" as @mdf and @ldf, then reports it.
    ''' </summary>
    Private Sub fnRunOnMaster(ByVal strSql As String, ByVal strDone As String)
        ' All three parameters are added even for statements that use only @name or none. SQL
        ' Server ignores the unused ones.
        Dim SQLCMD As New SqlCommand(strSql, SqlConnection1)
        SQLCMD.Parameters.AddWithValue("@name", strBDName)
        SQLCMD.Parameters.AddWithValue("@mdf", CurDir() & "\Data\SLISM_Data.MDF")
        SQLCMD.Parameters.AddWithValue("@ldf", CurDir() & "\Data\SLISM_Log.LDF")
        ' There is no Try here, so an exception from Open or ExecuteNonQuery leaves the handler
        ' before strDone is shown.
        If SqlConnection1.State = ConnectionState.Open Then SqlConnection1.Close()
        SqlConnection1.Open()
        SQLCMD.ExecuteNonQuery()
        SqlConnection1.Close()
        MsgBox(strDone)
    End Sub

    ''' <summary>
    ''' Attaches with both the data file and the log file under CurDir()\Data.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        fnRunOnMaster("EXEC sp_attach_db @dbname = @name, @filename1 = @mdf, @filename2 = @ldf", "Attach Done")
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Attaches from the .mdf alone. SQL Server then builds a new log file for the database.
        fnRunOnMaster("EXEC sp_attach_single_file_db @dbname = @name, @physname = @mdf", "Attach Done")
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        fnRunOnMaster("EXEC sp_detach_db @dbname = @name", "Detach Done")
    End Sub

    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Same as Button6, except that 'true' for @skipchecks skips the statistics update that
        ' sp_detach_db would otherwise run.
        fnRunOnMaster("EXEC sp_detach_db @dbname = @name, @skipchecks = 'true'", "Detach Done")
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The database name is literal here, so this drops SLISM whatever strBDName holds.
        fnRunOnMaster("DROP DATABASE SLISM", "Drop Done")
    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        Dim StrID As String
        ' The second argument is the dialog title. Only an exact match to the fixed entry below
        ' unlocks TextBox1 and the restore. Any other text does nothing.
        StrID = InputBox("Enter No", "14")
        If StrID = "MataPita" Then
            TextBox1.Visible = True
            ' The dialog result is ignored; the FileName length check below decides whether a
            ' restore runs.
            Me.RestoreDB.ShowDialog()
            ' The picked file is the backup; a cancelled pick leaves no name, which skips the
            ' restore, as does a name of 5 characters or fewer.
            If Len(RestoreDB.FileName) > 5 Then
                Dim SQLCMD As New SqlCommand
                ' Closing first keeps Open from throwing on a connection that is already open.
                If SqlConnection1.State = ConnectionState.Open Then SqlConnection1.Close()
                SqlConnection1.Open()
                SQLCMD.CommandType = CommandType.Text

                ' The backup path is passed as a parameter, but the target database name is
                ' literal.
                SQLCMD.CommandText = "RESTORE DATABASE SLISM FROM DISK = @BackupPath"
                SQLCMD.Parameters.AddWithValue("@BackupPath", Trim(RestoreDB.FileName))
                SQLCMD.Connection = SqlConnection1

                ' A failed restore shows why, and the connection is closed either way.
                Try
                    SQLCMD.ExecuteNonQuery()
                Catch ex As Exception
                    MsgBox(ex.Message)
                    Exit Sub
                Finally
                    SqlConnection1.Close()
                End Try
                MsgBox("Resotore Done")
                ' Clearing the name means the next click restores nothing until a new file is
                ' picked.
                RestoreDB.FileName = ""
            End If
        End If

    End Sub


End Class
