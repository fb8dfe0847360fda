Imports System.Xml
Imports System.Linq

''' <summary>
''' A Little Piano project: ten channels, tempo, keyboard setup and chords, the drum pattern,
''' transport (record, play, seek), undo, the .lpiano file and the MIDI and audio exports.
''' Times are in beats, as counted by Clock.
''' </summary>
Public Class ProjectClass
    Public Event FileNameChanged()
    Public Event TempoChanged()
    ''' <summary>
    ''' Raised after every push or pop so the menu captions follow the tops of both stacks.
    ''' </summary>
    Public Event Undo_UpdateLabels()
    ''' <summary>
    ''' Carries the type of the entry just restored, so the form can choose what to refresh.
    ''' </summary>
    Public Event Undo_UpdateProject(ByVal undoType As UndoClass.UndoType_Enum)

    Public Class SettingsClass
        Public Rec_Overwrite As Boolean = False
    End Class

    ''' <summary>
    ''' A snapshot of one channel's events as XML, taken before a change, together with the key of
    ''' the channel it belongs to.
    ''' </summary>
    Public Class UndoClass
        Public Enum UndoType_Enum
            ChannelEventChange
        End Enum
        Public UndoType As UndoType_Enum
        Public Caption As String
        Public ChannelKey As String
        Public XMLString As String
    End Class

    ''' <summary>
    ''' The same root name is used to write a snapshot and to load it back, so the two must match.
    ''' </summary>
    Private Const UndoRootElement As String = "ChannelEvents"

    ''' <summary>
    ''' The ten channels are added under their keys in the order 0 to 9. For Each walks them in that
    ''' order, and numeric access is 1-based, as LoadProject relies on.
    ''' </summary>
    Public Channels As New Collection
    ''' <summary>
    ''' The key into Channels that Stop records into and that frmMain reads to find the channel
    ''' shown.
    ''' </summary>
    Public SelectedChannel As String = "0"
    Public Clock As New ClockClass
    Public MidiOutput As MidiApiClass
    Public Settings As New SettingsClass
    Public KeyboardSetup As New KeyboardSetupClass
    Public KeyboardInput As New KeyboardInputClass
    Public KeyboardInput_Player As KeyboardInput_PlayerClass
    ''' <summary>
    ''' Seven chord slots, 0 to 6. The constructor fills them, and LoadProject replaces them in the
    ''' order of the file's Chord elements.
    ''' </summary>
    Public KeyboardChordSettings(6) As ChEvent_Chord_Class
    Public KeyboardPreset As String = ""
    Public DrumPattern_XMLString As String = ""
    Public DrumPattern_FileName As String = ""
    Public FileChanged As Boolean = False
    Public Player As New PlayerClass

    ''' <summary>
    ''' Shares KeyboardInput and KeyboardSetup with KeyboardInput_Player and reads the same Clock,
    ''' so recorded times match playback times.
    ''' </summary>
    Private Recorder As KeyboardInput_RecorderClass
    Private isRecording As Boolean
    ''' <summary>
    ''' The clock position when Record began. Together with Clock.CurTime at Stop, it gives the span
    ''' that overwrite clears.
    ''' </summary>
    Private RecStartTime As Double
    ''' <summary>
    ''' The default tempo. It is copied into Clock by the constructor directly, because the BPM
    ''' setter does not run for it.
    ''' </summary>
    Private wBPM As Single = 120
    Private wFilename As String = ""
    ''' <summary>
    ''' Each entry holds the state of a channel before a change. Redo entries are made by
    ''' util_UndoStep from the state being replaced.
    ''' </summary>
    Private UndoStack As New Stack(Of UndoClass)
    Private RedoStack As New Stack(Of UndoClass)

    ''' <summary>
    ''' Player and Recorder get the same Clock, and Player and KeyboardInput_Player get the same
    ''' MidiApiClass, so all note output passes through one lock.
    ''' </summary>
    Public Sub New(ByVal MidiApiObj As MidiApiClass)
        MidiOutput = MidiApiObj
        For i As Integer = 0 To 9
            Dim wCh As New ChannelClass(i)
            Channels.Add(wCh, wCh.Key)
        Next
        Clock.BPM = wBPM
        Player.wClock = Clock
        Player.Midi = MidiOutput
        KeyboardInput_Player = New KeyboardInput_PlayerClass(KeyboardInput, KeyboardSetup)
        KeyboardInput_Player.Midi = MidiOutput
        Recorder = New KeyboardInput_RecorderClass(KeyboardInput, KeyboardSetup)
        Recorder.wClock = Clock
        ' Octaves are 0-based. frmMain highlights button NotesOctave + 1, so 2 lights the third
        ' button.
        KeyboardSetup.NotesOctave = 2
        KeyboardSetup.ChordsOctave = 1
        ' The diatonic triads of C major: C, Dm, Em, F, G, Am, Bdim (chord types 0 major,
        ' 1 minor, 2 diminished of Util_Chords).
        Dim wRoots() As Integer = {0, 2, 4, 5, 7, 9, 11}
        Dim wTypes() As Integer = {0, 1, 1, 0, 0, 1, 2}
        For n As Integer = 0 To 6
            KeyboardChordSettings(n) = util_NewChord(wRoots(n), wTypes(n))
        Next
    End Sub

    ''' <summary>
    ''' The chord of chord type ChordTypeN on root RootN, as the chord menu sets it. Each chord-type
    ''' note is added to the root, and Str() puts a leading space before positive numbers. For
    ''' example, root 0 with notes {0,4,7} gives "Fmt01: 0.0:  0 , 0.0:  4 , 0.0:  7 " once the
    ''' trailing comma is cut. With no notes the string stays "Fmt01:".
    ''' </summary>
    Friend Shared Function util_NewChord(ByVal RootN As Integer, ByVal ChordTypeN As Integer) As ChEvent_Chord_Class
        Dim wChord As New ChEvent_Chord_Class(True)
        Dim wNotes As String = "Fmt01:"
        ' The caption is the root's note name followed by the chord type's suffix.
        wChord.Caption = Get_SingleNote_Caption(RootN) & Global_ChordType(ChordTypeN).Suffix
        wChord.Volume = 100
        For Each i As Integer In Global_ChordType(ChordTypeN).Notes
            ' The root is not wrapped into one octave: root 9 with chord note 7 writes Str(16),
            ' giving " 16". Every note gets time 0.0, so all of them sound together.
            wNotes = wNotes & " 0.0: " & Str(RootN + i) & " ,"
        Next
        ' The check matters when the chord type has no notes, because the string then ends in ":"
        ' and must be kept whole.
        If Strings.Right(wNotes, 1) = "," Then wNotes = Strings.Left(wNotes, Len(wNotes) - 1)
        wChord.Notes = wNotes
        Return wChord
    End Function

    Public Property BPM() As Single
        Get
            Return wBPM
        End Get
        Set(ByVal Value As Single)
            ' The clock divides by the tempo, so zero or less is ignored.
            If Value <= 0 Then Exit Property
            ' The field and the clock are updated before TempoChanged, so handlers that read BPM
            ' see the new value.
            wBPM = Value
            Clock.BPM = Value
            ' Loading a file also sets the tempo through this setter, so LoadProject clears
            ' FileChanged again after reading.
            FileChanged = True
            RaiseEvent TempoChanged()
        End Set
    End Property

    Public Property Filename() As String
        Get
            Return wFilename
        End Get
        Set(ByVal Value As String)
            wFilename = Value
            ' Raised even when the name is unchanged. SaveProject and LoadProject set the name
            ' only after they succeed.
            RaiseEvent FileNameChanged()
        End Set
    End Property

    Public Sub ActivateProject(ByVal frm As frmMain)
        ' The device gets each channel's settings before the form shows the project.
        util_SendChannelsSetup()
        frm.ActivateProject()
    End Sub

    Public Sub DeactivateProject(ByVal frm As frmMain)
        frm.DeActivateProject()
    End Sub

    Public Sub SetupMidiOutputDevice()
        ' Reopens with the DeviceID chosen in frmConfig, then sends every channel's settings to
        ' that device, whatever the open returned.
        MidiOutput.OpenDevice()
        util_SendChannelsSetup()
    End Sub

    Private Sub util_SendChannelsSetup()
        For Each wCh As ChannelClass In Channels
            ' Three messages go to each channel. The patch is mapped through GetProgramN inside
            ' SetChannelPatch, so percussion channels get the kit program.
            MidiOutput.SetChannelPatch(wCh.MidiChannelN, wCh.PatchN)
            MidiOutput.SetChannelVolume(wCh.MidiChannelN, wCh.Volume)
            MidiOutput.SetChannelPan(wCh.MidiChannelN, wCh.Pan)
        Next
    End Sub

