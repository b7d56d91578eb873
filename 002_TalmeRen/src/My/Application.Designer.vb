Option Strict On
Option Explicit On

Namespace My

    Partial Friend Class MyApplication

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = True
            Me.ShutDownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        ''' <summary>
        ''' One argument ("IDEN-DATA") is an e-invoice QR code; otherwise the label print form reads
        ''' the codes and the count, and shows "Not" when there are none.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            If Me.CommandLineArgs.Count = 1 Then
                Me.MainForm = Global.TalmeRen.My.Forms.frmIRNQRCode
            Else
                Me.MainForm = Global.TalmeRen.My.Forms.frmAllarix
            End If
        End Sub
    End Class
End Namespace
