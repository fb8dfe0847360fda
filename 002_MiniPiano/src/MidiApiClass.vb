' SKELETON (signatures only) - to be filled in by the keyboard/MIDI work.
Public Class MidiApiClass
    Public Structure Midi_PatchList_Struct
        Public PatchName As String
    End Structure

    Public DeviceID As Integer = -1
    Public Property MasterVolume As Integer = 100

    Public Function OpenDevice() As Boolean
    End Function
    Public Sub CloseDevice()
    End Sub
    Public Sub NoteOn(ByVal MidiChannelN As Integer, ByVal NoteN As Integer, ByVal Velocity As Integer)
    End Sub
    Public Sub NoteOff(ByVal MidiChannelN As Integer, ByVal NoteN As Integer, ByVal Velocity As Integer)
    End Sub
    Public Sub SetChannelPatch(ByVal MidiChannelN As Integer, ByVal PatchN As Integer)
    End Sub
    Public Sub SetChannelVolume(ByVal MidiChannelN As Integer, ByVal Volume As Integer)
    End Sub
    Public Sub SetChannelPan(ByVal MidiChannelN As Integer, ByVal Pan As Integer)
    End Sub
    Public Sub GetInstrumentList(ByVal isPercussion As Boolean, ByRef PatchList() As Midi_PatchList_Struct)
    End Sub
    Public Function GetPatchCaption(ByVal isPercussion As Boolean, ByVal PatchN As Integer) As String
    End Function
End Class