#Region "Transport"
    Public Sub InitPlayback()
        ' frmMain calls this before Seek and Play, so the player is prepared from the channels'
        ' current events.
        Player.Init(Channels)
    End Sub

    Public Sub Play()
        Clock.Start()
        Player.Play()
    End Sub

    ' The other channels play along while recording.
    Public Sub InitRecorder()
        ' Drops any previous take, so only events from this session reach the channel at Stop.
        Recorder.ClearEvents()
        Player.Init(Channels)
    End Sub

    Public Sub Record()
        ' Captured before the clock starts, so it marks the position the take begins at.
        RecStartTime = Clock.CurTime
        isRecording = True
        Recorder.Start()
        Play()
    End Sub

    ''' <summary>
    ''' After recording, the take goes into the selected channel, replacing what it held over the
    ''' recorded span when Settings.Rec_Overwrite is set.
    ''' </summary>
    Public Sub [Stop]()
        ' The player and clock stop first, which freezes Clock.CurTime at the end of the take for
        ' the overwrite span below.
        Player.Stop()
        Clock.Pause()
        ' Plain playback ends here, and only a recording goes on to change a channel.
        If Not isRecording Then Exit Sub
        isRecording = False
        Recorder.Stop()
        ' An empty take adds no undo entry and leaves the channel untouched.
        If Recorder.TotalRecordedEvents > 0 Then
            Dim wCh As ChannelClass = Channels(SelectedChannel)
            ' The snapshot is taken before DeleteEvents and AddEventsToChannel, so undo returns
            ' the channel to how it was before recording.
            undo_AddUNDO(UndoClass.UndoType_Enum.ChannelEventChange, "recording", SelectedChannel)
            If Settings.Rec_Overwrite Then wCh.Events.DeleteEvents(RecStartTime, Clock.CurTime)
            Recorder.AddEventsToChannel(wCh)
            Recorder.ClearEvents()
        End If
    End Sub

    Public Sub Seek(ByVal Beats As Double)
        ' Negative targets, such as BtnBack near the start, are clamped to 0. The clock and player
        ' are then set to the same position.
        If Beats < 0 Then Beats = 0
        Clock.SetTime(Beats)
        Player.Seek(Beats)
    End Sub

    Public Function GetProjectLength() As Double
        Dim wLength As Double = 0
        For Each wCh As ChannelClass In Channels
            ' The project length is the longest channel's length, and 0 when every channel is
            ' empty.
            wLength = Math.Max(wLength, wCh.Events.GetChannelLength)
        Next
        Return wLength
    End Function

    ' Keeps the position inside the project after it got shorter.
    Public Sub util_UpdateClock_by_Length()
        If Clock.CurTime > GetProjectLength() Then Seek(GetProjectLength())
    End Sub
