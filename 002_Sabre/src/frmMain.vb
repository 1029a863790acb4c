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
    ''' Lists a user, keyed by its VisibleUsername.
    ''' </summary>
    Friend Sub AddItemToList(ByVal User As clsUser)
        lvwUsers.Items.Add(User.VisibleUsername, User.VisibleUsername & IIf(User.IsAway, " (Away)", ""), 0).Tag = User
    End Sub

    Friend Sub RemoveItemFromList(ByVal User As clsUser)
        lvwUsers.Items.RemoveByKey(User.VisibleUsername)
    End Sub
End Class
