Imports MiniPiano.DLS

Public Class AudioExportTests

    ' stubs/gmdls/gm.dls, found upwards from the test assembly's own folder (CodeBase, as it may
    ' run shadow-copied).
    Private Shared Function OpenGmSynth(ByVal Mode As DLS_Synth.SynthMode_ENUM) As DLS_Synth
        ' CodeBase gives the assembly's original location even when it runs from a shadow copy.
        ' The loop climbs one parent folder at a time until stubs/gmdls/gm.dls is found.
        Dim wDir As String = Path.GetDirectoryName(New Uri(GetType(AudioExportTests).Assembly.CodeBase).LocalPath)
        Do Until File.Exists(Path.Combine(wDir, "stubs/gmdls/gm.dls"))
            wDir = Path.GetDirectoryName(wDir)
        Loop
        ' Sixteen channels in the chosen render mode. A loaded set must make Open_DLSFile return
        ' 2, whereas a missing file returns 0 in the silence test below.
        Dim s As New DLS_Synth(16, Mode)
        Assert.Equal(2, s.Open_DLSFile(Path.Combine(wDir, "stubs/gmdls/gm.dls")))
        Return s
    End Function

    Private Shared Function Render(ByVal s As DLS_Synth, ByVal Frames As Integer) As Short()
        ' The buffer is interleaved stereo, left then right, so Frames frames need Frames * 2
        ' shorts: 4410 frames fill 8820 values.
        Dim wBuf(Frames * 2 - 1) As Short
        s.WriteToBuffer(wBuf, Frames)
        Return wBuf
    End Function

    ' Both channels, or with StepN 2 the left (First 0) or right (First 1) one.
    Private Shared Function Peak(ByVal Buf() As Short, Optional ByVal First As Integer = 0, Optional ByVal StepN As Integer = 1) As Integer
        Dim wPeak As Integer = 0
        ' With StepN 2 and First 0 only the even indexes, the left samples, are read. The value is
        ' converted to Integer before Abs, so Short.MinValue gives 32768 instead of overflowing.
        For n As Integer = First To Buf.Length - 1 Step StepN
            wPeak = Math.Max(wPeak, Math.Abs(CInt(Buf(n))))
        Next
        Return wPeak
    End Function

    <Fact>
    Public Sub NoteSoundsPannedFromNoteOnUntilReleased()
        Dim s As DLS_Synth = OpenGmSynth(DLS_Synth.SynthMode_ENUM.RenderInt16Array)
        s.msgSetInstrument(0, s.GetInstrument_ID_byPatchN(0, 0, False, "", False))
        ' No note is playing yet, so the first render must be all zeros.
        Assert.Equal(0, Peak(Render(s, 4410)))
        ' Pan 0 puts the note fully on the left: the left peak must exceed 1000 while the right
        ' stays at 0.
        s.msgSetChannelPan(0, 0)
        s.msgNoteOn(0, 60, 100)
        Dim wBuf() As Short = Render(s, 4410)
        Assert.True(Peak(wBuf, 0, 2) > 1000)
        Assert.Equal(0, Peak(wBuf, 1, 2))
        ' The looped tone keeps sounding while held.
        Assert.True(Peak(Render(s, 44100)) > 1000)
        ' The first 4410 frames after the release let the note fade out. Only the 4410 frames
        ' after those must be silent.
        s.msgNoteOff(0, 60)
        Render(s, 4410)
        Assert.Equal(0, Peak(Render(s, 4410)))
    End Sub

    <Fact>
    Public Sub NotesArePitchedFromTheUnityNote()
        ' Upward zero crossings of the left channel over one second give the frequency.
        Dim Hz = Function(Note As Integer)
                     ' Each call opens its own synth, so the note is alone in the buffer. 44100
                     ' frames make one second, so the crossing count equals the frequency in
                     ' hertz.
                     Dim s As DLS_Synth = OpenGmSynth(DLS_Synth.SynthMode_ENUM.RenderInt16Array)
                     s.msgSetInstrument(0, s.GetInstrument_ID_byPatchN(0, 0, False, "", False))
                     s.msgNoteOn(0, Note, 100)
                     Dim wBuf() As Short = Render(s, 44100)
                     Dim wCount As Integer = 0
                     ' Steps of 2 stay on the left samples. A crossing is a negative sample
                     ' followed by a non-negative one.
                     For n As Integer = 2 To wBuf.Length - 1 Step 2
                         If wBuf(n - 2) < 0 And wBuf(n) >= 0 Then wCount += 1
                     Next
                     Return wCount
                 End Function
        ' Note 57 must sound near 220 Hz and note 69 near 440 Hz, one octave apart, with a few
        ' hertz of slack for the counting.
        Assert.InRange(Hz(57), 217, 223)
        Assert.InRange(Hz(69), 436, 444)
    End Sub

    <Fact>
    Public Sub DrumKitIsFoundByTheDrumFlagAndItsSampleEndsByItself()
        Dim s As DLS_Synth = OpenGmSynth(DLS_Synth.SynthMode_ENUM.RenderInt16Array)
        ' The kit is looked up with the drum flag set and Int32.MinValue as the first argument. It
        ' must be a different instrument from program 0.
        Dim wDrums As Integer = s.GetInstrument_ID_byPatchN(Int32.MinValue, 0, True, "", False)
        Assert.NotEqual(s.GetInstrument_ID_byPatchN(0, 0, False, "", False), wDrums)
        ' Note 38 at velocity 120 on channel 9. No note-off is ever sent, so the second of
        ' rendering that follows must let the sample run out by itself.
        s.msgSetInstrument(9, wDrums)
        s.msgNoteOn(9, 38, 120)
        Assert.True(Peak(Render(s, 4410)) > 1000)
        Render(s, 44100)
        Assert.Equal(0, Peak(Render(s, 4410)))
    End Sub

    <Fact>
    Public Sub WithoutASoundSetTheSynthRendersSilence()
        Dim s As New DLS_Synth(16, DLS_Synth.SynthMode_ENUM.RenderInt16Array)
        ' With a missing sound set Open_DLSFile returns 0, and notes then render as zeros instead
        ' of failing.
        Assert.Equal(0, s.Open_DLSFile(Path.Combine(Path.GetTempPath(), "no-such-gm.dls")))
        s.msgSetInstrument(0, s.GetInstrument_ID_byPatchN(0, 0, False, "", False))
        s.msgNoteOn(0, 60, 100)
        Assert.Equal(0, Peak(Render(s, 4410)))
    End Sub

    <Fact>
    Public Sub DecodeModePushesTheRenderedFramesIntoTheStream()
        Dim s As DLS_Synth = OpenGmSynth(DLS_Synth.SynthMode_ENUM.SeparateStreamPerChannelDECODE)
        s.msgSetInstrument(0, s.GetInstrument_ID_byPatchN(0, 0, False, "", False))
        s.msgNoteOn(0, 64, 100)
        ' 1000 stereo 16-bit frames are 4000 bytes. BASS_ChannelGetData must return all 4000 of
        ' them, holding the same samples that WriteToBuffer produced.
        Dim wRendered() As Short = Render(s, 1000)
        Dim wBuf(1999) As Short
        Assert.Equal(4000, BASSMain.BASS_ChannelGetData(s.BassStreamHandle, wBuf, 4000))
        Assert.Equal(wRendered, wBuf)
        s.StopSynth()
    End Sub

    <Fact>
    Public Sub ExportWritesTheProjectSilentButWhereItsNoteSounds()
        Util_InitChordTypeList()
        Dim p As New ProjectClass(New MidiApiClass)
        ' Note 60 from beat 2 to beat 3 on the channel of Key.
        Dim AddNote = Sub(Key As String)
                          Dim n As New ChEvent_Note_Class(False)
                          ' Beat 2, one beat long, at volume 100.
                          n.NoteN = 60 : n.Stime = 2 : n.Length = 1 : n.Volume = 100
                          CType(p.Channels(Key), ChannelClass).Events.AddEvent(n)
                      End Sub
        AddNote("0")
        ' Exports the project and returns the 16-bit stereo samples after the 44-byte header.
        Dim ExportSamples = Function() As Short()
                                Dim wFile As String = Path.GetTempFileName()
                                Assert.True(p.ExportToAudioFile(wFile))
                                Dim wBytes() As Byte = File.ReadAllBytes(wFile)
                                File.Delete(wFile)
                                ' The 44-byte header is skipped, and every two bytes after it are
                                ' one 16-bit sample.
                                Dim wRead((wBytes.Length - 44) \ 2 - 1) As Short
                                System.Buffer.BlockCopy(wBytes, 44, wRead, 0, wRead.Length * 2)
                                Return wRead
                            End Function
        ' At 120 BPM the note sounds from 1 s to 1.5 s.
        Dim wSamples() As Short = ExportSamples()
        ' 88200 shorts make one second (44100 frames of two channels). PeakBetween takes the peak
        ' of the samples from FromSecs to ToSecs.
        Dim PeakBetween = Function(FromSecs As Double, ToSecs As Double) Peak(wSamples.Skip(CInt(FromSecs * 88200)).Take(CInt((ToSecs - FromSecs) * 88200)).ToArray())
        ' At 120 BPM a beat lasts 0.5 s, so beat 2 starts at 1 s and the one-beat note ends at 1.5
        ' s. The 0.05 s margins keep both checks clear of the edges.
        Assert.Equal(0, PeakBetween(0, 0.95))
        Assert.True(PeakBetween(1.05, 1.45) > 1000)
        ' The file must reach past the note's end at 1.5 s but, with its tail, stay under 2.5 s.
        Assert.InRange(wSamples.Length / 88200, 1.5, 2.5)

        ' Twelve notes at once clip the mix to full scale, also in the tail whose level is measured.
        For i As Integer = 1 To 12
            AddNote("1")
        Next
        Assert.Contains(Short.MinValue, ExportSamples())
    End Sub
End Class