#End Region

#Region "Undo"
    Public Sub undo_AddUNDO(ByVal UndoType As UndoClass.UndoType_Enum, ByVal Caption As String, ByVal ChannelKey As String)
        UndoStack.Push(util_NewUndo(UndoType, Caption, ChannelKey))
        ' A new change makes the redo history meaningless, so it is discarded.
        RedoStack.Clear()
        FileChanged = True
        RaiseEvent Undo_UpdateLabels()
    End Sub

    Public Sub undo_UNDO()
        util_UndoStep(UndoStack, RedoStack)
    End Sub

    Public Sub undo_REDO()
        util_UndoStep(RedoStack, UndoStack)
    End Sub

    Public ReadOnly Property undo_UNDOCaption() As String
        Get
            If UndoStack.Count = 0 Then Return ""
            Return UndoStack.Peek.Caption
        End Get
    End Property

    Public ReadOnly Property undo_REDOCaption() As String
        Get
            If RedoStack.Count = 0 Then Return ""
            Return RedoStack.Peek.Caption
        End Get
    End Property

    ' Restores the entry on top of FromStack and keeps the current state on ToStack.
    Private Sub util_UndoStep(ByVal FromStack As Stack(Of UndoClass), ByVal ToStack As Stack(Of UndoClass))
        ' With nothing to restore, no state changes and no events are raised.
        If FromStack.Count = 0 Then Exit Sub
        Dim u As UndoClass = FromStack.Pop
        ' The channel's current state is saved to the other stack before being overwritten, so the
        ' opposite step can return to it. For example, undoing "recording" pushes the recorded
        ' events onto RedoStack and reloads the earlier ones.
        ToStack.Push(util_NewUndo(u.UndoType, u.Caption, u.ChannelKey))
        Util_Class.LoadXMLString_ToOBJ(CType(Channels(u.ChannelKey), ChannelClass).Events, UndoRootElement, u.XMLString)
        FileChanged = True
        RaiseEvent Undo_UpdateProject(u.UndoType)
        RaiseEvent Undo_UpdateLabels()
    End Sub

    Private Function util_NewUndo(ByVal UndoType As UndoClass.UndoType_Enum, ByVal Caption As String, ByVal ChannelKey As String) As UndoClass
        Dim u As New UndoClass
        u.UndoType = UndoType
        u.Caption = Caption
        u.ChannelKey = ChannelKey
        ' The channel's events are serialised under UndoRootElement, which util_UndoStep loads
        ' back into the same channel.
        u.XMLString = Util_Class.GetXMLString_FromOBJ(CType(Channels(ChannelKey), ChannelClass).Events, UndoRootElement)
        Return u
    End Function
