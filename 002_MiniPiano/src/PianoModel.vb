' Holds a small piano project's event model, a drum-pattern player and an audio exporter: drum
' hits, single notes and chords are read from and written to XML, hits are fired on a clock, and
' chords expand into notes. Every XML-backed constructor reads child elements from a shared
' XmlTextReader until it meets the closing tag the caller names, so a parent loader can hand the
' reader to a child and carry on after the child's end tag. The pattern player is filled by
' LoadPatternFromXML and armed by Start; PlayProc does nothing until then. ExportToAudio replays a
' MidiEvent list through a DLS synth and feeds the rendered samples to a WMA encoder.
Imports System.Xml
Imports System.IO
Imports MiniPiano.DLS

''' <summary>
''' One drum hit inside a bar, placed at BeatN plus DivN/DivFactor of a beat; instances sort by that
''' position through IComparable.
''' </summary>
Public Class HitEventClass
    Implements IComparable

    Public BeatN As Integer
    Public DivFactor As Integer
    Public DivN As Integer
    Public SoundN As Integer
    Public ID As Integer
    ''' <summary>
    ''' Passed unchanged as the note-on velocity in PlayProc.
    ''' </summary>
    Public Volume As Integer ' 0 - 127

    Public ReadOnly Property MidiBeatN() As Double
        Get
            ' Gives the fractional beat position, e.g. BeatN 1, DivFactor 4, DivN 3 gives 1.75;
            ' DivFactor must be non-zero for a finite result.
            Return 1 / DivFactor * DivN + BeatN
        End Get
    End Property
    Public Sub New(ByVal ID As Integer)
        Me.ID = ID
    End Sub
    ''' <summary>
    ''' Fills the fields from child elements, matching names case-insensitively and ignoring unknown
    ''' ones; text converts implicitly to Integer, so non-numeric text throws. It stops at the end
    ''' tag named EndElementString, leaving the reader there for the caller.
    ''' </summary>
    Public Sub New(ByVal ID As Integer, ByVal xml As XmlTextReader, ByVal EndElementString As String)
        Me.ID = ID
        Do While xml.Read
            If xml.NodeType = XmlNodeType.Element Then
                Select Case LCase(xml.Name)
                    Case LCase("BeatN") : BeatN = xml.ReadString
                    Case LCase("DivFactor") : DivFactor = xml.ReadString
                    Case LCase("DivN") : DivN = xml.ReadString
                    Case LCase("SoundN") : SoundN = xml.ReadString
                    Case LCase("Volume") : Volume = xml.ReadString
                End Select 'xml.name
            ElseIf xml.NodeType = XmlNodeType.EndElement Then
                If LCase(xml.Name) = LCase(EndElementString) Then Exit Do
            End If
        Loop
    End Sub
    ''' <summary>
    ''' Writes the same element names that the XML constructor reads, so a saved hit loads back
    ''' unchanged; the enclosing element is left to the caller.
    ''' </summary>
    Public Function SaveToXML(ByVal xml As XmlTextWriter) As Boolean
        xml.WriteElementString("BeatN", BeatN)
        xml.WriteElementString("DivFactor", DivFactor)
        xml.WriteElementString("DivN", DivN)
        xml.WriteElementString("SoundN", SoundN)
        xml.WriteElementString("Volume", Volume)
    End Function
    ''' <summary>
    ''' Orders hits by MidiBeatN only, so two hits on the same beat compare equal; obj must be a
    ''' HitEventClass or the cast throws.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        Dim h As HitEventClass
        h = CType(obj, HitEventClass)
        If Me.MidiBeatN < h.MidiBeatN Then
            Return -1
        ElseIf Me.MidiBeatN = h.MidiBeatN Then
            Return 0
        Else
            Return 1
        End If
    End Function
End Class
''' <summary>
''' Fires a looping drum pattern on MIDI channel 9 (the General MIDI percussion channel) by
''' comparing clock time with each hit's beat inside the current bar.
''' </summary>
Public Class DPatternPlayerClass
    ''' <summary>
    ''' Clock time at which the pattern started; all pattern positions are measured from it.
    ''' </summary>
    Dim sTime As Double
    Dim wIsPlaying As Boolean
    ''' <summary>
    ''' A hit that is found due more than this many seconds late is consumed without sounding.
    ''' </summary>
    Public HitToleranceSecs As Double = 0.1
    Public wClock As ClockClass
    ''' <summary>
    ''' Index in the sorted hit list where the next scan starts; wraps to 0 after the last hit.
    ''' </summary>
    Dim CurI As Integer
    ''' <summary>
    ''' PrevHitBar and PrevHitID record the bar and list index of the last consumed hit, so each hit
    ''' fires once per bar.
    ''' </summary>
    Dim PrevHitBar As Integer
    Dim PrevHitID As Integer
    Private wBeatsPerBar As Integer
    Public Midi As MidiApiClass
    Dim HitEventList As New ArrayList(30)

    Public Function GetHitEventList() As ArrayList
        Return HitEventList
    End Function
    Public ReadOnly Property BeatsPerBar() As Integer
        Get
            Return wBeatsPerBar
        End Get
    End Property

    Public Property StartTime() As Double
        Get
            Return sTime
        End Get
        Set(ByVal value As Double)
            sTime = value
        End Set
    End Property

    Public ReadOnly Property isPlaying() As Boolean
        Get
            Return wIsPlaying
        End Get
    End Property

    Public Sub New()
    End Sub
    Public Sub New(ByVal Midi As MidiApiClass, ByVal wClock As ClockClass)
        Me.Midi = Midi
        Me.wClock = wClock
    End Sub
    ''' <summary>
    ''' Clears the old hits, builds one HitEventClass per HitEvent element with IDs 0, 1, 2... in
    ''' document order, then sorts by beat position. IDs therefore keep document order, not list
    ''' order. Returns True unless parsing throws.
    ''' </summary>
    Public Function LoadPatternFromXML(ByVal xml As XmlTextReader, ByVal EndElementString As String) As Boolean
        Dim hitID As Integer = 0
        HitEventList.Clear()
        Do While xml.Read
            If xml.NodeType = XmlNodeType.Element Then
                Select Case LCase(xml.Name)
                    Case LCase("BeatsPerBar") : wBeatsPerBar = xml.ReadString
                    Case LCase("Soundlist") 'ignore this musinfo code
                    Case LCase("HitEvent")
                        ' The child constructor consumes the reader up to its own closing HitEvent
                        ' tag.
                        Dim e As New HitEventClass(hitID, xml, "HitEvent")
                        HitEventList.Add(e) : hitID += 1
                End Select 'xml.name
            ElseIf xml.NodeType = XmlNodeType.EndElement Then
                If LCase(xml.Name) = LCase(EndElementString) Then Exit Do
            End If
        Loop
        ' PlayProc depends on this sort: it scans forward from CurI and assumes later indices are
        ' later in the bar.
        Me.HitEventList.Sort()
        Return True
    End Function
    ''' <summary>
    ''' PrevHitID -1 lets index 0 fire in bar 0; without this reset hits from an earlier run would
    ''' count as already played.
    ''' </summary>
    Public Sub Start()
        PrevHitBar = 0
        PrevHitID = -1
        CurI = 0
        wIsPlaying = True
    End Sub

    Public Sub [Stop]()
        wIsPlaying = False
    End Sub
    ''' <summary>
    ''' Call after Start. Time since StartTime, taken as beats, is split into a bar number and a
    ''' position in the bar. E.g. BeatsPerBar 4 and 9.5 elapsed gives bar 2 at 1.5; a hit at 1.5
    ''' fires once if its lateness is under the tolerance.
    ''' </summary>
    Public Sub PlayProc()
        If wIsPlaying = True Then
            ' No bar length means nothing is loaded, and the division below would be by zero.
            If wBeatsPerBar = 0 Then Return
            Dim quantumBeats As Double = wClock.Util_SecsToBeats(Me.HitToleranceSecs)
            Dim CurPatTime As Double = wClock.CurTime - sTime
            Dim CurBar As Integer = 0
            If CurPatTime >= wBeatsPerBar Then
                CurBar = Int(CurPatTime / wBeatsPerBar)
                CurPatTime = CurPatTime - (wBeatsPerBar * CurBar)
            End If
            ' Entering a new bar restarts the scan so every hit becomes eligible again.
            If CurBar > PrevHitBar Then CurI = 0
            Dim i As Integer = CurI
            Dim h As HitEventClass
            Do While i <= HitEventList.Count - 1
                h = CType(HitEventList(i), HitEventClass)
                ' A hit is due when its beat has passed and it has not yet fired in this bar:
                ' either the bar is new or the index is past the last fired one.
                If CurPatTime >= h.MidiBeatN AndAlso (CurBar > Me.PrevHitBar Or i > PrevHitID) Then
                    CurI = i + 1
                    If CurI = HitEventList.Count Then CurI = 0
                    PrevHitID = i : PrevHitBar = CurBar
                    ' Hits passed long ago, for example after a stall, are marked done but stay
                    ' silent, so a backlog does not play all at once.
                    If CurPatTime - h.MidiBeatN < quantumBeats Then
                        Midi.NoteOn(9, h.SoundN, h.Volume)
                    End If
                End If
                i += 1
            Loop

        End If
    End Sub

    ''' <summary>
    ''' Returns the position inside the current bar; unlike PlayProc it uses a strict comparison, so
    ''' a time of exactly BeatsPerBar returns BeatsPerBar instead of 0.
    ''' </summary>
    Public Function GetPatternTime() As Double
        Dim t As Double
        t = wClock.CurTime - sTime
        If t > wBeatsPerBar Then
            t = t - (wBeatsPerBar * (Int(t / wBeatsPerBar)))
        End If
        Return t
    End Function

