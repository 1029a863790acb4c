Option Strict On

''' <summary>
''' Options is a Structure, so copying it to a local variable copies every field; edits to that copy
''' never reach modOptions.Options.
''' </summary>
Public Module modOptions
    ' Used to store options in a class.
    Public Options As OptionsStruct

    ' Used for the options structure.
    <Serializable()> Public Structure OptionsStruct
        'Connection
        Dim Port As Integer
        'User
        Dim usrName As String
        Dim IMPreventFocus As Boolean
        Dim IMSounds As Boolean
        Dim IMFlash As Boolean
        Dim ChatSounds As Boolean
        Dim ChatFlash As Boolean

        ' Advanced
        Dim localIF As Integer

        ' Security
        'Crypt
        Dim CryptString As String

        ' Appearance
        'IM
        Dim myIMFont As Font
        ''' <summary>
        ''' LoadOptions sets the fonts and colours to defaults where no options were saved.
        ''' </summary>
        Dim myIMFC As Color
        Dim IMFont As Font
        Dim IMFC As Color
        Dim IMBC As Color
        'Messages
        Dim myChatFont As Font
        Dim myChatFC As Color
        Dim ChatFont As Font
        Dim ChatFC As Color
        Dim ChatBC As Color

        ' Automaticly Saved
        Dim SaveExit As Boolean
        Dim Withwindows As Boolean
        Dim Systemtray As Boolean
        Dim Online As Boolean
        Dim ChatOpen As Boolean
        Dim MainWindowPoint As Point
        Dim ChatWindowPoint As Point
        Dim IMWindowPoint As Point
        Dim MainWindowSize As Size
        Dim ChatWindowSize As Size
        Dim IMWindowSize As Size

    End Structure

    ' The file the options are saved in, in the user's application data folder.
    Friend ReadOnly Property OptionsFile() As String
        Get
            Return IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Sabre", "Options.dat")
        End Get
    End Property

    ''' <summary>
    ''' Reads the options saved at the last exit, or sets the defaults where none were saved.
    ''' </summary>
    Public Sub LoadOptions()
        If IO.File.Exists(OptionsFile) Then
            Using Stream As IO.FileStream = IO.File.OpenRead(OptionsFile)
                Options = CType(New Runtime.Serialization.Formatters.Binary.BinaryFormatter().Deserialize(Stream), OptionsStruct)
            End Using
            Exit Sub
        End If
        Options = New OptionsStruct
        With Options
            .Port = 4569
            .usrName = Environment.UserName
            .myIMFont = New Font(FontFamily.GenericSansSerif, 9)
            .myIMFC = Color.Navy
            .IMFont = New Font(FontFamily.GenericSansSerif, 9)
            .IMFC = Color.Black
            .IMBC = Color.White
            .IMWindowSize = New Size(372, 338)
            .IMWindowPoint = New Point(100, 100)
            .IMSounds = True
            .IMFlash = True
        End With
    End Sub

    ''' <summary>
    ''' Saves the options to the file that LoadOptions reads.
    ''' </summary>
    Public Sub SaveOptions()
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(OptionsFile))
        Using Stream As IO.FileStream = IO.File.Create(OptionsFile)
            Call New Runtime.Serialization.Formatters.Binary.BinaryFormatter().Serialize(Stream, Options)
        End Using
    End Sub

End Module
