Imports System.Net

''' <summary>
''' These tests send raw datagrams from the peer and check how HandleDatagram and the user objects
''' react and reply.
''' </summary>
Public Class ProtocolTests
    Inherits ProgramTest

    <Fact>
    Public Sub PresenceListsThePeerRefreshRenamesItAndSignOffRemovesIt()
        Dim User As clsUser = SignOn("Alice")
        Assert.Equal("Alice", Main.lvwUsers.Items("Alice").Text)

        ' A presence from a known address refreshes the same user object: it is renamed, rekeyed
        ' and marked away.
        Peer.Send(ChrW(1) & ChrW(2) & "Alicia")
        Assert.Same(User, colUsers("Alicia"))
        Assert.Equal("Alicia (Away)", Main.lvwUsers.Items("Alicia").Text)

        Peer.Send(ChrW(5))
        Assert.Equal(0, colUsers.Count)
        Assert.Equal(0, Main.lvwUsers.Items.Count)
    End Sub

    <Fact>
    Public Sub OwnBlockedAndUnknownDatagramsAreDropped()
        ' This machine's own broadcast comes from its own address.
        Using Self As New Sockets.UdpClient(New IPEndPoint(IPAddress.Loopback, 0))
            Self.Send({1, 1, 77}, 3, New IPEndPoint(IPAddress.Loopback, Options.Port))
        End Using
        Pump(Function() False, 0.3)
        colBlock.Add("127.0.0.2")
        Peer.Send(ChrW(1) & ChrW(1) & "Alice")
        Assert.Equal(0, colUsers.Count)

        colBlock.Clear()
        Peer.Send(ChrW(2) & "hi")
        ' The blocked presence never created a user, so this message from an unknown sender opens
        ' no window and gets no receipt.
        Assert.Equal(0, colIMForms.Count)
        Assert.Null(Peer.Receive(0.3))
    End Sub

    <Fact>
    Public Sub MessageOpensAnIMWindowAndIsReceipted()
        SignOn()
        Peer.Send(ChrW(2) & "hi")
        Assert.Contains("): hi", IMText())
        ' The receipt holds the length of "hi" and its code sum: 2 and 104 + 105 = 209.
        Assert.Equal(ChrW(3) & "2 209", Peer.Receive())
    End Sub

    <Fact>
    Public Sub ReceiptShowsTheSentMessage()
        Dim IM As frmIM = SendFromIMWindow("hello")
        ' A sent message appears in the window only after its receipt arrives. For "hello" that
        ' receipt is 5 and 104 + 101 + 108 + 108 + 111 = 532.
        Assert.DoesNotContain("hello", IM.txtIM.Text)

        Peer.Send(ChrW(3) & "5 532")
        Assert.Contains(Options.usrName & " (", IM.txtIM.Text)
        Assert.Contains("): hello", IM.txtIM.Text)
    End Sub

    <Fact>
    Public Sub UnreceiptedMessageIsResentTwiceThenReportedUnverified()
        Dim IM As frmIM = SendFromIMWindow("hello")
        ' With no receipt the message is resent twice as code 4, then marked unverified, and
        ' nothing more is sent.
        Assert.Equal(ChrW(4) & "hello", Peer.Receive())
        Assert.Equal(ChrW(4) & "hello", Peer.Receive())
        Assert.True(Pump(Function() IM.txtIM.Text.Contains("(The delivery of this message could not be verified.)"), 3))
        Assert.Null(Peer.Receive(1))
    End Sub

    <Fact>
    Public Sub MessageWaitsWhileOneIsPendingAndEnterTypesNoLineBreak()
        Dim IM As frmIM = SendFromIMWindow("hello")
        IM.txtSend.Text = "again"
        ' While a message is still unreceipted, Send and Enter transmit nothing and the text stays
        ' in the box. Enter also suppresses its key press, so no line break is typed.
        IM.btnSend.PerformClick()
        Dim Enter As New KeyEventArgs(Keys.Enter)
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(IM.txtSend, {Enter})
        Assert.True(Enter.SuppressKeyPress)
        Assert.Null(Peer.Receive(0.3))
        Assert.Equal("again", IM.txtSend.Text)

        ' Once the receipt arrives the pending message is released and the next send goes out as
        ' code 2.
        Peer.Send(ChrW(3) & "5 532")
        Assert.Contains("): hello", IM.txtIM.Text)
        IM.btnSend.PerformClick()
        Assert.Equal(ChrW(2) & "again", Peer.Receive())
    End Sub

    ''' <summary>Opens an IM window by a message from the peer, and sends Message from it.</summary>
    Private Function SendFromIMWindow(ByVal Message As String) As frmIM
        Dim IM As frmIM = OpenIM()
        IM.txtSend.Text = Message
        IM.btnSend.PerformClick()
        Assert.Equal(ChrW(2) & Message, Peer.Receive())
        Return IM
    End Function

    <Fact>
    Public Sub ResendIsShownOnceAndReceiptedOnce()
        SignOn()
        ' The first resend is shown and receipted like a message. An identical repeat is neither
        ' shown again nor receipted.
        Peer.Send(ChrW(4) & "hi")
        Assert.Contains("): hi", IMText())
        Assert.Equal(ChrW(3) & "2 209", Peer.Receive())

        Peer.Send(ChrW(4) & "hi")
        Assert.Equal(1, IMText().Split({"): hi"}, StringSplitOptions.None).Length - 1)
        Assert.Null(Peer.Receive(0.3))
    End Sub

    <Fact>
    Public Sub AwayReplyIsShownWithNoReceipt()
        SignOn()
        ' An away reply (code 8) is displayed but never receipted, so two away users cannot answer
        ' each other endlessly.
        Peer.Send(ChrW(8) & "(Away message) out")
        Assert.Contains("): (Away message) out", IMText())
        Assert.Null(Peer.Receive(0.3))
    End Sub

    <Fact>
    Public Sub InfoRequestIsAnsweredAndAnUnrequestedAnswerDropped()
        SignOn()
        Peer.Send(ChrW(9))
        Assert.StartsWith(ChrW(6) & "Computer name: " & Environment.MachineName, Peer.Receive())

        Using Box As New Dialog("OK")
            ' With RequestedInfo Nothing, an unasked code 6 answer opens no box.
            Peer.Send(ChrW(6) & "Computer name: peer")
            Assert.Empty(Box.Titles)
        End Using
    End Sub

    <Fact>
    Public Sub UnheardUserIsRemovedAfterAFewAnnouncementTicks()
        SignOn()
        Peer.Send(ChrW(2) & "hi")
        ' Counting from a freshly heard user, three ticks bring LastHeard to 3, which is not above
        ' MaxLastHeard. The fourth tick makes it 4 and removes the user.
        For Tick As Integer = 1 To 3
            AnnounceTick()
        Next
        Assert.True(colUsers.Contains("Alice"))
        AnnounceTick()
        Assert.False(colUsers.Contains("Alice"))
        ' The open IM window records the removal as a sign-off.
        Assert.Contains("has signed off.", IMText())
    End Sub
End Class
