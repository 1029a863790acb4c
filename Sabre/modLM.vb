Imports System.Net
Imports System.Net.NetworkInformation
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' The program's shared state: the users online, the open IM windows, the block list, and the
''' one UDP socket everything is sent from.
''' </summary>
Module modLM
    ' clsUser objects, keyed by VisibleUsername.
    Friend colUsers As New Collection
    ' frmIM objects, keyed by the IP address's string.
    Friend colIMForms As New Collection
    ' Blocked IP addresses, as strings.
    Friend colBlock As New List(Of String)
    Friend MyAway As Boolean = False
    Friend MyAwayMessage As String = ""
    Friend SilentMode As Boolean = False
    ' The user whose info was last asked for (clsUser.GetInfo).
    Friend RequestedInfo As clsUser

    Private UDPClient As UdpClient
    ' This machine's own addresses, whose datagrams (its own broadcasts) are dropped.
    Private OwnAddresses As List(Of IPAddress)
    ' Announcement ticks a user may go unheard before it is removed.
    Private Const MaxLastHeard As Integer = 3

    Friend Declare Function SetWindowPos Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal hWndInsertAfter As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal uFlags As Integer) As Integer

    ''' <summary>
    ''' Opens the program's socket on Options.Port, able to broadcast.
    ''' </summary>
    Friend Sub OpenSocket()
        OwnAddresses = NetworkInterface.GetAllNetworkInterfaces().SelectMany(Function(n) n.GetIPProperties().UnicastAddresses).Select(Function(a) a.Address).ToList()
        UDPClient = New UdpClient()
        ' Lets another socket on this machine share the port, as a test's peer on another loopback address does.
        UDPClient.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
        UDPClient.Client.Bind(New IPEndPoint(IPAddress.Any, Options.Port))
        UDPClient.EnableBroadcast = True
    End Sub

    Friend Sub CloseSocket()
        UDPClient.Close()
    End Sub

    ''' <summary>
    ''' Sends Message as one datagram to IP on Options.Port.
    ''' </summary>
    ''' <returns>True when it went out, False when sending failed.</returns>
    Friend Function UDP_MessageUnicast(ByVal IP As IPAddress, ByVal Message As String) As Boolean
        Dim Data As Byte() = Encoding.UTF8.GetBytes(Message)
        Try
            UDPClient.Send(Data, Data.Length, New IPEndPoint(IP, Options.Port))
            Return True
        Catch ex As SocketException
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Announces this user to the LAN: ChrW(1), the status (ChrW(1) online, ChrW(2) away) and the name.
    ''' </summary>
    Friend Sub SendPresence()
        UDP_MessageUnicast(IPAddress.Broadcast, ChrW(1) & IIf(MyAway, ChrW(2), ChrW(1)) & Options.usrName)
    End Sub

    ''' <summary>
    ''' Every few seconds: removes the users not heard for too long, then announces this user.
    ''' </summary>
    Friend Sub AnnounceTick()
        For Each objUser As clsUser In colUsers.Cast(Of clsUser).ToList()
            objUser.LastHeard += 1
            If objUser.LastHeard > MaxLastHeard Then objUser.Remove()
        Next
        SendPresence()
    End Sub

    ''' <summary>
    ''' Handles every datagram waiting on the socket.
    ''' </summary>
    Friend Sub ReceiveDatagrams()
        Dim From As New IPEndPoint(IPAddress.Any, 0)
        While UDPClient.Available > 0
            Dim Data As Byte() = UDPClient.Receive(From)
            HandleDatagram(From.Address, Encoding.UTF8.GetString(Data))
        End While
    End Sub

    ''' <summary>
    ''' Hands a datagram to the user it comes from. Its first character says what the rest is.
    ''' </summary>
    Private Sub HandleDatagram(ByVal IP As IPAddress, ByVal Data As String)
        If OwnAddresses.Contains(IP) Or colBlock.Contains(IP.ToString()) Then Exit Sub
        Dim objUser As clsUser = colUsers.Cast(Of clsUser).FirstOrDefault(Function(u) u.IPAddress.Equals(IP))
        Dim Code As String = Left(Data, 1)
        Dim Text As String = Mid(Data, 2)
        If Code = ChrW(1) Then
            ' Presence: the status, then the name.
            If objUser Is Nothing Then
                objUser = New clsUser(Mid(Text, 2), IP, Left(Text, 1))
            Else
                objUser.Refresh(Left(Text, 1), Mid(Text, 2))
            End If
            Exit Sub
        End If
        If objUser Is Nothing Then Exit Sub
        Select Case Code
            Case ChrW(2)
                objUser.ReceiveMessage(Text)
            Case ChrW(3)
                ' A receipt: "length sum".
                Dim Parts As String() = Text.Split(" "c)
                objUser.ConfirmMessage(CInt(Parts(0)), CInt(Parts(1)))
            Case ChrW(4)
                objUser.ReceiveCorrection(Text)
            Case ChrW(5)
                objUser.Remove()
            Case ChrW(6)
                ' The answer to GetInfo, from the address it was asked of.
                If RequestedInfo IsNot Nothing AndAlso RequestedInfo.IPAddress.Equals(IP) Then
                    RequestedInfo = Nothing
                    MsgBox(objUser.VisibleUsername & vbCrLf & vbCrLf & Text, MsgBoxStyle.Information, "User info")
                End If
            Case ChrW(8)
                objUser.ReceiveNoVerify(Text)
            Case ChrW(9)
                UDP_MessageUnicast(IP, ChrW(6) & "Computer name: " & Environment.MachineName & vbCrLf & "Operating system: " & Environment.OSVersion.VersionString)
        End Select
    End Sub
End Module
