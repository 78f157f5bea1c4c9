Partial Class SubSonicBar
    Inherits System.Windows.Forms.UserControl

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents BackGround As System.Windows.Forms.PictureBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ForeGround As System.Windows.Forms.PictureBox
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.BackGround = New System.Windows.Forms.PictureBox
        Me.ForeGround = New System.Windows.Forms.PictureBox
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'BackGround
        '
        Me.BackGround.BackColor = System.Drawing.Color.LightSeaGreen
        Me.BackGround.Name = "BackGround"
        Me.BackGround.TabIndex = 0
        Me.BackGround.TabStop = False
        '
        'ForeGround
        '
        Me.ForeGround.BackColor = System.Drawing.Color.DodgerBlue
        Me.ForeGround.Location = New System.Drawing.Point(48, 96)
        Me.ForeGround.Name = "ForeGround"
        Me.ForeGround.TabIndex = 1
        Me.ForeGround.TabStop = False
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 45000
        '
        'SubSonicBar
        '
        Me.BackColor = System.Drawing.Color.Khaki
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.ForeGround, Me.BackGround})
        Me.Name = "SubSonicBar"
        Me.ResumeLayout(False)

    End Sub

End Class
