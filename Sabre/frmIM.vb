''' <summary>
''' Instant-message window for one remote user, registered in colIMForms under the user's IP string
''' and linked both ways with a clsUser. Every send path (Enter key, Send button, file-link menu)
''' follows the same steps: it copies the text into PendingMessage, locks the send box with
''' LockPending, and passes the text to objUser.SendMessage. The conversation shows the message only
''' when Unlock or LockTimeout later echoes it through AddLine. Incoming lines also go through
''' AddLine, and NewMessage starts a caption flash that stops when the window is activated. The menu
''' settings change the shared Options and then update every open IM window, and Associate and
''' Dissociate move the window between users.
''' </summary>
Friend Class frmIM
    ''' <summary>
    ''' With a nonzero bInvert, each call toggles the caption between active and inactive, so
    ''' repeated timer ticks make the window blink.
    ''' </summary>
    Private Declare Function FlashWindow Lib "user32.dll" (ByVal hwnd As Integer, ByVal bInvert As Integer) As Integer
    Friend objUser As clsUser
    ''' <summary>
    ''' Its string form is the key used to add this form to colIMForms in the constructor and to
    ''' remove it again in FormClosing.
    ''' </summary>
    Friend IPAddress As Net.IPAddress

    ''' <summary>
    ''' Unlock and LockTimeout set this just before calling AddLine so that the echoed line gets the
    ''' user's own font and color; AddLine clears it again, so every other line gets the peer
    ''' styling.
    ''' </summary>
    Private local As Boolean = False
    ''' <summary>
    ''' Holds the last text given to SendMessage so that Unlock or LockTimeout can echo it once the
    ''' send resolves.
    ''' </summary>
    Private PendingMessage As String
    ''' <summary>
    ''' Set from LockPending until Unlock or LockTimeout runs; each send path exits while it is set,
    ''' so only one message is outstanding at a time.
    ''' </summary>
    Private locked As Boolean = False

    ''' <summary>
    ''' Declared WithEvents so the dialog's Apply button raises fontdialog_Apply while the dialog is
    ''' still open.
    ''' </summary>
    Private WithEvents fontdialog As New FontDialog
    ' True while fontdialog changes the user's own IM font, False while it changes the IM font.
    Private myfont As Boolean = False
    Private counter As Integer = 0

    ''' <summary>
    ''' Create a new IM form on the supplied user
    ''' </summary>
    ''' <param name="User"></param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal IP As Net.IPAddress, ByVal User As clsUser)
        MyBase.New()

        Call InitializeComponent()
        IPAddress = IP
        User.IMForm = Me
        objUser = User
        ' Registers this form before Load runs, so frmIM_Load's Count already includes it.
        colIMForms.Add(Me, IP.ToString)
        ' The title shows the away state, e.g. a user shown as Bob who is away gives "Bob - IM
        ' (Away)".
        Me.Text = User.VisibleUsername & IIf(User.IsAway, " - IM (Away)", " - IM")
        'Set options
        If Options.IMFont IsNot Nothing Then Me.txtIM.Font = Options.IMFont
        Me.txtIM.ForeColor = Options.IMFC
        Me.txtIM.BackColor = Options.IMBC
        Me.EnableIMSoundsToolStripMenuItem.Checked = Options.IMSounds
        Me.EnableIMFlashingToolStripMenuItem.Checked = Options.IMFlash
        Me.PreventFocusStealToolStripMenuItem.Checked = Options.IMPreventFocus
    End Sub

    ''' <summary>
    ''' Enter sends the box's text. Ctrl+V sends immediately only when the box text plus the
    ''' clipboard text contains a CRLF; otherwise it returns early and the paste goes ahead
    ''' normally.
    ''' </summary>
    Private Sub txtSend_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If objUser Is Nothing Then Exit Sub
        If locked Then Exit Sub
        If e.KeyData = Keys.Enter Then
            If String.IsNullOrEmpty(txtSend.Text) Then Exit Sub
            PendingMessage = txtSend.Text
            LockPending()
            objUser.SendMessage(PendingMessage)
            e.SuppressKeyPress = True
        ElseIf e.Control And e.KeyCode = Keys.V Then 'Paste
            If System.Windows.Clipboard.ContainsText Then
                ' For example, a box holding "hi" and a clipboard holding "a" CRLF "b" produce a
                ' pending message of "hia" CRLF "b", which is sent at once.
                PendingMessage = txtSend.Text & System.Windows.Clipboard.GetText
                If String.IsNullOrEmpty(PendingMessage) Then Exit Sub
                ' Mid is 1-based, so this keeps the first 3500 characters.
                If PendingMessage.Length > 3500 Then PendingMessage = Mid(PendingMessage, 1, 3500)
                If Not PendingMessage.Contains(vbCrLf) Then Exit Sub

                LockPending()
                objUser.SendMessage(PendingMessage)
                e.SuppressKeyPress = True
            End If
        End If
    End Sub


    Private Sub frmIM_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        'Disable form flashing
        Me.tmrFlash.Enabled = False
    End Sub


    Private Sub frmIM_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Clears the user's back-reference so that nothing routes text to a closed window.
        If objUser IsNot Nothing Then objUser.IMform = Nothing
        colIMForms.Remove(IPAddress.ToString)
    End Sub

    Private Sub frmIM_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Tag works as a "geometry ready" flag: it is False while Load sets Location and Size, so
        ' frmIM_Move does not save these intermediate values.
        Me.Tag = False
        'Form geometry
        Me.Location = New Point(Options.IMWindowPoint.X + (20 * (colIMForms.Count - 1)), Options.IMWindowPoint.Y + (20 * (colIMForms.Count - 1)))
        Me.Size = Options.IMWindowSize
        Me.Tag = True
    End Sub

    ''' <summary>
    ''' Saves the position of this form.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmIM_Move(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Move
        ' Tag is only True once Load has finished, so earlier moves are not saved.
        If Not Me.Tag = True Then Exit Sub

        ' Only a visible, normal-state window updates the saved geometry, so new windows do not
        ' inherit maximized or minimized bounds.
        If Not Me.Visible Or Me.WindowState = FormWindowState.Maximized Or Me.WindowState = FormWindowState.Minimized Then
            Exit Sub
        Else
            Options.IMWindowPoint = Me.Location
            Options.IMWindowSize = Me.Size
        End If
    End Sub

    ''' <summary>
    ''' Sets the size of all elements on this form.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmIM_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        ' Fixed pixel offsets from the form size; for example, a 400x300 form gives txtIM 381x147,
        ' txtSend at top 173 with width 304, and btnSend at left 308.
        Me.txtIM.Width = Me.Width - 19
        Me.txtIM.Height = Me.Height - 153
        Me.txtSend.Top = Me.Height - 127
        Me.txtSend.Width = Me.Width - 96
        Me.btnSend.Left = Me.Width - 92
        Me.btnSend.Top = Me.Height - 127
        If Not Me.Visible Or Me.WindowState = FormWindowState.Maximized Or Me.WindowState = FormWindowState.Minimized Then
            Exit Sub
        ElseIf Me.Created Then
            Options.IMWindowSize = Me.Size
            Options.IMWindowPoint = Me.Location
        End If

    End Sub

    ''' <summary>
    ''' Associates this IM form with a new user
    ''' </summary>
    ''' <param name="User">The user to associate with</param>
    ''' <remarks></remarks>
    Friend Sub Associate(ByVal User As clsUser)
        objUser = User
        User.IMForm = Me
        ' Reopens the send box that Dissociate disabled.
        txtSend.Enabled = True
        Me.Text = User.VisibleUsername & IIf(User.IsAway, " - IM (Away)", " - IM")

    End Sub

    ''' <summary>
    ''' Disassociates this IM window with any users, in preparation for association with a new user
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub Dissociate()
        ' A message still awaiting confirmation is flushed as unverified, so locked is clear
        ' before the user goes away.
        If locked Then LockTimeout()
        ' Expects objUser to be set when called.
        Me.Text = objUser.VisibleUsername & " - Offline"
        objUser.IMForm = Nothing
        objUser = Nothing
        txtSend.Enabled = False
        txtIM.SelectionStart = txtIM.Text.Length
        txtIM.SelectionLength = 0
        txtIM.ScrollToCaret()
    End Sub

    ''' <summary>
    ''' Adds a line of text to the display box.
    ''' </summary>
    ''' <param name="text">The line to be added</param>
    ''' <remarks></remarks>
    Friend Sub AddLine(ByVal text As String)
        ' Plain text before an RTF header is appended as-is, and the rest is inserted as RTF. The
        ' whole added range is then restyled and the view is scrolled to the end.
        Dim StartLine, CloseLine As Int32
        Dim str As String

        StartLine = txtIM.TextLength
        If text.Contains("{\rtf1\ansi") Then
            str = text.Substring(0, text.IndexOf("{\rtf1\ansi"))
            txtIM.AppendText(str)
            ' AppendText leaves the caret at the end, so SelectedRtf inserts the formatted part
            ' there. Messages built by LinkLocalNetworkFileToolStripMenuItem_Click, and Unlock's
            ' echo of them, take this branch.
            txtIM.SelectedRtf = text.Substring(text.IndexOf("{\rtf1\ansi"), text.Length - text.IndexOf("{\rtf1\ansi"))
            txtIM.AppendText(vbCrLf)
        Else
            txtIM.AppendText(text & vbCrLf)
        End If
        CloseLine = txtIM.TextLength
        ' Selects exactly what this call added; for example, a length of 10 before and 14 after
        ' gives Select(10, 4).
        txtIM.Select(StartLine, CloseLine - StartLine)
        If local Then
            txtIM.SelectionFont = Options.myIMFont
            txtIM.SelectionColor = Options.myIMFC
        Else
            txtIM.SelectionFont = Options.IMFont
            txtIM.SelectionColor = Options.IMFC
        End If
        ' Resets the flag so the next line defaults to the peer's styling.
        local = False
        ' Collapses the selection to the end so that later appends and typing do not land inside
        ' the restyled range.
        txtIM.SelectionStart = txtIM.Text.Length
        txtIM.SelectionLength = 0
        txtIM.ScrollToCaret()
    End Sub

    ''' <summary>
    ''' Called to notify of a new incoming message, flash if not in focus.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub NewMessage()
        ' Flashing requires the option to be on, silent mode to be off and the window to be
        ' unfocused; the timer then runs until frmIM_Activated stops it.
        If SilentMode Or Not Options.IMFlash Then Exit Sub
        If Me.ContainsFocus Then Exit Sub
        Me.tmrFlash.Enabled = True
    End Sub

    ''' <summary>
    ''' Flashes the form if there are unread messages.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tmrFlash_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrFlash.Tick
        FlashWindow(Me.Handle.ToInt32, 1)
    End Sub

    Private Sub LockPending()
        locked = True
        ' Clears and greys the box; the text is kept only in PendingMessage until it is echoed.
        txtSend.Text = ""
        txtSend.BackColor = Color.LightGray
    End Sub

    Friend Sub Unlock()
        local = True
        ' Echoes the pending text in the user's own style with a 12-hour timestamp such as
        ' "03:07:09 PM", then reopens sending.
        AddLine(Options.usrName & " (" & Format(Now, "hh:mm:ss tt") & "): " & PendingMessage)
        locked = False
        txtSend.BackColor = SystemColors.Control
    End Sub

    Friend Sub LockTimeout()
        local = True
        ' Same as Unlock, but marks the message as unverified.
        AddLine(Options.usrName & " (The delivery of this message could not be verified.) (" & Format(Now, "hh:mm:ss tt") & "): " & PendingMessage)
        locked = False
        txtSend.BackColor = SystemColors.Control
    End Sub

    Private Sub CloseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub SendFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub GetInfoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GetInfoToolStripMenuItem.Click
        objUser.GetInfo()
    End Sub

    Private Sub BlockToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlockToolStripMenuItem.Click
        objUser.BlockUser()

    End Sub

    Private Sub EnableIMSoundsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EnableIMSoundsToolStripMenuItem.Click
        'Change setting
        Options.IMSounds = Not Options.IMSounds
        'Update checkbox on all open IM windows
        For Each F As Form In colIMForms
            CType(F, frmIM).EnableIMSoundsToolStripMenuItem.Checked = Options.IMSounds
        Next
    End Sub

    Private Sub fontdialog_Apply(ByVal sender As Object, ByVal e As System.EventArgs) Handles fontdialog.Apply
        ' In own-font mode the choice is only stored, and AddLine applies it to later lines.
        ' Otherwise the peer font is applied to every open window and then saved.
        If myfont Then
            Options.myIMFont = fontdialog.Font
            Options.myIMFC = fontdialog.Color
            Exit Sub
        End If
        For Each f As Form In colIMForms
            With CType(f, frmIM)
                .txtIM.Font = fontdialog.Font
                .txtIM.ForeColor = fontdialog.Color
            End With
        Next
        'save changes
        Options.IMFont = fontdialog.Font
        Options.IMFC = fontdialog.Color
    End Sub

    Private Sub ChangeIMBackcolorToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeIMBackcolorToolStripMenuItem.Click
        Dim colordlg As New ColorDialog
        With colordlg
            ' Reset clears earlier dialog settings before the current background color is
            ' preloaded.
            .Reset()
            .Color = Options.IMBC
            .AllowFullOpen = True
            .AnyColor = True
            .ShowHelp = False
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                'Update all open IM Forms
                For Each f As Form In colIMForms
                    CType(f, frmIM).txtIM.BackColor = .Color
                Next f
                Options.IMBC = .Color
            End If
        End With
    End Sub

    Private Sub ShowIPAddressToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowIPAddressToolStripMenuItem.Click
        objUser.ShowIP()
    End Sub

    Private Sub PreventFocusStealToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreventFocusStealToolStripMenuItem.Click
        'Change setting
        Options.IMPreventFocus = Not Options.IMPreventFocus
        'Update checkbox on all open IM windows
        For Each F As Form In colIMForms
            CType(F, frmIM).PreventFocusStealToolStripMenuItem.Checked = Options.IMPreventFocus
        Next
    End Sub

    Private Sub EnableIMFlashingToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EnableIMFlashingToolStripMenuItem.Click
        'Change setting
        Options.IMFlash = Not Options.IMFlash
        'Update checkbox on all open IM windows
        For Each F As Form In colIMForms
            CType(F, frmIM).EnableIMFlashingToolStripMenuItem.Checked = Options.IMFlash
        Next
    End Sub

    ''' <summary>
    ''' If users have selected "never steal focus" option, then prevent focus stealing.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides ReadOnly Property ShowWithoutActivation() As Boolean
        Get
            Return Options.IMPreventFocus
        End Get
    End Property

    ''' <summary>
    ''' Takes the same steps as btnSend_Click, with the signature of an event handler.
    ''' </summary>
    Public Sub Send_Message(ByVal sender As Object, ByVal e As EventArgs)
        If locked Then Exit Sub
        If String.IsNullOrEmpty(txtSend.Text) Then Exit Sub
        PendingMessage = txtSend.Text
        LockPending()
        objUser.SendMessage(PendingMessage)
    End Sub

    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click
        If locked Then Exit Sub
        If String.IsNullOrEmpty(txtSend.Text) Then Exit Sub
        PendingMessage = txtSend.Text
        LockPending()
        objUser.SendMessage(PendingMessage)
    End Sub

    Private Sub txtSend_KeyDown_1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSend.KeyDown
        ' KeyCode ignores modifiers, so Shift+Enter also sends; all other keys type normally.
        If e.KeyCode = Keys.Enter Then
            ' Enter sends; it never goes into the text.
            e.SuppressKeyPress = True
            If locked Then Exit Sub
            If String.IsNullOrEmpty(txtSend.Text) Then Exit Sub
            PendingMessage = txtSend.Text
            LockPending()
            objUser.SendMessage(PendingMessage)
        End If
    End Sub

    Private Sub ChangeIMFontToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ChangeIMFontToolStripMenuItem.Click

        ' Set before the dialog opens so that Apply clicks made during it change the shared IM
        ' font.
        myfont = False
        With fontdialog
            .Reset()
            .Font = Options.IMFont
            .Color = Options.IMFC
            .AllowScriptChange = False
            .FontMustExist = True
            .ShowApply = True
            .ShowHelp = False
            .ShowColor = True
            .ShowEffects = True
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                ' Commits the final choice through the same code the Apply button uses.
                fontdialog_Apply(fontdialog, EventArgs.Empty)
            End If
        End With
    End Sub

    Private Sub ChangeMyIMFontToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ChangeMyIMFontToolStripMenuItem.Click
        ' Set before the dialog opens so that Apply clicks change only the user's own font.
        myfont = True
        With fontdialog
            .Reset()
            .Font = Options.myIMFont
            .Color = Options.myIMFC
            .AllowScriptChange = False
            .FontMustExist = True
            .ShowApply = True
            .ShowHelp = False
            .ShowColor = True
            .ShowEffects = True
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                Options.myIMFont = fontdialog.Font
                Options.myIMFC = fontdialog.Color
            End If
        End With
    End Sub

    Private Sub txtIM_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs) Handles txtIM.LinkClicked
        Try

            If e.LinkText.ToLower.StartsWith("file://") Then
                Dim sFile As String
                sFile = e.LinkText.Replace("file://", "").Replace("_", " ")
                Dim intFirstPipe, intSecondPipe As Int32
                intFirstPipe = sFile.IndexOf("|"c)
                ' A link with fewer than two pipes makes the Substring throw, and the Catch
                ' reports it.
                intSecondPipe = sFile.IndexOf("|"c, intFirstPipe + 1)
                sFile = sFile.Replace(sFile.Substring(intFirstPipe, intSecondPipe - intFirstPipe + 1), "")
                ' A peer wrote the link: open only an existing file that it names by its full path.
                If Not (IO.Path.IsPathRooted(sFile) AndAlso IO.File.Exists(sFile)) Then Throw New IO.FileNotFoundException("The linked file was not found: " & sFile)
                Process.Start(sFile)
            Else
                ' Likewise only a web or mail address, never a program or another scheme's handler.
                Dim Link As Uri = Nothing
                Dim IsWebOrMail As Boolean = e.LinkText.ToLower.StartsWith("www.") OrElse (Uri.TryCreate(e.LinkText, UriKind.Absolute, Link) AndAlso {Uri.UriSchemeHttp, Uri.UriSchemeHttps, Uri.UriSchemeFtp, Uri.UriSchemeMailto}.Contains(Link.Scheme))
                If Not IsWebOrMail Then Throw New ArgumentException("This link is not a web or mail address, so it was not opened: " & e.LinkText)
                Process.Start(e.LinkText)
            End If
        Catch ex As Exception
            ' Every failure, whether thrown here or by Process.Start, ends in a warning box and
            ' nothing is rethrown.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Warning")
        End Try
    End Sub

    Private Sub LinkLocalNetworkFileToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LinkLocalNetworkFileToolStripMenuItem.Click
        If locked Then Exit Sub
        ' The text selected in the conversation becomes the visible label. Its spaces become
        ' underscores so the link stays one token, and the click handler turns them back into
        ' spaces.
        Dim strDescription As String = txtIM.SelectedText.Replace(" "c, "_"c)
        Dim OFD As New OpenFileDialog
        If OFD.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim strFilename As String = System.IO.Path.GetFileNameWithoutExtension(OFD.FileName).Replace(" ", "_")
            Dim strExtension As String = System.IO.Path.GetExtension(OFD.FileName)
            ' Backslashes are doubled because RTF treats a single backslash as the start of a
            ' control word.
            Dim strPath As String = System.IO.Path.GetDirectoryName(OFD.FileName).Replace("\", "\\").Replace(" ", "_") & "\\"
            If strDescription = "" Then strDescription = strFilename
            ' The \v groups hide the path and extension, so the recipient sees only the
            ' description as a link that still carries the full file reference.
            Dim rtf As String = "{\rtf1\ansi " & _
            "\v " & _
             "file://" & strPath & strFilename & "|\v0 " & strDescription & _
            "\v " & "|" & strExtension & " \v0 " & "}"
            If String.IsNullOrEmpty(rtf) Then Exit Sub
            ' Goes through the usual pending and lock path; Unlock's echo puts the name and time
            ' before the RTF, which AddLine inserts as formatted text.
            PendingMessage = rtf
            LockPending()
            objUser.SendMessage(PendingMessage)
        End If
    End Sub

End Class