#End Region

#Region "Files"
    Public Function SaveProject(ByVal File As String) As Boolean
        Try
            ' Writes the whole project as indented UTF-8 XML. LoadProject reads it back element by
            ' element, by name.
            Dim xml As New XmlTextWriter(File, System.Text.Encoding.UTF8)
            xml.Formatting = Formatting.Indented
            xml.WriteStartDocument()
            xml.WriteStartElement("LittlePiano")
            xml.WriteAttributeString("Version", AppVersion)
            ' Str puts a leading space before positive numbers. LoadProject reads this with Val,
            ' and the octaves with CInt, both of which accept it.
            xml.WriteElementString("BPM", Str(BPM))
            xml.WriteElementString("KeyboardPreset", KeyboardPreset)
            xml.WriteElementString("SelectedChannel", SelectedChannel)
            ' CInt(True) is -1, so the file holds "-1" or "0". CInt of "-1" turned back into a
            ' Boolean gives True.
            xml.WriteElementString("Rec_Overwrite", Str(CInt(Settings.Rec_Overwrite)))
            xml.WriteElementString("NotesOctave", Str(KeyboardSetup.NotesOctave))
            xml.WriteElementString("ChordsOctave", Str(KeyboardSetup.ChordsOctave))
            xml.WriteStartElement("Chords")
            ' All seven chord slots are written in slot order, the order LoadProject fills them
            ' back.
            For Each wChord As ChEvent_Chord_Class In KeyboardChordSettings
                xml.WriteStartElement("Chord")
                wChord.SaveToXML(xml)
                xml.WriteEndElement()
            Next
            xml.WriteEndElement()
            xml.WriteStartElement("Channels")
            For Each wCh As ChannelClass In Channels
                xml.WriteStartElement("Channel")
                wCh.SaveToXML(xml)
                xml.WriteEndElement()
            Next
            xml.WriteEndElement()
            xml.WriteElementString("DrumPattern_FileName", DrumPattern_FileName)
            xml.WriteElementString("DrumPattern_XMLString", DrumPattern_XMLString)
            xml.WriteEndDocument()
            xml.Close()
        Catch ex As Exception
            ' On any exception the method returns before Filename and FileChanged are touched.
            Return False
        End Try
        ' Goes through the property so FileNameChanged updates the window title.
        Filename = File
        FileChanged = False
        Return True
    End Function

    ''' <summary>
    ''' Returns False for a file that can't be read or whose root is not a Little Piano project.
    ''' </summary>
    Public Function LoadProject(ByVal File As String) As Boolean
        Dim xml As XmlTextReader = Nothing
        Dim wFound As Boolean = False
        Dim wChordN As Integer = 0
        Dim wChN As Integer = 0
        Try
            xml = New XmlTextReader(File)
            Do While xml.Read
                If xml.NodeType = XmlNodeType.Element Then
                    ' The first element must be LittlePiano, in any letter case. Otherwise the
                    ' loop stops with wFound still False and the load returns False.
                    If Not wFound And LCase(xml.Name) <> LCase("LittlePiano") Then Exit Do
                    Select Case LCase(xml.Name)
                        Case LCase("LittlePiano") : wFound = True
                        ' Val returns 0 for text that is not a number, and the BPM setter ignores
                        ' values of 0 or less, so the tempo stays as it was.
                        Case LCase("BPM") : BPM = Val(xml.ReadString)
                        Case LCase("KeyboardPreset") : KeyboardPreset = xml.ReadString
                        Case LCase("SelectedChannel") : SelectedChannel = Trim(xml.ReadString)
                        Case LCase("Rec_Overwrite") : Settings.Rec_Overwrite = CInt(xml.ReadString)
                        Case LCase("NotesOctave") : KeyboardSetup.NotesOctave = CInt(xml.ReadString)
                        Case LCase("ChordsOctave") : KeyboardSetup.ChordsOctave = CInt(xml.ReadString)
                        Case LCase("Chord")
                            ' The nth Chord element goes into slot n - 1, in file order.
                            KeyboardChordSettings(wChordN) = New ChEvent_Chord_Class(xml, wChordN, "Chord")
                            wChordN += 1
                        Case LCase("Channel")
                            ' Collection indexes are 1-based, so the first Channel element loads
                            ' into the first channel added, the one of key index 0.
                            CType(Channels(wChN + 1), ChannelClass).LoadFromXML(xml, "Channel")
                            wChN += 1
                        Case LCase("DrumPattern_FileName") : DrumPattern_FileName = xml.ReadString
                        Case LCase("DrumPattern_XMLString") : DrumPattern_XMLString = xml.ReadString
                    End Select
                End If
            Loop
        Catch ex As Exception
            ' Values read before the exception stay applied, but the load still reports False.
            wFound = False
        Finally
            ' The reader is closed whether the load succeeded or failed.
            If xml IsNot Nothing Then xml.Close()
        End Try
        If Not wFound Then Return False
        Filename = File
        ' Clears the FileChanged flag that the BPM setter raised while reading.
        FileChanged = False
        Return True
    End Function
#End Region

#Region "Export"
    ''' <summary>
    ''' The notes a channel sounds, chord notes included, with absolute start times in beats.
    ''' </summary>
    Private Function util_GetChannelNotes(ByVal wCh As ChannelClass) As List(Of ChEvent_Note_Class)
        Dim wNotes As New List(Of ChEvent_Note_Class)
        ' Seek(-1) puts the cursor on the first event, whatever its start.
        wCh.Events.Seek(-1)
        For i As Integer = 1 To wCh.Events.TotalEvents
            Dim wEvent As Object = wCh.Events.GetNextEvent
            Select Case Util_EventsClass.GetEventType(wEvent)
                Case Util_EventsClass.EventTypeEnum.Note
                    ' A plain note is added as the channel's own object, with its start time
                    ' already absolute.
                    wNotes.Add(wEvent)
                Case Util_EventsClass.EventTypeEnum.Chord
                    Dim wChord As ChEvent_Chord_Class = wEvent
                    Dim c() As ChEvent_Note_Class
                    ' GetMidiNotes fills c. Entries left as Nothing are skipped below.
                    wChord.GetMidiNotes(c)
                    For Each n As ChEvent_Note_Class In c
                        If n IsNot Nothing Then
                            ' Chord note times are relative to the chord: a chord at beat 4 whose
                            ' note is at 0.0 gives a note at beat 4.0.
                            n.Stime += wChord.Stime
                            wNotes.Add(n)
                        End If
                    Next
            End Select
        Next
        Return wNotes
    End Function

    Public Sub ExportToMidiFile(ByVal File As String)
        ' One track is written per channel, in Channels order, with the project tempo given at
        ' construction.
        Dim wMidi As New MidiFileWritterClass(BPM)
        wMidi.Filename = File
        For Each wCh As ChannelClass In Channels
            wMidi.AddNewTrack()
            With wMidi.CurrentTrack
                ' Negative times sort first, in this order, and are written at 0.
                .wPatchChange(-3, wCh.MidiChannelN, MidiApiClass.GetProgramN(wCh.MidiChannelN, wCh.PatchN))
                .wVolume(-2, wCh.MidiChannelN, wCh.Volume)
                .wPan(-1, wCh.MidiChannelN, wCh.Pan)
                For Each n As ChEvent_Note_Class In util_GetChannelNotes(wCh)
                    .wNoteOn(n.Stime, wCh.MidiChannelN, n.MidiNoteN, n.Volume)
                    ' High priority puts a note off ahead of a note on at the same time.
                    .wNoteOff(n.Stime + n.Length, wCh.MidiChannelN, n.MidiNoteN, 0, True)
                Next
            End With
        Next
        ' Nothing is written to disk until every track has been filled.
        wMidi.SaveToFile()
    End Sub

    Public Function ExportToAudioFile(ByVal File As String) As Boolean
        ' ExportToAudio receives the sorted event list and the project itself.
        Return New ExportToAudio().ExportToFile(File, util_GetAudioEvents(), Me)
    End Function

    ''' <summary>
    ''' The list ExportToAudio renders: every channel's patch, volume and pan at negative beats,
    ''' then the note ons and offs of all channels in beat order.
    ''' </summary>
    Friend Function util_GetAudioEvents() As List(Of MidiEvent)
        Dim wEvents As New List(Of MidiEvent)
        For Each wCh As ChannelClass In Channels
            ' Data1 is bank 0 and Data2 is the program number, mapped through GetProgramN as for
            ' the device.
            wEvents.Add(New MidiEvent(-3, MidiEvent.MidiEvent_Type.Patch, wCh.MidiChannelN, 0, MidiApiClass.GetProgramN(wCh.MidiChannelN, wCh.PatchN)))
            ' The controller numbers come from the BASSMidiBot constants, and the values are the
            ' channel's stored volume and pan.
            wEvents.Add(New MidiEvent(-2, MidiEvent.MidiEvent_Type.Controller, wCh.MidiChannelN, BASSMidiBot.MidiControlParams.MainVolume, wCh.Volume))
            wEvents.Add(New MidiEvent(-1, MidiEvent.MidiEvent_Type.Controller, wCh.MidiChannelN, BASSMidiBot.MidiControlParams.Pan, wCh.Pan))
            For Each n As ChEvent_Note_Class In util_GetChannelNotes(wCh)
                wEvents.Add(New MidiEvent(n.Stime, MidiEvent.MidiEvent_Type.NoteOn, wCh.MidiChannelN, n.MidiNoteN, n.Volume))
                ' Note-offs use velocity 0. A note ending at beat 4.0 on the same key as one
                ' starting at 4.0 is thus released before the new one starts, so the new note is
                ' not cut.
                wEvents.Add(New MidiEvent(n.Stime + n.Length, MidiEvent.MidiEvent_Type.NoteOff, wCh.MidiChannelN, n.MidiNoteN, 0))
            Next
        Next
        ' OrderBy is stable, so the channel setups (negative beats) stay in channel order; offs
        ' go before ons at the same beat.
        Return wEvents.OrderBy(Function(e) e.BeatN).ThenBy(Function(e) If(e.EventType = MidiEvent.MidiEvent_Type.NoteOff, 0, 1)).ToList()
    End Function
#End Region
End Class
