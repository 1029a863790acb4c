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
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.SabreToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AwayToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ChangeNameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SilentModeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BlockListToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1.SuspendLayout()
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
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SabreToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(200, 24)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'SabreToolStripMenuItem
        '
        Me.SabreToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AwayToolStripMenuItem, Me.ChangeNameToolStripMenuItem, Me.SilentModeToolStripMenuItem, Me.BlockListToolStripMenuItem, Me.ExitToolStripMenuItem})
        Me.SabreToolStripMenuItem.Name = "SabreToolStripMenuItem"
        Me.SabreToolStripMenuItem.Size = New System.Drawing.Size(46, 20)
        Me.SabreToolStripMenuItem.Text = "Sabre"
        '
        'AwayToolStripMenuItem
        '
        Me.AwayToolStripMenuItem.Name = "AwayToolStripMenuItem"
        Me.AwayToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.AwayToolStripMenuItem.Text = "Away"
        '
        'ChangeNameToolStripMenuItem
        '
        Me.ChangeNameToolStripMenuItem.Name = "ChangeNameToolStripMenuItem"
        Me.ChangeNameToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.ChangeNameToolStripMenuItem.Text = "Change name..."
        '
        'SilentModeToolStripMenuItem
        '
        Me.SilentModeToolStripMenuItem.CheckOnClick = True
        Me.SilentModeToolStripMenuItem.Name = "SilentModeToolStripMenuItem"
        Me.SilentModeToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.SilentModeToolStripMenuItem.Text = "Silent mode"
        '
        'BlockListToolStripMenuItem
        '
        Me.BlockListToolStripMenuItem.Name = "BlockListToolStripMenuItem"
        Me.BlockListToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.BlockListToolStripMenuItem.Text = "Block list..."
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(200, 360)
        Me.Controls.Add(Me.lvwUsers)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmMain"
        Me.Text = "Sabre"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lvwUsers As System.Windows.Forms.ListView
    Friend WithEvents tmrReceive As System.Windows.Forms.Timer
    Friend WithEvents tmrAnnounce As System.Windows.Forms.Timer
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents SabreToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AwayToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ChangeNameToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SilentModeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BlockListToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
