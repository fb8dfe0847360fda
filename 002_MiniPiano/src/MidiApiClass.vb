''' <summary>
''' MIDI output through the winMM module. winMM builds each message in module fields, so every
''' call holds MidiLock: the player thread and the UI thread both play.
''' </summary>
Public Class MidiApiClass
    Public Structure Midi_PatchList_Struct
        Public PatchName As String
    End Structure

    ''' <summary>winMM device number; -1 is the MIDI mapper.</summary>
    Public DeviceID As Integer = -1
    ''' <summary>0-100, scales the velocity of the notes played.</summary>
    Public Property MasterVolume As Integer = 100

    ''' <summary>
    ''' The lock is Shared, so every MidiApiClass instance waits on the same object, matching the
    ''' single set of winMM module fields that each call fills.
    ''' </summary>
    Private Shared ReadOnly MidiLock As New Object

    ''' <summary>
    ''' The 128 names follow the General MIDI program order, so a melodic channel's PatchN is both
    ''' the index here and the program number sent, since GetProgramN leaves it unchanged off
    ''' channel 9.
    ''' </summary>
    Private Shared ReadOnly MelodicNames() As String = Split( _
        "Acoustic Grand Piano|Bright Acoustic Piano|Electric Grand Piano|Honky-tonk Piano|Electric Piano 1|Electric Piano 2|Harpsichord|Clavi|" & _
        "Celesta|Glockenspiel|Music Box|Vibraphone|Marimba|Xylophone|Tubular Bells|Dulcimer|" & _
        "Drawbar Organ|Percussive Organ|Rock Organ|Church Organ|Reed Organ|Accordion|Harmonica|Tango Accordion|" & _
        "Acoustic Guitar (nylon)|Acoustic Guitar (steel)|Electric Guitar (jazz)|Electric Guitar (clean)|Electric Guitar (muted)|Overdriven Guitar|Distortion Guitar|Guitar Harmonics|" & _
        "Acoustic Bass|Electric Bass (finger)|Electric Bass (pick)|Fretless Bass|Slap Bass 1|Slap Bass 2|Synth Bass 1|Synth Bass 2|" & _
        "Violin|Viola|Cello|Contrabass|Tremolo Strings|Pizzicato Strings|Orchestral Harp|Timpani|" & _
        "String Ensemble 1|String Ensemble 2|Synth Strings 1|Synth Strings 2|Choir Aahs|Voice Oohs|Synth Voice|Orchestra Hit|" & _
        "Trumpet|Trombone|Tuba|Muted Trumpet|French Horn|Brass Section|Synth Brass 1|Synth Brass 2|" & _
        "Soprano Sax|Alto Sax|Tenor Sax|Baritone Sax|Oboe|English Horn|Bassoon|Clarinet|" & _
        "Piccolo|Flute|Recorder|Pan Flute|Blown Bottle|Shakuhachi|Whistle|Ocarina|" & _
        "Lead 1 (square)|Lead 2 (sawtooth)|Lead 3 (calliope)|Lead 4 (chiff)|Lead 5 (charang)|Lead 6 (voice)|Lead 7 (fifths)|Lead 8 (bass + lead)|" & _
        "Pad 1 (new age)|Pad 2 (warm)|Pad 3 (polysynth)|Pad 4 (choir)|Pad 5 (bowed)|Pad 6 (metallic)|Pad 7 (halo)|Pad 8 (sweep)|" & _
        "FX 1 (rain)|FX 2 (soundtrack)|FX 3 (crystal)|FX 4 (atmosphere)|FX 5 (brightness)|FX 6 (goblins)|FX 7 (echoes)|FX 8 (sci-fi)|" & _
        "Sitar|Banjo|Shamisen|Koto|Kalimba|Bagpipe|Fiddle|Shanai|" & _
        "Tinkle Bell|Agogo|Steel Drums|Woodblock|Taiko Drum|Melodic Tom|Synth Drum|Reverse Cymbal|" & _
        "Guitar Fret Noise|Breath Noise|Seashore|Bird Tweet|Telephone Ring|Helicopter|Applause|Gunshot", "|")

    ''' <summary>
    ''' This list runs parallel to DrumKitPrograms, entry for entry. The two must keep the same
    ''' length, because GetProgramN checks PatchN only against DrumKitPrograms.
    ''' </summary>
    Private Shared ReadOnly DrumKitNames() As String = Split("Standard|Room|Power|Electronic|TR-808|Jazz|Brush|Orchestra|SFX", "|")
    ''' <summary>
    ''' Program number of each kit in DrumKitNames. A percussion channel's PatchN is the list
    ''' index, so GetProgramN gives the kit's program number on MIDI channel 9.
    ''' </summary>
    Friend Shared ReadOnly DrumKitPrograms() As Integer = {0, 8, 16, 24, 25, 32, 40, 48, 56}

    ''' <summary>
    ''' Returns whatever MidiOpenDevice reports for the current DeviceID, so changing DeviceID
    ''' affects only the next open.
    ''' </summary>
    Public Function OpenDevice() As Boolean
        SyncLock MidiLock
            Return MidiOpenDevice(DeviceID)
        End SyncLock
    End Function

    Public Sub CloseDevice()
        SyncLock MidiLock
            ' -1000 marks a closed device. The early exit and the reset after closing make a
            ' second CloseDevice call do nothing.
            If CurMididevice = -1000 Then Exit Sub
            MidiCloseDevice()
            CurMididevice = -1000
        End SyncLock
    End Sub

    Public Sub NoteOn(ByVal MidiChannelN As Integer, ByVal NoteN As Integer, ByVal Velocity As Integer)
        SyncLock MidiLock
            ' Multiplying before the integer division keeps precision: velocity 127 at
            ' MasterVolume 33 gives 4191 \ 100 = 41. MasterVolume 100 leaves the velocity
            ' unchanged.
            MidiNote(MidiChannelN, NoteN, Velocity * MasterVolume \ 100)
        End SyncLock
    End Sub

    Public Sub NoteOff(ByVal MidiChannelN As Integer, ByVal NoteN As Integer, ByVal Velocity As Integer)
        SyncLock MidiLock
            ' Note-off velocity is passed as given and is not scaled by MasterVolume.
            MidiNoteOff(MidiChannelN, NoteN, Velocity)
        End SyncLock
    End Sub

    Public Sub SetChannelPatch(ByVal MidiChannelN As Integer, ByVal PatchN As Integer)
        SyncLock MidiLock
            ' The PatchN is turned into a program number here, so callers always pass the list
            ' index and never the kit program.
            MidiSetChannelPatch(MidiChannelN, GetProgramN(MidiChannelN, PatchN))
        End SyncLock
    End Sub

    ''' <summary>
    ''' The program number sent for a channel's PatchN: the kit's program on MIDI channel 9.
    ''' </summary>
    Friend Shared Function GetProgramN(ByVal MidiChannelN As Integer, ByVal PatchN As Integer) As Integer
        ' MIDI channel 9, the tenth zero-based channel, is the General MIDI percussion channel.
        ' For example, PatchN 4 there sends program 25, while an out-of-range PatchN such as 12 is
        ' passed through as 12.
        If MidiChannelN = 9 AndAlso PatchN >= 0 AndAlso PatchN < DrumKitPrograms.Length Then Return DrumKitPrograms(PatchN)
        Return PatchN
    End Function

    Public Sub SetChannelVolume(ByVal MidiChannelN As Integer, ByVal Volume As Integer)
        SyncLock MidiLock
            MidiSetChannelVolume(MidiChannelN, Volume)
        End SyncLock
    End Sub

    Public Sub SetChannelPan(ByVal MidiChannelN As Integer, ByVal Pan As Integer)
        SyncLock MidiLock
            MidiSetChannelPan(MidiChannelN, Pan)
        End SyncLock
    End Sub

    Public Sub GetInstrumentList(ByVal isPercussion As Boolean, ByRef PatchList() As Midi_PatchList_Struct)
        Dim wNames() As String = If(isPercussion, DrumKitNames, MelodicNames)
        ' The caller's array is replaced with one entry per name: 128 for melodic channels and 9
        ' for percussion.
        ReDim PatchList(wNames.Length - 1)
        For i As Integer = 0 To wNames.Length - 1
            PatchList(i).PatchName = wNames(i)
        Next
    End Sub

    Public Function GetPatchCaption(ByVal isPercussion As Boolean, ByVal PatchN As Integer) As String
        Dim wNames() As String = If(isPercussion, DrumKitNames, MelodicNames)
        ' A PatchN outside the list chosen by isPercussion gives an empty caption rather than an
        ' error.
        If PatchN < 0 OrElse PatchN >= wNames.Length Then Return ""
        Return wNames(PatchN)
    End Function
End Class
