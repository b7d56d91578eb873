<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmAllarix
#Region "Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        Try
            If Disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(Disposing)
        End Try
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label62 As System.Windows.Forms.Label
    Friend WithEvents txtBlankNo As System.Windows.Forms.TextBox
    Friend WithEvents btnPrint2 As System.Windows.Forms.Button
    Friend WithEvents picBarCode As System.Windows.Forms.PictureBox
    Friend WithEvents Cr1 As AxCrystal.AxCrystalReport
    Friend WithEvents c001Type As System.Windows.Forms.TextBox
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAllarix))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.c001Type = New System.Windows.Forms.TextBox
        Me.Cr1 = New AxCrystal.AxCrystalReport
        Me.picBarCode = New System.Windows.Forms.PictureBox
        Me.Label62 = New System.Windows.Forms.Label
        Me.txtBlankNo = New System.Windows.Forms.TextBox
        Me.btnPrint2 = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        CType(Me.Cr1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picBarCode, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.c001Type)
        Me.GroupBox1.Controls.Add(Me.Cr1)
        Me.GroupBox1.Controls.Add(Me.picBarCode)
        Me.GroupBox1.Controls.Add(Me.Label62)
        Me.GroupBox1.Controls.Add(Me.txtBlankNo)
        Me.GroupBox1.Controls.Add(Me.btnPrint2)
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(246, 156)
        Me.GroupBox1.TabIndex = 18
        Me.GroupBox1.TabStop = False
        '
        'c001Type
        '
        Me.c001Type.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.c001Type.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.c001Type.ForeColor = System.Drawing.Color.Red
        Me.c001Type.Location = New System.Drawing.Point(482, 264)
        Me.c001Type.Name = "c001Type"
        Me.c001Type.Size = New System.Drawing.Size(8, 25)
        Me.c001Type.TabIndex = 3041
        Me.c001Type.Visible = False
        '
        'Cr1
        '
        Me.Cr1.Enabled = True
        Me.Cr1.Location = New System.Drawing.Point(195, 33)
        Me.Cr1.Name = "Cr1"
        Me.Cr1.OcxState = CType(resources.GetObject("Cr1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Cr1.Size = New System.Drawing.Size(28, 28)
        Me.Cr1.TabIndex = 3040
        '
        'picBarCode
        '
        Me.picBarCode.Location = New System.Drawing.Point(5, 12)
        Me.picBarCode.Name = "picBarCode"
        Me.picBarCode.Size = New System.Drawing.Size(128, 88)
        Me.picBarCode.TabIndex = 2281
        Me.picBarCode.TabStop = False
        Me.picBarCode.Visible = False
        '
        'Label62
        '
        Me.Label62.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label62.Font = New System.Drawing.Font("Arial Narrow", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label62.Location = New System.Drawing.Point(11, 107)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(48, 23)
        Me.Label62.TabIndex = 1848
        Me.Label62.Text = "Blank"
        '
        'txtBlankNo
        '
        Me.txtBlankNo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBlankNo.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBlankNo.Location = New System.Drawing.Point(59, 107)
        Me.txtBlankNo.Name = "txtBlankNo"
        Me.txtBlankNo.Size = New System.Drawing.Size(48, 26)
        Me.txtBlankNo.TabIndex = 1847
        Me.txtBlankNo.TabStop = False
        '
        'btnPrint2
        '
        Me.btnPrint2.Font = New System.Drawing.Font("Arial Narrow", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPrint2.Image = CType(resources.GetObject("btnPrint2.Image"), System.Drawing.Image)
        Me.btnPrint2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPrint2.Location = New System.Drawing.Point(115, 99)
        Me.btnPrint2.Name = "btnPrint2"
        Me.btnPrint2.Size = New System.Drawing.Size(96, 41)
        Me.btnPrint2.TabIndex = 1846
        Me.btnPrint2.TabStop = False
        Me.btnPrint2.Text = "Bar. Print"
        Me.btnPrint2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmAllarix
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(8, 19)
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.Salmon
        Me.ClientSize = New System.Drawing.Size(258, 164)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmAllarix"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "QrCode Print Option"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.Cr1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picBarCode, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
