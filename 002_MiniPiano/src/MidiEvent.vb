''' <summary>
''' One MIDI event at a position in beats, as ExportToAudio renders them. Data(1) and Data(2) are
''' the two data bytes: note and velocity, bank and program, or controller and value.
''' </summary>
Public Class MidiEvent
    Public Enum MidiEvent_Type
        NoteOn
        NoteOff
        Patch
        Controller
    End Enum

    Public BeatN As Double
    Public EventType As MidiEvent_Type
    Public MidiChannel As Integer
    Public Data(2) As Integer

    Public Sub New(ByVal BeatN As Double, ByVal EventType As MidiEvent_Type, ByVal MidiChannel As Integer, ByVal Data1 As Integer, ByVal Data2 As Integer)
        Me.BeatN = BeatN
        Me.EventType = EventType
        Me.MidiChannel = MidiChannel
        Data(1) = Data1
        Data(2) = Data2
    End Sub

    ' A note on with velocity 0 is a note off, as on the wire.
    Public ReadOnly Property IsNoteOnEvent() As Boolean
        Get
            Return EventType = MidiEvent_Type.NoteOn AndAlso Data(2) > 0
        End Get
    End Property

    Public ReadOnly Property IsNoteOffEvent() As Boolean
        Get
            Return EventType = MidiEvent_Type.NoteOff OrElse (EventType = MidiEvent_Type.NoteOn AndAlso Data(2) = 0)
        End Get
    End Property
End Class
