Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Text

''' <summary>
''' Runs the program's message loop (its timers included) until Done is true or Seconds pass.
''' </summary>
Friend Module Pumping
    Friend Function Pump(ByVal Done As Func(Of Boolean), Optional ByVal Seconds As Double = 3) As Boolean
        Dim Clock As Stopwatch = Stopwatch.StartNew()
        Do Until Done() Or Clock.Elapsed.TotalSeconds > Seconds
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Return Done()
    End Function
End Module

''' <summary>
''' Another host on the LAN: a socket on a loopback address of its own, on the program's port.
''' </summary>
Friend Class Peer
    Implements IDisposable
    Friend ReadOnly Address As IPAddress
    Private ReadOnly Client As New UdpClient()

    Friend Sub New(ByVal Address As String)
        Me.Address = IPAddress.Parse(Address)
        Client.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
        Client.Client.Bind(New IPEndPoint(Me.Address, Options.Port))
    End Sub

    ''' <summary>Sends Data to the program, and lets its receive timer handle it.</summary>
    Friend Sub Send(ByVal Data As String)
        Dim Bytes As Byte() = Encoding.UTF8.GetBytes(Data)
        Client.Send(Bytes, Bytes.Length, New IPEndPoint(IPAddress.Loopback, Options.Port))
        Pump(Function() False, 0.3)
    End Sub

    ''' <summary>The next datagram the program sent to this peer, or Nothing when none comes.</summary>
    Friend Function Receive(Optional ByVal Seconds As Double = 3) As String
        If Not Pump(Function() Client.Available > 0, Seconds) Then Return Nothing
        Dim From As New IPEndPoint(IPAddress.Any, 0)
        Return Encoding.UTF8.GetString(Client.Receive(From))
    End Function

    Friend Sub Dispose() Implements IDisposable.Dispose
        Client.Close()
    End Sub
End Class

''' <summary>
''' Answers the modal dialogs the program opens, in turn: each answer clicks its Button, after
''' typing Typed into the dialog's text box where given. Titles and Messages tell what they showed.
''' </summary>
Friend Class Dialog
    Implements IDisposable
    Friend ReadOnly Titles As New List(Of String)
    Friend ReadOnly Messages As New List(Of String)
    Private ReadOnly Answers As New Queue(Of String())
    Private WithEvents Watch As New Timer With {.Interval = 50}

    Friend Sub New(ByVal Button As String, Optional ByVal Typed As String = Nothing)
        [Then](Button, Typed)
        Watch.Start()
    End Sub

    ''' <summary>Adds the answer to the dialog after.</summary>
    Friend Function [Then](ByVal Button As String, Optional ByVal Typed As String = Nothing) As Dialog
        Answers.Enqueue({Button, Typed})
        Return Me
    End Function

    Private Sub Watch_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Watch.Tick
        Dim Box As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Modal And f.Visible)
        If Box Is Nothing Or Answers.Count = 0 Then Exit Sub
        Dim Answer As String() = Answers.Dequeue()
        Titles.Add(Box.Text)
        ' Mono's message box paints its text itself; an input box shows it in a label.
        Dim Field As FieldInfo = Box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Messages.Add(If(Field IsNot Nothing, CStr(Field.GetValue(Box)), Box.Controls.OfType(Of Label).Select(Function(l) l.Text).FirstOrDefault()))
        If Answer(1) IsNot Nothing Then
            Box.Controls.Cast(Of Control).First(Function(c) TypeOf c Is TextBox OrElse (TypeOf c Is ComboBox AndAlso CType(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDown)).Text = Answer(1)
        End If
        Box.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = Answer(0)).PerformClick()
    End Sub

    Friend Sub Dispose() Implements IDisposable.Dispose
        Watch.Dispose()
    End Sub
End Class

''' <summary>
''' A test of the running program: its main window is open, a peer at 127.0.0.2 is on the LAN, and
''' everything is closed and cleared afterwards.
''' </summary>
Public MustInherit Class ProgramTest
    Implements IDisposable
    Friend ReadOnly Main As frmMain = Sabre.My.MyProject.Forms.frmMain
    Friend ReadOnly Peer As Peer

    Protected Sub New()
        ' Each test starts from the default options.
        IO.File.Delete(OptionsFile)
        Main.Show()
        Peer = New Peer("127.0.0.2")
    End Sub

    ''' <summary>The peer announces itself as online under Name; the user the program made of it.</summary>
    Friend Function SignOn(Optional ByVal Name As String = "Alice") As clsUser
        Peer.Send(ChrW(1) & ChrW(1) & Name)
        Return CType(colUsers(Name), clsUser)
    End Function

    ''' <summary>Opens the peer's IM window by a message from it, once the peer has signed on.</summary>
    Friend Function OpenIM() As frmIM
        SignOn()
        Peer.Send(ChrW(2) & "hi")
        Peer.Receive()
        Return CType(colIMForms(Peer.Address.ToString()), frmIM)
    End Function

    ''' <summary>The text of the IM window the program has for the peer.</summary>
    Friend Function IMText() As String
        Return CType(colIMForms(Peer.Address.ToString()), frmIM).txtIM.Text
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each User As clsUser In colUsers.Cast(Of clsUser).ToList()
            User.Remove()
        Next
        For Each Form As Form In Application.OpenForms.Cast(Of Form).ToList()
            Form.Close()
        Next
        colBlock.Clear()
        MyAway = False
        SilentMode = False
        RequestedInfo = Nothing
        Peer.Dispose()
    End Sub
End Class
