' Wraps SQL Server access for a Windows Forms application and spells money amounts in English
' words. fnSetParam rebuilds the connection string and the connections, so it is meant to run
' before the data methods, which otherwise use the field defaults. Each data method opens the
' shared conn, runs one command and closes it in a Finally block, so calls must not overlap on
' that connection. For amounts, Words_Money splits the value into whole and hundredths parts,
' Words_1_all splits each part into million, thousand and unit groups, and Words_1_999 and
' Words_1_99 spell each group through Words_1_19.
Option Strict Off
Option Explicit On 
Imports MyReportDLL.DTFUNC
Imports MyMessageBox.frmMessageBox
Imports System.Data.SqlClient
Imports System.IO
Imports System.Windows.Forms

Public Class DatabaseHelper


#Region "Public Structure"
    Public Structure clControlCollaction
        Dim ctl As Control
    End Structure
    Public Structure ParamerType
        Dim m_cltText As String
        Dim m_FieldName As String
        Dim m_FielDataType As String
        Dim m_Size As Integer
    End Structure
#End Region
#Region "Public Data Memebers"
    Dim frmMesageBoxT As New frmMessageBox
#End Region

#Region "Private Data Memebers"
    '''''''''''''''''''Private Data Memebers'''''''''''''''''''''''''''''


    Dim AppPath As String = "C:\Program Files\Microsoft SQL Server\MSSQL\Data"
    Dim ServarName As String = "dbserver.example"
    Dim DbName As String = "master"
    Dim DSNName As String = "master"
    ''' <summary>
    ''' Fields initialise in declaration order, so this string is built from the default server and
    ''' database names above it.
    ''' </summary>
    Dim StrConnString As String = "data source=" & ServarName & ";packet size=4096;integrated security=SSPI;initial catalog = '" & DbName & "' ;persist security info=False"
    Dim InitConn As New SqlConnection("user id=sa;data source='" & ServarName & "'")
    ''' <summary>
    ''' Every query method opens and closes this one connection per call, so it must be closed
    ''' whenever a new call starts.
    ''' </summary>
    Dim conn As New SqlConnection(StrConnString)
    Dim conn1 As New SqlConnection(StrConnString)
    Dim SaveDB = New SaveFileDialog
    Dim BackupComm As New SqlCommand

    Const _strDeleted As String = "sfLtip&&v<k D[T rd Ye ³yi C[."
    Const _strUpdated As String = "sfLtip&&v<k D[T s&wrie ³yi C[."
    Const _strSaveed As String = "sfLtip&&v<k D[T s[v Ye ³yi C[."
    Const _stradded As String = "hv[ D[Ti niK[i."

    '''''''''''''''''''Private Data Memebers'''''''''''''''''''''''''''''

