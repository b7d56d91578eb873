''' <summary>
''' Checks TalmeRen's helpers and dialog forms inside the test process: QR image sizes and refusals,
''' the report's connection fallback, image resizing, list sorting, the choice box's key filter and
''' the keys of the two message forms. Forms are driven through Press, which invokes their protected
''' handlers by reflection. Their answers are read from shared fields in TalmeRen.Variables, so a
''' test sees whatever earlier code left there. The report test swaps the console and two global
''' settings, and restores the console and DSNName in Finally.
''' </summary>
Public Class TalmeRenRules

    <Fact>
    Public Sub GenerateBarcodeGivesOnePixelAModuleAtVersion1AndIRNTwoAtVersion6()
        Dim label As Bitmap = TalmeRen._Function.GenerateBarcode("AB12")
        Assert.Equal(New Size(21, 21), label.Size)
        Dim irn As Bitmap = TalmeRen._Function.GenerateBarcodeIRN("some e-invoice text")
        Assert.Equal(New Size(82, 82), irn.Size)
    End Sub

    <Fact>
    Public Sub GenerateBarcodeRefusesEmptyInputAndTextOutsideAlphanumeric()
        Dim before As Bitmap = TalmeRen._Function.GenerateBarcode("AB12")
        Dim answering = Gui.AnswerLater("Data Error", "Return")
        ' Empty input brings up a Data Error box, answered from a background thread, and returns
        ' the very Bitmap made last.
        Assert.Same(before, TalmeRen._Function.GenerateBarcode(""))
        answering.Join()
        answering = Gui.AnswerLater("TalmeRen", "Return")
        ' Text that can't be encoded gives no image, not the last one made.
        Assert.Null(TalmeRen._Function.GenerateBarcode("lower case"))
        answering.Join()
    End Sub

    <Fact>
    Public Sub ReportWithoutItsOwnConnectionTakesTheConfiguredOne()
        Dim report As New AxCrystal.AxCrystalReport
        report.EndInit()
        Dim output As New IO.StringWriter, console As IO.TextWriter = System.Console.Out
        ' With DSNName 0 and a report that has no connection of its own, fnShowReport2 takes the
        ' ReportConnect setting; the connect line written to the console is captured here.
        TalmeRen.Variables.DSNName = "0"
        TalmeRen.My.MySettings.Default("ReportConnect") = "driver={SQL Server};server=localhost;database=SLISM;Trusted_Connection=Yes;dsn="
        System.Console.SetOut(output)
        Try
            TalmeRen._Function.fnShowReport2("Reports\ItemBarCodeQr.rpt", "", report)
        Finally
            System.Console.SetOut(console)
            TalmeRen.Variables.DSNName = "1"
        End Try
        Assert.Contains("connect=driver={SQL Server};server=localhost;database=SLISM;Trusted_Connection=Yes;dsn=", output.ToString())
    End Sub

    <Fact>
    Public Sub ResizeImageKeepsAspectInsideTheBoxUnlessAskedNot()
        Dim src As New Bitmap(400, 200)
        ' 400 by 200 fitted into a 100 box scales by a quarter, to 100 by 50; passing False
        ' stretches it to fill the box.
        Assert.Equal(New Size(100, 50), TalmeRen._Function.ResizeImage(src, New Size(100, 100)).Size)
        Assert.Equal(New Size(100, 100), TalmeRen._Function.ResizeImage(src, New Size(100, 100), False).Size)
    End Sub

    <Fact>
    Public Sub ListViewItemComparerOrdersNumbersDatesAndText()
        ' Both compare the second cell, index 1; descending reverses every result.
        Dim asc As New TalmeRen.ListViewItemComparer(1, SortOrder.Ascending)
        Dim desc As New TalmeRen.ListViewItemComparer(1, SortOrder.Descending)
        Dim row = Function(cell As String) New ListViewItem(New String() {"x", cell})
        ' As numbers 9 < 10, though as text "10" < "9".
        Assert.True(asc.Compare(row("9"), row("10")) < 0)
        Assert.True(desc.Compare(row("9"), row("10")) > 0)
        Assert.True(asc.Compare(row("2020-02-01"), row("2019-12-31")) > 0)
        Assert.True(desc.Compare(row("2020-02-01"), row("2019-12-31")) < 0)
        Assert.True(asc.Compare(row("apple"), row("pear")) < 0)
        Assert.True(desc.Compare(row("apple"), row("pear")) > 0)
        ' A row without that cell compares as empty text.
        Assert.True(asc.Compare(New ListViewItem("only"), row("a")) < 0)
    End Sub

    ''' <summary>
    ''' Sets the text and caret, sends the key through OnKeyPress and returns Handled, which is True
    ''' when the box refuses the key.
    ''' </summary>
    Private Shared Function Refused(ByVal box As TextBox, ByVal text As String, ByVal caret As Integer, ByVal ch As Char) As Boolean
        box.Text = text
        box.SelectionStart = caret
        Dim e As New KeyPressEventArgs(ch)
        Press(box, e, "OnKeyPress")
        Return e.Handled
    End Function

    <Fact>
    Public Sub ChoiceBoxKeepsOnlyKeysThatLeaveANumber()
        Dim f As New TalmeRen.frmMessageBoxIn
        Dim box As TextBox = f.txtChoice
        Assert.False(Refused(box, "1", 1, "5"c))
        Assert.True(Refused(box, "1", 1, "a"c))
        ' A dot is taken once, a minus only at the start of text that has none, and Backspace
        ' always.
        Assert.False(Refused(box, "12", 2, "."c))
        Assert.True(Refused(box, "1.5", 3, "."c))
        Assert.False(Refused(box, "5", 0, "-"c))
        Assert.True(Refused(box, "5", 1, "-"c))
        Assert.True(Refused(box, "-5", 0, "-"c))
        Assert.False(Refused(box, "5", 1, ControlChars.Back))
    End Sub

    <Fact>
    Public Sub ChoiceDialogEnterGivesTheNumberAndEscapeOrCancelGivesZero()
        Dim f As New TalmeRen.frmMessageBoxIn
        f.txtChoice.Text = "3"
        ' Enter stores the typed number in iInputBoxChiceGlob; Escape stores 0 even with 3 typed.
        Press(f, New KeyEventArgs(Keys.Enter), "OnKeyDown")
        Assert.Equal(3, TalmeRen.Variables.iInputBoxChiceGlob)
        f = New TalmeRen.frmMessageBoxIn
        f.txtChoice.Text = "3"
        Press(f, New KeyEventArgs(Keys.Escape), "OnKeyDown")
        Assert.Equal(0, TalmeRen.Variables.iInputBoxChiceGlob)
        f = New TalmeRen.frmMessageBoxIn
        f.txtChoice.Text = "4"
        ' The OK and Cancel buttons answer as Enter and Escape do.
        Press(f.btnOK, EventArgs.Empty, "OnClick")
        Assert.Equal(4, TalmeRen.Variables.iInputBoxChiceGlob)
        Press(f.btnCancel, EventArgs.Empty, "OnClick")
        Assert.Equal(0, TalmeRen.Variables.iInputBoxChiceGlob)
    End Sub

    <Fact>
    Public Sub MessageBoxEnterAnswersYesAndEscapeNoUnlessIndexIsOne()
        Dim f As New TalmeRen.frmMessageBox
        TalmeRen.Variables.iMessgeBoxIndex = 2
        ' With index 2, Escape answers No and resets the index to 1; Enter answers Yes.
        Press(f, New KeyEventArgs(Keys.Escape), "OnKeyDown")
        Assert.False(TalmeRen.Variables.bMessgeBoxYesNo)
        Assert.Equal(1, TalmeRen.Variables.iMessgeBoxIndex)
        f = New TalmeRen.frmMessageBox
        TalmeRen.Variables.iMessgeBoxIndex = 2
        Press(f, New KeyEventArgs(Keys.Enter), "OnKeyDown")
        Assert.True(TalmeRen.Variables.bMessgeBoxYesNo)
    End Sub
End Class
