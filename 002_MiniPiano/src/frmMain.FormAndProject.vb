Imports System.Drawing.Drawing2D
Imports System.IO
Imports SHDocVw
Imports System.Media

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


#Region "Declaration"

    'Project currently being processed

    'IE Control from dll libraries in VS (used to handle events which are not handled with the simple Webbrowser ctrl)
    Private WithEvents wBrowserEvents As SHDocVw.WebBrowser

#End Region

#Region "Forms"

    Private Sub frmMain_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        'if force shutdown without having started a project, we do not want to reset the global App variable
        'because it is changed into "Archived"
        If ForceShutDown Then Return
        DeActivateProject()
        App.FreeApp()
    End Sub

    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If ActiveProject Is Nothing Then Return
        ' A False result from the confirmation keeps the form open.
        If Not Util_ConfirmIfChanged() Then e.Cancel = True
    End Sub

    Private Sub frmMain_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        DPatternEditorControl1.InitControl()
        DPatternEditorControl1.FileExtension = My.Settings.DrumsPatternExtension
        DPatternEditorControl1.SavePath = GetAbsolutePath(My.Settings.DrumsPatternsPath)

        'Establish reference to current window
        frmMainObj = Me

        'Initialize APP
        App.InitializeApp()

        'Check export to wma
        If Not App.BassInitialized Then
            mnuExportToWMA.Enabled = False
        End If

        'Initialize Keyboard presets
        LoadKeyboardPresets()
        For Each wKeyP As KeyboardPresetClass In KeyboardPresetsCol
            ComboKeyboarPresets.Items.Add(wKeyP.PresetName)
        Next

        'Initialize chords menu
        LoadChordSelectionMenu()

        'Initialize Drum patterns
        Me.Update_DPatternsLISTBOX()


        'Open default project
        CreateNewProject()

        'check protection
        If Not CheckTime() Then TimerDialog.Enabled = False

        'browser
        wBrowser = New System.Windows.Forms.WebBrowser
        ' This reads the client width before the form is widened, which places the browser just
        ' outside the old client area.
        wBrowser.Location = New Point(Me.ClientSize.Width + 4, MenuStrip1.Height + 2)
        ' The 144 extra pixels hold the 4 pixel gap plus the 140 pixel browser, so the browser's
        ' right edge lands on the new client edge.
        Me.ClientSize += New Size(144, 0)
        ' The browser starts 2 pixels below the menu, and the extra 2 pixels subtracted here leave
        ' a matching gap at the bottom.
        wBrowser.Size = New Size(140, Me.ClientRectangle.Height - MenuStrip1.Height - 4)
        Me.Controls.Add(wBrowser)
        wBrowser.Navigate("http://www.vendor.example/links/littlepiano-banner.php")
        wBrowser.ScrollBarsEnabled = False
        Try
            ' If the cast throws, wBrowserEvents stays Nothing.
            Me.wBrowserEvents = DirectCast(wBrowser.ActiveXInstance, SHDocVw.WebBrowser)
        Catch ex As Exception
        End Try

        Dim wFileName As String = ""
        For Each arg As String In My.Application.CommandLineArgs
            ' Only the first command-line argument is used and later ones are ignored. With no
            ' arguments the name stays empty, FileExists returns False and the default project is
            ' kept.
            If wFileName = "" Then wFileName = arg
        Next

        If FileIO.FileSystem.FileExists(wFileName) Then
            ' CreateNewProject has already run, so a project always exists even when this load is
            ' skipped.
            LoadProject(wFileName)
        End If

    End Sub

    Private Sub wBrowser_NewWindow3(ByRef ppDisp As Object, ByRef Cancel As Boolean, ByVal dwFlags As UInteger, ByVal bstrUrlContext As String, ByVal bstrUrl As String)
        Dim href As String = wBrowserEvents.Document.ActiveElement.GetAttribute("href")
        Dim wUri As Uri = Nothing
        If Uri.TryCreate(bstrUrl, UriKind.Absolute, wUri) AndAlso (wUri.Scheme = Uri.UriSchemeHttp OrElse wUri.Scheme = Uri.UriSchemeHttps) Then
            Process.Start(bstrUrl)
        End If
        ' Cancel is always set, so the embedded control never opens a window of its own. Only
        ' absolute http or https links reach the default browser.
        Cancel = True
    End Sub

    Private Sub Update_DPatternsLISTBOX()
        ' GetFiles throws if the drum pattern folder does not exist. Only top-level files with the
        ' configured extension are listed.
        Dim wFiles As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(GetAbsolutePath(My.Settings.DrumsPatternsPath), _
                        Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly, "*" & My.Settings.DrumsPatternExtension)
        ListBox2.Items.Clear()
        For Each f As String In wFiles
            ListBox2.Items.Add(Path.GetFileNameWithoutExtension(f))
        Next
    End Sub

    Private Sub LoadChordSelectionMenu()
        'Show/Enable the chords menu
        Dim wCaption As String
        Dim wNewMenuItem As MenuItem
        Dim wNewSubMenuItem As MenuItem

        ' Chord types with an empty Title get no menu.
        For N As Integer = 0 To Global_ChordType.GetUpperBound(0)
            If Global_ChordType(N).Title <> "" Then
                'create new menu on top
                wCaption = Global_ChordType(N).Title
                If Not Global_ChordType(N).Suffix = "" Then wCaption &= " (" & Global_ChordType(N).Suffix & ")"
                wNewMenuItem = New MenuItem(wCaption)
                'add submenus
                For y As Integer = 0 To 11
                    wNewSubMenuItem = New MenuItem(Global_Notes(y), mnuChordEventHandler)
                    ' Str pads non-negative numbers with a leading space, so chord type 3 and note
                    ' 5 give the tag " 3: 5"; whatever reads the tag must trim both parts.
                    wNewSubMenuItem.Tag = Str(N) & ":" & Str(y)
                    wNewMenuItem.MenuItems.Add(wNewSubMenuItem)
                Next
                mnuChordSelection.MenuItems.Add(wNewMenuItem)
            End If
        Next N
    End Sub

    Private Sub LoadKeyboardPresets()
        Dim wKey As New KeyboardPresetClass()
        ' The default preset is added first, so it becomes item 0 in the combo, which is the item
        ' the empty-selection fallback picks.
        wKey.PresetName = DefaultKeyboardPreset 'Always load the default one
        wKey.AllowsChords = True
        wKey.PresetString = _
            "<Row>" & _
            "<StartMidiNote>0</StartmidiNote>" & _
            "<KeyMap> 16 3 17 4 18 - 19 6 20 7 21 8 22 - 23 10 24 11 25 - 26 13 27 </KeyMap>" & _
            "</Row>"
        wKey.Lock()
        ' The collection is keyed by preset name, and adding a name twice throws, so preset names
        ' must be unique.
        KeyboardPresetsCol.Add(wKey, wKey.PresetName)

        wKey = New KeyboardPresetClass()
        wKey.PresetName = "Notes only (2 rows)"
        wKey.AllowsChords = False

        wKey.PresetString = _
            "<Row>" & _
            "   <StartMidiNote>0</StartmidiNote>" & _
            "<KeyMap> 16 3 17 4 18 - 19 6 20 7 21 8 22 - 23 10 24 11 25 - 26 13 27 </KeyMap>" & _
            "</Row>" & _
            "<Row>" & _
            "   <StartMidiNote>12</StartmidiNote>" & _
            "<KeyMap> 44 31 45 32 46 - 47 34 48 35 49 36 50 - 51 38 52 39 53 </KeyMap>" & _
            "</Row>" & _
            ""
        wKey.Lock()
        KeyboardPresetsCol.Add(wKey, wKey.PresetName)

    End Sub

    Private Sub frmMain_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        'draw sep.line with menu
        Dim wPen As New Pen(SystemColors.ControlDark)
        e.Graphics.DrawLine(wPen, 0, MenuStrip1.Height, Me.Width, MenuStrip1.Height)

        'draw a Pen around the big buttons
        Dim wColor As Color = Color.FromName("ControlDark")
        ' The border is drawn 40 steps lighter than ControlDark on red and green and 30 steps
        ' lighter on blue.
        Dim wPen2 As New Pen(Color.FromArgb(255, wColor.R + 40, wColor.G + 40, wColor.B + 30))
        e.Graphics.DrawRectangle(wPen2, PanelBigButtons.Left + 1, PanelBigButtons.Top + 1, PanelBigButtons.ClientRectangle.Width - 1, PanelBigButtons.ClientRectangle.Height - 1)
        wPen.Dispose() : wPen2.Dispose()

    End Sub

    Private Sub PanelBigButtons_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PanelBigButtons.Paint
        'draw gradient background and border for the keyboard (Transport buttons)
        Dim wPen As New Pen(SystemColors.ControlDark)
        Dim wSender As Panel = CType(sender, Panel)
        ' The gradient spans the whole form width, so the panel shows only the part of the ramp
        ' that falls within its own width.
        Using wBrush As New Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(Me.ClientSize.Width, 0), SystemColors.ControlLight, Color.White)
            e.Graphics.FillRectangle(wBrush, 0, 0, wSender.ClientRectangle.Width, wSender.ClientRectangle.Height)
        End Using
        ' Width and height are reduced by 1 because DrawRectangle draws one pixel past them, which
        ' would push the right and bottom edges outside the client area.
        e.Graphics.DrawRectangle(wPen, 0, 0, wSender.ClientRectangle.Width - 1, wSender.ClientRectangle.Height - 1)
        wPen.Dispose()

    End Sub