#End Region


    ''' <summary>
    ''' With DSNName "1", the other arguments become the settings and an integrated-security string
    ''' is built; any other DSNName is taken as a complete connection string, and the path, server
    ''' and database fields keep their previous values.
    ''' </summary>
    Public Function fnSetParam(ByVal AppPathName As String, ByVal ServerName As String, ByVal DBName As String, ByVal DSNName As String)

        If Trim(DSNName) = "1" Then
            AppPath = AppPathName
            ServarName = ServerName
            Me.DbName = DBName
            Me.DSNName = DSNName
            StrConnString = "data source=" & ServarName & ";packet size=4096;integrated security=SSPI;initial catalog = '" & DBName & "' ;persist security info=False"
        Else
            ' In this branch DbName is not changed, so fnBackUpDataBase still backs up the
            ' previously set database name.
            StrConnString = DSNName
        End If

        ' The connections were built from the field defaults, so they are rebuilt once StrConnString
        ' holds the new settings.
        InitConn = New SqlConnection("user id=sa;data source='" & ServarName & "'")

        conn = New SqlConnection(StrConnString)

        conn1 = New SqlConnection(StrConnString)

        SaveDB.DefaultExt = "bak"
        SaveDB.Filter = """bakeup file|*.bak|All Files|*.*"""
        SaveDB.Title = "Backup "
    End Function
    Public Function fnClearAll(ByVal cn As Form)
        Dim ctl As Control
        ' Only the form's direct children are visited, so text boxes inside panels or group boxes
        ' keep their text.
        For Each ctl In cn.Controls()

            If TypeOf ctl Is TextBox Then
                ctl.Text = ""
            ElseIf TypeOf ctl Is ComboBox Then
                ctl.Text = ""
            End If
        Next
    End Function

    Public Function fnBackUpDataBase(ByVal strDestiDir As String, ByVal strFileName As String)
        Try
            Dim backupfilename As String
            ' The target folder is created when it is missing, so the backup can write to a new
            ' directory.
            If Directory.Exists(strDestiDir) = False Then
                Directory.CreateDirectory(strDestiDir)
            End If
            SaveDB.InitialDirectory = strDestiDir & "\"
            SaveDB.FileName = strFileName & ".bak"
            ' For example, "D:\Bk" and "Shop" give "D:\Bk\Shop.bak".
            backupfilename = SaveDB.InitialDirectory & strFileName & ".bak"
            BackupComm.CommandText = "BACKUP DATABASE @DbName TO disk=@BackupFile"
            ' BackupComm is a field reused across calls, so old parameters are cleared before the
            ' two names are added again.
            BackupComm.Parameters.Clear()
            BackupComm.Parameters.AddWithValue("@DbName", DbName)
            BackupComm.Parameters.AddWithValue("@BackupFile", Trim(backupfilename))
            conn.Open()
            BackupComm.Connection = conn
            BackupComm.ExecuteNonQuery()
            Return True

        Catch ex As Exception
            ' Failures are reported with a message box that gives the reason, and False is
            ' returned, so callers can tell that the backup failed.
            MsgBox("Can't Backup Data " & ex.Message, vbCritical, "Can not Backup Data")
            Return False

        Finally
            conn.Close()
        End Try

    End Function
    Public Function fnGetValue(ByVal strSelect As String) As String
        ' The first column of the first row as text; "" when there is no row or it is NULL.
        Dim cmd As New SqlCommand(strSelect, conn)
        Dim oValue As Object
        Try
            conn.Open()
            oValue = cmd.ExecuteScalar()
        Finally
            conn.Close()
        End Try
        If oValue Is Nothing OrElse IsDBNull(oValue) Then Return ""
        Return oValue.ToString()
    End Function

    Public Function fnDeleteRecords(ByVal strTableWhere As String)
        ' The argument holds the table name and any WHERE clause, e.g. "Orders where Id = 5";
        ' errors reach the caller after the connection is closed.
        Dim cmd As New SqlCommand("Delete from " & strTableWhere, conn)
        Try
            conn.Open()
            cmd.ExecuteNonQuery()
        Finally
            conn.Close()
        End Try
    End Function
    Private Function Words_1_999(ByVal num As Integer) As String

        ' Splits 342 into hundred 3 and remainder 42, giving "three hundred forty two".
        Dim hundred As Integer = num \ 100  ' Get the hundreds.
        Dim remainder As Integer = num - 100 * hundred

        If hundred > 0 Then
            ' The hundreds digit reuses the 1 to 19 words, so hundred must stay below 20.
            Words_1_999 = Words_1_19(hundred) & " hundred "
        End If
        If remainder > 0 Then
            Words_1_999 = Words_1_999 & Words_1_99(remainder)
        End If

        ' Trim removes the trailing space left when the remainder is 0, e.g. 300 gives "three
        ' hundred".
        Return Trim$(Words_1_999)
    End Function
    ''' <summary>
    ''' Any num outside 1 to 19, such as 0, matches no case and returns Nothing, which concatenates
    ''' as an empty string.
    ''' </summary>
    Private Function Words_1_19(ByVal num As Integer) As String
        Dim str As String

        Select Case num
            Case 1 : str = "one"
            Case 2 : str = "two"
            Case 3 : str = "three"
            Case 4 : str = "four"
            Case 5 : str = "five"
            Case 6 : str = "six"
            Case 7 : str = "seven"
            Case 8 : str = "eight"
            Case 9 : str = "nine"
            Case 10 : str = "ten"
            Case 11 : str = "eleven"
            Case 12 : str = "twelve"
            Case 13 : str = "thirteen"
            Case 14 : str = "fourteen"
            Case 15 : str = "fifteen"
            Case 16 : str = "sixteen"
            Case 17 : str = "seventeen"
            Case 18 : str = "eighteen"
            Case 19 : str = "nineteen"
        End Select

        Return str
    End Function
    Private Function Words_1_99(ByVal num As Integer) As String
        Dim str As String
        Dim tens As Integer = num \ 10

        ' Values 1 to 19 are looked up directly; above that the tens word is followed by the units
        ' word.
        If tens <= 1 Then
            str = str & " " & Words_1_19(num)
        Else
            Select Case tens
                Case 2 : str = "twenty"
                Case 3 : str = "thirty"
                Case 4 : str = "forty"
                Case 5 : str = "fifty"
                Case 6 : str = "sixty"
                Case 7 : str = "seventy"
                Case 8 : str = "eighty"
                Case 9 : str = "ninety"
            End Select

            ' For 40 the units part is 0, so the result is "forty " and Trim drops the space.
            str = str & " " & Words_1_19(num - tens * 10)
        End If

        Return Trim(str)
    End Function
    ''' <summary>
    ''' Divides by each group size in turn, e.g. 1234567 gives "one million, two hundred thirty four
    ''' thousand, five hundred sixty seven"; each group count must be below 1000, so the scheme
    ''' covers values under 1,000,000,000.
    ''' </summary>
    Private Function Words_1_all(ByVal num As Double) As String
        Dim level As Integer
        Dim i As Integer
        Dim str As String
        Dim levels(5) As String
        Dim xLevels(5) As Double

        levels(1) = "million"
        xLevels(1) = 1000000
        levels(2) = "thousand"
        xLevels(2) = 1000
        levels(3) = ""
        xLevels(3) = 1


        For level = 1 To 3
            ' Groups that are zero are skipped, so 1000005 gives "one million, five" with no
            ' thousand part.
            If num >= xLevels(level) Then
                i = Int(num / xLevels(level))
                If Len(str) > 0 Then str = str & ", "
                str = str & Words_1_999(i) & " " & levels(level)
                num = num - i * xLevels(level)
            End If
        Next


        Return Trim(str)
    End Function

    Public Function Words_Money(ByVal num As Double, ByVal str1 As String, ByVal str2 As String) As String
        ' Int drops the fraction, so 12.5 gives 12 here and the 0.5 is spelled as hundredths
        ' below.
        Dim nums As Integer = Int(num)
        Dim read_num As String = Words_1_all(nums)
        Dim pais As Integer
        Dim read_pais As String
        ' Words_1_all returns an empty string for 0, so "zero" is put in its place.
        If Len(read_num) = 0 Then read_num = "zero"
        If read_num = "one" Then
            read_num = read_num & " " & str1
        Else
            read_num = read_num & " " & str1
        End If
        ' The fraction is scaled to hundredths and rounded, e.g. 12.5 gives 50, so the result
        ' reads "twelve dollars and fifty cents Only" with str1 "dollars" and str2 "cents".
        pais = CInt((num - nums) * 100)
        read_pais = Words_1_all(pais)
        If Len(read_pais) = 0 Then read_pais = "zero"
        If read_pais = "one" Then
            read_pais = read_pais & " " & str2
        Else
            read_pais = read_pais & " " & str2
        End If
        Words_Money = read_num & " and " & read_pais & " Only"
    End Function
End Class
