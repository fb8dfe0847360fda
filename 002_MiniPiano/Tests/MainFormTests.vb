Imports System.Windows.Forms

Public Class MainFormTests
    ' Answers the modal dialogs that the next call opens, from a timer that ticks inside their
    ' modal loops: types Typed into the first dialog's text box when given, then clicks the
    ' button of each caption in turn.
    Private Shared Sub AnswerDialogs(ByVal Typed As String, ParamArray Captions() As String)
        Dim wSteps As New Queue(Of String)(Captions)
        ' A Windows Forms timer ticks through the message loop, so it keeps firing while a modal
        ' dialog runs its own loop.
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               ' Each tick looks through the open modal forms for a button whose
                               ' text, with its & mnemonic marks removed, equals the caption at
                               ' the head of the queue.
                               For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToArray()
                                   Dim wAll As Control() = AllControls(f).ToArray()
                                   Dim b As Button = wAll.OfType(Of Button).FirstOrDefault(Function(x) x.Text.Replace("&", "") = wSteps.Peek())
                                   If b Is Nothing Then Continue For
                                   ' The text is typed only once, into the first text box of the
                                   ' first dialog answered, just before that dialog's button is
                                   ' clicked.
                                   If Typed IsNot Nothing Then wAll.OfType(Of TextBox).First().Text = Typed : Typed = Nothing
                                   ' The caption is dequeued, and the timer disposed after the
                                   ' last one, before the click. The click may close this dialog
                                   ' and open the next, which the following tick must answer with
                                   ' the next caption.
                                   wSteps.Dequeue()
                                   If wSteps.Count = 0 Then t.Dispose()
                                   b.PerformClick()
                                   ' At most one button is clicked per tick.
                                   Exit For
                               Next
                           End Sub
        t.Start()
    End Sub

    Private Shared Function AllControls(ByVal c As Control) As IEnumerable(Of Control)
        ' Depth first: each control comes before its own children. The starting control itself is
        ' not included.
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    <Fact>
    Public Sub StartShowsPresetsChordsChannelAndPatterns_AndOpensAProject()
        Dim frm As New frmMain
        frm.Show()
        Try
            ' The preset box holds the default preset first, then the notes-only one.
            Assert.Equal({DirectCast(frmMain.DefaultKeyboardPreset, Object), "Notes only (2 rows)"}, frm.ComboKeyboarPresets.Items.Cast(Of Object).ToArray())
            Assert.Equal({"C", "Dm", "Em", "F", "G", "Am"}, {frm.LblChord1.Text, frm.LblChord2.Text, frm.LblChord3.Text, frm.LblChord4.Text, frm.LblChord5.Text, frm.LblChord6.Text})
            ' At start channel "0" is selected, the patch list holds 128 entries, and the pattern
            ' list includes Basic Rock.
            Assert.Equal("0", ActiveProject.SelectedChannel)
            Assert.Equal(128, frm.ListBox1.Items.Count)
            Assert.Contains("Basic Rock", frm.ListBox2.Items.Cast(Of String))

            ' A saved project opens into the form, as a path on the command line does.
            Dim wFile As String = Path.Combine(Path.GetTempPath(), "start" & Guid.NewGuid().ToString("N") & ".lpiano")
            Dim p As New ProjectClass(Global_MidiOutputObj)
            p.KeyboardPreset = frmMain.DefaultKeyboardPreset
            p.BPM = 96
            CType(p.Channels("0"), ChannelClass).PatchN = 5
            Assert.True(p.SaveProject(wFile))
            ' LoadProject opens the file into the running form: the tempo label shows 96, patch 5
            ' is selected in the list, and the file's name appears in the title.
            LoadProject(wFile)
            Assert.Equal("96", frm.LabelTempo.Text)
            Assert.Equal(5, frm.ListBox1.SelectedIndex)
            Assert.Contains(Path.GetFileNameWithoutExtension(wFile), frm.Text)
        Finally
            ' The changed flag is cleared before Close, since a changed project brings up the save
            ' question, as the New test below shows.
            ActiveProject.FileChanged = False
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub NotesOnlyPresetMapsTheZRowToNotesAndDisablesTheChords()
        Dim frm As New frmMain
        frm.Show()
        Try
            ' Index 1 is the notes-only preset, so key 44 then plays note 60 and the chord buttons
            ' are disabled. Index 0 brings the chord back onto that key.
            frm.ComboKeyboarPresets.SelectedIndex = 1
            Assert.Equal(60, CType(ActiveProject.KeyboardSetup.GetKeyEvent(44), ChEvent_Note_Class).MidiNoteN)
            Assert.False(frm.BtnChord1.Enabled)
            frm.ComboKeyboarPresets.SelectedIndex = 0
            Assert.IsType(Of ChEvent_Chord_Class)(ActiveProject.KeyboardSetup.GetKeyEvent(44))
            Assert.True(frm.BtnChord1.Enabled)
        Finally
            ActiveProject.FileChanged = False
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ChordPopupChangesTheSlotCaptionAndTheNotesItsKeyPlays()
        Dim frm As New frmMain
        frm.Show()
        Try
            ' The popup is a private field of the form, so it is read by reflection.
            Dim wMenu As ContextMenu = GetType(frmMain).GetField("mnuChordSelection", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(frm)
            wMenu.Tag = "1" ' as BtnChord1_Click sets it before it opens the popup
            ' Item 2 of the Minor submenu sets slot 1 to Dm.
            wMenu.MenuItems.Cast(Of MenuItem).Single(Function(m) m.Text = "Minor (m)").MenuItems(2).PerformClick()
            Assert.Equal("Dm", frm.LblChord1.Text)
            Dim f As IMessageFilter = ActiveProject.KeyboardInput
            Dim wLines() As String = CaptureMidiLog(Sub()
                                                        ' Key down and key up for Z (&H5A), the key of slot
                                                        ' 1. All three note-ons, D F A as 38, 41 and 45 (26,
                                                        ' 29 and 2D hex), must come before the three
                                                        ' note-offs.
                                                        f.PreFilterMessage(Message.Create(IntPtr.Zero, &H100, New IntPtr(&H5A), IntPtr.Zero))
                                                        f.PreFilterMessage(Message.Create(IntPtr.Zero, &H101, New IntPtr(&H5A), IntPtr.Zero))
                                                    End Sub)
            Assert.Equal({"90 26 64", "90 29 64", "90 2D 64", "80 26 64", "80 29 64", "80 2D 64"}, wLines) ' D F A
        Finally
            ActiveProject.FileChanged = False
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ACancelledSaveKeepsTheChangesAndATempoThatIsNotANumberIsIgnored()
        Dim frm As New frmMain
        frm.Show()
        Try
            Dim p As ProjectClass = ActiveProject
            p.BPM = 100
            ' New, Yes to saving the changes, then Cancel in the Save As dialog: nothing is lost.
            AnswerDialogs(Nothing, "Yes", "Cancel")
            frm.MnuNewFile.PerformClick()
            ' The project object is unchanged and still counts as changed, so New did not go
            ' ahead.
            Assert.Same(p, ActiveProject)
            Assert.True(p.FileChanged)

            ' The tempo dialog gets "abc" and OK. Since that is not a number, the BPM stays at
            ' 100.
            AnswerDialogs("abc", "OK")
            GetType(frmMain).GetMethod("LabelTempo_DoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm, {Nothing, EventArgs.Empty})
            Assert.Equal(100.0F, p.BPM)
        Finally
            ActiveProject.FileChanged = False
            frm.Close()
        End Try
    End Sub
End Class
