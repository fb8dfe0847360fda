Imports System.Xml
Imports System.IO

''' <summary>
''' Drum pattern editor: a grid of a few General MIDI percussion sounds by the sixteenth steps of
''' one bar, a playback position bar, Save and Close buttons. The pattern itself is held and played
''' by a DPatternPlayerClass.
''' </summary>
Public Class DPatternEditorControl
    Inherits System.Windows.Forms.UserControl

    Public Event CloseButton_CLICKED()
    Public Event FileChanged_Event()
    Public Event FileSaved()
    ''' <summary>
    ''' ByRef: StartPlayback passes the clock's current BPM, and a handler may replace it; with no
    ''' handler the clock's tempo is kept.
    ''' </summary>
    Public Event GetProjectBPM(ByRef wBPM As Single)
    Public Event PlaybackSTART()
    Public Event PlaybackSTOP()

    ' Grid rows, top to bottom: crash, open hat, closed hat, snare, kick.
    Friend Shared ReadOnly SoundN() As Integer = {49, 46, 42, 38, 36}
    ''' <summary>
    ''' Indexed the same as SoundN, one name per grid row.
    ''' </summary>
    Private Shared ReadOnly SoundName() As String = {"Crash", "Open hat", "Closed hat", "Snare", "Kick"}
    ''' <summary>
    ''' Width in pixels of the row-name strip; grid cells and the slider both start at this x.
    ''' </summary>
    Private Const NameW As Integer = 70
    ''' <summary>
    ''' Four steps per beat makes each grid column a sixteenth note.
    ''' </summary>
    Private Const StepsPerBeat As Integer = 4

    Public wClock As New ClockClass
    ''' <summary>
    ''' The player starts without a MIDI output; the Midi property supplies one.
    ''' </summary>
    Friend wPlayer As New DPatternPlayerClass(Nothing, wClock)

    Private WithEvents pnlGrid As New Panel
    Private pnlSlider As New Panel
    Private pnlThumb As New Panel
    Private WithEvents btnSave As New Button
    Private WithEvents btnClose As New Button
    Private WithEvents tmrPlay As New Timer

    ''' <summary>
    ''' Set by grid edits and cleared on load and save; Close asks to save only when it is set.
    ''' </summary>
    Private wChanged As Boolean
    Private wAllowEdit As Boolean = True
    Private wAllowPlayback As Boolean = True
    Private wAllowSave As Boolean = True
    Private wCloseVisible As Boolean = True

    Public DefaultName As String
    Public FileExtension As String = ".xml"
    Public SavePath As String = ""

    Public Sub New()
        Me.Size = New Size(471, 186)
        pnlGrid.SetBounds(0, 0, 471, 140)
        pnlGrid.BackColor = Color.White
        pnlGrid.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        pnlSlider.SetBounds(NameW, 145, 471 - NameW, 8)
        pnlSlider.BorderStyle = BorderStyle.FixedSingle
        pnlSlider.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        pnlThumb.SetBounds(0, 0, 6, 8)
        pnlThumb.BackColor = Color.DimGray
        pnlSlider.Controls.Add(pnlThumb)
        btnSave.Text = "Save"
        btnSave.SetBounds(315, 159, 75, 25)
        btnSave.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnClose.Text = "Close"
        btnClose.SetBounds(396, 159, 75, 25)
        btnClose.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.Controls.AddRange(New Control() {pnlGrid, pnlSlider, btnSave, btnClose})
        ' A 10 ms tick drives wPlayer.PlayProc and the slider during playback.
        tmrPlay.Interval = 10
    End Sub

    ''' <summary>
    ''' Checked only in pnlGrid_MouseDown.
    ''' </summary>
    Public Property AllowEdit() As Boolean
        Get
            Return wAllowEdit
        End Get
        Set(ByVal value As Boolean)
            wAllowEdit = value
        End Set
    End Property

    ''' <summary>
    ''' Checked only when playback starts, so clearing it does not stop playback already running.
    ''' </summary>
    Public Property AllowPlayback() As Boolean
        Get
            Return wAllowPlayback
        End Get
        Set(ByVal value As Boolean)
            wAllowPlayback = value
        End Set
    End Property

    Public Property AllowSave() As Boolean
        Get
            Return wAllowSave
        End Get
        Set(ByVal value As Boolean)
            ' Only the Save button is disabled.
            wAllowSave = value
            btnSave.Enabled = value
        End Set
    End Property

    Public Property BPM() As Single
        Get
            Return wClock.BPM
        End Get
        Set(ByVal value As Single)
            wClock.BPM = value
        End Set
    End Property

    ''' <summary>
    ''' Hides the button only; Close can still be called.
    ''' </summary>
    Public Property CloseButtonVisible() As Boolean
        Get
            Return wCloseVisible
        End Get
        Set(ByVal value As Boolean)
            wCloseVisible = value
            btnClose.Visible = value
        End Set
    End Property

    Public Property SliderBackcolor() As Color
        Get
            Return pnlSlider.BackColor
        End Get
        Set(ByVal value As Color)
            pnlSlider.BackColor = value
        End Set
    End Property

    Public Property Midi() As MidiApiClass
        Get
            Return wPlayer.Midi
        End Get
        Set(ByVal value As MidiApiClass)
            wPlayer.Midi = value
        End Set
    End Property

    Public ReadOnly Property isPlaying() As Boolean
        Get
            Return wPlayer.isPlaying
        End Get
    End Property

    Public Sub InitControl()
        CreateNewFile()
    End Sub

    Public Sub CreateNewFile()
        ' An empty pattern: 4 beats per bar and no hit events.
        LoadFromXMLString("<DrumPattern><BeatsPerBar>4</BeatsPerBar></DrumPattern>")
        DefaultName = ""
    End Sub

    Public Sub LoadFromFile(ByVal Name As String)
        ' Example: SavePath "Patterns" and Name "Rock" read Patterns\Rock.xml.
        LoadFromXMLString(File.ReadAllText(Path.Combine(SavePath, Name & FileExtension)))
        DefaultName = Name
    End Sub

    Public Sub LoadFromXMLString(ByVal XmlString As String)
        Dim wXMLRd As New XmlTextReader(New StringReader(XmlString))
        ' MoveToContent skips to the root element, whose name becomes the end tag at which the
        ' player stops reading.
        wXMLRd.MoveToContent()
        wPlayer.LoadPatternFromXML(wXMLRd, wXMLRd.Name)
        wXMLRd.Close()
        wChanged = False
        pnlGrid.Invalidate()
    End Sub

    ''' <summary>
    ''' Writes the same DrumPattern layout that LoadFromXMLString reads.
    ''' </summary>
    Public Function GetXMLString() As String
        Dim wStrWrtr As New StringWriter
        Dim wXMLWrtr As New XmlTextWriter(wStrWrtr)
        wXMLWrtr.Formatting = Formatting.Indented
        wXMLWrtr.WriteStartElement("DrumPattern")
        wXMLWrtr.WriteElementString("BeatsPerBar", wPlayer.BeatsPerBar)
        For Each h As HitEventClass In wPlayer.GetHitEventList
            wXMLWrtr.WriteStartElement("HitEvent")
            h.SaveToXML(wXMLWrtr)
            wXMLWrtr.WriteEndElement()
        Next
        wXMLWrtr.WriteEndElement()
        wXMLWrtr.Close()
        Return wStrWrtr.ToString
    End Function

    ''' <summary>Writes SavePath\DefaultName + FileExtension; asks for a name when there is none.</summary>
    Friend Function SaveFile() As Boolean
        ' InputBox returns "" when cancelled, which the next line turns into a failed save.
        If DefaultName = "" Then DefaultName = InputBox("Name of the drum pattern", "Save drum pattern", DefaultName)
        If DefaultName = "" Then Return False
        ' The adjusted name is kept in DefaultName, so later saves go to the same file without
        ' asking.
        DefaultName = Util_Class.FixFileName(DefaultName)
        File.WriteAllText(Path.Combine(SavePath, DefaultName & FileExtension), GetXMLString)
        wChanged = False
        RaiseEvent FileSaved()
        Return True
    End Function

    ''' <summary>Asks to save unsaved changes; raises CloseButton_CLICKED unless cancelled.</summary>
    Public Sub Close()
        If wChanged Then
            ' Yes saves first and stays open if the save fails; No closes without saving.
            Select Case MsgBox("The drum pattern has changed, save changes ?", MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel)
                Case MsgBoxResult.Yes
                    If Not SaveFile() Then Exit Sub
                Case MsgBoxResult.Cancel
                    Exit Sub
            End Select
        End If
        RaiseEvent CloseButton_CLICKED()
    End Sub

    ''' <summary>Plays the pattern bar after bar at the project's tempo, from Position (beats).</summary>
    Public Sub StartPlayback(ByVal Position As Double)
        If Not wAllowPlayback Then Exit Sub
        Dim wBPM As Single = wClock.BPM
        RaiseEvent GetProjectBPM(wBPM)
        ' The tempo the handler returned is set before SetTime, so Position is placed at that
        ' tempo.
        wClock.BPM = wBPM
        wClock.SetTime(Position)
        wPlayer.StartTime = 0
        wClock.Start()
        wPlayer.Start()
        tmrPlay.Enabled = True
        RaiseEvent PlaybackSTART()
        ' An immediate tick plays the first step and moves the thumb without waiting for the
        ' timer.
        tmrPlay_Tick(Nothing, Nothing)
    End Sub

    Public Sub StopPlayback()
        tmrPlay.Enabled = False
        wClock.Pause()
        pnlThumb.Left = 0
        ' PlaybackSTOP is raised only when the player was running, so a second StopPlayback raises
        ' nothing.
        If wPlayer.isPlaying Then
            wPlayer.Stop()
            RaiseEvent PlaybackSTOP()
        End If
    End Sub

    Friend Sub tmrPlay_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrPlay.Tick
        wPlayer.PlayProc()
        ' Position within the bar scaled to the track: with a 406-pixel slider and the 6-pixel
        ' thumb, beat 2 of 4 puts the thumb at 200.
        pnlThumb.Left = CInt(wPlayer.GetPatternTime / wPlayer.BeatsPerBar * (pnlSlider.ClientSize.Width - pnlThumb.Width))
    End Sub

    ''' <summary>The grid cell of sound row Row and step Col (sixteenths from the bar's start).</summary>
    Friend Function CellRect(ByVal Row As Integer, ByVal Col As Integer) As Rectangle
        ' 4 beats per bar give 16 columns.
        Dim wCols As Integer = wPlayer.BeatsPerBar * StepsPerBeat
        ' A client width of 471 gives (471 - 70 - 1) / 16 = 25 pixels per column; the -1 keeps the
        ' last border line inside the panel.
        Dim wW As Single = (pnlGrid.ClientSize.Width - NameW - 1) / wCols
        Dim wH As Single = (pnlGrid.ClientSize.Height - 1) / SoundN.Length
        Return New Rectangle(NameW + CInt(Col * wW), CInt(Row * wH), CInt(wW), CInt(wH))
    End Function

    Private Function FindHit(ByVal Row As Integer, ByVal Col As Integer) As HitEventClass
        For Each h As HitEventClass In wPlayer.GetHitEventList
            ' A hit matches when its sound is the row's and its MidiBeatN is within 0.001 of Col /
            ' StepsPerBeat; for example, column 6 is beat 1.5.
            If h.SoundN = SoundN(Row) AndAlso Math.Abs(h.MidiBeatN - Col / StepsPerBeat) < 0.001 Then Return h
        Next
        Return Nothing
    End Function

    Friend Sub pnlGrid_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles pnlGrid.MouseDown
        If Not wAllowEdit Then Exit Sub
        ' Clicks on the name strip or outside every cell match no cell and change nothing.
        For wRow As Integer = 0 To SoundN.Length - 1
            For wCol As Integer = 0 To wPlayer.BeatsPerBar * StepsPerBeat - 1
                If CellRect(wRow, wCol).Contains(e.X, e.Y) Then
                    Dim h As HitEventClass = FindHit(wRow, wCol)
                    If h Is Nothing Then
                        h = New HitEventClass(wPlayer.GetHitEventList.Count)
                        ' Column 6 becomes BeatN 1, DivN 2 and DivFactor 4.
                        h.BeatN = wCol \ StepsPerBeat : h.DivFactor = StepsPerBeat : h.DivN = wCol Mod StepsPerBeat
                        h.SoundN = SoundN(wRow) : h.Volume = 100
                        wPlayer.GetHitEventList.Add(h)
                        ' PlayProc needs the hits in playing order.
                        wPlayer.GetHitEventList.Sort()
                    Else
                        ' Clicking a cell that already has a hit removes it, so a click toggles
                        ' the cell.
                        wPlayer.GetHitEventList.Remove(h)
                    End If
                    wChanged = True
                    pnlGrid.Invalidate()
                    RaiseEvent FileChanged_Event()
                    Exit Sub
                End If
            Next
        Next
    End Sub

    Private Sub pnlGrid_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles pnlGrid.Paint
        Dim g As Graphics = e.Graphics
        For wRow As Integer = 0 To SoundN.Length - 1
            Dim r As Rectangle = CellRect(wRow, 0)
            ' Centres the row name vertically within the row.
            g.DrawString(SoundName(wRow), Me.Font, Brushes.Black, 2, r.Y + (r.Height - Me.Font.Height) \ 2)
            For wCol As Integer = 0 To wPlayer.BeatsPerBar * StepsPerBeat - 1
                r = CellRect(wRow, wCol)
                If FindHit(wRow, wCol) IsNot Nothing Then
                    g.FillRectangle(Brushes.DarkOrange, r)
                ElseIf wCol Mod StepsPerBeat = 0 Then
                    g.FillRectangle(Brushes.Gainsboro, r)
                End If
                g.DrawRectangle(Pens.Gray, r)
            Next
        Next
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        SaveFile()
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        ' Goes through the unsaved-changes prompt, which may cancel the close.
        Close()
    End Sub
End Class
