''' <summary>
''' Asks for a positive number and returns it in the shared iInputBoxChiceGlob, where 0 means
''' cancelled. The text box starts at 1, and a keystroke filter rejects characters that would make
''' the text non-numeric. OK, Enter or Escape store the result and close the form. Enter is checked
''' both in the text box and in the form's own key handler.
''' </summary>
Public Class frmMessageBoxIn
    Dim strLblChoise As String = ""
    Dim iMaxLimitNo As Integer

    Private Sub frmMessageBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtChoice.Text = 1
        txtChoice.Focus()
        txtChoice.Select()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Val reads only the leading numeric part of the text. OK stores it even when it is 0 or
        ' negative, whereas Enter requires a value above zero.
        iInputBoxChiceGlob = Val(txtChoice.Text)
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        iInputBoxChiceGlob = 0
        Me.Close()
    End Sub

    Private Sub txtChoice_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtChoice.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Enter with a value of zero or below, such as "-2" or empty text, keeps focus in the
            ' box instead of closing.
            If Val(txtChoice.Text) > 0 Then
                btnOK_Click(sender, e)
            Else
                txtChoice.Focus()
            End If
        End If
    End Sub

    Private Sub txtChoice_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtChoice.KeyPress
        Dim tb As TextBox = DirectCast(sender, TextBox)
        ' The digit test appends the key to the end of the text whatever the caret position, and
        ' it rejects the key if the result would no longer parse as a number.
        If (IsNumeric(e.KeyChar) And (Not e.KeyChar = "-")) Then
            e.Handled = Not IsNumeric(tb.Text & e.KeyChar)
        ElseIf (e.KeyChar = ".") Then
            ' A dot passes when it replaces a selected dot or when the appended text still parses,
            ' so "12" accepts a dot but "1.2" rejects a second one.
            If Not ((tb.SelectedText = ".") Or IsNumeric(tb.Text & e.KeyChar)) Then
                e.Handled = True
            End If
        ElseIf (e.KeyChar = "-") Then
            ' A minus passes only at the start of the text and only when the text does not already
            ' begin with one.
            If (Not (tb.SelectionStart = 0) Or Strings.Left(tb.Text, 1) = "-") Then
                e.Handled = True
            End If
        ElseIf (Not Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If
    End Sub

    Private Sub frmMessageBoxIn_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        txtChoice.Focus()
        ' Moving the caret to the end means typing continues after the existing value rather than
        ' replacing it.
        txtChoice.SelectionStart = txtChoice.TextLength
        txtChoice.ScrollToCaret()
    End Sub

    ''' <summary>
    ''' KeyPreview routes keys here before the text box. Enter stores Val of the text when it is
    ''' above zero, as the text box asks, and Escape stores 0, as Cancel does.
    ''' </summary>
    Private Sub frmMessageBoxIn_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If (e.KeyCode = Keys.Enter) And Val(txtChoice.Text) > 0 Then
            iInputBoxChiceGlob = Val(txtChoice.Text)
            Me.Close()
        ElseIf (e.KeyCode = Keys.Escape) Then
            iInputBoxChiceGlob = 0
            Me.Close()
        End If

    End Sub
End Class
