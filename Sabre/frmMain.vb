''' <summary>
''' The main window connects the user interface to the shared state and socket in modLM. On load it
''' reads the options, opens the socket, announces this user and starts both timers; the order
''' matters because SendPresence and the timers use the socket that OpenSocket creates. tmrReceive
''' drains waiting datagrams, and tmrAnnounce ages users and re-announces this one. The Away and
''' Change name commands update MyAway, MyAwayMessage or Options.usrName and then re-announce, so
''' peers see the change at once. On close the window broadcasts a sign-off before the socket closes
''' and the options are saved.
''' </summary>
Public Class frmMain
    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        LoadOptions()
        OpenSocket()
        SendPresence()
        tmrReceive.Start()
        tmrAnnounce.Start()
    End Sub

    Private Sub frmMain_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' Sign-off.
        UDP_MessageUnicast(Net.IPAddress.Broadcast, ChrW(5))
        CloseSocket()
        SaveOptions()
    End Sub

    Private Sub tmrReceive_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrReceive.Tick
        ReceiveDatagrams()
    End Sub

    Private Sub tmrAnnounce_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrAnnounce.Tick
        AnnounceTick()
    End Sub

    ''' <summary>
    ''' Opens the user's IM window, or shows the one it already has.
    ''' </summary>
    Private Sub lvwUsers_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lvwUsers.DoubleClick
        If lvwUsers.SelectedItems.Count = 0 Then Exit Sub
        Dim User As clsUser = CType(lvwUsers.SelectedItems(0).Tag, clsUser)
        Dim IM As frmIM = User.IMForm
        ' A new window is made only when the user has none, so a second double-click shows the
        ' existing window instead of opening another.
        If IM Is Nothing Then IM = New frmIM(User.IPAddress, User)
        IM.Show()
        IM.Activate()
    End Sub

    Private Sub AwayToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AwayToolStripMenuItem.Click
        ' Only turning Away on asks for a message; turning it off flips the flag silently.
        If Not MyAway Then
            Dim Message As String = InputBox("Away message:", "Away", MyAwayMessage)
            ' InputBox returns "" on Cancel or an empty entry, so Away stays off and no presence
            ' is sent.
            If Message = "" Then Exit Sub
            MyAwayMessage = Message
        End If
        MyAway = Not MyAway
        AwayToolStripMenuItem.Checked = MyAway
        ' Peers receive status ChrW(2) while away and ChrW(1) otherwise.
        SendPresence()
    End Sub

    Private Sub ChangeNameToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ChangeNameToolStripMenuItem.Click
        Dim NewName As String = InputBox("Your name:", "Change name", Options.usrName)
        ' A cancelled box returns "", which keeps the old name.
        If NewName = "" Then Exit Sub
        Options.usrName = NewName
        SendPresence()
    End Sub

    Private Sub SilentModeToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SilentModeToolStripMenuItem.Click
        SilentMode = SilentModeToolStripMenuItem.Checked
    End Sub

    Private Sub BlockListToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BlockListToolStripMenuItem.Click
        frmBlock.Show()
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Lists a user, keyed by its VisibleUsername.
    ''' </summary>
    Friend Sub AddItemToList(ByVal User As clsUser)
        ' The key stays the bare VisibleUsername while the text adds " (Away)", as in "Alicia
        ' (Away)"; RemoveItemFromList finds the item by that key. The Tag lets the double-click
        ' handler get back to the user.
        lvwUsers.Items.Add(User.VisibleUsername, User.VisibleUsername & IIf(User.IsAway, " (Away)", ""), 0).Tag = User
    End Sub

    Friend Sub RemoveItemFromList(ByVal User As clsUser)
        lvwUsers.Items.RemoveByKey(User.VisibleUsername)
    End Sub
End Class
