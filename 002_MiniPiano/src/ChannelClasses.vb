''' <summary>
''' Plays channel events through a MIDI interface in step with a beat clock. ChannelPlayerClass
''' reads a channel's sorted event list as ClockClass time advances, sending note-on for due notes
''' and chord members and note-off once their end time passes; ChordPlayerClass does the same for
''' one chord started at a given time. Both keep an end time per MIDI note number, -1 when silent,
''' plus a keyed collection of chord notes waiting to start. Midi and wClock must be assigned before
''' the players run, and PlayFunction is polled repeatedly, its True result meaning work remains.
''' </summary>
Public Class ChannelPlayerClass

  Public Midi As MidiApiClass
  Public wClock As ClockClass

  Private wChannel As ChannelClass

  Private IDCounter As Integer

  ''' <summary>
  ''' Music time at which each MIDI note 0..127 must be switched off, -1 when silent; restarting a
  ''' pitch overwrites its slot.
  ''' </summary>
  Private MuteNoteTime(127) As Double

  Private ChordsNotesCollection As New Collection

  Public Sub Init(ByVal wChannelObj As ChannelClass)
    wChannel = wChannelObj

    Midi.SetChannelPan(wChannel.MidiChannelN, wChannel.Pan)

    Midi.SetChannelVolume(wChannel.MidiChannelN, wChannel.Volume)

    Midi.SetChannelPatch(wChannel.MidiChannelN, wChannel.PatchN)

  End Sub

  Public Sub Seek(ByVal TimePos As Double)
    wChannel.Events.Seek(TimePos)
  End Sub

  ''' <summary>
  ''' Needed before polling: the slots start at 0, which MuteActiveNotes would treat as notes ending
  ''' at time 0 and answer with note-offs.
  ''' </summary>
  Public Sub Play()
    IDCounter = 0
    Dim i As Integer

    For i = 0 To MuteNoteTime.GetUpperBound(0)
      MuteNoteTime(i) = -1
    Next

    ChordsNotesCollection.Clear()
  End Sub


  Public Sub [Stop]()
    ' A time past the latest event end, so every note started from a plain note event gets its
    ' note-off.
    MuteActiveNotes(wChannel.Events.GetChannelLength + 10)
  End Sub

  Public Function PlayFunction() As Boolean
    Dim r1, r2 As Boolean
    Dim CurMusicTime As Double
    Dim NextEventTime As Double


    If wChannel.Muted Then Exit Function

    CurMusicTime = wClock.CurTime

    NextEventTime = wChannel.Events.GetNextEvent_Stime

    ' Releasing first lets a note ending exactly now be switched off before an event starting now
    ' sounds the same pitch again.
    r1 = MuteActiveNotes(CurMusicTime)
    r2 = PlayChordNotes(CurMusicTime)

    ' True whenever an event waited at the cursor; once the list is exhausted the result reflects
    ' only sounding notes and waiting chord notes, so False means nothing is left.
    If NextEventTime <> -1 Then
      Do While NextEventTime <= CurMusicTime And NextEventTime <> -1
        Dim wEventObj As Object
        wEventObj = wChannel.Events.GetNextEvent
        Dim wETime As New ChEvent_Wrapper_Class(wEventObj)
        ' Events already over are consumed silently: a note at Stime 2 with Length 1 is skipped
        ' when a late poll reads 3.5.
        If wETime.Length + wETime.Stime > CurMusicTime Then
          Select Case Util_EventsClass.GetEventType(wEventObj)
            Case Util_EventsClass.EventTypeEnum.Note
              Dim wNote As ChEvent_Note_Class = wEventObj
              Midi.NoteOn(wChannel.MidiChannelN, wNote.MidiNoteN, wNote.Volume)
              MuteNoteTime(wNote.MidiNoteN) = wETime.Length + wETime.Stime

            Case Util_EventsClass.EventTypeEnum.Chord
              Dim wChord As ChEvent_Chord_Class = wEventObj
              Dim wChNote As ChEvent_Note_Class

              Dim c() As ChEvent_Note_Class
              wChord.GetMidiNotes(c)

              Dim i As Integer
              For i = 0 To c.Length - 1
                wChNote = c(i)
                If Not wChNote Is Nothing Then
                  ' Chord note times are offsets; a chord at 8 with an offset of 0.5 gives 8.5.
                  wChNote.Stime = wChord.Stime + wChNote.Stime
                  wChNote.ID = IDCounter
                  ChordsNotesCollection.Add(wChNote, Str(IDCounter))
                  IDCounter += 1
                End If
              Next
              PlayChordNotes(CurMusicTime)

          End Select


        End If

        NextEventTime = wChannel.Events.GetNextEvent_Stime


      Loop


      Return True
    Else
      Return r1 Or r2
    End If

  End Function

  Private Function PlayChordNotes(ByVal wTime As Double) As Boolean
    Dim r As Boolean = False
    Dim wNote As ChEvent_Note_Class
    For Each wNote In ChordsNotesCollection


      If wNote.Stime > wTime Then
        r = True
      Else
        Midi.NoteOn(wChannel.MidiChannelN, wNote.MidiNoteN, wNote.Volume)
        MuteNoteTime(wNote.MidiNoteN) = wNote.Length + wNote.Stime

        ChordsNotesCollection.Remove(Str(wNote.ID))

      End If

    Next


    Return r

  End Function

  ''' <summary>
  ''' Releases every note whose end time is at or before wTime: a slot holding 4.5 survives wTime 4
  ''' and gets its note-off at wTime 5. Returns True while any note sounds on.
  ''' </summary>
  Private Function MuteActiveNotes(ByVal wTime As Double) As Boolean
    Dim r As Boolean = False
    Dim i As Integer

    For i = 0 To MuteNoteTime.GetUpperBound(0)

      If MuteNoteTime(i) > wTime Then
        r = True
      ElseIf MuteNoteTime(i) >= 0 Then

        Midi.NoteOff(wChannel.MidiChannelN, i, 100)
        MuteNoteTime(i) = -1
      End If

    Next

    Return r

  End Function

