' Recordset wraps a SQL Server scrollable server-side cursor on a single connection and exposes
' the current row's columns by name, with ADO-style navigation. Open counts the rows by running
' the select as a subquery, declares and opens a cursor named crsr, and takes a table name from
' the text after FROM. Each Move method sends a FETCH, copies any returned row into the field
' collection through ExecuteFetch, and adjusts BOF, EOF and a 1-based position that is -1 whenever
' the cursor stands off the rows. Update and Delete act on the fetched row with WHERE CURRENT OF,
' so a successful Move must come first. Close and Dispose close and deallocate the cursor before
' closing the connection.
Option Explicit On 

Imports System.Data.SqlClient

''' <summary>
''' Every cursor statement goes through the one command cmd, so a transaction set through
''' Transaction covers all of them.
''' </summary>
Public Class Recordset
    Implements IDisposable

    Private mConnectionString As String
    Private mSelectString As String

    ''' <summary>
    ''' Close does nothing when the connection is not open, so calling Dispose after Close is
    ''' harmless.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Close(True)
    End Sub

    Public Property ConnectionString() As String
        Get
            Return mConnectionString
        End Get
        Set(ByVal Value As String)
            mConnectionString = Value
        End Set
    End Property

    Public Property SelectString() As String
        Get
            Return mSelectString
        End Get
        Set(ByVal Value As String)
            mSelectString = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds FieldItem objects keyed by column name, in insertion order, with 1-based indexes.
    ''' </summary>
    Private mFields As New Collection

    Default Public Property Fields(ByVal FieldName As String) As Object
        Get
            Dim f As FieldItem = CType(mFields(FieldName), FieldItem)
            Return f.FieldValue
        End Get
        Set(ByVal Value As Object)
            ' Removing a missing key raises an error, which is swallowed here, so the setter adds
            ' or replaces. A replaced field moves to the end, but ExecuteFetch rewrites every
            ' column in order, so after a fetch the order follows the select's columns again.
            Try
                mFields.Remove(FieldName)
            Catch
            End Try

            Dim f As New FieldItem()
            f.FieldName = FieldName
            f.FieldValue = Value
            mFields.Add(f, FieldName)
        End Set
    End Property

    ''' <summary>
    ''' The index is 1-based, as Update's loop from 1 to Count expects.
    ''' </summary>
    Public ReadOnly Property FieldNames(ByVal index As Integer) As String
        Get
            Dim f As FieldItem = CType(mFields(index), FieldItem)
            Return f.FieldName
        End Get
    End Property

    Private mEOF As Boolean

    Public ReadOnly Property EOF() As Boolean
        Get
            Return mEOF
        End Get
    End Property


    Private mBOF As Boolean

    Public ReadOnly Property BOF() As Boolean
        Get
            Return mBOF
        End Get
    End Property

    ''' <summary>
    ''' This is a 1-based row number, or -1 before the first row, after the last row, or after a
    ''' failed fetch.
    ''' </summary>
    Private mAbsolutePosition As Integer

    Public Property AbsolutePosition() As Integer
        Get
            Return mAbsolutePosition
        End Get

        Set(ByVal AbsolutePosition As Integer)
            ' Assigning here performs a fetch. If the row does not exist, the property reads -1
            ' rather than the assigned value.
            MoveAbsolute(AbsolutePosition)
        End Set
    End Property

    ''' <summary>
    ''' The count is set by Open and by Delete(True) only, so deletes without a refresh leave it
    ''' stale.
    ''' </summary>
    Private mRecordCount As Integer

    Public ReadOnly Property RecordCount() As Integer
        Get
            Return mRecordCount
        End Get
    End Property

    Public Sub Open(ByVal SelectString As String, ByVal ConnectionString As String)
        mSelectString = SelectString
        mConnectionString = ConnectionString

        Open()
    End Sub

    ''' <summary>
    ''' Keeps whatever ConnectionString was set before.
    ''' </summary>
    Public Sub Open(ByVal SelectString As String)
        mSelectString = SelectString

        Open()
    End Sub


    Private cnn As SqlClient.SqlConnection
    Private cmd As SqlClient.SqlCommand
    Private dr As SqlClient.SqlDataReader
    Private TableName As String

    Public Sub Open()
        cnn = New SqlClient.SqlConnection(mConnectionString)
        cmd = cnn.CreateCommand
        cnn.Open()
        ' The fields of an earlier select are not this one's.
        mFields.Clear()

        Try
            ' Wrapping the select as the derived table tbl means it must also be valid as a
            ' subquery.
            cmd.CommandText = "SELECT COUNT(*) FROM (" & mSelectString & ") tbl"
            mRecordCount = CInt(cmd.ExecuteScalar())

            ' SCROLL is what permits the FIRST, LAST, PRIOR, ABSOLUTE and RELATIVE fetches that
            ' the Move methods use.
            cmd.CommandText = "DECLARE crsr SCROLL CURSOR FOR " & mSelectString
            cmd.ExecuteNonQuery()

            cmd.CommandText = "OPEN crsr"
            cmd.ExecuteNonQuery()
        Catch
            ' A select that can't run leaves no connection open.
            cnn.Close()
            Throw
        End Try

        GetTableName()

        ' The cursor starts before the first row. For an empty result BOF and EOF are both True.
        mBOF = True
        mEOF = (mRecordCount = 0)
        mAbsolutePosition = -1
    End Sub

    Public Sub Close()
        Close(True)
    End Sub

    Private Sub Close(ByVal SuppressFinalize As Boolean)
        If IsOpen = False Then Return

        ' CLOSE and DEALLOCATE need the open connection, so they run before cnn.Close.
        cmd.CommandText = "CLOSE crsr"
        cmd.ExecuteNonQuery()

        cmd.CommandText = "DEALLOCATE crsr"
        cmd.ExecuteNonQuery()

        cmd.Dispose()
        cnn.Close()
        cnn.Dispose()

        If SuppressFinalize Then GC.SuppressFinalize(Me)
    End Sub

    Public ReadOnly Property IsOpen() As Boolean
        Get
            If cnn IsNot Nothing Then
                ' Any state other than these four, including Closed and Broken, counts as not
                ' open, so Close skips cursor cleanup.
                If cnn.State = ConnectionState.Open Or cnn.State = ConnectionState.Executing Or cnn.State = ConnectionState.Connecting Or cnn.State = ConnectionState.Fetching Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Get
    End Property


    Private Sub GetTableName()
        Dim match1 As System.Text.RegularExpressions.Match
        Dim match2 As System.Text.RegularExpressions.Match

        ' The update and delete target is the first whitespace-separated token after the first
        ' FROM: "SELECT a FROM dbo.T WHERE x=1" gives "dbo.T", as does a line break after dbo.T.
        Dim r1 As New System.Text.RegularExpressions.Regex("\s{1,}FROM\s{1,}", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Dim r2 As New System.Text.RegularExpressions.Regex("\S+")

        match1 = r1.Match(mSelectString)
        ' If no FROM matches, the failed match has Index 0 and Length 0, and the token becomes the
        ' select's first word. The first FROM is used even when it sits inside a subquery in the
        ' column list.
        match2 = r2.Match(mSelectString.Substring(match1.Index + match1.Length))

        ' Update and Delete insert this text into their statements as it stands.
        TableName = match2.Value
    End Sub

    Public Function MoveNext() As Boolean
        cmd.CommandText = "FETCH NEXT FROM crsr"

        If ExecuteFetch() Then
            ' After Open the position is -1 with BOF set, so the first row becomes 1. With 5 rows,
            ' a MoveNext on row 5 fails, sets EOF and resets the position to -1.
            If mBOF Then
                mAbsolutePosition = 1
            Else
                mAbsolutePosition = mAbsolutePosition + 1
            End If

            mEOF = False
            mBOF = False

            Return True
        Else
            mEOF = True
            mAbsolutePosition = -1

            Return False
        End If
    End Function

    Public Function MovePrevious() As Boolean
        cmd.CommandText = "FETCH PRIOR FROM crsr"

        If ExecuteFetch() Then
            ' From past the end the cursor lands on the last row. With 5 rows, MovePrevious after
            ' EOF gives position 5.
            If mEOF Then
                mAbsolutePosition = mRecordCount
            Else
                mAbsolutePosition = mAbsolutePosition - 1
            End If

            mEOF = False
            mBOF = False

            Return True
        Else
            mBOF = True
            mAbsolutePosition = -1

            Return False
        End If
    End Function

    Public Function MoveLast() As Boolean
        cmd.CommandText = "FETCH LAST FROM crsr"

        ' This fetch fails only when there are no rows. Then EOF is set and BOF keeps its value.
        If ExecuteFetch() Then
            mEOF = False
            mBOF = False

            mAbsolutePosition = mRecordCount

            Return True
        Else
            mEOF = True
            mAbsolutePosition = -1

            Return False
        End If
    End Function

    Public Function MoveFirst() As Boolean
        cmd.CommandText = "FETCH FIRST FROM crsr"

        ' This fetch fails only for an empty result, which sets BOF.
        If ExecuteFetch() Then
            mEOF = False
            mBOF = False

            mAbsolutePosition = 1

            Return True
        Else
            mBOF = True
            mAbsolutePosition = -1

            Return False
        End If
    End Function

    Public Function MoveAbsolute(ByVal AbsolutePosition As Integer) As Boolean
        cmd.CommandText = "FETCH ABSOLUTE " & CStr(AbsolutePosition) & " FROM crsr"

        If ExecuteFetch() Then
            mEOF = False
            mBOF = False

            ' A negative position counts back from the last row: -1 is row RecordCount.
            If AbsolutePosition < 0 Then AbsolutePosition = mRecordCount + 1 + AbsolutePosition
            mAbsolutePosition = AbsolutePosition

            Return True
        Else
            ' With 5 rows, ABSOLUTE 7 fails and sets EOF, while ABSOLUTE -7 or 0 fails and sets
            ' BOF. The RecordCount check keeps both flags True for an empty set. A failure inside
            ' the range leaves the flags and position unchanged.
            If AbsolutePosition > mRecordCount Then
                mEOF = True
                If mRecordCount > 0 Then mBOF = False
                mAbsolutePosition = -1
            ElseIf AbsolutePosition < -mRecordCount Or AbsolutePosition = 0 Then
                mBOF = True
                If mRecordCount > 0 Then mEOF = False
                mAbsolutePosition = -1
            End If

            Return False
        End If
    End Function

    Public Function MoveRelative(ByVal RelativePosition As Integer) As Boolean
        Dim RelativeAbsolutePosition As Integer

        RelativeAbsolutePosition = mAbsolutePosition + RelativePosition
        ' The +1 treats the before-first state as position 0. With BOF, MoveRelative(2) gives -1 +
        ' 2 + 1 = 2.
        If mAbsolutePosition = -1 Then RelativeAbsolutePosition = RelativeAbsolutePosition + 1
        ' Past the end the cursor stands after the last row, so the offset counts from RecordCount + 1.
        If mAbsolutePosition = -1 And mEOF And Not mBOF Then RelativeAbsolutePosition = mRecordCount + 1 + RelativePosition

        cmd.CommandText = "FETCH RELATIVE " & CStr(RelativePosition) & " FROM crsr"

        ' The target is worked out before the fetch. From row 3 of 5, MoveRelative(2) records 5.
        If ExecuteFetch() Then
            mEOF = False
            mBOF = False

            mAbsolutePosition = RelativeAbsolutePosition

            Return True
        Else
            ' From row 4 of 5, MoveRelative(3) targets 7, which is above 5, so EOF is set. Targets
            ' of 0 or below set BOF.
            If RelativeAbsolutePosition > mRecordCount Then
                mEOF = True
                If mRecordCount > 0 Then mBOF = False
                mAbsolutePosition = -1
            ElseIf RelativeAbsolutePosition <= 0 Then
                mBOF = True
                If mRecordCount > 0 Then mEOF = False
                mAbsolutePosition = -1
            End If

            Return False
        End If
    End Function

    Private Function ExecuteFetch() As Boolean
        ' On a failed read the fields keep the last row's values, because nothing is written to
        ' them.
        dr = cmd.ExecuteReader
        If Not dr.Read() Then
            dr.Close()
            Return False
        End If

        Dim i As Integer

        For i = 0 To dr.FieldCount - 1
            ' Columns go through the Fields setter. A repeated column name keeps only its last
            ' value, and NULL columns arrive as DBNull.
            Fields(dr.GetName(i)) = dr(i)
        Next i

        ' The reader must be closed before cmd runs again, since a connection without MARS allows
        ' only one open reader.
        dr.Close()
        Return True
    End Function

    Public Sub Update()
        Dim fieldAdded As Boolean = False
        ' Fields id and name on dbo.T produce "UPDATE dbo.T SET [id]=@p1, [name]=@p2 WHERE CURRENT
        ' OF crsr".
        Dim stm As String = "UPDATE " & TableName & " SET"
        Dim i As Integer

        cmd.Parameters.Clear()

        For i = 1 To mFields.Count
            ' Skipping rowstat leaves a gap in the numbering, such as @p1 and @p3, because names
            ' come from the collection index.
            If Me.FieldNames(i) = "rowstat" Then Continue For
            If fieldAdded Then stm &= ","
            Dim paramName As String = "@p" & CStr(i)
            stm &= " [" & Me.FieldNames(i).Replace("]", "]]") & "]=" & paramName
            Dim fld As Object = Fields(Me.FieldNames(i))
            ' A parameter whose value is Nothing is sent with no value, so Nothing becomes DBNull
            ' to write SQL NULL.
            If fld Is Nothing Then fld = DBNull.Value
            cmd.Parameters.Add(New SqlClient.SqlParameter(paramName, fld))
            fieldAdded = True
        Next i

        stm &= " WHERE CURRENT OF crsr"

        cmd.CommandText = stm
        Try
            cmd.ExecuteNonQuery()
        Finally
            ' Clearing the parameters here means later FETCH statements on cmd carry none.
            cmd.Parameters.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Turns a value into a SQL literal: NULL, a quoted string with its quotes doubled, an
    ''' invariant-culture date, 1 or 0 for a Boolean, or ToString for anything else.
    ''' </summary>
    Private Function GetValue(ByVal fld As Object) As String
        If fld Is Nothing OrElse TypeOf fld Is DBNull Then
            Return "NULL"
        ElseIf TypeOf fld Is String Then
            Return "'" & CStr(fld).Replace("'", "''") & "'"
        ElseIf TypeOf fld Is Date Then
            Return "'" & CDate(fld).ToString("MM/dd/yyyy HH\:mm\:ss", System.Globalization.CultureInfo.InvariantCulture) & "'"
        ElseIf TypeOf fld Is Boolean Then
            If fld = True Then Return "1" Else Return "0"
        Else
            Return fld.ToString
        End If
    End Function

    Public Sub Delete()
        Delete(False)
    End Sub

    Public Sub Delete(ByVal Refresh As Boolean)
        ' The position is saved first, because the moves that follow change mAbsolutePosition.
        Dim pos As Integer = Me.mAbsolutePosition

        cmd.CommandText = "DELETE " & TableName & " WHERE CURRENT OF crsr"

        ' A row that can't be deleted raises its error to the caller.
        cmd.ExecuteNonQuery()

        ' Reopening the cursor on this connection, inside any transaction set, recounts the rows and
        ' returns to the same position number, which now holds the row after the deleted one.
        If Refresh Then
            cmd.CommandText = "CLOSE crsr"
            cmd.ExecuteNonQuery()
            cmd.CommandText = "SELECT COUNT(*) FROM (" & mSelectString & ") tbl"
            mRecordCount = CInt(cmd.ExecuteScalar())
            cmd.CommandText = "OPEN crsr"
            cmd.ExecuteNonQuery()
            ' As after Open, the cursor stands before the first row.
            mBOF = True
            ' Deleting row 3 of 5 leaves 4 rows, and ABSOLUTE 3 lands on the former row 4.
            ' Deleting row 5 of 5 makes ABSOLUTE 5 fail, which sets EOF.
            MoveAbsolute(pos)
        Else
            ' A relative fetch of 0 rereads the cursor's current position while RecordCount keeps
            ' its old value.
            MoveRelative(0)
        End If
    End Sub

    Public ReadOnly Property Connection() As SqlClient.SqlConnection
        Get
            Return cnn
        End Get
    End Property

    ''' <summary>
    ''' The command must carry any transaction begun on Connection, or it cannot run while that
    ''' transaction is pending. cmd exists only after Open.
    ''' </summary>
    Public Property Transaction() As SqlClient.SqlTransaction
        Get
            Return cmd.Transaction
        End Get
        Set(ByVal Value As SqlClient.SqlTransaction)
            cmd.Transaction = Value
        End Set
    End Property

End Class


''' <summary>
''' Each FieldItem keeps its column name alongside the value, so FieldNames can return the name by
''' index.
''' </summary>
Friend Class FieldItem
    Public FieldName As String
    Public FieldValue As Object
End Class