#End Region

#Region "Properties"

    '//When we activate a project: The form enters in the sate where it displays the project's current settings (Piano keys, instrument...)
    Public Sub ActivateProject()

        Me.Text = AppTitle & " [" & Path.GetFileNameWithoutExtension(ActiveProject.Filename) & "]"
        With ActiveProject

            'Events handled for this project
            project = ActiveProject

            'Display project information in the toolbar controls
            LabelTimePos.Text = Util_Class.Get_MMSS_Caption(.Clock.CurTimeSECS, False)

            ' TrackBar throws if the value is outside its Minimum to Maximum range, so
            ' MasterVolume must fall inside that range.
            TrackBar3.Value = ActiveProject.MidiOutput.MasterVolume

            'Display project information in the form
            Me.UpdateChannelsList(.SelectedChannel, ActiveProject)

            'Display project information in the Piano Form
            ComboKeyboarPresets.Text = .KeyboardPreset
            SelectKeyboardPreset(.KeyboardPreset, ActiveProject)
            ChkRecOverwrite.Checked = .Settings.Rec_Overwrite
            UpdateChordsCaption()
            UpdateNotesOctave()
            UpdateChordsOctave()
            UpdateChannelSettings()

            'Activate keyboard listener
            KeyInputObj = .KeyboardInput
            ' Assigning the WithEvents field before StartInput hooks the form's handlers before
            ' the first key event can arrive.
            .KeyboardInput.StartInput()

            'Enable the recording for the player
            .KeyboardInput_Player.Start()

            'change the controller
            DPatternEditorControl1.Midi = ActiveProject.MidiOutput

            'Activate/Deactivate buttons
            Call util_setDrumPatternEditor_State(True)

            'open the drum pattern if any
            If ActiveProject.DrumPattern_XMLString <> "" Then
                DPatternEditorControl1.LoadFromXMLString(ActiveProject.DrumPattern_XMLString)
            Else
                DPatternEditorControl1.CreateNewFile()
            End If

            'try to open the file name (read and write)
            Try : ListBox2.SelectedItem = ActiveProject.DrumPattern_FileName : Catch ex As Exception : End Try

            'set tempo
            LabelTempo.Text = ActiveProject.BPM

            'enable/disable the timer which picks the keyboard presses (for dialogs)
            TimerKeyPresses.Enabled = True

            'undo/update labels
            Me.project_Undo_UpdateLabels()

            'update channel player
            Dim wCh As ChannelClass = util_GetSelectedChannelOBJ()
            ' The player records on the MIDI channel of the selected channel.
            ActiveProject.KeyboardInput_Player.MidiChannelN = wCh.MidiChannelN

        End With

    End Sub

    '//When we de-activate a project: The form "frees" from the project's settings (We leave the status as it was before the project was loaded)
    Public Sub DeActivateProject()

        'Stop playing or recording
        If isPlaying Or isRecording Then
            ' Playback or recording is stopped before the project's input is torn down. The
            ' handler is called with Nothing for both arguments.
            Me.BtnStop_Click(Nothing, Nothing) 'If we are recording or playing and we open a new file we stop the player
        End If

        'stop the playing of the drum pattern
        Me.DPatternEditorControl1.StopPlayback()

        'Disconnect interface (Project is no longer active)
        TimerKeyPresses.Enabled = False
        ' Clearing the WithEvents field unhooks the form's key handlers before input ends.
        KeyInputObj = Nothing
        ' The teardown runs in reverse of ActivateProject: the player stops, then input ends.
        ActiveProject.KeyboardInput_Player.Stop()
        ActiveProject.KeyboardInput.EndInput()

        'stop listening for events from project
        project = Nothing

    End Sub

    Private Sub UpdateChannelsList(ByVal SelectedChannel As String, Optional ByVal wProject As ProjectClass = Nothing)
        If wProject Is Nothing Then wProject = ActiveProject
        Dim wChan As New Util_ControlArrayClass(TabPageChannels.Controls, "BtnChannel")
        Dim i As Integer = 0
        'Display chan name & selection
        Dim wPatchBfr As Integer = -1000
        For Each wCh As ChannelClass In wProject.Channels
            Dim wBTN As Button = wChan.GetButton(i)

            If wCh.isPercussion Then
                wBTN.Text = "Percussion"
            Else
                If wPatchBfr <> wCh.PatchN Then 'show preset name if different from prev. control
                    ' Str(CInt(Key) + 1) shows channel keys 1-based, e.g. key 0 becomes " 1".
                    wBTN.Text = Str(CInt(wCh.Key) + 1) & ": " & ActiveProject.MidiOutput.GetPatchCaption(False, wCh.PatchN)
                Else 'do not show (is the same as the previous one
                    wBTN.Text = Str(CInt(wCh.Key) + 1) & ": ..."
                End If
            End If

            If wCh.Key = SelectedChannel Then
                wBTN.FlatStyle = FlatStyle.Flat : wBTN.BackColor = Color.FromName("ControlLight")
            Else
                wBTN.FlatStyle = FlatStyle.System : wBTN.BackColor = Color.FromName("Control")
            End If
            ' Percussion channels also update the buffer, so the channel after a percussion one is
            ' compared with the percussion patch.
            wPatchBfr = wCh.PatchN
            i += 1
        Next
    End Sub

    Private Sub ComboKeyboarPresets_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboKeyboarPresets.KeyDown
        ' Key codes 32 to 36 (Space, PageUp, PageDown, End, Home) and everything above 40 are
        ' swallowed, while the arrows 37 to 40 and codes below 32 still reach the combo. This
        ' keeps piano keystrokes from changing the selected preset.
        If (CInt(e.KeyCode) >= 32 And CInt(e.KeyCode) < 37) Or CInt(e.KeyCode) > 40 Then
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub ComboKeyboarPresets_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboKeyboarPresets.KeyUp
        If (CInt(e.KeyCode) >= 32 And CInt(e.KeyCode) < 37) Or CInt(e.KeyCode) > 40 Then
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub ComboKeyboarPresets_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboKeyboarPresets.SelectedIndexChanged
        If ActiveProject Is Nothing Then Return
        With ComboKeyboarPresets
            If .SelectedIndex <> -1 Then
                Dim wPresetName As String = .SelectedItem
                Me.SelectKeyboardPreset(wPresetName)
                ActiveProject.KeyboardPreset = wPresetName
            Else
                'try to reselect to avoid empty values
                Try : ComboKeyboarPresets.SelectedIndex = 0 : Catch ex As Exception : End Try
            End If
        End With

    End Sub

    Private Sub SelectKeyboardPreset(ByVal wPreset As String, Optional ByVal wProject As ProjectClass = Nothing)

        If wProject Is Nothing Then wProject = ActiveProject
        ' The name is stored on the project even when the lookup below fails.
        wProject.KeyboardPreset = wPreset 'set keyboard preset for the project

        Dim wKey As KeyboardPresetClass
        Try
            ' A missing name throws here, and the routine exits before any key is reassigned, so
            ' the previous mapping stays in place.
            wKey = CType(KeyboardPresetsCol(wPreset), KeyboardPresetClass)
        Catch ex As Exception
            MsgBox("Invalid keyboard preset")
            Exit Sub
        End Try

        PianoLayoutCtrl.ClearKeysCaption()

        'Assign keys by the preset
        For K As Integer = 0 To 255
            Dim wKeyEvent As Object = wKey.GetKeyEvent(K)
            wProject.KeyboardSetup.CfgSetEvent(K, wKeyEvent)
            If Util_EventsClass.GetEventType(wKeyEvent) = Util_EventsClass.EventTypeEnum.Note Then
                With CType(wProject.KeyboardSetup.GetKeyEvent(K), ChEvent_Note_Class)
                    PianoLayoutCtrl.SetKeyCaption(.MidiNoteN, KeyboardInputClass.GetKeyCaption(K))
                End With
            End If
        Next

        'Enable/disable chords accordingly
        Dim wCurChan As ChannelClass = Me.util_GetSelectedChannelOBJ
        If wKey.AllowsChords And Not wCurChan.isPercussion Then
            Me.SetChordButtonsStatus(True)
            For N As Integer = 0 To 6
                ' The seven chord settings go to key codes 44 to 50 only when chords are allowed
                ' on a non-percussion channel. Otherwise those codes keep the preset's events.
                wProject.KeyboardSetup.CfgSetEvent(44 + N, wProject.KeyboardChordSettings(N))
            Next
        Else
            Me.SetChordButtonsStatus(False)
        End If

        'put as default octave change keys F1 F2 F3 F4 UP on notes
        For i As Integer = 0 To 4
            ' Codes 59 to 63 switch note octaves 0 to 4 and codes 64 to 68 switch chord octaves.
            ' They are set after the preset loop, so they override any preset event on those
            ' codes.
            wProject.KeyboardSetup.CfgSetOctaveChangeEvent(59 + i, MiscEvent_ChangeOctave.TargetEnum.Notes, i)
        Next
        For i As Integer = 0 To 4
            wProject.KeyboardSetup.CfgSetOctaveChangeEvent(64 + i, MiscEvent_ChangeOctave.TargetEnum.Chords, i)
        Next

        ' The captions set above only show after a redraw.
        PianoLayoutCtrl.Refresh()
    End Sub


#End Region


End Class
