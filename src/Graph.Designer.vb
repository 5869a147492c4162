<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Graph
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pbox = New System.Windows.Forms.PictureBox()
        CType(Me.pbox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pbox
        '
        Me.pbox.BackColor = System.Drawing.Color.Black
        Me.pbox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pbox.Location = New System.Drawing.Point(0, 0)
        Me.pbox.MinimumSize = New System.Drawing.Size(100, 100)
        Me.pbox.Name = "pbox"
        Me.pbox.Size = New System.Drawing.Size(320, 240)
        Me.pbox.TabIndex = 0
        Me.pbox.TabStop = False
        '
        'Graph
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pbox)
        Me.Name = "Graph"
        Me.Size = New System.Drawing.Size(320, 240)
        CType(Me.pbox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pbox As System.Windows.Forms.PictureBox

End Class
