Option Explicit On

Namespace DLS

''' <summary>
''' Sample-playback synthesizer over a DLS level 1 sound set: one voice per sounding note, rendered
''' as stereo 16-bit 44.1 kHz frames. Articulation (art1) is not applied; a released note fades
''' out over ReleaseFrames.
''' </summary>
Public Class DLS_Synth
    ''' <summary>
    ''' RenderInt16Array only fills the caller's buffer in WriteToBuffer.
    ''' </summary>
    Public Enum SynthMode_ENUM
        RenderInt16Array
        ''' <summary>WriteToBuffer also pushes what it renders into a BASS stream (BassStreamHandle).</summary>
        SeparateStreamPerChannelDECODE
    End Enum

    Private Class InstrumentClass
        Public Bank As Integer ' ulBank; bit 31 is the drum flag
        Public Program As Integer
        Public Regions As New List(Of DLS_Instrument_REGION)
    End Class

    Private Class VoiceClass
        Public Channel As Integer
        Public Note As Integer
        Public Data() As Short
        ''' <summary>
        ''' Pos is the fractional read index into Data, and PosStep is added to it once per output
        ''' frame.
        ''' </summary>
        Public Pos As Double
        Public PosStep As Double
        Public LoopStart As Integer
        Public LoopEnd As Integer ' 0 when the sample does not loop
        Public DataEnd As Integer
        ''' <summary>
        ''' Gain holds velocity and attenuation only; channel volume and pan are applied at render
        ''' time, so later msgSetChannelVolume calls affect voices already sounding.
        ''' </summary>
        Public Gain As Double
        Public Release As Integer = -1 ' frames of fade left once released
    End Class

    Private Const OutRate As Integer = 44100
    ''' <summary>
    ''' At OutRate, 4410 frames is a 0.1 second fade.
    ''' </summary>
    Private Const ReleaseFrames As Integer = 4410
    Private Instruments As New List(Of InstrumentClass)
    Private Voices As New List(Of VoiceClass)
    ''' <summary>
    ''' Per-channel index into Instruments; -1 means no instrument, so msgNoteOn on that channel
    ''' makes no sound.
    ''' </summary>
    Private ChInstrument() As Integer
    Private ChVolume() As Integer
    Private ChPan() As Integer
    Private wMode As SynthMode_ENUM
    Private wBassStream As Integer

    ''' <summary>
    ''' Channels sizes the per-channel arrays, so every Channel passed to the msg methods must lie
    ''' in 0 .. Channels - 1.
    ''' </summary>
    Public Sub New(ByVal Channels As Integer, ByVal Mode As SynthMode_ENUM)
        ReDim ChInstrument(Channels - 1) : ReDim ChVolume(Channels - 1) : ReDim ChPan(Channels - 1)
        For i As Integer = 0 To Channels - 1
            ChInstrument(i) = -1 : ChVolume(i) = 100 : ChPan(i) = 64
        Next
        wMode = Mode
        ' The push stream has the synth's rate and 2 channels, matching the interleaved stereo
        ' frames WriteToBuffer pushes into it.
        If Mode = SynthMode_ENUM.SeparateStreamPerChannelDECODE Then wBassStream = BASSMain.BASS_StreamCreatePush(OutRate, 2)
    End Sub

    Public ReadOnly Property BassStreamHandle() As Integer
        Get
            Return wBassStream
        End Get
    End Property

    ''' <summary>Loads the instruments of a DLS file; returns how many, 0 when it can't.</summary>
    Public Function Open_DLSFile(ByVal Filename As String) As Integer
        Dim f As New RiffParserClass
        Instruments.Clear()
        If Not f.OpenFile(Filename) Then Return 0
        f.ParseFile()
        ' The RIFF chunk of form "DLS " must be chunk 0, otherwise nothing is loaded.
        If f.FindChunk(0, "RIFF", "DLS ") <> 0 Then Return 0
        Dim wPool As Integer = f.FindChunk(0, "LIST", "wvpl")
        Dim wTable As Integer = f.FindChunk(0, "ptbl")
        ' Samples can't be resolved without both the wave pool and the pool table, so either one
        ' missing returns 0.
        If wPool = -1 Or wTable = -1 Then Return 0

        ' Pool table cues are offsets of each 'wave' LIST header from the first byte after 'wvpl'.
        Dim wByOffset As New Dictionary(Of Integer, WaveSampleInfo_Class)
        Dim wI As Integer = f.FindChunk(wPool, "LIST", "wave", wPool)
        Do While wI <> -1
            ' Example: if the wvpl data starts at 1000, the byte after 'wvpl' is 1004; a wave LIST
            ' header at 1004 has DataOffset 1012, giving offset (1012 - 8) - 1004 = 0, which
            ' matches the first cue.
            Dim wOffset As Integer = (f.Chunk(wI).DataOffset - 8) - (f.Chunk(wPool).DataOffset + 4)
            wByOffset(wOffset) = New WaveSampleInfo_Class(f, wI) ' moves wI past the wave
            wI = f.FindChunk(wI, "LIST", "wave", wPool)
        Loop
        Dim wSize As Integer, wCueCount As Integer
        ' The ptbl chunk starts with its header size and cue count, and the cues begin wSize bytes
        ' into the chunk.
        f.ReadData_SetPosition(wTable) : f.ReadData_Int32(wSize) : f.ReadData_Int32(wCueCount)
        Dim wCues(wCueCount - 1) As Integer
        f.ReadData_SetPosition(wTable, wSize) : f.ReadData_Int32Array(wCues)

        wI = f.FindChunk(0, "LIST", "ins ")
        Do While wI <> -1
            Dim wIns As New InstrumentClass, wRegionCount As Integer
            ' insh holds region count, bank and program in that order; the regions themselves are
            ' found by scanning this ins LIST for rgn LISTs.
            f.ReadData_SetPosition(f.FindChunk(wI, "insh", , wI))
            f.ReadData_Int32(wRegionCount) : f.ReadData_Int32(wIns.Bank) : f.ReadData_Int32(wIns.Program)
            Dim wR As Integer = f.FindChunk(wI, "LIST", "rgn ", wI)
            Do While wR <> -1
                Dim wRegion As New DLS_Instrument_REGION(f, wR)
                ' A region whose table index is out of range, or whose cue matches no wave, keeps
                ' SampleOBJ as Nothing, and msgNoteOn passes it over.
                If wRegion.Sample_ulTableIndex >= 0 And wRegion.Sample_ulTableIndex < wCueCount Then
                    If wByOffset.ContainsKey(wCues(wRegion.Sample_ulTableIndex)) Then wRegion.SampleOBJ = wByOffset(wCues(wRegion.Sample_ulTableIndex))
                End If
                wIns.Regions.Add(wRegion)
                wR = f.FindChunk(wR, "LIST", "rgn ", wI)
            Loop
            Instruments.Add(wIns)
            ' The search resumes at the chunk after this ins LIST.
            wI = f.FindChunk(wI + 1, "LIST", "ins ")
        Loop
        Return Instruments.Count
    End Function

    ''' <summary>
    ''' Index of the instrument with this bank and program (drums: the drum flag and program), or
    ''' else the first instrument of the same kind, so a small set still sounds; -1 when none.
    ''' Name and Flag are not used.
    ''' </summary>
    Public Function GetInstrument_ID_byPatchN(ByVal Bank As Integer, ByVal Program As Integer, ByVal IsDrum As Boolean, ByVal Name As String, ByVal Flag As Boolean) As Integer
        ' Example: a drum request for program 25 in a set whose only kit is program 0 returns that
        ' kit's index; melodic matches also need the bank to be equal.
        Dim wFallback As Integer = -1
        For i As Integer = 0 To Instruments.Count - 1
            With Instruments(i)
                ' Compares the instrument's drum flag with IsDrum, so drum and melodic instruments
                ' never stand in for each other.
                If ((.Bank And &H80000000) <> 0) = IsDrum Then
                    If .Program = Program And (IsDrum Or .Bank = Bank) Then Return i
                    If wFallback = -1 Then wFallback = i
                End If
            End With
        Next
        Return wFallback
    End Function

    Public Sub msgSetInstrument(ByVal Channel As Integer, ByVal InstrumentID As Integer)
        ChInstrument(Channel) = InstrumentID
    End Sub

    Public Sub msgSetChannelVolume(ByVal Channel As Integer, ByVal Volume As Integer)
        ChVolume(Channel) = Volume
    End Sub

    Public Sub msgSetChannelPan(ByVal Channel As Integer, ByVal Pan As Integer)
        ChPan(Channel) = Pan
    End Sub

    Public Sub msgNoteOn(ByVal Channel As Integer, ByVal Note As Integer, ByVal Velocity As Integer)
        If ChInstrument(Channel) = -1 Then Exit Sub
        ' The first region whose key and velocity ranges contain the note wins, so each note-on
        ' starts at most one voice.
        For Each wRegion As DLS_Instrument_REGION In Instruments(ChInstrument(Channel)).Regions
            With wRegion
                If Note >= .RangeKey.Low And Note <= .RangeKey.High And Velocity >= .RangeVelocity.Low And Velocity <= .RangeVelocity.High _
                        AndAlso .SampleOBJ IsNot Nothing AndAlso .SampleOBJ.Data IsNot Nothing Then
                    ' The region's wsmp overrides the wave's own.
                    Dim wInfo As SampleUsageInfo_Class = .SampleUsageInfo
                    If wInfo Is Nothing Then wInfo = .SampleOBJ.SampleUsageInfo
                    Dim wVoice As New VoiceClass
                    wVoice.Channel = Channel : wVoice.Note = Note
                    ' Data holds the samples from index 3 with spare entries after them, so reading
                    ' one past the last sample is safe.
                    wVoice.Data = .SampleOBJ.Data
                    wVoice.Pos = 3
                    ' A non-looping voice ends once Pos reaches DataEnd.
                    wVoice.DataEnd = wVoice.Data.Length - 6
                    If wInfo.cSampleLoops > 0 And wInfo.ulLoopLength > 0 Then
                        ' Loop points in wsmp count from the first sample, so they are shifted by
                        ' 3 to match Data.
                        wVoice.LoopStart = wInfo.ulLoopStart + 3
                        wVoice.LoopEnd = wVoice.LoopStart + wInfo.ulLoopLength
                    End If
                    ' sFineTune in cents; lAttenuation in 1/655360 dB.
                    wVoice.PosStep = .SampleOBJ.WaveFormat.dwSamplesPerSec / OutRate * 2 ^ ((Note - wInfo.usUnityNote + wInfo.sFineTune / 100) / 12)
                    ' Velocity 127 with attenuation 0 gives a gain of 1; velocity 64 gives (64 /
                    ' 127) ^ 2, about 0.254.
                    wVoice.Gain = (Velocity / 127) ^ 2 * 10 ^ (wInfo.lAttenuation / 655360 / 20)
                    Voices.Add(wVoice)
                    Exit For
                End If
            End With
        Next
    End Sub

    Public Sub msgNoteOff(ByVal Channel As Integer, ByVal Note As Integer)
        For Each wVoice As VoiceClass In Voices
            ' Every matching voice is released, but a voice already fading is not restarted, so a
            ' repeated note-off doesn't lengthen the fade.
            If wVoice.Channel = Channel And wVoice.Note = Note And wVoice.Release = -1 Then wVoice.Release = ReleaseFrames
        Next
    End Sub

    Public Sub msgChannelAllNotesOff(ByVal Channel As Integer)
        For Each wVoice As VoiceClass In Voices
            If wVoice.Channel = Channel And wVoice.Release = -1 Then wVoice.Release = ReleaseFrames
        Next
    End Sub

    ''' <summary>Renders Frames stereo frames into Buffer(0 .. Frames * 2 - 1).</summary>
    Public Sub WriteToBuffer(ByVal Buffer() As Short, ByVal Frames As Integer)
        ' Voices are summed in Double so that the total can exceed the 16-bit range before the
        ' final clipping.
        Dim wMix(Frames * 2 - 1) As Double
        ' Walking backwards lets RemoveAt(v) drop a finished voice without skipping the next one.
        For v As Integer = Voices.Count - 1 To 0 Step -1
            Dim wVoice As VoiceClass = Voices(v)
            With wVoice
                ' Channel volume is squared: 100 gives (100 / 127) ^ 2, about 0.62.
                Dim wGain As Double = .Gain * (ChVolume(.Channel) / 127) ^ 2
                ' Equal-power pan: 0 sends everything left, 127 everything right, and 64 gives an
                ' angle of about 0.79 rad, so about 0.70 left and 0.71 right.
                Dim wAngle As Double = ChPan(.Channel) / 127 * Math.PI / 2
                Dim wLeft As Double = wGain * Math.Cos(wAngle), wRight As Double = wGain * Math.Sin(wAngle)
                Dim wDone As Boolean = False
                For n As Integer = 0 To Frames - 1
                    Dim i As Integer = CInt(Math.Floor(.Pos))
                    Dim i2 As Integer = i + 1
                    ' At the loop end the interpolation partner wraps to the loop start, so the
                    ' join is smooth.
                    If .LoopEnd > 0 AndAlso i2 >= .LoopEnd Then i2 -= .LoopEnd - .LoopStart
                    ' Linear interpolation: Pos 10.25 between Data(10) = 100 and Data(11) = 200
                    ' gives 125.
                    Dim wSample As Double = .Data(i) + (.Data(i2) - .Data(i)) * (.Pos - i)
                    If .Release >= 0 Then
                        ' The fade is linear: Release 4410 keeps full level and 2205 halves it;
                        ' the voice ends when Release drops below 0.
                        wSample = wSample * .Release / ReleaseFrames
                        .Release -= 1
                        If .Release < 0 Then wDone = True
                    End If
                    wMix(n * 2) += wSample * wLeft
                    wMix(n * 2 + 1) += wSample * wRight
                    .Pos += .PosStep
                    If .LoopEnd > 0 Then
                        ' A loop rather than a single subtraction, because PosStep can be larger
                        ' than the loop length.
                        Do While .Pos >= .LoopEnd
                            .Pos -= .LoopEnd - .LoopStart
                        Loop
                    ElseIf .Pos >= .DataEnd Then
                        wDone = True
                    End If
                    If wDone Then Exit For
                Next
                If wDone Then Voices.RemoveAt(v)
            End With
        Next
        For n As Integer = 0 To Frames * 2 - 1
            ' Clips the mix to the Short range.
            Buffer(n) = CShort(Math.Max(-32768, Math.Min(32767, wMix(n))))
        Next
        ' Frames * 4 bytes: two channels of two bytes each.
        If wMode = SynthMode_ENUM.SeparateStreamPerChannelDECODE Then BASSMain.BASS_StreamPutData(wBassStream, Buffer, Frames * 4)
    End Sub

    ''' <summary>
    ''' Drops all voices at once, with no release fade, and frees the push stream.
    ''' </summary>
    Public Sub StopSynth()
        Voices.Clear()
        If wBassStream <> 0 Then BASSMain.BASS_StreamFree(wBassStream)
        wBassStream = 0
    End Sub
End Class

End Namespace
