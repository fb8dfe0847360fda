Imports System.Reflection
Imports System.Windows.Forms
Imports VideoPlayer

Public Class VideoPlayerTests
    ''' <summary>
    ''' Makes a fresh folder under the temp path, named with a GUID so runs never share files,
    ''' holding an empty clip.wmv and the given script as clip.videoscript beside it. It returns the
    ''' video's path, and the script is found from that path by the same name with the .videoscript
    ''' extension.
    ''' </summary>
    Private Shared Function WriteScript(ByVal Xml As String) As String
        Dim wDir As String = Path.Combine(Path.GetTempPath(), "vptest" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(wDir)
        File.WriteAllText(Path.Combine(wDir, "clip.wmv"), "")
        File.WriteAllText(Path.Combine(wDir, "clip.videoscript"), Xml)
        Return Path.Combine(wDir, "clip.wmv")
    End Function

    ''' <summary>
    ''' Invokes a non-public instance method of the form by name through reflection, so handlers can
    ''' be driven directly instead of waiting for timers or clicks. Args must match the method's
    ''' parameters.
    ''' </summary>
    Private Shared Sub CallPrivate(ByVal frm As frmMain, ByVal Name As String, ParamArray Args() As Object)
        GetType(frmMain).GetMethod(Name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, Args)
    End Sub

    <Fact>
    Public Sub ScriptPausesShowsParagraphsThenResumes_AndSeekingReplays()
        ' Both events start at 0.01 s. The XML entity &gt;&gt; reads back as the paragraph split,
        ' so the first event holds two paragraphs, One and Two.
        Dim wVideo As String = WriteScript("<VideoScript><Event><Stime>0.01</Stime><Text>One&gt;&gt;Two</Text></Event>" &
                                           "<Event><Stime>0.01</Stime><Text>Three</Text></Event></VideoScript>")
        Using frm As New frmMain
            CallPrivate(frm, "LoadFile", wVideo)
            Assert.Equal(WMPLib.WMPPlayState.wmppsPlaying, frm.PlayerControl.playState)
            ' Waits past the 0.01 s start, then runs the event timer's handler by hand. The tick
            ' must pause playback and show only the first paragraph.
            Threading.Thread.Sleep(30)
            CallPrivate(frm, "Timer_Events_Tick", Nothing, EventArgs.Empty)
            Assert.Equal(WMPLib.WMPPlayState.wmppsPaused, frm.PlayerControl.playState)
            Assert.Equal("One", frm.TextBox1.Text)
            Assert.True(frm.Timer_Flash.Enabled)

            ' Each click shows the next paragraph while one remains. The click after the last
            ' paragraph resumes playback.
            CallPrivate(frm, "Button1_Click", Nothing, EventArgs.Empty)
            Assert.Equal("Two", frm.TextBox1.Text)
            Assert.Equal(WMPLib.WMPPlayState.wmppsPaused, frm.PlayerControl.playState)
            CallPrivate(frm, "Button1_Click", Nothing, EventArgs.Empty)
            Assert.Equal(WMPLib.WMPPlayState.wmppsPlaying, frm.PlayerControl.playState)

            ' The second event shares the 0.01 s start, so the next tick shows it at once.
            Threading.Thread.Sleep(30)
            CallPrivate(frm, "Timer_Events_Tick", Nothing, EventArgs.Empty)
            Assert.Equal("Three", frm.TextBox1.Text)
            CallPrivate(frm, "Button1_Click", Nothing, EventArgs.Empty)

            ' Moving the position back clears the text and replays the events from there.
            frm.PlayerControl.Ctlcontrols.currentPosition = 0
            Assert.Equal("", frm.TextBox1.Text)
            Threading.Thread.Sleep(30)
            CallPrivate(frm, "Timer_Events_Tick", Nothing, EventArgs.Empty)
            Assert.Equal("One", frm.TextBox1.Text)

            ' A video with no script of its own plays on, without the last video's events.
            Dim wPlain As String = Path.Combine(Path.GetDirectoryName(wVideo), "plain.wmv")
            ' No plain.videoscript exists beside this file, so loading it must drop the previous
            ' script's events rather than keep them.
            File.WriteAllText(wPlain, "")
            CallPrivate(frm, "LoadFile", wPlain)
            Threading.Thread.Sleep(30)
            CallPrivate(frm, "Timer_Events_Tick", Nothing, EventArgs.Empty)
            Assert.Equal(WMPLib.WMPPlayState.wmppsPlaying, frm.PlayerControl.playState)
            Assert.Equal("", frm.TextBox1.Text)
        End Using
    End Sub

    <Fact>
    Public Sub StartLoadsTheVideoNamedByTheFirstOfSeveralArguments()
        ' The file name holds spaces, so the argument is found only if it is taken as one element
        ' rather than split apart.
        Dim wVideo As String = Path.Combine(Path.GetTempPath(), "my video " & Guid.NewGuid().ToString("N") & ".wmv")
        File.WriteAllText(wVideo, "")
        ' The command line as the application reads it: the path, which holds spaces, then one more.
        Dim wApp As Object = GetType(frmMain).Assembly.GetType("VideoPlayer.My.MyProject").GetProperty("Application", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        ' Sets the application framework's stored command line through reflection to two elements,
        ' the path and "extra", as if the program had been started with them.
        wApp.GetType().GetProperty("InternalCommandLine", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(wApp, New List(Of String)({wVideo, "extra"}).AsReadOnly())
        Using frm As New frmMain
            ' The load handler must take the first element, and only that one, as the video to
            ' play.
            CallPrivate(frm, "frmMain_Load", Nothing, EventArgs.Empty)
            Assert.Equal(wVideo, frm.PlayerControl.URL)
        End Using
    End Sub

    <Fact>
    Public Sub ScriptEventsAreKeptInTimeOrderAndSeekFindsTheNextOne()
        ' The events are written latest first, so the order read back shows that AddEvent sorts
        ' them by start time.
        Dim wVideo As String = WriteScript("<VideoScript><Event><Stime>7.5</Stime><Text>late</Text></Event>" &
                                           "<Event><Stime>2</Stime><Text>early</Text></Event></VideoScript>")
        Dim wEvents As VideoEventsClass = MainModule.LoadFile(Path.ChangeExtension(wVideo, ".videoscript"))
        ' Seek(0) and Seek(2) both land on the 2 s event, because Seek stops at the first start
        ' that is not below the given time. Seek(2.1) skips that event and lands on 7.5 s.
        wEvents.Seek(0)
        Assert.Equal("early", wEvents.CurEvent.Text)
        wEvents.Seek(2)
        Assert.Equal("early", wEvents.CurEvent.Text)
        wEvents.Seek(2.1)
        Assert.Equal(7.5, wEvents.CurEvent.Stime)
        ' Moving past the last event leaves no current event.
        wEvents.MoveToNextEvent()
        Assert.Null(wEvents.CurEvent)
    End Sub
End Class
