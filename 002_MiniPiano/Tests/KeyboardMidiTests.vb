Imports System.Windows.Forms

Friend Module MidiLog
    ''' <summary>
    ''' Runs Body with an open MidiApiClass whose messages the winmm stand-in logs; returns the log.
    ''' </summary>
    Function CaptureMidi(ByVal Body As Action(Of MidiApiClass)) As String()
        ' The device is closed in Finally, so a failing assertion in Body does not leave it open
        ' for the next test.
        Return CaptureMidiLog(Sub()
                                  Dim m As New MidiApiClass
                                  Try
                                      Assert.True(m.OpenDevice())
                                      Body(m)
                                  Finally
                                      m.CloseDevice()
                                  End Try
                              End Sub)
    End Function

    ''' <summary>
    ''' Runs Body while the winmm stand-in logs the messages sent to the open device; returns the log.
    ''' </summary>
    Function CaptureMidiLog(ByVal Body As Action) As String()
        Dim wLog As String = Path.GetTempFileName()
        ' WINMM_LOG names the file the sent messages are logged to. It is cleared in Finally so
        ' that calls after Body are not logged, and the file is read only once Body is done.
        Environment.SetEnvironmentVariable("WINMM_LOG", wLog)
        Try
            Body()
        Finally
            Environment.SetEnvironmentVariable("WINMM_LOG", Nothing)
        End Try
        Dim wLines() As String = File.ReadAllLines(wLog)
        File.Delete(wLog)
        Return wLines
    End Function
End Module

Public Class KeyboardMidiTests

    <Fact>
    Public Sub KeyMessagesGiveOnePressAndOneReleaseByScanCode()
        Dim k As New KeyboardInputClass
        Dim wEvents As New List(Of String)
        AddHandler k.KeyPressed, Sub(n) wEvents.Add("+" & n)
        AddHandler k.KeyReleased, Sub(n) wEvents.Add("-" & n)
        Dim f As IMessageFilter = k
        ' Sends a window message, with vk as wParam, straight to the filter and returns whether
        ' the filter kept it from passing on.
        Dim Send = Function(msg As Integer, vk As Integer) f.PreFilterMessage(Message.Create(IntPtr.Zero, msg, New IntPtr(vk), IntPtr.Zero))
        ' Q, its auto-repeat, Up arrow (extended key), F10 as a system key; the messages pass on.
        Assert.False(Send(&H100, &H51))
        ' The repeated Q key-down must not give a second press. &H100 and &H101 are key down and
        ' key up; &H104 and &H105 are their system-key forms.
        Send(&H100, &H51) : Send(&H100, &H26) : Send(&H104, &H79)
        ' GetKeysState fills 256 bytes indexed by scan code: 16 for Q, 200 for the extended Up
        ' arrow, and 68 for F10.
        Dim wState(255) As Byte
        k.GetKeysState(wState)
        Assert.True(wState(16) <> 0 AndAlso wState(200) <> 0 AndAlso wState(68) <> 0)
        Send(&H101, &H51) : Send(&H101, &H26) : Send(&H105, &H79)
        ' Each key gives exactly one press and one release, reported by the same scan code, in the
        ' order sent.
        Assert.Equal("+16 +200 +68 -16 -200 -68", String.Join(" ", wEvents))
        k.GetKeysState(wState)
        Assert.Equal(0, wState(16))
    End Sub

    <Fact>
    Public Sub NotesAndPatchesReachTheDeviceScaledByMasterVolume()
        Dim wLines() As String = CaptureMidi(Sub(m)
                                                 ' A master volume of 50 scales the note-on velocity
                                                 ' from 100 to 50 (32 hex), so the first line is a
                                                 ' note-on on channel 2 for note 60 (3C). The
                                                 ' note-off keeps velocity 100 (64 hex).
                                                 m.MasterVolume = 50
                                                 m.NoteOn(2, 60, 100)
                                                 m.NoteOff(2, 60, 100)
                                                 ' On the percussion channel the list index 4 (TR-808) is sent as the kit's program 25.
                                                 m.SetChannelPatch(9, 4)
                                                 ' On a melodic channel the same index 4 is sent
                                                 ' unchanged as program 4.
                                                 m.SetChannelPatch(0, 4)
                                             End Sub)
        Assert.Equal(New String() {"92 3C 32", "82 3C 64", "C9 19", "C0 04"}, wLines)
    End Sub

    <Fact>
    Public Sub InstrumentListsAreGeneralMidiProgramsOrDrumKits()
        Dim m As New MidiApiClass
        Dim wList() As MidiApiClass.Midi_PatchList_Struct = Nothing
        ' The melodic list is the 128 General MIDI programs, ending with Gunshot at 127. The drum
        ' list holds 9 kits.
        m.GetInstrumentList(False, wList)
        Assert.Equal(128, wList.Length)
        Assert.Equal("Gunshot", wList(127).PatchName)
        m.GetInstrumentList(True, wList)
        Assert.Equal(9, wList.Length)
        Assert.Equal("Acoustic Grand Piano", m.GetPatchCaption(False, 0))
        Assert.Equal("TR-808", m.GetPatchCaption(True, 4))
        ' An index past the 9 kits gives an empty caption.
        Assert.Equal("", m.GetPatchCaption(True, 9))
    End Sub

    <Fact>
    Public Sub ChannelVolumeAndPanBarsReachTheDeviceAtOnce()
        Dim frm As New frmMain
        frm.Show()
        Try
            Dim wLines() As String = CaptureMidiLog(Sub()
                                                        ' Channel button 2 selects MIDI channel 1 (status
                                                        ' B1). The volume bar at 50 goes out as controller 7
                                                        ' with 40 hex (64), and the pan bar at 0 as
                                                        ' controller 10 with 0, each as soon as its value
                                                        ' changes.
                                                        frm.BtnChannel2.PerformClick()
                                                        frm.TrackBar1.Value = 50
                                                        frm.TrackBar2.Value = 0
                                                    End Sub)
            Assert.Equal({"B1 07 40", "B1 0A 00"}, wLines)
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ChosenDeviceIsKeptAndEveryChannelSetupIsSentAgain()
        Dim frm As New frmMain
        frm.Show()
        Try
            Dim c As New frmConfig
            c.Show()
            ' List entry 1 is stored as device ID 0.
            c.ListDevices.SelectedIndex = 1
            c.BtnOK.PerformClick()
            c.Close()
            Assert.Equal(0, Global_MidiOutputObj.DeviceID)
            ' Resending the setup gives three messages for each of ten channels. Channel 0's three
            ' are program 0, volume 100 and pan 64.
            Dim wLines() As String = CaptureMidiLog(Sub() ActiveProject.SetupMidiOutputDevice())
            Assert.Equal(30, wLines.Length) ' patch, volume and pan of the ten channels
            Assert.Equal({"C0 00", "B0 07 64", "B0 0A 40"}, wLines.Take(3))
        Finally
            ' DeviceID lives in a shared object, so it is set back to -1 to keep this choice from
            ' reaching other tests.
            Global_MidiOutputObj.DeviceID = -1
            frm.Close()
        End Try
    End Sub
End Class
