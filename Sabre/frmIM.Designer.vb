<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmIM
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmIM))
        Me.txtSend = New System.Windows.Forms.TextBox()
        Me.tmrFlash = New System.Windows.Forms.Timer(Me.components)
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.IMToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GetInfoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowIPAddressToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BlockToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LinkLocalNetworkFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CloseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PreventFocusStealToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EnableIMSoundsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EnableIMFlashingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ChangeMyIMFontToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ChangeIMFontToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ChangeIMBackcolorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnSend = New System.Windows.Forms.Button()
        Me.txtIM = New System.Windows.Forms.RichTextBox()
        Me.OFD = New System.Windows.Forms.OpenFileDialog()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtSend
        '
        Me.txtSend.BackColor = System.Drawing.Color.White
        Me.txtSend.Location = New System.Drawing.Point(5, 211)
        Me.txtSend.MaxLength = 256
        Me.txtSend.Multiline = True
        Me.txtSend.Name = "txtSend"
        Me.txtSend.Size = New System.Drawing.Size(264, 86)
        Me.txtSend.TabIndex = 0
        '
        'tmrFlash
        '
        Me.tmrFlash.Interval = 500
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.IMToolStripMenuItem, Me.OptionsToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(357, 24)
        Me.MenuStrip1.TabIndex = 2
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'IMToolStripMenuItem
        '
        Me.IMToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GetInfoToolStripMenuItem, Me.ShowIPAddressToolStripMenuItem, Me.BlockToolStripMenuItem, Me.LinkLocalNetworkFileToolStripMenuItem, Me.CloseToolStripMenuItem})
        Me.IMToolStripMenuItem.Name = "IMToolStripMenuItem"
        Me.IMToolStripMenuItem.Size = New System.Drawing.Size(33, 20)
        Me.IMToolStripMenuItem.Text = "IM"
        '
        'GetInfoToolStripMenuItem
        '
        Me.GetInfoToolStripMenuItem.Name = "GetInfoToolStripMenuItem"
        Me.GetInfoToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.GetInfoToolStripMenuItem.Text = "Get info"
        '
        'ShowIPAddressToolStripMenuItem
        '
        Me.ShowIPAddressToolStripMenuItem.Name = "ShowIPAddressToolStripMenuItem"
        Me.ShowIPAddressToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.ShowIPAddressToolStripMenuItem.Text = "Show IP address"
        '
        'BlockToolStripMenuItem
        '
        Me.BlockToolStripMenuItem.Name = "BlockToolStripMenuItem"
        Me.BlockToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.BlockToolStripMenuItem.Text = "Block"
        '
        'LinkLocalNetworkFileToolStripMenuItem
        '
        Me.LinkLocalNetworkFileToolStripMenuItem.Name = "LinkLocalNetworkFileToolStripMenuItem"
        Me.LinkLocalNetworkFileToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.LinkLocalNetworkFileToolStripMenuItem.Text = "Link local network file..."
        '
        'CloseToolStripMenuItem
        '
        Me.CloseToolStripMenuItem.Name = "CloseToolStripMenuItem"
        Me.CloseToolStripMenuItem.Size = New System.Drawing.Size(103, 22)
        Me.CloseToolStripMenuItem.Text = "Close"
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PreventFocusStealToolStripMenuItem, Me.EnableIMSoundsToolStripMenuItem, Me.EnableIMFlashingToolStripMenuItem, Me.ChangeMyIMFontToolStripMenuItem, Me.ChangeIMFontToolStripMenuItem, Me.ChangeIMBackcolorToolStripMenuItem})
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Size = New System.Drawing.Size(61, 20)
        Me.OptionsToolStripMenuItem.Text = "Options"
        '
        'PreventFocusStealToolStripMenuItem
        '
        Me.PreventFocusStealToolStripMenuItem.Name = "PreventFocusStealToolStripMenuItem"
        Me.PreventFocusStealToolStripMenuItem.Size = New System.Drawing.Size(196, 22)
        Me.PreventFocusStealToolStripMenuItem.Text = "Prevent focus steal"
        '
        'EnableIMSoundsToolStripMenuItem
        '
        Me.EnableIMSoundsToolStripMenuItem.Name = "EnableIMSoundsToolStripMenuItem"
        Me.EnableIMSoundsToolStripMenuItem.Size = New System.Drawing.Size(196, 22)
        Me.EnableIMSoundsToolStripMenuItem.Text = "Enable IM sounds"
        '
        'EnableIMFlashingToolStripMenuItem
        '
        Me.EnableIMFlashingToolStripMenuItem.Name = "EnableIMFlashingToolStripMenuItem"
        Me.EnableIMFlashingToolStripMenuItem.Size = New System.Drawing.Size(196, 22)
        Me.EnableIMFlashingToolStripMenuItem.Text = "Enable IM flashing"
        '
        'ChangeMyIMFontToolStripMenuItem
        '
        Me.ChangeMyIMFontToolStripMenuItem.Name = "ChangeMyIMFontToolStripMenuItem"
        Me.ChangeMyIMFontToolStripMenuItem.Size = New System.Drawing.Size(196, 22)
        Me.ChangeMyIMFontToolStripMenuItem.Text = "Change My IM font..."
        '
        'ChangeIMFontToolStripMenuItem
        '
        Me.ChangeIMFontToolStripMenuItem.Name = "ChangeIMFontToolStripMenuItem"
        Me.ChangeIMFontToolStripMenuItem.Size = New System.Drawing.Size(196, 22)
        Me.ChangeIMFontToolStripMenuItem.Text = "Change IM font..."
        '
        'ChangeIMBackcolorToolStripMenuItem
        '
        Me.ChangeIMBackcolorToolStripMenuItem.Name = "ChangeIMBackcolorToolStripMenuItem"
        Me.ChangeIMBackcolorToolStripMenuItem.Size = New System.Drawing.Size(196, 22)
        Me.ChangeIMBackcolorToolStripMenuItem.Text = "Change IM backcolor..."
        '
        'btnSend
        '
        Me.btnSend.Image = CType(resources.GetObject("btnSend.Image"), System.Drawing.Image)
        Me.btnSend.Location = New System.Drawing.Point(280, 211)
        Me.btnSend.Name = "btnSend"
        Me.btnSend.Size = New System.Drawing.Size(74, 86)
        Me.btnSend.TabIndex = 3
        Me.btnSend.UseVisualStyleBackColor = True
        '
        'txtIM
        '
        Me.txtIM.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtIM.Location = New System.Drawing.Point(1, 27)
        Me.txtIM.Name = "txtIM"
        Me.txtIM.ReadOnly = True
        Me.txtIM.Size = New System.Drawing.Size(353, 178)
        Me.txtIM.TabIndex = 4
        Me.txtIM.Text = ""
        '
        'OFD
        '
        Me.OFD.FileName = "OpenFileDialog1"
        '
        'frmIM
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(357, 300)
        Me.Controls.Add(Me.btnSend)
        Me.Controls.Add(Me.txtSend)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.txtIM)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmIM"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "frmIM"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txtSend As System.Windows.Forms.TextBox
    Friend WithEvents tmrFlash As System.Windows.Forms.Timer
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents IMToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CloseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GetInfoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowIPAddressToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BlockToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LinkLocalNetworkFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EnableIMSoundsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ChangeIMFontToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ChangeIMBackcolorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PreventFocusStealToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EnableIMFlashingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnSend As System.Windows.Forms.Button
    Friend WithEvents txtIM As System.Windows.Forms.RichTextBox
    Friend WithEvents ChangeMyIMFontToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OFD As System.Windows.Forms.OpenFileDialog
End Class
