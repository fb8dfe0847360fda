Imports System.Windows.Forms

Public Class DrumPatternTests

    ''' <summary>
    ''' Every editor saves into the same dpattern_tests folder under the temp path with the .xml
    ''' extension, so a file saved by one editor can be loaded by name in another.
    ''' </summary>
    Private Shared Function NewEditor() As DPatternEditorControl
        Dim c As New DPatternEditorControl
        c.InitControl()
        c.SavePath = Path.Combine(Path.GetTempPath(), "dpattern_tests")
        Directory.CreateDirectory(c.SavePath)
        c.FileExtension = ".xml"
        Return c
    End Function

    ' Clicks the grid cell of sound row Row and sixteenth step Col, the way the mouse does.
    Private Shared Sub ClickCell(ByVal c As DPatternEditorControl, ByVal Row As Integer, ByVal Col As Integer)
        ' Clicks 2 pixels inside the cell's top-left corner so the point falls within the cell.
        ' The handler is called directly, with no sender.
        Dim r As Drawing.Rectangle = c.CellRect(Row, Col)
        c.pnlGrid_MouseDown(Nothing, New MouseEventArgs(MouseButtons.Left, 1, r.X + 2, r.Y + 2, 0))
    End Sub

    <Fact>
    Public Sub XmlRoundTripKeepsHitsAndBeatsPerBar()
        Dim c As DPatternEditorControl = NewEditor()
        ' One hit on beat 2, at division 1 of a 3-way split, with sound 38 at volume 90, in a bar
        ' of 3 beats. Writing it out and reading it into a second editor must keep all five values
        ' and the beats per bar.
        c.LoadFromXMLString("<P><BeatsPerBar>3</BeatsPerBar><HitEvent><BeatN>2</BeatN><DivFactor>3</DivFactor>" &
                            "<DivN>1</DivN><SoundN>38</SoundN><Volume>90</Volume></HitEvent></P>")
        Dim c2 As DPatternEditorControl = NewEditor()
        c2.LoadFromXMLString(c.GetXMLString)
        Assert.Equal(3, c2.wPlayer.BeatsPerBar)
        Dim h As HitEventClass = c2.wPlayer.GetHitEventList(0)
        Assert.Equal({2, 3, 1, 38, 90}, {h.BeatN, h.DivFactor, h.DivN, h.SoundN, h.Volume})
    End Sub

    <Fact>
    Public Sub GridClickTogglesHitAndRaisesFileChanged()
        Dim c As DPatternEditorControl = NewEditor()
        Dim n As Integer = 0
        AddHandler c.FileChanged_Event, Sub() n += 1
        ' With four steps to a beat, column 5 lands on beat 1 (5 \ 4) at division 1 (5 Mod 4) of
        ' 4, with the sound of row 3.
        ClickCell(c, 3, 5)
        Dim h As HitEventClass = c.wPlayer.GetHitEventList(0)
        Assert.Equal({1, 4, 1, DPatternEditorControl.SoundN(3)}, {h.BeatN, h.DivFactor, h.DivN, h.SoundN})
        ' A second click on the same cell removes the hit. Both clicks raise FileChanged, which
        ' gives the count of 2.
        ClickCell(c, 3, 5)
        Assert.Empty(c.wPlayer.GetHitEventList)
        Assert.Equal(2, n)
        ' With editing turned off, a click adds nothing.
        c.AllowEdit = False
        ClickCell(c, 3, 5)
        Assert.Empty(c.wPlayer.GetHitEventList)
    End Sub

    <Fact>
    Public Sub SaveWritesFileThatLoadsBackAndCloseRaisesEvent()
        Dim c As DPatternEditorControl = NewEditor()
        Dim saved As Boolean = False
        AddHandler c.FileSaved, Sub() saved = True
        c.DefaultName = "saved pattern"
        ' Two hits: step 0 of row 4, and step 14 (beat 3, division 2) of row 1.
        ClickCell(c, 4, 0)
        ClickCell(c, 1, 14)
        Assert.True(c.SaveFile())
        Assert.True(saved)

        Dim c2 As DPatternEditorControl = NewEditor()
        ' Loads by the name given at save time, from SavePath with FileExtension. The XML must
        ' match the saved editor's.
        c2.LoadFromFile("saved pattern")
        Assert.Equal(c.GetXMLString, c2.GetXMLString)
        Assert.Equal(2, c2.wPlayer.GetHitEventList.Count)
        Dim closed As Boolean = False
        AddHandler c2.CloseButton_CLICKED, Sub() closed = True
        c2.Close()
        Assert.True(closed)
    End Sub

    <Fact>
    Public Sub SaveReplacesCharactersAFileNameCannotHold()
        Dim c As DPatternEditorControl = NewEditor()
        ' A slash cannot be part of a file name, so the save writes "Rock Pop.xml" and DefaultName
        ' takes the replaced name too.
        c.DefaultName = "Rock/Pop"
        Assert.True(c.SaveFile())
        Assert.True(File.Exists(Path.Combine(c.SavePath, "Rock Pop.xml")))
        Assert.Equal("Rock Pop", c.DefaultName)
    End Sub

    <Fact>
    Public Sub PlaybackSendsHitsOnChannel9BarAfterBar()
        Dim c As DPatternEditorControl = NewEditor()
        Dim wLines() As String = CaptureMidi(Sub(m)
                                                 c.Midi = m
                                                 ' GetProjectBPM passes the tempo ByRef. Here it
                                                 ' answers 120, which the pattern clock must take up
                                                 ' when playback starts.
                                                 AddHandler c.GetProjectBPM, Sub(ByRef wBPM As Single) wBPM = 120
                                                 ClickCell(c, 4, 0) ' kick (36) on the first step
                                                 c.StartPlayback(0)
                                                 Assert.True(c.isPlaying)
                                                 Assert.Equal(120.0!, c.wClock.BPM)
                                                 ' Next bar, just past its first step: the hit sounds again.
                                                 c.wClock.Pause()
                                                 c.wClock.SetTime(4.01)
                                                 c.tmrPlay_Tick(Nothing, Nothing)
                                                 c.StopPlayback()
                                                 Assert.False(c.isPlaying)
                                             End Sub)
        ' Each line is a note-on on channel 9 (status 99) for note 36 (24 hex) at velocity 100 (64
        ' hex). It comes once at the start and once again in the next bar.
        Assert.Equal(New String() {"99 24 64", "99 24 64"}, wLines)
    End Sub
End Class
