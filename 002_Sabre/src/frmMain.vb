Public Class frmMain
    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        LoadOptions()
        OpenSocket()
    End Sub

    Private Sub frmMain_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        CloseSocket()
        SaveOptions()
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
