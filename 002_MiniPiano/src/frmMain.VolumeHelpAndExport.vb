' Handles the main form's volume slider, octave-change keys, panel painting, help and about items,
' and WMA export. The slider writes straight into the active project's MIDI output volume. Key
' presses look up a bound event in the project's keyboard setup and act only on octave changes.
' TimerDialog shows frmSharewareDialog once after it fires. Export first shows the same dialog
' with a 5-second wait until BuyDialogShown is set, then asks for a file name and calls
' ActiveProject.ExportToAudioFile. Most handlers read the shared ActiveProject.
Imports System.IO
Imports System.Windows.Forms
Imports System.Math
Imports System.Threading

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The slider value becomes the master volume unscaled, and the label shows it as a percentage,
    ''' so 75 gives "75%". With no project loaded, neither the volume nor the label changes.
    ''' </summary>
    Private Sub TrackBar3_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar3.Scroll
        If ActiveProject Is Nothing Then Exit Sub
        ActiveProject.MidiOutput.MasterVolume = TrackBar3.Value
        Label8.Text = TrackBar3.Value & "%"
    End Sub

    ''' <summary>
    ''' Value changes made in code do not raise Scroll, so this handler routes them through the same
    ''' code to keep volume and label in step. The arguments are unused, so Nothing is passed.
    ''' </summary>
    Private Sub TrackBar3_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar3.ValueChanged
        TrackBar3_Scroll(Nothing, Nothing)
    End Sub

    Private Sub KeyInputObj_KeyPressed(ByVal KeyN As Integer) Handles KeyInputObj.KeyPressed
        Dim wKeyEvent As Object

        wKeyEvent = ActiveProject.KeyboardSetup.GetKeyEvent(KeyN)

        ' Only octave-change events are handled here; every other event type falls through and is
        ' ignored.
        Select Case Util_EventsClass.GetEventType(wKeyEvent)
            Case Util_EventsClass.EventTypeEnum.Input_OctaveChange
                Dim NTChg As MiscEvent_ChangeOctave = wKeyEvent
                ' A Notes target sets the notes octave, and any other target sets the chords
                ' octave.
                If NTChg.Target = MiscEvent_ChangeOctave.TargetEnum.Notes Then
                    ActiveProject.KeyboardSetup.NotesOctave = NTChg.Octave
                Else
                    ActiveProject.KeyboardSetup.ChordsOctave = NTChg.Octave
                End If
        End Select
    End Sub

    Private Sub PanelPianoLayout_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PanelPianoLayout.Paint
        ' Both colours come from the system Control colour: the fill is 10 lighter per channel and
        ' the border 25 darker.
        Dim MyColor As Color = Color.FromName("Control")
        Dim MyDarkColor As Color = Color.FromArgb(255, MyColor.R - 25, MyColor.G - 25, MyColor.B - 25)
        Dim MyLightColor As Color = Color.FromArgb(255, MyColor.R + 10, MyColor.G + 10, MyColor.B + 10)
        Dim Br As New SolidBrush(MyLightColor)
        Dim Pn As New Pen(MyDarkColor)
        e.Graphics.FillRectangle(Br, 0, 0, PanelPianoLayout.Width, PanelPianoLayout.Height)
        ' DrawRectangle's outline reaches one pixel past the given size, so subtracting 1 keeps
        ' the right and bottom edges inside the panel.
        e.Graphics.DrawRectangle(Pn, 0, 0, PanelPianoLayout.Width - 1, PanelPianoLayout.Height - 1)
        ' A new brush and pen are made on each paint, so both are released here.
        Br.Dispose() : Pn.Dispose()
    End Sub

    Private Sub DPatternEditorControl1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DPatternEditorControl1.Load

    End Sub

    Private Sub ContentsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContentsToolStripMenuItem.Click
        ' The help path from settings is made absolute, then opened at its table of contents.
        System.Windows.Forms.Help.ShowHelp(Me, Util_Class.GetAbsolutePath(My.Settings.HelpFile), HelpNavigator.TableOfContents)
    End Sub


    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' If no browser can be started, the error is swallowed and nothing is shown.
        Try
            Process.Start("http://www.vendor.example/registerLittlePiano")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        MsgBox(AppTitle & " v" & AppVersion & "  Freeware" & vbCrLf & vbCrLf & "Copyright © 2009 John Sample", MsgBoxStyle.Information, "About")
    End Sub

    Private Sub TimerDialog_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerDialog.Tick
        ' A modal dialog still pumps messages, so the timer is disabled first to keep it from
        ' ticking again and opening more dialogs.
        TimerDialog.Enabled = False
        wSharewareDialog = New frmSharewareDialog
        wSharewareDialog.ShowDialog(Me)
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged

    End Sub

    Private Sub mnuExportToWMA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExportToWMA.Click
        ' The label is set before ShowDialog, so the dialog's Load still expands any placeholders
        ' in it. Setting the flag afterwards stops later exports from showing it again.
        If BuyDialogShown = False Then
            wSharewareDialog = New frmSharewareDialog
            wSharewareDialog.Label1.Text = "Like Little Piano ?"
            wSharewareDialog.WaitTime = 5
            wSharewareDialog.ShowDialog(Me)

            BuyDialogShown = True
        End If

        SaveFileDialog1.Title = "Export to WMA..."
        ' AddExtension appends ".wma" when the typed name has no extension.
        SaveFileDialog1.AddExtension = True
        SaveFileDialog1.DefaultExt = "wma"
        SaveFileDialog1.Filter = "Windows Media Audio file|*.wma"
        SaveFileDialog1.RestoreDirectory = True ' Restores current directory.


        If SaveFileDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' ExportToAudioFile reports success as a Boolean. A cancelled save dialog skips the
            ' export and both message boxes.
            If Not ActiveProject.ExportToAudioFile(SaveFileDialog1.FileName) Then
                MsgBox("The file could not be exported", MsgBoxStyle.Critical, "Error")
            Else
                MsgBox("File exported successfully", MsgBoxStyle.Information, "Export")
            End If
        End If

    End Sub

End Class
