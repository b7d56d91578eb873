' Holds application-wide state that forms and routines share: folder paths taken from the working
' directory, SQL Server connection strings and connection objects, single dialog form instances,
' and flags, indexes and message texts that forms set and read. Fields initialize in declaration
' order when the module is first used, so each connection takes ServarName and DbName as they
' stand at that moment.
Imports System.Data.SqlClient
Imports MyDBMSDLL
Module Variables

    ''' <summary>
    ''' CurDir is read once when the module loads, so if the working directory changes later,
    ''' AppPath keeps the old value.
    ''' </summary>
    Public AppPath As String = CurDir()
    ''' <summary>
    ''' A working directory X gives X\PDF\, ending in a backslash, so a file name can be appended
    ''' directly.
    ''' </summary>
    Public pfdFileSavePath As String = CurDir() & "\PDF\"
    Public ServarName As String = My.Settings.ServarName
    Public DbName As String = "SLISM"
    Public iGlobleKeyTypeNo As Integer = 1
    ''' <summary>
    ''' fnShowReport1 and fnShowReport2 keep the report file's own connection while this trims to
    ''' "1", and apply the ReportConnect setting otherwise.
    ''' </summary>
    Public DSNName As String = "1"
    ''' <summary>
    ''' Built once from ServarName (the server that TalmeRen.exe.config names) and DbName when the
    ''' module loads. Changing those fields later does not alter this string or the connections
    ''' below. Uses Windows authentication, so it carries no user name or password.
    ''' </summary>
    Public StrConnString As String = "data source=" & ServarName & ";packet size=4096;integrated security=SSPI;initial catalog = '" & DbName & "' ;persist security info=False"
    ''' <summary>
    ''' Targets the master catalog instead of DbName, so this connection does not depend on that
    ''' database.
    ''' </summary>
    Public InitConn As New SqlConnection("data source=" & ServarName & ";packet size=4096;integrated security=SSPI;initial catalog = 'master' ;persist security info=False")
    ''' <summary>
    ''' Three connections share one string. Without multiple active result sets, a connection serves
    ''' one open data reader at a time, so separate connections let dreader and dreader1 be open
    ''' together.
    ''' </summary>
    Public conn As New SqlConnection(StrConnString)
    Public conn1 As New SqlConnection(StrConnString)
    Public conn2 As New SqlConnection(StrConnString)
    Public dreader As SqlDataReader
    Public dreader1 As SqlDataReader
    Public MyDatabase As New DatabaseHelper()
    Public frmMesageBoxT As New frmMessageBox
    Public frmInputBoxT As New frmMessageBoxIn
    Public _DateValue As New DateTimePicker
    Public iBarCodeScaleindexFromSetting As Integer
  

    Public strBarcodeSelecttion As String = ""
    Public bLoginFromFlag As Boolean = False
    Public bMessgeBoxYesNo As Boolean = False
    Public bAdminMasterEnter As Boolean = False
    Public bfrmUpdatedeletePassward As Boolean = False
    Public bEnterKeyPress As Boolean = False
    Public bExitLoop As Boolean
    Public bSubInsert As Boolean
    Public iInputBoxChiceGlob As Integer = 0

    Public iReportIndex As Integer = 0
    Public iMessgeBoxIndex As Integer = 1
    Public strLastBackupStringWithDateTime As String
    Public iItemNoT As Integer
    Public iItemSubNoT As Integer
    Public iItemNoIndex As Integer 
    Public iItemGroupMaster As Integer
    Public iUserGNoT As Integer
    Public nSrJVInsert As Integer
    Public iSrNo123 As Integer
    Public strBarCodeName As String = ""
    Public Const _strDeleted As String = "Delete Data Successfully."
    Public Const _strUpdated As String = "Update Data Successfully."
    Public Const _strSaveed As String = "Save Data Successfully."
    Public Const _stradded As String = " Now Add Data."
    Public Const _strNameEnter As String = "No or Name allready Entered."

    Public strc001WOnOff As String = ""
    Public iWindexForWScale As Integer = 0
    Public iComNoforWScale As Integer = 0


    Public fGetLastGRate As Double

    Public strReportsPath1, strSelectionFor1, strMenuNameLbl, strReportsTableName As String

    Public strReportsTitle11 As String = ""
    Public strUserLoginName As String = "admin"
    Public strUserDesignation As String = ""
    Public strAttachDataFolder As String = ""

End Module
