' Plays notes and chords live from key presses. A press looks up the key's event in the keyboard
' setup, then sends a MIDI note-on for a note or starts a chord player for a chord. It records
' what is sounding in a 256-slot table indexed by key number. Releasing the key, calling Stop, or
' changing the channel while active ends the sound through EndEvent. Chord players share this
' object's clock and are advanced by PlayEvents. Start must be called, and Midi assigned, before
' presses are acted on.
Option Strict On
Option Explicit On

Public Class KeyboardInput_PlayerClass
    Public wClock As New ClockClass
    Public Midi As MidiApiClass
    Public WithEvents PlayEventOBJ As Util_EventRaiserClass
    ''' <summary>
    ''' One slot per key number, so a KeyN outside 0 to 255 throws. A slot remembers what its key
    ''' started, so the release can end exactly that note or chord player.
    ''' </summary>
    Private KeyEvents(255) As KeyEvents_Struct
    Private isActive As Boolean = False
    Private wMidiChannelN As Integer = 0
    Private keySetupObj As KeyboardSetupClass
    Private WithEvents keyInputObj As KeyboardInputClass

    Private Structure KeyEvents_Struct
        Dim MidiNoteN As Integer
        Dim ChordPlayerObj As ChordPlayerClass
        Dim EventType As Util_EventsClass.EventTypeEnum
    End Structure

    Public Property MidiChannelN() As Integer
        Get
            Return wMidiChannelN
        End Get
        Set(ByVal Value As Integer)
            ' While active, everything is stopped on the old channel first, so the note-offs go to
            ' the channel the note-ons used. Start then resets the clock to 0 and clears the
            ' table.
            If Me.wMidiChannelN <> Value Then
                If isActive Then
                    Me.Stop()
                    Me.wMidiChannelN = Value
                    Me.Start()
                Else
                    Me.wMidiChannelN = Value
                End If
            End If
        End Set
    End Property

    Sub New(ByVal keyboardInputObj As KeyboardInputClass, ByVal keyboardSetupObj As KeyboardSetupClass)
        Me.keyInputObj = keyboardInputObj
        Me.keySetupObj = keyboardSetupObj

    End Sub

    Private Sub util_ClearKeyEvents()
        ' ReDim without Preserve allocates a fresh array of the same size. The loop then marks
        ' every slot empty, with -1 as the note and NONE as the type.
        ReDim KeyEvents(KeyEvents.GetUpperBound(0))
        Dim i As Integer
        For i = 0 To KeyEvents.GetUpperBound(0)
            With KeyEvents(i)
                .ChordPlayerObj = Nothing
                .MidiNoteN = -1
                .EventType = Util_EventsClass.EventTypeEnum.NONE
            End With
        Next
    End Sub

    Public Sub Start()
        ' Start does nothing when already active, so the clock is reset to 0 only on the first
        ' Start after a Stop.
        If Not Me.isActive Then
            Me.wClock.SetTime(0)
            Me.wClock.Start()
            Me.isActive = True
            Me.util_ClearKeyEvents()
        End If
    End Sub
    Public Sub [Stop]()
        If Me.isActive Then
            Dim i As Integer
            ' EndEvent is called on every slot, including empty ones where it only resets the
            ' type, and only then is the clock paused.
            For i = 0 To KeyEvents.GetUpperBound(0)
                Me.EndEvent(i)
            Next
            Me.isActive = False
            Me.wClock.Pause()
        End If
    End Sub


    Private Sub keyInputObj_KeyPressed(ByVal KeyN As Integer) Handles keyInputObj.KeyPressed
        If Not Me.isActive Then Exit Sub

        Dim keyEvent As Object
        keyEvent = keySetupObj.GetKeyEvent(KeyN)

        ' Event types other than Note and Chord are ignored, and nothing is stored for them.
        Select Case Util_EventsClass.GetEventType(keyEvent)
            Case Util_EventsClass.EventTypeEnum.Note
                Dim NOBJ As ChEvent_Note_Class
                NOBJ = CType(keyEvent, ChEvent_Note_Class)
                Me.Midi.NoteOn(MidiChannelN, NOBJ.MidiNoteN, NOBJ.Volume)
                ' The note number is kept so the release sends NoteOff for the same note on the
                ' current channel.
                Me.KeyEvents(KeyN).MidiNoteN = NOBJ.MidiNoteN
                Me.KeyEvents(KeyN).EventType = Util_EventsClass.EventTypeEnum.Note
            Case Util_EventsClass.EventTypeEnum.Chord
                Dim ChordOBJ As ChEvent_Chord_Class
                Dim PlayerOBJ As ChordPlayerClass
                ChordOBJ = CType(keyEvent, ChEvent_Chord_Class)
                PlayerOBJ = New ChordPlayerClass(ChordOBJ, Me.Midi, Me.MidiChannelN)
                ' Length is overwritten on the chord object after the player was built from it and
                ' before Init and Start. The chord is ended by the key release, not by reaching
                ' its length.
                ChordOBJ.Length = 1000000
                ' The player shares this clock, so its timing counts from the moment Start reset
                ' the clock to 0.
                PlayerOBJ.wClock = Me.wClock
                PlayerOBJ.Init(-1)
                PlayerOBJ.Start()
                ' Pressing the same key again before releasing it overwrites this slot.
                Me.KeyEvents(KeyN).ChordPlayerObj = PlayerOBJ
                Me.KeyEvents(KeyN).EventType = Util_EventsClass.EventTypeEnum.Chord
                Me.PlayEvents()
        End Select


    End Sub
    Private Sub keyInputObj_KeyReleased(ByVal KeyN As Integer) Handles keyInputObj.KeyReleased
        If Not Me.isActive Then Exit Sub
        Me.EndEvent(KeyN)
    End Sub
    ''' <summary>
    ''' Only chord slots need periodic work. Each call advances every currently held chord player
    ''' once.
    ''' </summary>
    Public Sub PlayEvents()
        If Not Me.isActive Then Exit Sub
        Dim i As Integer
        For i = 0 To Me.KeyEvents.GetUpperBound(0)
            If Me.KeyEvents(i).EventType = Util_EventsClass.EventTypeEnum.Chord Then
                Me.KeyEvents(i).ChordPlayerObj.PlayFunction()
            End If
        Next


    End Sub
    ''' <summary>
    ''' This can be called on any slot. A note gets NoteOff with velocity 100, a chord player is
    ''' stopped and dropped, and an empty slot is just reset to NONE.
    ''' </summary>
    Private Sub EndEvent(ByVal KeyN As Integer)
        Select Case Me.KeyEvents(KeyN).EventType
            Case Util_EventsClass.EventTypeEnum.Note
                Me.Midi.NoteOff(Me.MidiChannelN, Me.KeyEvents(KeyN).MidiNoteN, 100)
            Case Util_EventsClass.EventTypeEnum.Chord
                Me.KeyEvents(KeyN).ChordPlayerObj.Stop()
                Me.KeyEvents(KeyN).ChordPlayerObj = Nothing
        End Select
        Me.KeyEvents(KeyN).EventType = Util_EventsClass.EventTypeEnum.NONE
    End Sub

    ''' <summary>
    ''' This external event drives the chord players between key presses.
    ''' </summary>
    Private Sub PlayEventOBJ_EventRaised() Handles PlayEventOBJ.EventRaised
        Me.PlayEvents()
    End Sub
End Class
