''' <summary>
''' Plays a video in a Windows Media Player control and pauses it at timed points read from a
''' ".videoscript" file stored next to the video, showing each point's text one paragraph at a time.
''' LoadFile picks the script, rewinds its event cursor and starts Timer_Events, which polls the
''' playback position and fires the current event once playback passes its start time. Button1 steps
''' through the paragraphs that remain and resumes playback once none are left. Seeking clears the
''' pending text and moves the event cursor to the new position, and two timers flash the text box
''' and the button to prompt the user.
''' </summary>
Public Class frmMain
    ''' <summary>
    ''' Holds the paragraphs of the current event that are still to be shown; they are pushed in
    ''' reverse so that Pop returns them in reading order.
    ''' </summary>
    Dim TextStack As New Stack

    Const FlashCounter_Max As Integer = 10

    ''' <summary>
    ''' Counts down from FlashCounter_Max, so 10 ticks alternate yellow and normal and end on the
    ''' normal colour (1 is odd).
    ''' </summary>
    Dim FlashCounter As Integer

    Dim Events As VideoEventsClass

    ''' <summary>
    ''' Toggles between 0 and 1 to alternate the button between its highlighted and normal look.
    ''' </summary>
    Dim NextButtonFlashC As Integer

    Dim NextButton_Font1 As Font
    Dim NextButton_Font2 As Font

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim FileName As String

        FileName = ""
        ' Only the first command-line argument is used as the video path; any later ones are
        ' ignored.
        For Each Arg As String In My.Application.CommandLineArgs
            If FileName = "" Then
                FileName = Arg
            End If
        Next

        If FileIO.FileSystem.FileExists(FileName) Then
            LoadFile(FileName)
        End If

        NextButton_Font1 = New Font(Button1.Font, FontStyle.Regular)
        ' Font1 is the button's normal look, and Font2 is the same face two points larger and
        ' bold, used while the button flashes.
        NextButton_Font2 = New Font(Button1.Font.Name, Button1.Font.Size + 2, FontStyle.Bold, Button1.Font.Unit)
    End Sub

    Private Sub frmMain_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        PlayerControl.Height = Panel1.Top
    End Sub

    Private Sub frmMain_ResizeEnd(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.ResizeEnd

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' While paragraphs remain, each click shows the next one and restarts the flashing.
        If TextStack.Count > 0 Then
            TextBox1.Text = TextStack.Pop()
            FlashCounter = FlashCounter_Max
            Timer_Flash.Enabled = True
            Timer_NextButton.Enabled = True
        Else
            ' Playback resumes only from a pause, so a click after the video has stopped or ended
            ' does nothing.
            If PlayerControl.playState = WMPLib.WMPPlayState.wmppsPaused Then
                Timer_Flash.Enabled = False
                Timer_NextButton.Enabled = False
                Button1.ForeColor = SystemColors.ControlText
                Button1.Font = NextButton_Font1
                TextBox1.BackColor = SystemColors.Window
                PlayerControl.Ctlcontrols.play()
            End If
        End If

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.AddExtension = True
        OpenFileDialog1.DefaultExt = "wmv"
        OpenFileDialog1.Filter = "Windows media video|*.wmv"
        OpenFileDialog1.RestoreDirectory = True
        OpenFileDialog1.CheckFileExists = True
        OpenFileDialog1.CheckPathExists = True
        OpenFileDialog1.Multiselect = False
        If OpenFileDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            LoadFile(OpenFileDialog1.FileName)
        End If
    End Sub

    Private Sub LoadFile(ByVal FileName As String)

        TextBox1.Text = ""
        ' For example, C:\v\talk.wmv looks for C:\v\talk.videoscript; without that file Events
        ' stays Nothing and the video plays without pauses.
        Dim ScriptFile As String = System.IO.Path.GetDirectoryName(FileName) & "\" & System.IO.Path.GetFileNameWithoutExtension(FileName) & ".videoscript"
        Events = Nothing
        If FileIO.FileSystem.FileExists(ScriptFile) Then
            Events = MainModule.LoadFile(ScriptFile)
        End If
        If Not Events Is Nothing Then Events.Seek(0)
        TextStack.Clear()
        PlayerControl.URL = FileName
        Timer_Events.Enabled = True
    End Sub

    Private Sub Timer_Events_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer_Events.Tick
        If Not Events Is Nothing Then
            If Not Events.CurEvent Is Nothing Then
                ' Events are checked only during active playback, so an event cannot fire again
                ' while the player is paused on it.
                If Not PlayerControl.playState = WMPLib.WMPPlayState.wmppsPaused _
                    And Not PlayerControl.playState = WMPLib.WMPPlayState.wmppsMediaEnded _
                    And Not PlayerControl.playState = WMPLib.WMPPlayState.wmppsStopped Then
                    If PlayerControl.Ctlcontrols.currentPosition > Events.CurEvent.Stime Then
                        Dim Paragraphs() As String
                        Dim EventText As String = Events.CurEvent.Text
                        ' Line breaks become spaces, and ">>" splits the text into paragraphs:
                        ' "A>>B>>C" shows A and stacks C then B, so later clicks show B, then C,
                        ' then resume playback.
                        EventText = Replace(EventText, vbCrLf, " ")
                        Paragraphs = Split(EventText, ">>")

                        TextStack.Clear()
                        For n As Integer = Paragraphs.GetUpperBound(0) To 1 Step -1
                            TextStack.Push(Paragraphs(n))
                        Next
                        TextBox1.Text = Paragraphs(0)
                        PlayerControl.Ctlcontrols.pause()
                        ' The cursor advances before playback resumes, so the next tick compares
                        ' the position against the following event.
                        Events.MoveToNextEvent()
                        FlashCounter = FlashCounter_Max
                        Timer_Flash.Enabled = True
                        Timer_NextButton.Enabled = True
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub PlayerControl_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PlayerControl.Enter

    End Sub

    ''' <summary>
    ''' Any position jump drops the pending paragraphs and re-aligns the event cursor with the new
    ''' playback time.
    ''' </summary>
    Private Sub PlayerControl_PositionChange(ByVal sender As Object, ByVal e As AxWMPLib._WMPOCXEvents_PositionChangeEvent) Handles PlayerControl.PositionChange
        TextStack.Clear()
        TextBox1.Text = ""
        If Not Events Is Nothing Then
            Events.Seek(PlayerControl.Ctlcontrols.currentPosition)
        End If
    End Sub

    Private Sub Timer_Flash_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer_Flash.Tick
        If (FlashCounter Mod 2) = 0 Then
            TextBox1.BackColor = Color.Yellow
        Else
            TextBox1.BackColor = SystemColors.Window
        End If
        FlashCounter = FlashCounter - 1
        If FlashCounter <= 0 Then
            Timer_Flash.Enabled = False
        End If
    End Sub

    Private Sub Timer_NextButton_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer_NextButton.Tick

        ' Called on every tick until Button1 resumes playback, so the button keeps blinking for as
        ' long as the video is paused on an event.
        If NextButtonFlashC = 0 Then
            NextButtonFlashC = 1
            Button1.ForeColor = Color.Blue
            Button1.Font = NextButton_Font2
        Else
            NextButtonFlashC = 0
            Button1.ForeColor = SystemColors.ControlText
            Button1.Font = NextButton_Font1
        End If
    End Sub

End Class
