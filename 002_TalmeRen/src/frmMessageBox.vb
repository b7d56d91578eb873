''' <summary>
''' Shows a message in an oval-clipped window and returns a yes/no answer through the shared flags
''' bMessgeBoxYesNo and iMessgeBoxIndex. Each activation presets the answer to yes. In yes/no mode,
''' keys can then change the answer and reset the index to 1 before the window closes.
''' </summary>
Public Class frmMessageBox
    Dim clstr As String
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

    Private Sub frmMessageBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A strLanguageType of "2" or "3" switches the label to a 58-point font of the named face,
        ' and any other value keeps the designer font.
        If (strLanguageType = "2") Then
            LblMess.Font = New Font("GHANSHYAM", 58, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        ElseIf (strLanguageType = "3") Then
            LblMess.Font = New Font("Hindi Saral-2", 58, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        End If
        btnOK.Focus()
    End Sub

    Private Sub frmMessageBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Index 1 means a plain notice. Any other index treats Enter as yes and Escape as no, and
        ' both reset the index to 1 for the next call.
        If (iMessgeBoxIndex = 1) Then
            If (e.KeyCode = Keys.Enter) Then
                Me.Close()
            End If
        Else
            If (e.KeyCode = Keys.Enter) Then
                bMessgeBoxYesNo = True
                iMessgeBoxIndex = 1
            ElseIf (e.KeyCode = Keys.Escape) Then
                bMessgeBoxYesNo = False
                iMessgeBoxIndex = 1
            End If
        End If
        ' Close runs after the branches, so any key that reaches this handler closes the form. An
        ' unmapped key in yes/no mode leaves the yes preset by Activated.
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        bMessgeBoxYesNo = True
        iMessgeBoxIndex = 1
        Me.Close()

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        bMessgeBoxYesNo = False
        iMessgeBoxIndex = 1
        Me.Close()

    End Sub

    Private Sub frmMessageBox_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' With yes preset here, closing through OK reports yes.
        bMessgeBoxYesNo = True
        btnOK.Focus()
    End Sub
    Private Sub frmMessageBox_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim buttonPath As New System.Drawing.Drawing2D.GraphicsPath()
        ' The old region is kept so it can be disposed once its replacement is assigned. The
        ' ellipse spans the whole client area, so a 300 by 200 client becomes a 300 by 200 oval,
        ' rebuilt at the current size on every paint.
        Dim oldRegion As Region = Me.Region
        buttonPath.AddEllipse(0, 0, Me.ClientSize.Width, Me.ClientSize.Height)
        Me.Region = New Region(buttonPath)
        buttonPath.Dispose()
        If oldRegion IsNot Nothing Then oldRegion.Dispose()
    End Sub

    Private Sub LblMess_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LblMess.Click

    End Sub

End Class