End Class

''' <summary>
''' A single note; MidiNoteN gives its absolute note number, either NoteN itself or NoteN shifted by
''' a stored octave.
''' </summary>
Public Class ChEvent_Note_Class
    Public NoteN As Integer 'this is normally negative, but if wIsVariableOctave=False, MidiNoteN will use it as a absolute note
    Public Stime As Double
    Public Length As Double
    Public Volume As Integer
    Public ID As Long
    Private wOctave As Integer
    Private wIsVariableOctave As Boolean


    ''' <summary>
    ''' Reads fields until the named end tag. Stime and Length go through Val, which always takes
    ''' '.' as the decimal point, matching Str in SaveToXML; a non-zero wIsVariableOctave value
    ''' becomes True.
    ''' </summary>
    Public Sub New(ByVal xml As XmlTextReader, ByVal wID As Integer, ByVal EndElementString As String)
        ID = wID
        Do While xml.Read
            If xml.NodeType = XmlNodeType.Element Then
                Select Case LCase(xml.Name)
                    Case LCase("NoteN") : NoteN = xml.ReadString
                    Case LCase("Stime") : Stime = Val(xml.ReadString)
                    Case LCase("Length") : Length = Val(xml.ReadString)
                    Case LCase("Volume") : Volume = CInt(xml.ReadString)
                    Case LCase("wOctave") : wOctave = CInt(xml.ReadString)
                    Case LCase("wIsVariableOctave") : wIsVariableOctave = CInt(xml.ReadString)
                End Select
            ElseIf xml.NodeType = XmlNodeType.EndElement Then
                If LCase(xml.Name) = LCase(EndElementString) Then Exit Do
            End If
        Loop
    End Sub
    ''' <summary>
    ''' Str puts a leading space before non-negative numbers, which Val and CInt accept on reload;
    ''' True is stored as -1.
    ''' </summary>
    Public Sub SaveToXML(ByVal xml As XmlTextWriter)
        xml.WriteElementString("NoteN", Str(NoteN))
        xml.WriteElementString("Stime", Str(Stime))
        xml.WriteElementString("Length", Str(Length))
        xml.WriteElementString("Volume", Str(Volume))
        xml.WriteElementString("wOctave", Str(wOctave))
        xml.WriteElementString("wIsVariableOctave", Str(CInt(wIsVariableOctave)))
    End Sub

    ''' <summary>
    ''' With a variable octave the sign of NoteN is dropped and 12 per octave added, e.g. NoteN -4
    ''' at octave 5 gives 64; otherwise NoteN is returned as is.
    ''' </summary>
    ReadOnly Property MidiNoteN() As Integer
        Get
            If wIsVariableOctave Then
                Return Math.Abs(NoteN) + Me.wOctave * 12
            Else
                Return NoteN
            End If
        End Get
    End Property 'using octave
    ''' <summary>
    ''' Variable octave with wOctave 0, so MidiNoteN is just the absolute value of NoteN until
    ''' wOctave is set.
    ''' </summary>
    Public Sub New()
        Me.wIsVariableOctave = True
    End Sub 'Instantiate and ChOctave by setting wOctave and wIsVariableOctave=True
    Public Sub New(ByVal IsVariableOctave As Boolean)
        Me.wIsVariableOctave = IsVariableOctave
    End Sub 'Use this and the actual note number as "MidiNote". wOctave is not used.
    ''' <summary>
    ''' Copies a note, fixes the given octave into NoteN through MidiNoteN, then turns off the
    ''' variable octave so later MidiNoteN reads return that fixed number. ID is not copied.
    ''' </summary>
    Public Sub New(ByVal SrcObj As ChEvent_Note_Class, ByVal Octave As Integer)
        NoteN = SrcObj.NoteN
        Stime = SrcObj.Stime
        Length = SrcObj.Length
        Volume = SrcObj.Volume
        wIsVariableOctave = True
        wOctave = Octave
        NoteN = MidiNoteN
        wIsVariableOctave = False
    End Sub

End Class
''' <summary>
''' A chord whose Notes text lists its notes; GetMidiNotes expands it into note events.
''' </summary>
Public Class ChEvent_Chord_Class
    Public Caption As String
    Public Volume As Integer
    Public Notes As String
    Public Stime As Double
    Public Length As Double
    Public ID As Long
    Private wOctave As Integer
    Private wIsVariableOctave As Boolean

    ''' <summary>
    ''' Notes must start with "fmt01"; the first six characters are dropped and the rest split into
    ''' comma-separated "offset:note[:volume%]" items. E.g. "fmt01 0:0,0:4,0:7:80" at fixed octave 5
    ''' and Volume 100 gives notes 60, 64 and 67 at volumes 100, 100 and 80. The array gets one more
    ''' slot than there are items, and items without ':' are skipped, so unused trailing slots stay
    ''' Nothing.
    ''' </summary>
    Public Sub GetMidiNotes(ByRef NotesEventArray As ChEvent_Note_Class())

        If LCase(Left(Notes, 5)) = "fmt01" Then
            Dim m As Integer = 0
            Dim NoteSplit() As String
            Dim NoteValueSplit() As String
            Dim chLine As String
            chLine = Right(Notes, Len(Notes) - 6)
            NoteSplit = Split(chLine, ",")
            ReDim NotesEventArray(NoteSplit.GetUpperBound(0) + 1)
            Dim i As Integer = 0
            Do While i <= NoteSplit.GetUpperBound(0)
                NoteValueSplit = Split(NoteSplit(i), ":")
                If NoteValueSplit.GetUpperBound(0) > 0 Then
                    Dim TimeOffset As Double = Trim(NoteValueSplit(0))
                    Dim ChNote As Integer = Trim(NoteValueSplit(1))
                    ' Here the octave is added only when the variable octave is off; with it on,
                    ' the listed note numbers are used as they are.
                    If Not wIsVariableOctave Then ChNote = Me.wOctave * 12 + ChNote
                    Dim ChVolume As Integer = 100
                    If NoteValueSplit.GetUpperBound(0) = 2 Then ChVolume = Trim(NoteValueSplit(2))
                    ' Built with a fixed octave so MidiNoteN returns ChNote directly.
                    Dim NewNote As New ChEvent_Note_Class(False)
                    ' Each note lasts from its offset to the end of the chord.
                    NewNote.Length = Me.Length - TimeOffset
                    NewNote.NoteN = ChNote
                    NewNote.Stime = TimeOffset
                    ' Scales the chord volume by the item's percentage; the result is rounded when
                    ' stored as Integer.
                    NewNote.Volume = ChVolume / 100 * Me.Volume
                    NotesEventArray(m) = NewNote : m += 1
                End If
                i += 1
            Loop
        Else
            Throw New System.Exception("Invalid chord format")
        End If
    End Sub
    ''' <summary>
    ''' Same reading rules as the note constructor: Val for times, CInt for integers, stopping at
    ''' the named end tag.
    ''' </summary>
    Public Sub New(ByVal xml As XmlTextReader, ByVal wID As Integer, ByVal EndElementString As String)
        ID = wID
        Do While xml.Read
            If xml.NodeType = XmlNodeType.Element Then
                Select Case LCase(xml.Name)
                    Case LCase("Notes") : Notes = xml.ReadString
                    Case LCase("Caption") : Caption = xml.ReadString
                    Case LCase("Stime") : Stime = Val(xml.ReadString)
                    Case LCase("Length") : Length = Val(xml.ReadString)
                    Case LCase("Volume") : Volume = CInt(xml.ReadString)
                    Case LCase("wOctave") : wOctave = CInt(xml.ReadString)
                    Case LCase("wIsVariableOctave") : wIsVariableOctave = CInt(xml.ReadString)
                End Select
            ElseIf xml.NodeType = XmlNodeType.EndElement Then
                If LCase(xml.Name) = LCase(EndElementString) Then Exit Do
            End If
        Loop
    End Sub
    Public Sub SaveToXML(ByVal xml As XmlTextWriter)
        xml.WriteElementString("Caption", Me.Caption)
        xml.WriteElementString("Notes", Me.Notes)
        xml.WriteElementString("Stime", Str(Stime))
        xml.WriteElementString("Length", Str(Length))
        xml.WriteElementString("Volume", Str(Volume))
        xml.WriteElementString("wOctave", Str(wOctave))
        xml.WriteElementString("wIsVariableOctave", Str(CInt(wIsVariableOctave)))
    End Sub
    Public Sub New(ByVal IsVariableOctave As Boolean)
        wIsVariableOctave = IsVariableOctave
    End Sub 'Instantiate and ChOctave by setting wOctave and wIsVariableOctave=True

    ''' <summary>
    ''' Copies only Volume, Notes and Caption, leaving Stime, Length and ID at zero, and fixes the
    ''' octave so GetMidiNotes adds Octave * 12 to each note.
    ''' </summary>
    Public Sub New(ByVal SrcObj As ChEvent_Chord_Class, ByVal Octave As Integer)
        Me.Volume = SrcObj.Volume
        Me.Notes = SrcObj.Notes
        Me.Caption = SrcObj.Caption
        wIsVariableOctave = False
        wOctave = Octave
    End Sub
End Class
''' <summary>
''' Gives chords and notes common timing and ID fields; exactly one of ChordOBJ and NoteOBJ is set,
''' and neither for any other type.
''' </summary>
Public Class ChEvent_Wrapper_Class
    Public Stime As Double
    Public Length As Double
    Public ID As Long
    Public ChordOBJ As ChEvent_Chord_Class
    Public NoteOBJ As ChEvent_Note_Class

    Public Sub New(ByVal SrcObj As Object)
        Select Case Util_EventsClass.GetEventType(SrcObj)
            Case Util_EventsClass.EventTypeEnum.Chord
                Dim SrcChordObj As ChEvent_Chord_Class = CType(SrcObj, ChEvent_Chord_Class)
                Stime = SrcChordObj.Stime
                Length = SrcChordObj.Length
                ID = SrcChordObj.ID : ChordOBJ = SrcChordObj
            Case Util_EventsClass.EventTypeEnum.Note
                Dim SrcNoteObj As ChEvent_Note_Class = CType(SrcObj, ChEvent_Note_Class)
                Stime = SrcNoteObj.Stime
                Length = SrcNoteObj.Length
                ID = SrcNoteObj.ID : NoteOBJ = SrcNoteObj
        End Select
    End Sub
End Class
Public Class Util_EventsClass
    Public Enum EventTypeEnum
        NONE
        Note
        Chord
        Input_OctaveChange
    End Enum
    ''' <summary>
    ''' Matches exact runtime types only, so a subclass of any listed class returns NONE, as does
    ''' Nothing.
    ''' </summary>
    Public Shared Function GetEventType(ByVal testObj As Object) As EventTypeEnum

        If Not testObj Is Nothing Then
            If testObj.GetType Is GetType(ChEvent_Chord_Class) Then
                Return EventTypeEnum.Chord
            ElseIf testObj.GetType Is GetType(ChEvent_Note_Class) Then
                Return EventTypeEnum.Note
            ElseIf testObj.GetType Is GetType(MiscEvent_ChangeOctave) Then
                Return EventTypeEnum.Input_OctaveChange
            Else
                Return EventTypeEnum.NONE
            End If
        Else
            Return EventTypeEnum.NONE
        End If
    End Function

End Class

Public Class ExportToAudio
    Public Event Export_UpdateStatus(ByVal CurPercentage As Double)

    ''' <summary>
    ''' Returns False if the encoder cannot open or the DLS file cannot load. Events should be in
    ''' beat order with setup events at negative beats first, since each event only adds audio up to
    ''' its own beat.
    ''' </summary>
    Public Function ExportToFile(ByVal Filename As String, ByVal Events As List(Of MidiEvent), ByVal Project As ProjectClass) As Boolean
        ' Opens a 44100 Hz stereo encoder at 192000 bits per second; the returned handle is 0 on
        ' failure.
        Dim result As Integer = BASSWMA.BASS_WMA_EncodeOpenFile(44100, 2, 8192, 192000, Filename)
        If result = 0 Then Return False
        Dim Buffer(44100 * 2) As Short
        Dim CurEventI As Integer
        Dim CurBeatN As Double
        Dim EndCheck As Boolean
        Dim wDLSSynth As New DLS_Synth(16, DLS_Synth.SynthMode_ENUM.SeparateStreamPerChannelDECODE)
        Dim DLSFullpath As String = Util_Class.GetAbsolutePath("{sys}\gm.dls")
        ' The second candidate path is tried only when the first file does not exist.
        If Not File.Exists(DLSFullpath) Then DLSFullpath = Util_Class.GetAbsolutePath("{sys}\drivers\gm.dls")
        If wDLSSynth.Open_DLSFile(DLSFullpath) = 0 Then
            BASSWMA.BASS_WMA_EncodeClose(result)
            Return False
        End If
        Dim LastBufferedBeatN As Double = 0
        Dim LastBufferedBytePos As Integer = 0
        ' This is samples per beat at 44100 Hz, e.g. BPM 120 gives 22050, so a beat number times
        ' it gives a sample position.
        Dim EncodeBufferSizeInBeats As Double = 44100 * (60 / Project.BPM)
        Dim TotalBeats As Double = Project.GetProjectLength()
        Dim TotalBufferedBytes As Integer = 0
        'The first events with negative beatN dictate program change. Need to go tru these
        For i As Integer = 0 To Events.Count - 1
            Dim ce As MidiEvent = Events.Item(i)
            If ce.BeatN < 0 Then
                If ce.EventType = MidiEvent.MidiEvent_Type.Patch Then
                    ' The drum channel passes Int32.MinValue and True to the patch lookup in place
                    ' of Data(1) and False.
                    If ce.MidiChannel = 9 Then
                        wDLSSynth.msgSetInstrument(ce.MidiChannel, wDLSSynth.GetInstrument_ID_byPatchN(Int32.MinValue, ce.Data(2), True, "", False))
                    Else
                        wDLSSynth.msgSetInstrument(ce.MidiChannel, wDLSSynth.GetInstrument_ID_byPatchN(ce.Data(1), ce.Data(2), False, "", False))
                    End If
                ElseIf ce.EventType = MidiEvent.MidiEvent_Type.Controller Then
                    Select Case ce.Data(1)
                        Case BASSMidiBot.MidiControlParams.Pan
                            wDLSSynth.msgSetChannelPan(ce.MidiChannel, ce.Data(2))
                        Case BASSMidiBot.MidiControlParams.MainVolume
                            wDLSSynth.msgSetChannelVolume(ce.MidiChannel, ce.Data(2))
                    End Select
                End If
            Else
                CurEventI = i
                Exit For
            End If
        Next
        Do While CurEventI <= Events.Count - 1
            CurBeatN = Events.Item(CurEventI).BeatN
            ' Renders synth output from the last rendered position up to this event's start, then
            ' applies the event, so each note begins at its beat.
            If CurBeatN * EncodeBufferSizeInBeats > LastBufferedBytePos Then
                Dim BytesToFill As Double = (CurBeatN * EncodeBufferSizeInBeats) - LastBufferedBytePos
                If BytesToFill * 2 > Buffer.GetUpperBound(0) Then ReDim Buffer(BytesToFill * 2)
                wDLSSynth.WriteToBuffer(Buffer, BytesToFill)
                LastBufferedBytePos = CurBeatN * EncodeBufferSizeInBeats
                ' Two channels of 16-bit samples make four bytes per sample frame.
                Dim BytestoCopy As Integer = (BytesToFill * 2 * 2)
                Dim BytesRead As Integer = BASSMain.BASS_ChannelGetData(wDLSSynth.BassStreamHandle, Buffer, BytestoCopy)
                BASSWMA.BASS_WMA_EncodeWrite(result, Buffer, BytestoCopy)
                RaiseEvent Export_UpdateStatus(CInt(CurBeatN / TotalBeats * 100))
            End If
            Dim ce As MidiEvent = Events.Item(CurEventI)
            If ce.IsNoteOnEvent Then
                wDLSSynth.msgNoteOn(ce.MidiChannel, ce.Data(1), ce.Data(2))
            ElseIf ce.IsNoteOffEvent Then
                wDLSSynth.msgNoteOff(ce.MidiChannel, ce.Data(1))
            End If
            CurEventI += 1
            If EndCheck Then Exit Do
        Loop
        ' Releases held notes on all 16 channels before rendering the tail.
        For i As Integer = 0 To 15 : wDLSSynth.msgChannelAllNotesOff(i) : Next

        Dim QuantBufferSize As Integer = CInt(EncodeBufferSizeInBeats)
        If QuantBufferSize * 2 > Buffer.GetUpperBound(0) Then ReDim Buffer(QuantBufferSize * 2)
        ' Renders up to ten one-beat blocks so reverb and release tails are kept, stopping early
        ' once a block is quiet.
        For TailBeat As Integer = 1 To 10
            wDLSSynth.WriteToBuffer(Buffer, QuantBufferSize)
            BASSMain.BASS_ChannelGetData(wDLSSynth.BassStreamHandle, Buffer, QuantBufferSize * 4)
            Dim total As Integer = 0
            ' Sums every second value, one channel of the interleaved stereo data, and averages
            ' it; below 1024 the block counts as silence.
            For p As Integer = 0 To QuantBufferSize Step 2
                total += Math.Abs(CInt(Buffer(p)))
            Next
            total = total \ (QuantBufferSize \ 2)
            BASSWMA.BASS_WMA_EncodeWrite(result, Buffer, QuantBufferSize * 4)
            If total < 1024 Then Exit For
        Next
        BASSWMA.BASS_WMA_EncodeClose(result)
        wDLSSynth.StopSynth()
        Return True
    End Function
    ''' <summary>
    ''' Hands out increasing IDs, starting at 1, because the counter is incremented before it is
    ''' returned.
    ''' </summary>
    Public Class IDCounter
        Dim wID As Long = 0
        Public Function CurID() As Long
            wID += 1
            Return wID
        End Function
    End Class
End Class