End Class

Public Class ChordPlayerClass
  Public wClock As ClockClass

  Private wDone As Boolean = False
  Private STime As Double

  Private wChord As ChEvent_Chord_Class

  Private Midi As MidiApiClass
  Private wMidiChannelN As Integer

  Private IDCounter As Integer

  Private ChordsNotesCollection As New Collection

  Private NotesEndTime(127) As Double

  Public Event ChordEnded()

  Public ReadOnly Property Done() As Boolean
    Get
      Return wDone
    End Get
  End Property

  Public Sub New(ByVal ChordObj As ChEvent_Chord_Class, ByVal MidiApiObj As MidiApiClass, ByVal MidiChannelN As Integer)
    wChord = ChordObj
    wMidiChannelN = MidiChannelN
    Midi = MidiApiObj
  End Sub

  ''' <summary>
  ''' With StartTime omitted the chord starts at wClock.CurTime, so wClock must be set first.
  ''' </summary>
  Public Sub Init(Optional ByVal StartTime As Double = -1)
    STime = StartTime
    If StartTime = -1 Then
      STime = wClock.CurTime
    End If

    Dim c() As ChEvent_Note_Class
    wChord.GetMidiNotes(c)

    Dim wNote As ChEvent_Note_Class
    Dim i As Integer

    For Each wNote In c
      If Not wNote Is Nothing Then
        wNote.Stime = STime + wNote.Stime
        wNote.ID = IDCounter
        ChordsNotesCollection.Add(wNote, Str(IDCounter))
        IDCounter += 1
      End If
    Next

    For i = 0 To NotesEndTime.GetUpperBound(0)
      NotesEndTime(i) = -1
    Next
  End Sub

  ''' <summary>
  ''' Target is MusicTime, or STime plus ChordTime when MusicTime is -1; notes starting strictly
  ''' before it are dropped unplayed.
  ''' </summary>
  Public Sub Seek(Optional ByVal ChordTime As Double = -1, Optional ByVal MusicTime As Double = -1)
    Dim wTime As Double = MusicTime

    If wTime = -1 Then
      wTime = STime + ChordTime
    End If

    If MusicTime = -1 And ChordTime = -1 Then
      Throw New ArgumentException("Both arguments are empty")
    End If

    Dim wNote As ChEvent_Note_Class
    For Each wNote In ChordsNotesCollection
      If wNote.Stime < wTime Then
        ChordsNotesCollection.Remove(Str(wNote.ID))
      End If
    Next
  End Sub

  Public Sub Start()
    PlayFunction()
  End Sub

  Public Function PlayFunction() As Boolean
    Dim CurMusicTime As Double = wClock.CurTime
    Dim wNote As ChEvent_Note_Class

    For Each wNote In ChordsNotesCollection
      If wNote.Stime <= CurMusicTime Then
        Midi.NoteOn(wMidiChannelN, wNote.MidiNoteN, wNote.Volume)
        NotesEndTime(wNote.MidiNoteN) = wNote.Stime + wNote.Length
        ChordsNotesCollection.Remove(Str(wNote.ID))
      End If
    Next

    ' ChordEnded is raised on each call once no note waits to start, but Done turns True only when
    ' no note still sounds; the function then returns False, so True means notes still wait.
    If ChordsNotesCollection.Count = 0 Then
      Dim r As Boolean = MuteActiveNotes(wClock.CurTime)
      If Not r Then
        wDone = True
      End If
      RaiseEvent ChordEnded()
    Else
      Return True
    End If

  End Function

  Private Function MuteActiveNotes(ByVal CurTime As Double) As Boolean
    Dim r As Boolean = False
    Dim i As Integer

    For i = 0 To NotesEndTime.GetUpperBound(0)
      If NotesEndTime(i) <> -1 Then
        If NotesEndTime(i) > CurTime Then
          r = True
        Else
          Midi.NoteOff(wMidiChannelN, i, 100)
          NotesEndTime(i) = -1
        End If
      End If
    Next

    Return r
  End Function

  Public Sub [Stop]()
    Dim i As Integer

    For i = 0 To NotesEndTime.GetUpperBound(0)
      If NotesEndTime(i) <> -1 Then
        Midi.NoteOff(wMidiChannelN, i, 100)
      End If
    Next
  End Sub

End Class


Public Class ClockClass

  Private Paused As Boolean = True

  Private lSetTime As Double = 0, sTime As Double
  Private beatsPerSecond As Double = 1

  Private wBPM As Single = 60


  ''' <summary>
  ''' Pausing captures the beat position at the old tempo and restarting rebases it, so CurTime
  ''' keeps its value: at beat 8, going from 60 to 120 BPM leaves 8 and then advances 2 beats a
  ''' second.
  ''' </summary>
  Public Property BPM() As Single
    Get
      Return wBPM
    End Get
    Set(ByVal Value As Single)
      Dim r As Boolean = False

      If Not Paused Then
        r = True
        Me.Pause()
      End If

      wBPM = Value
      beatsPerSecond = wBPM / 60
      Me.SetTime(lSetTime)

      If r Then
        Me.Start()
      End If

    End Set
  End Property


  Public Sub Start()

    If Paused Then
      ' Backdates sTime so time resumes at lSetTime: beat 8 at 2 beats a second with Timer 100
      ' gives sTime 96, and at Timer 101 CurTime is (101 - 96) * 2 = 10.
      sTime = DateAndTime.Timer - (lSetTime / beatsPerSecond)
      Paused = False
    End If

  End Sub


  Public Sub Pause()

    lSetTime = CurTime
    Paused = True

  End Sub

  Public Sub SetTime(ByVal NewTime As Double)

    lSetTime = NewTime
    If Paused = False Then
      sTime = DateAndTime.Timer - (lSetTime / beatsPerSecond)
    End If

  End Sub

  Public ReadOnly Property CurTime() As Double
    Get
      If Paused Then Return lSetTime
      Dim t As Double
      t = DateAndTime.Timer

      ' Timer restarts at 0 at midnight; moving sTime back 86400 seconds keeps elapsed time
      ' continuous, so sTime 86390 and t 5 give sTime -10, 15 seconds elapsed.
      If t < sTime Then
        sTime = -(86400 - sTime)
      End If

      Return (t - sTime) * beatsPerSecond

    End Get
  End Property

  Public ReadOnly Property CurTimeSECS() As Double
    Get
      Return CurTime / beatsPerSecond
    End Get
  End Property

  Public Function Util_SecsToBeats(ByVal Secs As Double) As Double
    Return Secs * beatsPerSecond
  End Function
End Class
