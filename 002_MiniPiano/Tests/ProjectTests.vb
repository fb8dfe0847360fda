Imports System.Windows.Forms

Public Class ProjectTests

    Private Shared Function NewProject() As ProjectClass
        Util_InitChordTypeList()
        Dim p As New ProjectClass(New MidiApiClass)
        p.KeyboardSetup.CfgSetNoteEvent(16, 0) ' Q plays note 0 of the notes octave: 48
        Return p
    End Function

    Private Shared Function Note(ByVal MidiNoteN As Integer, ByVal Stime As Double, ByVal Length As Double) As ChEvent_Note_Class
        Dim n As New ChEvent_Note_Class(False)
        n.NoteN = MidiNoteN : n.Stime = Stime : n.Length = Length : n.Volume = 100
        Return n
    End Function

    Private Shared Function Ch(ByVal p As ProjectClass, ByVal Key As String) As ChannelClass
        Return p.Channels(Key)
    End Function

    Private Shared Function EventsOf(ByVal p As ProjectClass, ByVal Key As String) As List(Of Object)
        Dim l As New List(Of Object)
        ' Seek(-1) puts the cursor before events starting at beat 0 or later, so TotalEvents calls
        ' to GetNextEvent return them all in order.
        Ch(p, Key).Events.Seek(-1)
        For i As Integer = 1 To Ch(p, Key).Events.TotalEvents
            l.Add(Ch(p, Key).Events.GetNextEvent)
        Next
        Return l
    End Function

    ' Records Q held from OnBeat to OffBeat, as BtnRec and BtnStop drive the project, with the
    ' clock held still so the times are exact.
    Private Shared Sub RecordQ(ByVal p As ProjectClass, ByVal OnBeat As Double, ByVal OffBeat As Double, ByVal StopBeat As Double)
        Dim f As IMessageFilter = p.KeyboardInput
        ' Pausing right after Record holds the clock still, so each SetTime below gives the key
        ' messages an exact beat.
        p.InitRecorder() : p.Seek(0) : p.Record() : p.Clock.Pause()
        p.Clock.SetTime(OnBeat)
        ' The Q key-down (&H100 with &H51) starts the note at OnBeat, the key-up ends it at
        ' OffBeat, and Stop at StopBeat closes the take.
        f.PreFilterMessage(Message.Create(IntPtr.Zero, &H100, New IntPtr(&H51), IntPtr.Zero))
        p.Clock.SetTime(OffBeat)
        f.PreFilterMessage(Message.Create(IntPtr.Zero, &H101, New IntPtr(&H51), IntPtr.Zero))
        p.Clock.SetTime(StopBeat)
        p.Stop()
    End Sub

    <Fact>
    Public Sub RecordedTakeGoesIntoTheSelectedChannelAndUndoRedoIt()
        Dim p As ProjectClass = NewProject()
        p.SelectedChannel = "3"
        RecordQ(p, 1, 2, 3)
        Dim e As ChEvent_Note_Class = EventsOf(p, "3").Single
        ' Q held from beat 1 to beat 2 gives note 48 at beat 1, one beat long. The project length
        ' is 2, the note's end, not the stop at 3.
        Assert.Equal({48.0, 1.0, 1.0}, {e.MidiNoteN, e.Stime, e.Length})
        Assert.Equal(2.0, p.GetProjectLength)
        Assert.True(p.FileChanged)
        Assert.Equal("recording", p.undo_UNDOCaption)
        ' Undo removes the take and moves "recording" to the redo caption. Redo puts the one note
        ' back.
        p.undo_UNDO()
        Assert.Equal(0, Ch(p, "3").Events.TotalEvents)
        Assert.Equal({"", "recording"}, {p.undo_UNDOCaption, p.undo_REDOCaption})
        p.undo_REDO()
        Assert.Equal(1, Ch(p, "3").Events.TotalEvents)
    End Sub

    <Fact>
    Public Sub OverwriteReplacesOnlyTheRecordedSpanAndMixKeepsAll()
        ' The same take runs in both record modes, on a fresh project each time.
        For Each wOverwrite As Boolean In {False, True}
            Dim p As ProjectClass = NewProject()
            p.Settings.Rec_Overwrite = wOverwrite
            ' The channel already holds 60 at beat 1 and 62 at beat 10. The take runs from beat 0
            ' to the stop at 3 and adds 48 at beat 2.
            Ch(p, "0").Events.AddEvent(Note(60, 1, 1))
            Ch(p, "0").Events.AddEvent(Note(62, 10, 1))
            RecordQ(p, 2, 2.5, 3)
            Dim wNotes = EventsOf(p, "0").Select(Function(e) CType(e, ChEvent_Note_Class).MidiNoteN)
            ' Overwrite drops 60, which lies inside the 0 to 3 span, and keeps 62, which lies
            ' after it. Mix keeps all three in time order: 60, 48, 62.
            Assert.Equal(If(wOverwrite, {48, 62}, {60, 48, 62}), wNotes.ToArray)
        Next
    End Sub

    <Fact>
    Public Sub SavedProjectReopensWithItsSettingsChordsChannelsAndDrumPattern()
        Dim p As ProjectClass = NewProject()
        p.BPM = 96 : p.KeyboardPreset = "Notes only (2 rows)" : p.SelectedChannel = "9"
        p.Settings.Rec_Overwrite = True : p.KeyboardSetup.NotesOctave = 3
        p.DrumPattern_FileName = "Rock" : p.DrumPattern_XMLString = "<Pattern><BeatsPerBar>4</BeatsPerBar></Pattern>"
        With Ch(p, "9") : .PatchN = 4 : .Volume = 90 : .Pan = 20 : End With
        Ch(p, "9").Events.AddEvent(Note(38, 1.5, 0.25))
        ' A chord from slot 5 (Am), with 3 as the second argument. After reloading it must give
        ' the notes 45, 48 and 52 (A C E).
        Ch(p, "1").Events.AddEvent(New ChEvent_Chord_Class(p.KeyboardChordSettings(5), 3))
        Dim wFile As String = Path.GetTempFileName()
        Assert.True(p.SaveProject(wFile))
        ' Saving records the file name and clears the changed flag.
        Assert.Equal({wFile, "False"}, {p.Filename, CStr(p.FileChanged)})

        Dim q As ProjectClass = NewProject()
        Assert.True(q.LoadProject(wFile))
        File.Delete(wFile)
        Assert.Equal(96.0F, q.BPM)
        ' The loaded BPM must reach the clock as well.
        Assert.Equal(96.0F, q.Clock.BPM)
        Assert.Equal({"Notes only (2 rows)", "9", "Rock", p.DrumPattern_XMLString}, {q.KeyboardPreset, q.SelectedChannel, q.DrumPattern_FileName, q.DrumPattern_XMLString})
        Assert.True(q.Settings.Rec_Overwrite)
        Assert.Equal(3, q.KeyboardSetup.NotesOctave)
        ' Seven slot captions come back, the last being B with the suffix of chord type 2.
        Assert.Equal({"C", "Dm", "Em", "F", "G", "Am", "B" & Global_ChordType(2).Suffix}, q.KeyboardChordSettings.Select(Function(k) k.Caption).ToArray)
        Assert.Equal({4, 90, 20}, {Ch(q, "9").PatchN, Ch(q, "9").Volume, Ch(q, "9").Pan})
        Dim n As ChEvent_Note_Class = EventsOf(q, "9").Single
        Assert.Equal({38.0, 1.5, 0.25}, {n.MidiNoteN, n.Stime, n.Length})
        Dim c As ChEvent_Chord_Class = EventsOf(q, "1").Single
        Dim wChordNotes() As ChEvent_Note_Class = Nothing
        c.GetMidiNotes(wChordNotes)
        ' Empty entries in the filled array are filtered out before the notes are compared.
        Assert.Equal({45, 48, 52}, wChordNotes.Where(Function(x) x IsNot Nothing).Select(Function(x) x.MidiNoteN).ToArray)
        Assert.False(q.FileChanged)
    End Sub

    <Fact>
    Public Sub AFileThatIsNotAProjectIsNotLoaded()
        Dim wFile As String = Path.GetTempFileName()
        Dim p As ProjectClass = NewProject()
        ' Text that is not XML, XML with a different root element, and a root that is never closed
        ' must all make LoadProject return False.
        For Each wText As String In {"not xml at all", "<Other><BPM>50</BPM></Other>", "<LittlePiano><BPM>50</BPM>"}
            File.WriteAllText(wFile, wText)
            Assert.False(p.LoadProject(wFile))
        Next
        File.Delete(wFile)
        ' A missing file fails too, and the project's Filename stays empty after all four
        ' failures.
        Assert.False(p.LoadProject(wFile))
        Assert.Equal("", p.Filename)
    End Sub

    <Fact>
    Public Sub ClearChannelMovesTheClockBackAndUndoRestoresIt()
        Dim p As ProjectClass = NewProject()
        Dim wUpdates As Integer = 0
        AddHandler p.Undo_UpdateProject, Sub(t) wUpdates += 1
        Ch(p, "0").Events.AddEvent(Note(60, 0, 4))
        Ch(p, "2").Events.AddEvent(Note(60, 0, 1))
        ' Channel 0 runs to beat 4 and channel 2 to beat 1, with the clock sitting at beat 3.
        p.Seek(3)
        ' As mnuClearChannel_Click does.
        p.undo_AddUNDO(ProjectClass.UndoClass.UndoType_Enum.ChannelEventChange, "clear channel", "0")
        Ch(p, "0").Events.ClearEvents()
        ' Once channel 0 is cleared the project is one beat long, so the clock is moved back from
        ' 3 to 1.
        p.util_UpdateClock_by_Length()
        Assert.Equal(1.0, p.Clock.CurTime)
        Assert.True(p.FileChanged)
        ' Undo must raise Undo_UpdateProject exactly once and bring the four-beat note back.
        p.undo_UNDO()
        Assert.Equal(1, wUpdates)
        Assert.Equal(4.0, p.GetProjectLength)
    End Sub

    <Fact>
    Public Sub MidiExportWritesTheTempoTrackAndAChannelTrackWithNotesAndChords()
        Dim p As ProjectClass = NewProject()
        Ch(p, "0").Events.AddEvent(Note(60, 0, 1))
        Dim wChord As New ChEvent_Chord_Class(p.KeyboardChordSettings(0), 4)
        wChord.Stime = 2 : wChord.Length = 1
        Ch(p, "1").Events.AddEvent(wChord)
        ' 0.1 beat is 19.2 ticks: these notes land on ticks 0, 19, 38 and 58 (58 - 38 = 20, hex 14).
        For k As Integer = 0 To 3
            ' k / 10 gives starts of 0, 0.1, 0.2 and 0.3 beats.
            Ch(p, "2").Events.AddEvent(Note(60 + k, k / 10, 1))
        Next
        Dim wFile As String = Path.GetTempFileName()
        p.ExportToMidiFile(wFile)
        Dim wHex As String = BitConverter.ToString(File.ReadAllBytes(wFile))
        File.Delete(wFile)
        ' The file opens with MThd, header length 6 and format 1, then 11 tracks: the tempo track
        ' and one for each of the ten channels.
        Assert.StartsWith("4D-54-68-64-00-00-00-06-00-01-00-0B", wHex)
        ' Channel 0: patch, volume and pan at 0, then note 60 on.
        Assert.Contains("C0-00-00-B0-07-64-00-B0-0A-40-00-90-3C-64", wHex)
        ' The chord's three notes on channel 1, at the chord's start: 2 beats (83 00 ticks) in.
        Assert.Contains("83-00-91-", wHex)
        ' Notes 48, 52 and 55 on channel 1 (status 91), each at velocity 100.
        For Each wOn As String In {"91-30-64", "91-34-64", "91-37-64"}
            Assert.Contains(wOn, wHex)
        Next
        ' Channel 2's notes 61, 62 and 63 follow at deltas of 19, 19 and 20 ticks (13, 13 and 14
        ' hex).
        Assert.Contains("13-92-3D-64-13-92-3E-64-14-92-3F-64", wHex)
    End Sub

    <Fact>
    Public Sub AudioExportListHasEveryChannelSetupFirstThenNotesInBeatOrder()
        Dim p As ProjectClass = NewProject()
        Ch(p, "9").Events.AddEvent(Note(38, 0, 1))
        Ch(p, "0").Events.AddEvent(Note(60, 1, 2))
        Ch(p, "0").Events.AddEvent(Note(62, 3, 1))
        ' The list starts with 30 setup events at negative beats (patch, volume and pan for ten
        ' channels), then the note events sorted by beat.
        Dim l As List(Of MidiEvent) = p.util_GetAudioEvents()
        Assert.Equal(30, l.TakeWhile(Function(e) e.BeatN < 0).Count)
        Assert.Equal(10, l.Where(Function(e) e.EventType = MidiEvent.MidiEvent_Type.Patch).Count)
        Dim wNotes = l.Skip(30).Select(Function(e) e.BeatN & If(e.IsNoteOnEvent, "+", "-") & e.MidiChannel & ":" & e.Data(1))
        ' At beat 1 the drum's note-off comes before channel 0's note-on. Data(1) is the note
        ' number.
        Assert.Equal("0+9:38 1-9:38 1+0:60 3-0:60 3+0:62 4-0:62", String.Join(" ", wNotes))
    End Sub

    <Fact>
    Public Sub TimeCaptionTruncatesTheSeconds()
        ' The seconds are cut, not rounded: 59.6 gives 00:59 and 119.7 gives 01:59.
        Assert.Equal({"00:59", "01:00", "01:59"}, {59.6, 60.2, 119.7}.Select(Function(t) Util_Class.Get_MMSS_Caption(t)).ToArray)
    End Sub
End Class
