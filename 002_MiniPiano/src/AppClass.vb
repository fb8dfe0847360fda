''' <summary>
''' Application-wide start and end: chord types, key captions, the MIDI output and BASS.
''' </summary>
Public Class AppClass
    Public Username As String = ""
    Public Key As String = ""
    Public BassInitialized As Boolean

    Public Sub InitializeApp()
        Util_InitChordTypeList()
        Init_UtilModule()
        Global_MidiOutputObj.OpenDevice()
        BassInitialized = BASSMain.BASS_Init(-1, 44100, 0, IntPtr.Zero)
    End Sub

    Public Sub FreeApp()
        Global_MidiOutputObj.CloseDevice()
        If BassInitialized Then BASSMain.BASS_Free()
        BassInitialized = False
    End Sub
End Class
