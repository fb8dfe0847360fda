Public Class MainFormTests
    <Fact>
    Public Sub StartShowsPresetsChordsChannelAndPatterns_AndOpensAProject()
        Dim frm As New frmMain
        frm.Show()
        Try
            Assert.Equal({DirectCast(frmMain.DefaultKeyboardPreset, Object), "Notes only (2 rows)"}, frm.ComboKeyboarPresets.Items.Cast(Of Object).ToArray())
            Assert.Equal({"C", "Dm", "Em", "F", "G", "Am"}, {frm.LblChord1.Text, frm.LblChord2.Text, frm.LblChord3.Text, frm.LblChord4.Text, frm.LblChord5.Text, frm.LblChord6.Text})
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
            LoadProject(wFile)
            Assert.Equal("96", frm.LabelTempo.Text)
            Assert.Equal(5, frm.ListBox1.SelectedIndex)
            Assert.Contains(Path.GetFileNameWithoutExtension(wFile), frm.Text)
        Finally
            ActiveProject.FileChanged = False
            frm.Close()
        End Try
    End Sub
End Class
