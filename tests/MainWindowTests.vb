Imports System.Net

' The tests share modLM's state and the main window, so none runs beside another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class MainWindowTests
    <Fact>
    Public Sub ListsACreatedUserAndDropsItOnRemove()
        Dim User As New clsUser("Bob", IPAddress.Parse("127.0.0.2"), ChrW(1))
        Dim Item As ListViewItem = Sabre.My.MyProject.Forms.frmMain.lvwUsers.Items("Bob")
        Assert.Same(User, Item.Tag)
        Assert.Equal("Bob", Item.Text)
        ' A second user of the same name is listed under a name of its own.
        Dim Other As New clsUser("Bob", IPAddress.Parse("127.0.0.3"), ChrW(2))
        Assert.Equal("Bob (1) (Away)", Sabre.My.MyProject.Forms.frmMain.lvwUsers.Items("Bob (1)").Text)
        Other.Remove()

        User.Remove()
        Assert.False(Sabre.My.MyProject.Forms.frmMain.lvwUsers.Items.ContainsKey("Bob"))
        Assert.False(colUsers.Contains("Bob"))
    End Sub

    <Fact>
    Public Sub OptionsSavedAtExitComeBackAtTheNextStart()
        Sabre.My.MyProject.Forms.frmMain.Show()
        Options.usrName = "Saved name"
        Options.IMWindowPoint = New Point(12, 34)
        Sabre.My.MyProject.Forms.frmMain.ExitToolStripMenuItem.PerformClick()

        Options = New OptionsStruct
        Sabre.My.MyProject.Forms.frmMain.Show()
        Assert.Equal("Saved name", Options.usrName)
        Assert.Equal(New Point(12, 34), Options.IMWindowPoint)
        Assert.NotNull(Options.IMFont)
        Sabre.My.MyProject.Forms.frmMain.Close()
    End Sub
End Class
