' Benchmarks the DLS synthesizer: the button loads the General MIDI DLS file, holds chords on
' fifteen channels, times repeated buffer renders and shows the milliseconds. Synth is shared, so
' a rerun or closing the form stops the previous instance first.
Imports System.Threading
Partial Public Class frmSynthTest


    Dim Synth As DLS.DLS_Synth

    Private Sub BtnTestSpeed_Click(sender As System.Object, e As System.EventArgs) Handles btnTestSpeed.Click

        Thread.CurrentThread.Priority = Threading.ThreadPriority.AboveNormal

        Const SizeScale As Single = 1

        Const WriteSize As Integer = 3150 * SizeScale
        Const BufferCount As Integer = 14 / SizeScale

        If Synth IsNot Nothing Then Synth.StopSynth()

        Synth = New DLS.DLS_Synth(16, DLS.DLS_Synth.SynthMode_ENUM.RenderInt16Array)

        Synth.Open_DLSFile("C:\Windows\System32\drivers\gm.dls")

        For N As Integer = 0 To 15

            ' Index 9 is the General MIDI percussion channel, so it gets no melodic patch.
            If N <> 9 Then

                Synth.msgSetInstrument(N, Synth.GetInstrument_ID_byPatchN(0, 26 + N, False, "", False))

                For K As Integer = 0 To 2

                    ' Odd channels play the major triad one octave higher: channel 1 plays 60, 64,
                    ' 67 rather than 48, 52, 55.
                    Synth.msgNoteOn(N, 48 + (N Mod 2) * 12, 120)
                    Synth.msgNoteOn(N, 52 + (N Mod 2) * 12, 110)
                    Synth.msgNoteOn(N, 55 + (N Mod 2) * 12, 100)

                Next K

            End If

        Next N


        Dim buf(200000) As Int16
        Dim wWatch As Stopwatch : wWatch = Stopwatch.StartNew

        wWatch.Start()

        ' Inclusive bounds give 15 calls of 3150 each inside the timed span.
        For M As Integer = 0 To BufferCount

            Synth.WriteToBuffer(buf, WriteSize)

        Next M

        wWatch.Stop()

        Label1.Text = wWatch.ElapsedMilliseconds.ToString

        Thread.CurrentThread.Priority = Threading.ThreadPriority.Normal

    End Sub

    Private Sub frmSynthTest_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing


        If Synth IsNot Nothing Then Synth.StopSynth()

    End Sub
End Class
