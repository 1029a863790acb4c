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
        ''' No defaults are set, so unassigned colours stay Color.Empty and unassigned fonts stay
        ''' Nothing.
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

End Module
