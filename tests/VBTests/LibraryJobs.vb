Namespace LibraryJobs

    ''' <summary>
    ''' Runs MyDBMSDLL's helper and message form inside the test process; the tests that query first
    ''' point a fresh DatabaseHelper at the local server through fnSetParam.
    ''' </summary>
    Public Class MyDBMSDLLRules

        <Fact>
        Public Sub SetUpAsTalmeRenItReadsTheLastSrNoAndDeletesTheRowsItsConditionNames()
            ' Both rows sit above 900000 and differ only in c001Type, so the delete below can be
            ' seen to pick one; Finally removes every row above 900000 even when an assertion
            ' fails.
            Db.Rows(Db.SLISM, "insert into S_ImageStorage (iSrNo, iINo, c001Type) values (@p0, 1, 'N'), (@p1, 1, 'Q')", 900001, 900002)
            Try
                Dim helper As New MyDBMSDLL.DatabaseHelper
                ' The tests reach the server on this machine, where TalmeRen.exe.config names another.
                helper.fnSetParam(TalmeRen.Variables.AppPath, "localhost", TalmeRen.Variables.DbName, TalmeRen.Variables.DSNName)
                ' TalmeRen's own connections go to the server that its setting names.
                Assert.Equal(TalmeRen.Variables.ServarName, TalmeRen.Variables.conn.DataSource)
                ' 900002 is expected only while no other row in S_ImageStorage has a higher iSrNo.
                Assert.Equal("900002", helper.fnGetValue("Select Max(iSrNo) from S_ImageStorage"))
                ' The argument holds the table and its where clause together; only the Q row
                ' matches, and Single throws unless exactly 900001 remains.
                helper.fnDeleteRecords("S_ImageStorage where c001Type = 'Q' and iSrNo > 900000")
                Assert.Equal(900001, Db.Rows(Db.SLISM, "select iSrNo from S_ImageStorage where iSrNo > 900000").Single()(0))
            Finally
                Db.Rows(Db.SLISM, "delete from S_ImageStorage where iSrNo > @p0", 900000)
            End Try
        End Sub

        <Fact>
        Public Sub BackUpDataBaseCopiesSlismIntoAFolderItMakes()
            ' The Backup folder does not exist yet, so the backup call must create it before
            ' writing SLISM.bak.
            Dim folder As String = IO.Path.Combine(Gui.NewWorkDir(), "Backup")
            Dim helper As New MyDBMSDLL.DatabaseHelper
            helper.fnSetParam(CurDir(), "localhost", "SLISM", "1")
            helper.fnBackUpDataBase(folder, "SLISM")
            Assert.Equal(IO.File.ReadAllBytes(Db.SlismFile()), IO.File.ReadAllBytes(IO.Path.Combine(folder, "SLISM.bak")))
        End Sub

        <Fact>
        Public Sub FailedBackUpShowsCantBackupDataAndLeavesTheConnectionClosed()
            Dim folder As String = Gui.NewWorkDir()
            ' A folder in the backup file's place makes BACKUP DATABASE fail.
            IO.Directory.CreateDirectory(IO.Path.Combine(folder, "SLISM.bak"))
            Dim helper As New MyDBMSDLL.DatabaseHelper
            helper.fnSetParam(CurDir(), "localhost", "SLISM", "1")
            ' The error box blocks this thread, so its answer starts on a background thread first;
            ' Join then confirms the box was shown and dismissed within five seconds.
            Dim answering = Gui.AnswerLater("Can not Backup Data", "Return")
            helper.fnBackUpDataBase(folder, "SLISM")
            Assert.True(answering.Join(5000))
            ' Afterwards the same helper still connects and returns 1.
            Assert.Equal("1", helper.fnGetValue("Select 1"))
        End Sub

        <Fact>
        Public Sub GetValueGivesEmptyTextForNoRowAndForNullThroughAWholeConnectionString()
            Dim helper As New MyDBMSDLL.DatabaseHelper
            ' Only the fourth parameter is given, here a whole connection string.
            helper.fnSetParam("", "", "", Db.SLISM)
            ' No row, and an aggregate whose one row holds NULL, both give empty text.
            Assert.Equal("", helper.fnGetValue("Select iSrNo from S_ImageStorage where iSrNo = -1"))
            Assert.Equal("", helper.fnGetValue("Select Max(iSrNo) from S_ImageStorage where iSrNo = -1"))
        End Sub

        <Fact>
        Public Sub ClearAllEmptiesTheFormsOwnTextAndComboBoxesOnly()
            ' The expected texts show that only the form's direct TextBox and ComboBox are
            ' emptied, not the label and not the box nested in the panel.
            Dim f As New Form, box As New TextBox With {.Text = "a"}, combo As New ComboBox With {.Text = "b"}
            Dim caption As New Label With {.Text = "c"}, panel As New Panel, inner As New TextBox With {.Text = "d"}
            panel.Controls.Add(inner)
            f.Controls.AddRange(New Control() {box, combo, caption, panel})
            Call New MyDBMSDLL.DatabaseHelper().fnClearAll(f)
            Assert.Equal(New String() {"", "", "c", "d"}, New String() {box.Text, combo.Text, caption.Text, inner.Text})
        End Sub

        <Fact>
        Public Sub MessageBoxClosesOnEnterOnly()
            ' Press invokes the protected OnKeyDown by reflection, so no display or focus is
            ' involved.
            Dim f As New MyDBMSDLL.frmMessageBox
            f.Show()
            Gui.Press(f, New KeyEventArgs(Keys.Escape), "OnKeyDown")
            Assert.True(f.Visible)
            Gui.Press(f, New KeyEventArgs(Keys.Enter), "OnKeyDown")
            Assert.False(f.Visible)
        End Sub

        <Fact>
        Public Sub WordsMoneyReadsUnitsAndFraction()
            Dim db As New MyDBMSDLL.DatabaseHelper
            ' 1234.56 gives 1234 units and 56 of the fraction; 1000005 skips its empty thousands
            ' group.
            Assert.Equal("one thousand, two hundred thirty four Rupees and fifty six Paise Only", db.Words_Money(1234.56, "Rupees", "Paise"))
            Assert.Equal("zero Rupees and zero Paise Only", db.Words_Money(0, "Rupees", "Paise"))
            Assert.Equal("one million, five Rupees and zero Paise Only", db.Words_Money(1000005, "Rupees", "Paise"))
        End Sub
    End Class

    ''' <summary>Each test gets its own table RsTest in SLISM with rows 1 to 3, dropped afterwards.</summary>
    Public Class RecordsetRules
        Implements IDisposable

        ''' <summary>
        ''' Ordered by id, so position n holds id n.
        ''' </summary>
        Private Const AllRows As String = "SELECT id, name, flag, amount, dt FROM RsTest ORDER BY id"
        ''' <summary>
        ''' xUnit makes a new instance per test, so each test gets its own Recordset and table.
        ''' </summary>
        Private ReadOnly rs As New Recordset.Recordset

        Public Sub New()
            ' Dropping a leftover RsTest first lets a run follow one that failed before Dispose.
            Db.Rows(Db.SLISM, "DROP TABLE IF EXISTS RsTest; CREATE TABLE RsTest (id int, name varchar(20), flag bit, amount float, dt datetime)")
            Db.Rows(Db.SLISM, "INSERT INTO RsTest VALUES (1, 'one', 1, 1.5, @p0), (2, 'two', 0, 2.5, @p0), (3, 'three', 0, 3.5, @p0)", #1/2/2020#)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' The drop sits in Finally so the table goes even if Close throws; this Close may
            ' follow one the test already made.
            Try
                rs.Close()
            Finally
                Db.Rows(Db.SLISM, "DROP TABLE RsTest")
            End Try
        End Sub

        Private Function Names() As String
            ' Reads over its own connection, so it shows what the table holds, not the recordset's
            ' buffer.
            Return String.Join(",", Db.Rows(Db.SLISM, "SELECT name FROM RsTest ORDER BY id").Select(Function(r) r(0)))
        End Function

        Private Sub AtRow(ByVal position As Integer, ByVal id As Integer)
            Assert.Equal(New Object() {position, id}, New Object() {rs.AbsolutePosition, rs("id")})
            Assert.False(rs.BOF Or rs.EOF)
        End Sub

        Private Sub OffRows(ByVal bof As Boolean, ByVal eof As Boolean)
            Assert.Equal(New Object() {-1, bof, eof}, New Object() {rs.AbsolutePosition, rs.BOF, rs.EOF})
        End Sub

        <Fact>
        Public Sub OpenCountsTheRowsAndStandsBeforeTheFirstAndAnEmptyResultIsBothEnds()
            rs.Open(AllRows, Db.SLISM)
            Assert.Equal(3, rs.RecordCount)
            OffRows(True, False)
            rs.Close()
            ' Given the select alone after Close, Open is expected to reuse the earlier connection
            ' string.
            rs.Open("SELECT id FROM RsTest WHERE id > 3")
            Assert.Equal(0, rs.RecordCount)
            OffRows(True, True)
            ' Or, not OrElse, so every move is tried; each must fail and leave both flags set.
            Assert.False(rs.MoveNext() Or rs.MovePrevious() Or rs.MoveFirst() Or rs.MoveLast() Or rs.MoveAbsolute(1) Or rs.MoveRelative(1))
            OffRows(True, True)
            rs.Close()
            ' A select that can't run leaves nothing open.
            Assert.ThrowsAny(Of SqlClient.SqlException)(Sub() rs.Open("SELECT id FROM NoSuchTable"))
            Assert.False(rs.IsOpen)
        End Sub

        <Fact>
        Public Sub MoveNextAndPreviousCrossBothEndsAndFirstAndLastJump()
            rs.Open(AllRows, Db.SLISM)
            For i As Integer = 1 To 3
                Assert.True(rs.MoveNext())
                AtRow(i, i)
            Next
            ' A fourth MoveNext falls onto EOF; MovePrevious from there returns to row 3.
            Assert.False(rs.MoveNext())
            OffRows(False, True)
            Assert.True(rs.MovePrevious())
            AtRow(3, 3)
            rs.MovePrevious()
            rs.MovePrevious()
            Assert.False(rs.MovePrevious())
            OffRows(True, False)
            rs.MoveNext()
            AtRow(1, 1)
            Assert.True(rs.MoveLast())
            AtRow(3, 3)
            Assert.True(rs.MoveFirst())
            AtRow(1, 1)
        End Sub

        <Fact>
        Public Sub MoveAbsoluteAndRelativeCountFromEitherEndAndStopPastThem()
            rs.Open(AllRows, Db.SLISM)
            ' Before the first row counts as position 0, so a relative 2 lands on row 2.
            Assert.True(rs.MoveRelative(2))
            AtRow(2, 2)
            rs.AbsolutePosition = 3
            AtRow(3, 3)
            ' Negative positions count from the end: with 3 rows, -3 is row 1.
            Assert.True(rs.MoveAbsolute(-3))
            AtRow(1, 1)
            ' 4 is past the last row, so the move fails onto EOF; -1 from there reaches row 3.
            Assert.False(rs.MoveAbsolute(4))
            OffRows(False, True)
            Assert.True(rs.MoveRelative(-1))
            AtRow(3, 3)
            ' From row 3 a relative -3 reaches position 0 and absolute -4 lies before row 1; both
            ' fail onto BOF.
            Assert.False(rs.MoveRelative(-3))
            OffRows(True, False)
            Assert.False(rs.MoveAbsolute(-4))
            OffRows(True, False)
            rs.MoveAbsolute(2)
            ' From row 2, +2 is position 4, past the end.
            Assert.False(rs.MoveRelative(2))
            OffRows(False, True)
            Assert.False(rs.MoveAbsolute(0))
            OffRows(True, False)
        End Sub

        <Fact>
        Public Sub FieldsReadTheRowsTypesByAnyCaseAndTakeNewValues()
            rs.Open(AllRows, Db.SLISM)
            rs.MoveFirst()
            ' Names match in any case; bit, float and datetime come back as Boolean, Double and
            ' Date.
            Assert.Equal(New Object() {1, "one", True, 1.5, #1/2/2020#}, {rs("ID"), rs("Name"), rs("flag"), rs("amount"), rs("dt")})
            rs("name") = "uno"
            Assert.Equal("uno", rs("NAME"))
            Assert.ThrowsAny(Of Exception)(Function() rs("nothere"))
        End Sub

        <Fact>
        Public Sub UpdateWritesTheCurrentRowOnlyAndFetchingGoesOn()
            ' Lower case with a line break and tab before order by, which Update must still
            ' handle.
            rs.Open("select id, name, flag, amount, dt from RsTest" & vbCrLf & vbTab & "order by id", Db.SLISM)
            rs.MoveAbsolute(2)
            rs("name") = "deux"
            rs("flag") = True
            ' Nothing is written as NULL.
            rs("amount") = Nothing
            rs("dt") = #3/4/2021 5:06:07 AM#
            rs.Update()
            Assert.Equal(New Object() {"deux", True, DBNull.Value, #3/4/2021 5:06:07 AM#}, Db.Rows(Db.SLISM, "select name, flag, amount, dt from RsTest where id = 2")(0))
            ' Only row 2 changed, and fetching still moves on to row 3.
            Assert.Equal("one,deux,three", Names())
            Assert.True(rs.MoveNext())
            AtRow(3, 3)
            rs.Close()
            ' Opened again on fewer columns, Update writes those alone.
            rs.Open("SELECT id, name FROM RsTest WHERE id = 1")
            rs.MoveFirst()
            rs("name") = "uno"
            rs.Update()
            ' flag and amount keep their inserted values, as this recordset did not select them.
            Assert.Equal(New Object() {"uno", True, 1.5}, Db.Rows(Db.SLISM, "select name, flag, amount from RsTest where id = 1")(0))
        End Sub

        <Fact>
        Public Sub DeleteKeepsCountAndPositionWhileRefreshRecountsAndShowsTheNextRow()
            rs.Open(AllRows, Db.SLISM)
            rs.MoveAbsolute(2)
            rs.Delete()
            Assert.Equal("one,three", Names())
            ' Plain Delete removes the row but keeps the count of 3 and position 2.
            Assert.Equal({3, 2}, {rs.RecordCount, rs.AbsolutePosition})
            rs.MoveFirst()
            ' Delete(True) refreshes: one row remains, so position 1 now shows id 3, and the next
            ' delete leaves an empty result.
            rs.Delete(True)
            Assert.Equal("three", Names())
            Assert.Equal(1, rs.RecordCount)
            AtRow(1, 3)
            rs.Delete(True)
            Assert.Equal(0, rs.RecordCount)
            OffRows(True, True)
            ' With no row left to delete, Delete fails aloud.
            Assert.ThrowsAny(Of SqlClient.SqlException)(Sub() rs.Delete())
        End Sub

        <Fact>
        Public Sub ChangesInARolledBackTransactionAreGone()
            rs.Open(AllRows, Db.SLISM)
            ' The transaction comes from the recordset's own connection and is handed back to it,
            ' so Update and Delete run inside it.
            Dim tx = rs.Connection.BeginTransaction()
            rs.Transaction = tx
            rs.MoveFirst()
            rs("name") = "changed"
            rs.Update()
            rs.MoveNext()
            rs.Delete(True)
            ' The refresh reopens the cursor inside the transaction, which sees the row gone.
            Assert.Equal(2, rs.RecordCount)
            ' Row id 2 is gone, so position 2 shows id 3; Rollback then brings back both that row
            ' and the old name.
            AtRow(2, 3)
            tx.Rollback()
            Assert.Equal("one,two,three", Names())
        End Sub

        <Fact>
        Public Sub CloseAndDisposeEndTheConnectionAndMayBeRepeated()
            rs.Open(AllRows, Db.SLISM)
            Dim cn = rs.Connection
            rs.Close()
            ' A second Close raises nothing, and the connection taken before it ends closed;
            ' disposing through Using does the same.
            rs.Close()
            Assert.False(rs.IsOpen)
            Assert.Equal(ConnectionState.Closed, cn.State)
            Using again As New Recordset.Recordset
                again.Open(AllRows, Db.SLISM)
                cn = again.Connection
                Assert.True(again.MoveLast())
            End Using
            Assert.Equal(ConnectionState.Closed, cn.State)
        End Sub
    End Class
End Namespace
