<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.lvwUsers = New System.Windows.Forms.ListView()
        Me.tmrReceive = New System.Windows.Forms.Timer(Me.components)
        Me.tmrAnnounce = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'lvwUsers
        '
        Me.lvwUsers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwUsers.MultiSelect = False
        Me.lvwUsers.Name = "lvwUsers"
        Me.lvwUsers.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvwUsers.TabIndex = 0
        Me.lvwUsers.View = System.Windows.Forms.View.List
        '
        'tmrReceive
        '
        Me.tmrReceive.Interval = 100
        '
        'tmrAnnounce
        '
        Me.tmrAnnounce.Interval = 3000
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(200, 360)
        Me.Controls.Add(Me.lvwUsers)
        Me.Name = "frmMain"
        Me.Text = "Sabre"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lvwUsers As System.Windows.Forms.ListView
    Friend WithEvents tmrReceive As System.Windows.Forms.Timer
    Friend WithEvents tmrAnnounce As System.Windows.Forms.Timer
End Class
