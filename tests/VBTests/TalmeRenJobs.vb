''' <summary>TalmeRen run as its users run it, against SLISM through the SQL Server stand-in.</summary>
Public Class TalmeRenJobs

    ''' <summary>
    ''' Remarks and image of each row of one type, in iSrNo order, so tests can check the order in
    ''' which rows were stored.
    ''' </summary>
    Private Shared Function Stored(ByVal type As String) As List(Of Object())
        Return Rows(SLISM, "select c050Remarks, gImage from S_ImageStorage where c001Type = @p0 order by iSrNo", type)
    End Function

    ''' <summary>A QR image of one pixel square a module at scale 1 (version 1: 21 modules) or two at scale 2 (version 6: 41).</summary>
    Private Shared Sub AssertQrJpeg(ByVal stored As Object, ByVal side As Integer)
        Dim bytes As Byte() = DirectCast(stored, Byte())
        ' FF D8 is the JPEG start-of-image marker; the decoded size then gives the pixel side.
        Assert.Equal(New Byte() {&HFF, &HD8}, bytes.Take(2).ToArray())
        Using img As Image = Image.FromStream(New IO.MemoryStream(bytes))
            Assert.Equal(New Size(side, side), img.Size)
        End Using
    End Sub

    <Fact>
    Public Sub LabelPrintStoresBlankAndCodeRowsThenShowsTheChosenReport()
        ' This old N row is missing from the list expected below, so the run must clear earlier N
        ' rows before storing.
        Rows(SLISM, "insert into S_ImageStorage(iSrNo, iINo, c001Type, c050Remarks) values(900, 1, 'N', 'old')")
        Dim wd As String = NewWorkDir()
        Dim output As String = RunProgram("TalmeRen.exe", """AB12-CD*34-"" 2", wd, "TalmeRen", "Return", "InputBox", "BackSpace 2 Return", "QrCode Print Option", "")
        Dim n = Stored("N")
        ' Two blank rows numbered 1 and 2, stored without an image, come before the codes, and
        ' CD*34 is stored without its asterisk though the selection keeps it.
        Assert.Equal(New String() {"1", "2", "AB12", "CD34"}, n.Select(Function(r) CStr(r(0))).ToArray())
        Assert.True(IsDBNull(n(0)(1)) And IsDBNull(n(1)(1)))
        AssertQrJpeg(n(2)(1), 21)
        AssertQrJpeg(n(3)(1), 21)
        Assert.Contains("file=" & wd & "\Reports\ItemBarCodeQr1.rpt | selection= ({S_BCodeItem.c015BNo} = '' and {S_BCodeItem.c001SYN} ='N' )  or  ({S_BCodeItem.c015BNo} = 'AB12' and {S_BCodeItem.c001SYN} ='N')  or  ({S_BCodeItem.c015BNo} = 'CD*34'", output)
    End Sub

    <Fact>
    Public Sub LabelPrintCodeOfOnlyAsterisksJoinsTheSelectionWithoutImage()
        ' The all-asterisk part stores no row yet still joins the selection.
        Dim output As String = RunProgram("TalmeRen.exe", """***-AB12"" 0", NewWorkDir(), "TalmeRen", "Return", "InputBox", "BackSpace 4 Return", "QrCode Print Option", "")
        Assert.Equal(New String() {"AB12"}, Stored("N").Select(Function(r) CStr(r(0))).ToArray())
        Assert.Contains("\Reports\ItemBarCodeQr3.rpt | selection= ({S_BCodeItem.c015BNo} = '***' and {S_BCodeItem.c001SYN} ='N')  or  ({S_BCodeItem.c015BNo} = 'AB12'", output)
    End Sub

    <Fact>
    Public Sub LabelPrintEscapeShowsNoReportAndNoDashStoresNothing()
        ' Escape at the input box ends the run without the report line in the output.
        Assert.DoesNotContain("Crystal report", RunProgram("TalmeRen.exe", """AB12-"" 0", NewWorkDir(), "TalmeRen", "Return", "InputBox", "Escape", "QrCode Print Option", ""))
        ' This run stores nothing, so only the AB12 row from the run before remains.
        RunProgram("TalmeRen.exe", "NODASH 1", NewWorkDir(), "QrCode Print Option", "")
        Assert.Equal(New String() {"AB12"}, Stored("N").Select(Function(r) CStr(r(0))).ToArray())
        ' No argument at all: "Not", and the program ends.
        RunProgram("TalmeRen.exe", "", NewWorkDir(), "TalmeRen", "Return")
    End Sub

    <Fact>
    Public Sub EInvoiceStoresOneQRowAndEnds()
        Dim before As Integer = Stored("Q").Count
        ' Only the text before the first dash, INV001, becomes the Q row's remarks.
        RunProgram("TalmeRen.exe", """INV001-some e-invoice text""", NewWorkDir(), "TalmeRen", "Return")
        Dim q = Stored("Q")
        Assert.Equal(before + 1, q.Count)
        Assert.Equal("INV001", q.Last()(0))
        ' An e-invoice image is 82 pixels square, against 21 for a label.
        AssertQrJpeg(q.Last()(1), 82)
        ' Without a dash nothing is stored and the form stays open.
        RunProgram("TalmeRen.exe", "NODASH", NewWorkDir(), "frmIRNQRCode", "")
        Assert.Equal(before + 1, Stored("Q").Count)
    End Sub
End Class
