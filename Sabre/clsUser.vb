' Represents one peer on the network. The constructor registers it in modLM.colUsers under a
' unique display name and adds it to the main list; Refresh re-registers it when the name or away
' state changes, and Remove undoes both. Outgoing chat goes over UDP with a prefix character, and
' SendMessage records the text's length and character-code sum so the peer's confirmation can be
' matched in ConfirmMessage. A 1.5-second timer retransmits the last message until it is
' confirmed, giving up on the third tick.
Imports System.Media
Imports System.Net

Class clsUser
    Friend Username As String
    Friend VisibleUsername As String
    Friend IPAddress As IPAddress
    Friend LastHeard As Integer
    Friend IMForm As frmIM
    Friend IsAway As Boolean = False

    Private LastSentMessage As String
    Private LastSentLen As Integer
    Private LastSentSum As Integer
    Private LastReceivedMessage As String
    Private WithEvents tmrResponse As Timer
    Private NoResponseCount As Integer


    Friend Sub New(ByVal uName As String, ByVal IP As IPAddress, ByVal status As Char)
        Username = uName
        IPAddress = IP
        VisibleUsername = GetVisibleUsername()
        ' A status of ChrW(1) means present; any other character marks the user away.
        If status <> ChrW(1) Then IsAway = True
        ' The display name must be computed before this Add, because it is the collection key and
        ' GetVisibleUsername checks the existing keys.
        modLM.colUsers.Add(Me, VisibleUsername)
        frmMain.AddItemToList(Me)
        LastHeard = 0
        IMForm = Nothing
        Dim objIM As frmIM
        ' Reattaches an IM window still open for this IP, matching by address rather than by name.
        For Each objIM In modLM.colIMForms
            If IPAddress.Equals(objIM.IPAddress) Then
                objIM.Associate(Me)
                IMForm.AddLine(VisibleUsername & " (" & Format(Now, "hh:mm:ss tt") & ") has signed on.")
                Exit For
            End If
        Next
    End Sub
    Friend Sub Refresh(ByVal status As Char, ByVal Uname As String)
        ' bAway becomes True only when the away state flips, in either direction.
        Dim bAway As Boolean = False
        If status = ChrW(1) Then
            If IsAway = True Then bAway = True
            IsAway = False
        Else
            If IsAway = False Then bAway = True
            IsAway = True
        End If
        If (Uname <> Username) Or bAway Then
            ' The old entry is removed before GetVisibleUsername runs, so the user's own current
            ' name does not count as taken and a rename is not needlessly given a " (1)" suffix.
            frmMain.RemoveItemFromList(Me)
            modLM.colUsers.Remove(VisibleUsername)
            Username = Uname
            VisibleUsername = GetVisibleUsername()
            frmMain.AddItemToList(Me)
            modLM.colUsers.Add(Me, VisibleUsername)
            If (Not IMForm Is Nothing) Then IMForm.Text = VisibleUsername & " - " & IIf(IsAway, "IM (Away)", "IM")
        End If
        LastHeard = 0
    End Sub
    Friend Sub Remove()
        ' Stops any pending retransmission so the timer cannot fire for a user who is no longer
        ' listed.
        If Not (tmrResponse Is Nothing) Then
            tmrResponse.Stop()
            tmrResponse = Nothing
        End If
        If Not (IMForm Is Nothing) Then
            IMForm.AddLine(VisibleUsername & " (" & Format(Now, "hh:mm:ss tt") & ") has signed off.")
            IMForm.Dissociate()
        End If
        modLM.colUsers.Remove(VisibleUsername)
        frmMain.RemoveItemFromList(Me)

    End Sub
    Friend Sub SendMessage(ByVal Message As String)
        ' For "Hi" the length is 2 and the sum is 72 + 105 = 177; the peer sends these back, and
        ' ConfirmMessage compares them.
        LastSentSum = 0
        LastSentLen = Message.Length
        Dim i As Integer
        For i = 0 To Message.Length - 1
            LastSentSum += AscW(Message.Chars(i))
        Next
        LastSentMessage = Message
        ' The timer starts only when the unicast reports success, and NoResponseCount restarts at
        ' 0 for each new message.
        If UDP_MessageUnicast(IPAddress, ChrW(2) & Message) Then
            NoResponseCount = 0
            tmrResponse = New Timer()
            tmrResponse.Interval = 1500
            tmrResponse.Start()
        End If
    End Sub
    Friend Sub ReceiveMessage(ByVal Message As String)
        SendConfirm(Message)
        NewLine(VisibleUsername & " (" & Format(Now, "hh:mm:ss tt") & "): " & Message)
        If modLM.MyAway Then SendNoVerify("(Away message) " & modLM.MyAwayMessage)
    End Sub
    Friend Sub SendConfirm(ByVal Message As String)
        Dim i As Integer
        Dim iSum As Integer = 0
        Dim iLen As Integer
        LastReceivedMessage = Message
        iLen = Message.Length()
        For i = 0 To Message.Length() - 1
            iSum = iSum + AscW(Message.Chars(i))
        Next i
        ' The reply is ChrW(3) followed by the length, a space and the sum, for example "2 177"
        ' for "Hi".
        UDP_MessageUnicast(IPAddress, ChrW(3) & iLen & " " & iSum)

    End Sub
    Friend Sub ConfirmMessage(ByVal iLen As Integer, ByVal iSum As Integer)
        ' Only the length and sum are compared, so any text with the same length and
        ' character-code sum also counts as confirmed.
        If (iLen = LastSentLen) And (iSum = LastSentSum) Then
            If Not (IMForm Is Nothing) Then IMForm.Unlock()
            tmrResponse.Stop()
            tmrResponse = Nothing
            LastSentMessage = ""
            LastSentLen = 0
            LastSentSum = 0
        End If
    End Sub
    Private Sub tmrResponse_Tick(sender As Object, e As EventArgs) Handles tmrResponse.Tick
        ' With a 1500 ms interval, ticks 1 and 2 resend with prefix ChrW(4) at about 1.5 s and 3
        ' s; tick 3, at about 4.5 s, locks the window and clears the pending state.
        NoResponseCount += 1
        If NoResponseCount = 3 Then
            If Not (IMForm Is Nothing) Then IMForm.LockTimeout()
            tmrResponse.Stop()
            tmrResponse = Nothing
            LastSentMessage = ""
            LastSentLen = 0
            LastSentSum = 0
        Else
            UDP_MessageUnicast(IPAddress, ChrW(4) & LastSentMessage)
        End If
    End Sub

    Friend Sub ReceiveCorrection(ByVal Message As String)
        ' When nothing has been received yet, the text is handled as a new message; ReceiveMessage
        ' stores it, so the next test matches and the sub exits.
        If LastReceivedMessage = "" Then ReceiveMessage(Message)
        ' A retransmission equal to the last received text is a duplicate and is ignored without
        ' another confirmation.
        If LastReceivedMessage = Message Then Exit Sub
        SendConfirm(Message)
        NewLine(VisibleUsername & " (This message is flagged as a retransmission of a previous message that may have not been received or was received incorrectly.) (" & Format(Now, "hh:mm:ss tt") & "): " & Message)
        If modLM.MyAway Then SendNoVerify("(Away message) " & modLM.MyAwayMessage)
    End Sub
    Friend Sub SendNoVerify(ByVal Message As String)
        UDP_MessageUnicast(IPAddress, ChrW(8) & Message)
    End Sub
    Friend Sub ReceiveNoVerify(ByVal Message As String)
        NewLine(VisibleUsername & " (" & Format(Now, "hh:mm:ss tt") & "): " & Message)
    End Sub
    Friend Sub NewLine(ByVal msg As String, Optional ByVal sound As Boolean = True, Optional ByVal flash As Boolean = True, Optional ByVal nocreatewindow As Boolean = False)
        If Not (IMForm Is Nothing) Then
            IMForm.AddLine(msg)
            If flash Then IMForm.NewMessage()
            If Options.IMSounds And sound And Not modLM.SilentMode Then
                Try
                    SystemSounds.Beep.Play()
                Catch ex As Exception

                End Try
            End If

        Else
            ' Lets callers post a line only when a window already exists.
            If nocreatewindow Then Exit Sub
            IMForm = New frmIM(IPAddress, Me)
            ' In silent mode the window is still created and gets the line, but it is not shown.
            If Not modLM.SilentMode Then
                If (Options.IMPreventFocus) Then modLM.SetWindowPos(IMForm.Handle, 1, 0, 0, 0, 0, 19)
                IMForm.Show()
            End If
            IMForm.AddLine(msg)
            If flash Then IMForm.NewMessage()
            If Options.IMSounds And sound And Not modLM.SilentMode Then
                Try
                    SystemSounds.Question.Play()
                Catch ex As Exception

                End Try

            End If
        End If
    End Sub
    Friend Sub GetInfo()
        ' Records this user so the reply to the ChrW(9) request can be attributed to it.
        modLM.RequestedInfo = Me
        UDP_MessageUnicast(IPAddress, ChrW(9))
    End Sub
    Friend Sub ShowIP()
        MsgBox(VisibleUsername & vbCrLf & vbCrLf & "IP address: " & IPAddress.ToString(), MsgBoxStyle.Information, "User info")
    End Sub
    Friend Sub BlockUser()
        modLM.colBlock.Add(IPAddress.ToString())
        If frmBlock.Created Then frmBlock.lstBlocks.Items.Add(IPAddress.ToString())
        Remove()
    End Sub
    Private Function GetVisibleUsername() As String
        Dim strProposedName As String = Username
        Dim i As Integer = 0
        ' If "Bob" is taken, tries "Bob (1)", "Bob (2)" and so on until a free key is found.
        While modLM.colUsers.Contains(strProposedName)
            i = i + 1
            strProposedName = Username & " (" & i & ")"
        End While
        Return strProposedName
    End Function
End Class
