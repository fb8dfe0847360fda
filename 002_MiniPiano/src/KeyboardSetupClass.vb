''' <summary>
''' Maps key numbers to event objects (single notes, chords or octave changes), which the Cfg
''' methods set and GetKeyEvent reads back, with one lock shared by both. GetKeyEvent never hands
''' out the stored entry; it builds a new object from it. Note and chord copies also get the current
''' octave plus 2, so with NotesOctave 3 the note copy is built with 5.
''' </summary>
Public Class KeyboardSetupClass
    Private Const ChordOctaveADD As Integer = 2
    Private Const NotesOctaveADD As Integer = 2

    Private wChordsOctave As Integer
    Private wNotesOctave As Integer
    ''' <summary>
    ''' The upper bound is inclusive, so this holds 256 slots for keys 0 to 255; a KeyN outside that
    ''' range raises IndexOutOfRangeException in every method below.
    ''' </summary>
    Private KeysEvent(255) As Object

    ''' <summary>
    ''' Every setup change and lookup locks this object, so a lookup never runs while the table is
    ''' being changed.
    ''' </summary>
    Private SyncObj As New Object


    Public Property ChordsOctave() As Integer
        Get
            Return wChordsOctave
        End Get
        Set(ByVal Value As Integer)
            wChordsOctave = Value
        End Set
    End Property

    Public Property NotesOctave() As Integer
        Get
            Return wNotesOctave
        End Get
        Set(ByVal Value As Integer)
            wNotesOctave = Value
        End Set
    End Property


    Public Sub CfgSetNoteEvent(ByVal KeyN As Integer, ByVal NoteN As Integer, Optional ByVal Volume As Integer = 100)
        SyncLock SyncObj
            Dim NoteObj As ChEvent_Note_Class
            NoteObj = New ChEvent_Note_Class()
            NoteObj.NoteN = NoteN
            NoteObj.Volume = Volume
            Me.KeysEvent(KeyN) = NoteObj
        End SyncLock
    End Sub

    Public Sub CfgSetChordEvent(ByVal KeyN As Integer, ByVal ChordObj As ChEvent_Chord_Class)
        SyncLock SyncObj
            ' The reference itself is stored, so later changes to ChordObj show up in the next
            ' lookup of this key.
            Me.KeysEvent(KeyN) = ChordObj
        End SyncLock
    End Sub

    Public Sub CfgSetOctaveChangeEvent(ByVal KeyN As Integer, ByVal Target As MiscEvent_ChangeOctave.TargetEnum, ByVal Octave As Integer)
        SyncLock SyncObj
            Dim EventObj As New MiscEvent_ChangeOctave(Target, Octave)
            Me.KeysEvent(KeyN) = EventObj
        End SyncLock
    End Sub

    Public Sub CfgSetEvent(ByVal KeyN As Integer, ByVal EventObj As Object)
        SyncLock SyncObj
            ' Nothing, or an object whose type is not recognised as an event, empties the slot
            ' instead of being stored.
            If EventObj IsNot Nothing _
            AndAlso Util_EventsClass.GetEventType(EventObj) <> Util_EventsClass.EventTypeEnum.NONE Then
                Me.KeysEvent(KeyN) = EventObj
            Else
                Me.KeysEvent(KeyN) = Nothing
            End If
        End SyncLock
    End Sub


    Public Sub CfgClearSetup()
        SyncLock SyncObj
            Dim I As Integer
            ' Empties all 256 slots, leaving every key unassigned.
            For I = 0 To Me.KeysEvent.GetUpperBound(0)
                Me.KeysEvent(I) = Nothing
            Next I
        End SyncLock
    End Sub

    Public Function GetKeyEvent(ByVal KeyN As Integer) As Object
        SyncLock SyncObj
            Select Case Util_EventsClass.GetEventType(Me.KeysEvent(KeyN))

                Case Util_EventsClass.EventTypeEnum.Note
                    ' The octave passed in is NotesOctave + NotesOctaveADD, so a NotesOctave of 3
                    ' gives 5.
                    Return New ChEvent_Note_Class( _
                            CType(Me.KeysEvent(KeyN), ChEvent_Note_Class), Me.NotesOctave + NotesOctaveADD)

                Case Util_EventsClass.EventTypeEnum.Chord
                    Return New ChEvent_Chord_Class( _
                            CType(Me.KeysEvent(KeyN), ChEvent_Chord_Class), Me.ChordsOctave + ChordOctaveADD)

                Case Util_EventsClass.EventTypeEnum.Input_OctaveChange
                    Return New MiscEvent_ChangeOctave(CType(Me.KeysEvent(KeyN), MiscEvent_ChangeOctave))

                ' Covers empty slots and anything not recognised as an event.
                Case Else
                    Return Nothing

            End Select
        End SyncLock
    End Function

End Class
