Imports System.Reflection

Public Class CommandTests
    Inherits ProgramTest

    <Fact>
    Public Sub DoubleClickOpensTheIMWindowAndShowsOneThatSilentModeKeptHidden()
        SignOn()
        DoubleClick("Alice")
        Assert.True(CType(colIMForms("127.0.0.2"), frmIM).Visible)
        ' Closing the window first means the later double-click must show the window that silent
        ' mode kept hidden, not one it opens itself.
        CType(colIMForms("127.0.0.2"), frmIM).Close()

        Main.SilentModeToolStripMenuItem.PerformClick()
        Assert.True(SilentMode)
        ' In silent mode an incoming message still creates the window but leaves it hidden. A
        ' count of 1 after the double-click proves that window was reused.
        Peer.Send(ChrW(2) & "hi")
        Dim IM As frmIM = CType(colIMForms("127.0.0.2"), frmIM)
        Assert.False(IM.Visible)
        DoubleClick("Alice")
        Assert.True(IM.Visible)
        Assert.Equal(1, colIMForms.Count)
    End Sub

    <Fact>
    Public Sub AwayAnswersMessagesWithTheAwayMessageUntilUnchecked()
        SignOn()
        ' The dialog answers the away message InputBox with OK and the typed text.
        Using Box As New Dialog("OK", "out to lunch")
            Main.AwayToolStripMenuItem.PerformClick()
        End Using
        Assert.True(Main.AwayToolStripMenuItem.Checked)
        Peer.Send(ChrW(2) & "hi")
        ' The receipt "2 209" is the length of "hi" and the sum of its character codes, 104 + 105.
        ' The away reply then follows as code 8.
        Assert.Equal(ChrW(3) & "2 209", Peer.Receive())
        Assert.Equal(ChrW(8) & "(Away message) out to lunch", Peer.Receive())

        ' Turning Away off opens no input box, so no Dialog is needed.
        Main.AwayToolStripMenuItem.PerformClick()
        Assert.False(Main.AwayToolStripMenuItem.Checked)
        Peer.Send(ChrW(2) & "back?")
        Peer.Receive()
        ' The receipt still arrives, but no away reply comes within 0.3 s.
        Assert.Null(Peer.Receive(0.3))
    End Sub

    <Fact>
    Public Sub ChangeNameSetsTheNameAndCancelKeepsIt()
        Using Box As New Dialog("OK", "Bob")
            Main.ChangeNameToolStripMenuItem.PerformClick()
            Assert.Equal("Change name", Box.Titles.Single())
        End Using
        Assert.Equal("Bob", Options.usrName)
        ' Cancel makes InputBox return "", so "Robert" is discarded even though it was typed.
        Using Box As New Dialog("Cancel", "Robert")
            Main.ChangeNameToolStripMenuItem.PerformClick()
        End Using
        Assert.Equal("Bob", Options.usrName)
    End Sub

    <Fact>
    Public Sub IMWindowShowsThePeersInfoAndAddress()
        Dim IM As frmIM = OpenIM()
        ' Get info sends code 9 and records the request. The answer (code 6) is shown only because
        ' it comes from that user's address, and RequestedInfo is cleared afterwards.
        IM.GetInfoToolStripMenuItem.PerformClick()
        Assert.Equal(ChrW(9), Peer.Receive())
        Using Box As New Dialog("OK")
            Peer.Send(ChrW(6) & "Computer name: peer")
            Assert.Equal("User info", Box.Titles.Single())
            Assert.Contains("Computer name: peer", Box.Messages.Single())
        End Using
        Assert.Null(RequestedInfo)

        Using Box As New Dialog("OK")
            IM.ShowIPAddressToolStripMenuItem.PerformClick()
            Assert.Equal("User info", Box.Titles.Single())
            Assert.Contains("IP address: 127.0.0.2", Box.Messages.Single())
        End Using
    End Sub

    <Fact>
    Public Sub BlockDropsThePeerAndTheBlockListAddsAndRemoves()
        Dim IM As frmIM = OpenIM()
        ' Opening the block list first makes its default form instance exist, so Blocks refers to
        ' the window under test.
        Main.BlockListToolStripMenuItem.PerformClick()
        Dim Blocks As frmBlock = Sabre.My.MyProject.Forms.frmBlock
        ' Blocking removes the user from the list, and its next presence is dropped before any
        ' user is made.
        IM.BlockToolStripMenuItem.PerformClick()
        Assert.Equal({"127.0.0.2"}, colBlock)
        Assert.Equal(0, Main.lvwUsers.Items.Count)
        Peer.Send(ChrW(1) & ChrW(1) & "Alice")
        Assert.Equal(0, colUsers.Count)

        Using Box As New Dialog("OK", "10.0.0.9")
            Blocks.cmdAdd.PerformClick()
        End Using
        ' A text that is not an address brings up a "Warning" box. Answering OK there still adds
        ' the text, while Cancel on the next entry keeps "nor this" out.
        Using Box As Dialog = New Dialog("OK", "not an address").Then("OK")
            Blocks.cmdAdd.PerformClick()
            Assert.Equal("Warning", Box.Titles(1))
        End Using
        Using Box As Dialog = New Dialog("OK", "nor this").Then("Cancel")
            Blocks.cmdAdd.PerformClick()
        End Using
        Assert.Equal({"127.0.0.2", "10.0.0.9", "not an address"}, colBlock)
        ' The list box must mirror colBlock in both content and order.
        Assert.Equal(colBlock, Blocks.lstBlocks.Items.Cast(Of String))

        Blocks.lstBlocks.SelectedIndices.Add(0)
        Blocks.cmdRemove.PerformClick()
        Assert.Equal({"10.0.0.9", "not an address"}, colBlock)
        Assert.Equal(colBlock, Blocks.lstBlocks.Items.Cast(Of String))
    End Sub

    <Fact>
    Public Sub LinkedFileArrivesAsALink()
        Dim IM As frmIM = OpenIM()
        Dim File As String = IO.Path.Combine(IO.Path.GetTempPath(), "shared notes.txt")
        IO.File.WriteAllText(File, "")
        Using Box As New Dialog("Open", File)
            IM.LinkLocalNetworkFileToolStripMenuItem.PerformClick()
        End Using
        Dim Link As String = Peer.Receive()
        Assert.StartsWith(ChrW(2) & "{\rtf1\ansi ", Link)
        Assert.Contains("file://", Link)
        ' The space in the file name appears as an underscore before the "|" in the link.
        Assert.Contains("shared_notes|", Link)

        ' This copy receiving the same message adds it as rich text, not as its source. (Mono's
        ' RichTextBox keeps all of it hidden after \v, so the link itself is not visible here.)
        Peer.Send(Link)
        ' Splitting on "Alice (" gives 3 pieces, meaning two lines from Alice: the earlier "hi"
        ' and the link.
        Assert.Equal(3, IM.txtIM.Text.Split({"Alice ("}, StringSplitOptions.None).Length)
        Assert.DoesNotContain("rtf1", IM.txtIM.Text)
    End Sub

    <Fact>
    Public Sub ClickedLinkToAMissingFileOrAnotherSchemeOpensNothingAndWarns()
        Dim IM As frmIM = OpenIM()
        Dim Missing As String = IO.Path.Combine(IO.Path.GetTempPath(), "missing")
        Using Box As Dialog = New Dialog("OK").Then("OK")
            ' The warning names the path plus ".txt", the last "|" part, so the middle part is not
            ' used in the file that is checked.
            ClickLink(IM, "file://" & Missing & "|notes|.txt")
            ClickLink(IM, "news:comp.lang.basic")
            Assert.Equal({"Warning", "Warning"}, Box.Titles)
            Assert.Contains("The linked file was not found: " & Missing & ".txt", Box.Messages(0))
            Assert.Contains("not a web or mail address", Box.Messages(1))
        End Using
    End Sub

    <Fact>
    Public Sub OptionsMenuChangesEveryOpenIMWindow()
        SignOn()
        DoubleClick("Alice")
        ' Carol's peer socket closes once she signs on, but her user remains listed until
        ' announcement ticks age it out.
        Using Other As New Peer("127.0.0.3")
            Other.Send(ChrW(1) & ChrW(1) & "Carol")
        End Using
        DoubleClick("Carol")
        Dim Windows As List(Of frmIM) = colIMForms.Cast(Of frmIM).ToList()
        Assert.Equal(2, Windows.Count)

        ' The options file is deleted before each test, so one click each leaves sounds and
        ' flashing off and focus-steal prevention on. Every open window must then show the same
        ' checks.
        Windows(0).EnableIMSoundsToolStripMenuItem.PerformClick()
        Windows(0).EnableIMFlashingToolStripMenuItem.PerformClick()
        Windows(0).PreventFocusStealToolStripMenuItem.PerformClick()
        Assert.False(Options.IMSounds Or Options.IMFlash)
        Assert.True(Options.IMPreventFocus)
        For Each IM As frmIM In Windows
            Assert.False(IM.EnableIMSoundsToolStripMenuItem.Checked Or IM.EnableIMFlashingToolStripMenuItem.Checked)
            Assert.True(IM.PreventFocusStealToolStripMenuItem.Checked)
        Next

        ' The colour and font are set on Options beforehand and the dialogs are only confirmed.
        ' Both windows must then take the values.
        Options.IMBC = Color.Red
        Using Box As New Dialog("OK")
            Windows(0).ChangeIMBackcolorToolStripMenuItem.PerformClick()
        End Using
        Options.IMFont = New Font(FontFamily.GenericMonospace, 14)
        Using Box As Dialog = New Dialog("Apply").Then("OK")
            Windows(0).ChangeIMFontToolStripMenuItem.PerformClick()
        End Using
        For Each IM As frmIM In Windows
            Assert.Equal(Color.Red.ToArgb(), IM.txtIM.BackColor.ToArgb())
            Assert.Equal(14, IM.txtIM.Font.Size)
        Next
    End Sub

    Private Sub ClickLink(ByVal IM As frmIM, ByVal Link As String)
        ' Calls RichTextBox's protected OnLinkClicked through reflection, so the window's link
        ' handler runs as it would on a real click.
        GetType(RichTextBox).GetMethod("OnLinkClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(IM.txtIM, {New LinkClickedEventArgs(Link)})
    End Sub

    Private Sub DoubleClick(ByVal Name As String)
        ' Selects the item by key and raises the protected OnDoubleClick, so lvwUsers_DoubleClick
        ' in frmMain handles the selection.
        Main.lvwUsers.Items(Name).Selected = True
        GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Main.lvwUsers, {EventArgs.Empty})
    End Sub
End Class
