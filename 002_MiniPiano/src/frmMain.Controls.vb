' Event handlers and helpers for the main window connect its buttons, labels, sliders, list boxes
' and menus to the shared ActiveProject and its MIDI output, clock and player. Many controls are
' grouped by name prefix through Util_ControlArrayClass and carry a "name:index" Tag, which
' Util_GetIndexFromTag or Util_TagSplitter turns into a 1-based slot number. State is shared
' through form-level flags such as isPlaying, isRecording, PrevKeyState and the ListBox skip
' flags, which keep handlers that are fired by the code itself from acting again. Play, Rec, the
' player timer, file opening and Save As all end in BtnStop_Click, the single path that stops a
' run.
Option Strict Off
Option Explicit On
Partial Public Class frmMain
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Returns the number after the first colon of a Tag, so "Btn:3" gives 3; a Tag with no colon
	''' gives -1. Text after a second colon is ignored.
	''' </summary>
	Private Function Util_GetIndexFromTag(ByVal wTag As String) As Integer
		If InStr(wTag, ":") > 0 Then
			Dim w() As String = Split(wTag, ":")
			Util_GetIndexFromTag = CInt(w(1))
		Else
			Util_GetIndexFromTag = -1
		End If
	End Function
	
	''' <summary>
	''' All five octave buttons share this handler; a button whose Tag index is 1 to 5 stores octave
	''' 0 to 4. Reapplying the current preset makes the new octave take effect on the keyboard
	''' mapping.
	''' </summary>
	Private Sub BtnNotesOctave1_Click( _
			ByVal sender As System.Object, _
			ByVal e As System.EventArgs _
			) Handles BtnNotesOctave1.Click, BtnNotesOctave2.Click, BtnNotesOctave3.Click, _
					BtnNotesOctave4.Click, BtnNotesOctave5.Click
		' With Option Strict Off, sender converts to Button implicitly and the Tag object converts
		' to String when passed.
		Dim b As System.Windows.Forms.Button = sender
		ActiveProject.KeyboardSetup.NotesOctave = (Util_GetIndexFromTag(b.Tag) - 1)
		UpdateNotesOctave()
		
		SelectKeyboardPreset(ActiveProject.KeyboardPreset, Nothing)
	End Sub
	
	''' <summary>
	''' Highlights the button whose control-array index equals NotesOctave + 1, so octave 2 lights
	''' button 3, and sets every other button back to the system style.
	''' </summary>
	Private Sub UpdateNotesOctave()
		Dim c As New Util_ControlArrayClass(Me.PanelPianoLayout.Controls, "BtnNotesOctave")
		
		For i = c.LBound To c.UBound
			
			Dim b As System.Windows.Forms.Button = c.GetObject(i)
			
			If (ActiveProject.KeyboardSetup.NotesOctave + 1) = i Then
				' BackColor is shown only with the Standard flat style, so the other buttons look
				' plain again once set to System even though their color is kept.
				b.BackColor = Color.Orange
				b.FlatStyle = System.Windows.Forms.FlatStyle.Standard
			Else
				b.FlatStyle = System.Windows.Forms.FlatStyle.System
			End If
			
		Next
	End Sub
	
	''' <summary>
	''' Label i shows chord setting i - 1, so the 1-based control array lines up with the zero-based
	''' KeyboardChordSettings list.
	''' </summary>
	Private Sub UpdateChordsCaption()
		
		Dim c As New Util_ControlArrayClass(Me.PanelChordButtons.Controls, "LblChord")
		
		For i = c.LBound To c.UBound
			
			Dim b As System.Windows.Forms.Label = c.GetObject(i)
			b.Text = ActiveProject.KeyboardChordSettings(i - 1).Caption
		Next
	End Sub
	
	''' <summary>
	''' Same highlighting rule as UpdateNotesOctave, applied to the chord octave buttons on the
	''' chords tab.
	''' </summary>
	Private Sub UpdateChordsOctave()
		
		Dim c As New Util_ControlArrayClass(Me.TabPageChords.Controls, "BtnChordOctave")
		
		For i = c.LBound To c.UBound
			
			Dim b As System.Windows.Forms.Button = c.GetObject(i)
			
			If (ActiveProject.KeyboardSetup.ChordsOctave + 1) = i Then
				b.BackColor = Color.Orange
				b.FlatStyle = System.Windows.Forms.FlatStyle.Standard
			Else
				b.FlatStyle = System.Windows.Forms.FlatStyle.System
			End If
			
		Next
	End Sub
	
	''' <summary>
	''' Loads the selected channel into the panel: volume and pan sliders, then the instrument list
	''' chosen by whether the channel is percussion, then the patch selection.
	''' </summary>
	Private Sub UpdateChannelSettings()
		
		Dim sarypatch() As MidiApiClass.Midi_PatchList_Struct
		
		Dim wChnl As ChannelClass = util_GetSelectedChannelOBJ
		' Reverses the 1.27 scaling used by TrackBar1_Scroll, so a stored volume of 127 puts the
		' slider at 100. Setting Value raises ValueChanged, which runs the slider handlers and
		' sends the value back to the MIDI output.
		TrackBar1.Value = wChnl.Volume / 1.27
		TrackBar2.Value = wChnl.Pan / 0.635
		ActiveProject.MidiOutput.GetInstrumentList(wChnl.isPercussion, sarypatch)
		Me.ListBox1.Items.Clear()
		For i = 0 To sarypatch.GetUpperBound(0)
			ListBox1.Items.Add(sarypatch(i).PatchName)
		Next
		' A patch number beyond the new list, for example after switching to a shorter percussion
		' list, is reset to the first entry so SelectedIndex stays in range.
		If wChnl.PatchN > sarypatch.GetUpperBound(0) Then
			wChnl.PatchN = 0
		End If
		
		' The "disable" Tag makes ListBox1_SelectedIndexChanged exit at once, so showing the
		' stored patch neither resends it nor marks the file as changed.
		ListBox1.Tag = "disable"
		ListBox1.SelectedIndex = wChnl.PatchN
		ListBox1.Tag = ""
	End Sub
	
	''' <summary>
	''' Finds the channel whose Key equals the SelectedChannel string; Nothing comes back when no
	''' key matches.
	''' </summary>
	Private Function util_GetSelectedChannelOBJ() As ChannelClass
		For Each wChnl As ChannelClass In ActiveProject.Channels
			If wChnl.Key = ActiveProject.SelectedChannel Then
				util_GetSelectedChannelOBJ = wChnl
				Exit Function
			End If
		Next
		util_GetSelectedChannelOBJ = Nothing
	End Function
	
	''' <summary>
	''' Runs on Scroll and on ValueChanged, so it also fires when code sets the slider. The Nothing
	''' check covers events raised before a project exists.
	''' </summary>
	Private Sub TrackBar1_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackBar1.Scroll, TrackBar1.ValueChanged
		If ActiveProject Is Nothing Then Exit Sub
		
		Dim wChnl As ChannelClass = util_GetSelectedChannelOBJ
		' Maps slider percent to the 0 to 127 MIDI range: 50 gives 63.5 before it is stored as
		' Volume.
		wChnl.Volume = TrackBar1.Value * 1.27
		ActiveProject.MidiOutput.SetChannelVolume(wChnl.MidiChannelN, wChnl.Volume)
		LabelChannelVolume.Text = Trim(Str(TrackBar1.Value)) & "%"
	End Sub
	
	''' <summary>
	''' The slider value times 0.635 gives the MIDI pan, so 200 gives 127 and the label reads "100%
	''' Right", and 0 gives 0 and "100% Left".
	''' </summary>
	Private Sub TrackBar2_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackBar2.Scroll, TrackBar2.ValueChanged
		If ActiveProject Is Nothing Then Exit Sub
		
		Dim wChnl As ChannelClass = util_GetSelectedChannelOBJ
		wChnl.Pan = TrackBar2.Value * 0.635
		ActiveProject.MidiOutput.SetChannelPan(wChnl.MidiChannelN, wChnl.Pan)
		Dim w As Integer = wChnl.Pan / 0.635 - 100 'da 0 a 100 la grandezza, da 100sx a 100dx la direzione
		' The label shows Center only when the stored pan equals exactly 64; any other value is
		' shown as a left or right percentage.
		If wChnl.Pan = 64 Then
			LabelChannelPan.Text = "Center"
		ElseIf w < 0 Then
			LabelChannelPan.Text = Trim(Str(Math.Abs(w))) & "% Left"
		Else
			LabelChannelPan.Text = Trim(Str(Math.Abs(w))) & "% Right"
		End If
	End Sub
	
	''' <summary>
	''' Enables or disables every chord button in the panel together.
	''' </summary>
	Private Sub SetChordButtonsStatus(ByVal Enabled As Boolean)
		Dim c As New Util_ControlArrayClass(Me.PanelChordButtons.Controls, "BtnChord")
		For i = c.LBound To c.UBound
			Dim b As System.Windows.Forms.Button = c.GetButton(i)
			b.Enabled = Enabled
		Next
	End Sub
	
	''' <summary>
	''' Same pattern as the note octave buttons: Tag index 1 to 5 becomes ChordsOctave 0 to 4,
	''' followed by a refresh of the highlight and the preset.
	''' </summary>
	Private Sub BtnChordOctave_Click( _
			ByVal sender As System.Object, _
			ByVal e As System.EventArgs _
			) Handles BtnChordOctave1.Click, BtnChordOctave2.Click, BtnChordOctave3.Click, _
					BtnChordOctave4.Click, BtnChordOctave5.Click
		Dim b As System.Windows.Forms.Button = sender
		ActiveProject.KeyboardSetup.ChordsOctave = (Util_GetIndexFromTag(b.Tag) - 1)
		UpdateChordsOctave()
		SelectKeyboardPreset(ActiveProject.KeyboardPreset, Nothing)
	End Sub
	
	
	''' <summary>
	''' The ten channel buttons store their Tag index as a string, so the button with index 3
	''' selects the channel whose Key is "3".
	''' </summary>
	Private Sub BtnChannel_Click( _
			ByVal sender As System.Object, _
			ByVal e As System.EventArgs _
			) Handles BtnChannel1.Click, BtnChannel2.Click, BtnChannel3.Click, _
					BtnChannel4.Click, BtnChannel5.Click, BtnChannel6.Click, _
					BtnChannel7.Click, BtnChannel8.Click, BtnChannel9.Click, BtnChannel10.Click
		Dim b As System.Windows.Forms.Button = sender
		Dim n As Integer = Util_GetIndexFromTag(b.Tag)
		ActiveProject.SelectedChannel = Trim(Str(n))
		' The order matters: the channel list and panel are refreshed and the preset is reapplied,
		' and only then is live keyboard input routed to the new channel's MIDI channel number.
		UpdateChannelsList(ActiveProject.SelectedChannel, Nothing)
		UpdateChannelSettings()
		SelectKeyboardPreset(ActiveProject.KeyboardPreset, Nothing)
		
		Dim wChnl As ChannelClass = util_GetSelectedChannelOBJ
		ActiveProject.KeyboardInput_Player.MidiChannelN = wChnl.MidiChannelN
	End Sub
	
	''' <summary>
	''' Opens the chord menu next to the label text. X is half the label width plus half the text
	''' width, so an 80-pixel label with 30-pixel text opens the menu at 55, the right edge of
	''' centered text.
	''' </summary>
	Private Sub LblChord1_Click( _
			ByVal sender As System.Object, _
			ByVal e As System.EventArgs _
			) Handles _
					LblChord1.Click, LblChord2.Click, LblChord3.Click, LblChord4.Click, _
					LblChord5.Click, LblChord6.Click, LblChord7.Click
		Dim l As System.Windows.Forms.Label = sender
		Dim g As Graphics = l.CreateGraphics
		
		Dim wSize As SizeF = g.MeasureString(l.Text, l.Font)
		g.Dispose()
		Dim p As Point
		p.X = CInt((l.Width / 2) + (wSize.Width / 2))
		p.Y = 0
		Dim t As New Util_TagSplitter(l.Tag, ":", -1)
		' The chord slot taken from the Tag is kept on the menu, and MenuChordSelection_Click
		' reads it back as a 1-based slot number.
		mnuChordSelection.Tag = t.Par2
		mnuChordSelection.Show(sender, p)
	End Sub
	
	''' <summary>
	''' Hover effect: a bold, underlined copy of the current font replaces it, and the old font is
	''' disposed because the label no longer uses it.
	''' </summary>
	Private Sub LblChord1_MouseEnter( _
			ByVal sender As Object, _
			ByVal e As System.EventArgs _
			) Handles _
					LblChord1.MouseEnter, LblChord2.MouseEnter, LblChord3.MouseEnter, LblChord4.MouseEnter, _
					LblChord5.MouseEnter, LblChord6.MouseEnter, LblChord7.MouseEnter
		Dim l As System.Windows.Forms.Label = sender
		Dim ft As System.Drawing.Font = l.Font
		l.Font = New System.Drawing.Font(ft, FontStyle.Bold Or FontStyle.Underline)
		ft.Dispose()
		
	End Sub
	
	''' <summary>
	''' Restores bold without underline and disposes the font it replaces, as MouseEnter does.
	''' </summary>
	Private Sub LblChord1_MouseLeave( _
			ByVal sender As Object, _
			ByVal e As System.EventArgs _
			) Handles _
					LblChord1.MouseLeave, LblChord2.MouseLeave, LblChord3.MouseLeave, LblChord4.MouseLeave, _
					LblChord5.MouseLeave, LblChord6.MouseLeave, LblChord7.MouseLeave
		
		Dim l As System.Windows.Forms.Label = sender
		Dim ft As System.Drawing.Font = l.Font
		l.Font = New System.Drawing.Font(ft, FontStyle.Bold)
		ft.Dispose()
		
	End Sub
	
	''' <summary>
	''' Replaces the chord in the slot saved on mnuChordSelection.Tag, where slot 1 is index 0, with
	''' the root and chord type taken from the menu item, then refreshes the captions and reapplies
	''' the preset.
	''' </summary>
	Private Sub MenuChordSelection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Dim mi As System.Windows.Forms.MenuItem = sender
		' The menu item tag is "chordTypeIndex:rootNote".
		Dim wTag() As String = Split(mi.Tag, ":")
		Dim wChordTypeN As Integer = CInt(wTag(0))
		Dim wRootN As Integer = CInt(wTag(1))
		
		ActiveProject.KeyboardChordSettings(CInt(mnuChordSelection.Tag) - 1) = ProjectClass.util_NewChord(wRootN, wChordTypeN)
		UpdateChordsCaption()
		SelectKeyboardPreset(ActiveProject.KeyboardPreset, ActiveProject)
	End Sub
	
	''' <summary>
	''' Chord buttons open the same chord menu as the chord labels, placed the same way.
	''' </summary>
	Private Sub BtnChord1_Click( _
			ByVal sender As System.Object, _
			ByVal e As System.EventArgs _
			) Handles BtnChord1.Click, BtnChord2.Click, BtnChord3.Click, BtnChord4.Click, _
					BtnChord5.Click, BtnChord6.Click, BtnChord7.Click
		Dim b As System.Windows.Forms.Button = sender
		Dim g As Graphics = b.CreateGraphics
		
		Dim wSize As SizeF = g.MeasureString(b.Text, b.Font)
		g.Dispose()
		Dim p As Point
		p.X = CInt((b.Width / 2) + (wSize.Width / 2))
		p.Y = 0
		Dim t As New Util_TagSplitter(b.Tag, ":", -1)
		mnuChordSelection.Tag = t.Par2
		mnuChordSelection.Show(sender, p)
	End Sub
	
	''' <summary>
	''' Polls the state of 256 keys and acts only when a key changes from the previous tick: zero
	''' means released and any other value means pressed. PrevKeyState is updated for every key, so
	''' a key held down fires once.
	''' </summary>
	Private Sub TimerKeyPresses_Tick( _
			ByVal sender As System.Object, _
			ByVal e As System.EventArgs _
			) Handles TimerKeyPresses.Tick
		Dim x(255) As Byte
		ActiveProject.KeyboardInput.GetKeysState(x)
		For i = 0 To 255
			If x(i) <> PrevKeyState(i) Then
				If x(i) = 0 Then
					' Each change goes both to the piano control, which plays the note, and to the
					' chord and octave handler below.
					PianoLayoutCtrl.keyInput_KeyReleased(i)
					Chord_KeyPressHandler(i, False)
				Else
					PianoLayoutCtrl.keyInput_KeyPressed(i)
					Chord_KeyPressHandler(i, True)
				End If
			End If
			PrevKeyState(i) = x(i)
		Next
	End Sub
	
	''' <summary>
	''' Provides visual feedback for keys whose mapped event is a chord or an octave change; other
	''' event types are ignored here.
	''' </summary>
	Private Sub Chord_KeyPressHandler(ByVal KeyN As Integer, ByVal Pressed As Boolean)
		Dim mInpKeyEV As Object
		
		mInpKeyEV = ActiveProject.KeyboardSetup.GetKeyEvent(KeyN)
		
		Select Case Util_EventsClass.GetEventType(mInpKeyEV)
			Case Util_EventsClass.EventTypeEnum.Chord
				' Key codes 44 to 50 map to chord buttons 1 to 7 (44 gives button 1 and 50 gives
				' button 7). Chord keys outside that range get no highlight.
				If KeyN >= 44 And KeyN <= 50 Then
					Dim c As New Util_ControlArrayClass(Me.PanelChordButtons.Controls, "BtnChord")
					Dim b As System.Windows.Forms.Button = c.GetButton(KeyN - 44 + 1)
					
					If Pressed Then
						b.FlatStyle = System.Windows.Forms.FlatStyle.Standard
						b.BackColor = Color.DodgerBlue
					Else
						b.FlatStyle = System.Windows.Forms.FlatStyle.System
					End If
				End If
			' The octave change itself is applied elsewhere; here only the highlighted button is
			' refreshed. Note octaves also reapply the preset so the key mapping follows the new
			' octave.
			Case Util_EventsClass.EventTypeEnum.Input_OctaveChange
				Dim wEv As MiscEvent_ChangeOctave
				' Option Strict Off allows the Object event to be assigned to the typed variable
				' without an explicit cast.
				wEv = mInpKeyEV
				If wEv.Target = MiscEvent_ChangeOctave.TargetEnum.Notes Then
					UpdateNotesOctave()
					SelectKeyboardPreset(ActiveProject.KeyboardPreset, Nothing)
				Else
					UpdateChordsOctave()
				End If
		End Select
	End Sub
	
	''' <summary>
	''' Shows the clock position in seconds as an MM:SS caption.
	''' </summary>
	Private Sub UpdateTimeDisplay()
		LabelTimePos.Text = Util_Class.Get_MMSS_Caption(ActiveProject.Clock.CurTimeSECS, False)
	End Sub
	
	Private Sub BtnRewind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRewind.Click
		ActiveProject.Seek(0)
		
		UpdateTimeDisplay()
	End Sub
	
	Private Sub BtnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBack.Click
		' PositionJumpSECS seconds are converted to clock units before moving.
		ActiveProject.Seek(ActiveProject.Clock.CurTime - ActiveProject.Clock.Util_SecsToBeats(PositionJumpSECS))
		
		UpdateTimeDisplay()
	End Sub
	
	Private Sub BtnForward_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnForward.Click
		' Moves forward by PositionJumpSECS converted to clock units, the mirror of BtnBack_Click.
		ActiveProject.Seek(ActiveProject.Clock.CurTime + ActiveProject.Clock.Util_SecsToBeats(PositionJumpSECS))
		UpdateTimeDisplay()
	End Sub
	
	Private Sub ChkRecOverwrite_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkRecOverwrite.CheckedChanged
		ActiveProject.Settings.Rec_Overwrite = ChkRecOverwrite.Checked
	End Sub
	
	''' <summary>
	''' The first click starts playback; a click while playing stops it, and a click while recording
	''' does nothing.
	''' </summary>
	Private Sub BtnPlay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPlay.Click
		If Not (isPlaying Or isRecording) Then
			Dim MyPos As Double
			MyPos = ActiveProject.Clock.CurTime
			' A position within one clock unit of the end, or past it, restarts from 0. For
			' example, with a length of 32 and a position of 31.5, playback starts at 0.
			If Math.Abs(MyPos - ActiveProject.GetProjectLength) < 1 Or MyPos >= ActiveProject.GetProjectLength Then MyPos = 0
			' InitPlayback runs before Seek, so the position is applied to the player that was
			' just prepared.
			ActiveProject.InitPlayback()
			
			ActiveProject.Seek(MyPos)
			' Whether the drum pattern editor was playing is remembered so BtnStop_Click can
			' restart it; the editor and its tab stay locked while the project runs.
			ResumeDPatternAfterPlayback = DPatternEditorControl1.isPlaying
			DPatternEditorControl1.StopPlayback()
			
			SetDrumPatternTab_Status(False)
			util_setDrumPatternEditor_State(False)
			BtnPlay.BackColor = Color.LightGreen
			isPlaying = True
			TmrPlayer.Enabled = True
			ActiveProject.Play()
		ElseIf isPlaying Then 
			BtnStop_Click(Nothing, Nothing)
		End If
	End Sub
	
	''' <summary>
	''' Single stop path for play and record. After recording, the position returns to RecStartTime.
	''' The flags are cleared last, after the UI and the drum editor have been restored.
	''' </summary>
	Private Sub BtnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnStop.Click
		If isPlaying Or isRecording Then
			ActiveProject.Stop()
			TmrPlayer.Enabled = False
			If isRecording Then
				ActiveProject.Seek(RecStartTime)
			End If
			UpdateTimeDisplay()
			
			SetDrumPatternTab_Status(True)
			
			BtnPlay.BackColor = Color.Transparent
			BtnRec.BackColor = Color.Transparent
			util_setDrumPatternEditor_State(True)
			If ResumeDPatternAfterPlayback Then DPatternEditorControl1.StartPlayback(0)
			isPlaying = False
			isRecording = False
		End If
	End Sub
	
	''' <summary>
	''' Refreshes the time while running. Playback stops by itself when the player reaches the end,
	''' but recording does not, because only isPlaying is checked.
	''' </summary>
	Private Sub TmrPlayer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TmrPlayer.Tick
		UpdateTimeDisplay()
		If isPlaying Then
			If ActiveProject.Player.EndReached Then
				BtnStop_Click(Nothing, Nothing)
			End If
		End If
	End Sub
	
	''' <summary>
	''' Recording starts at the current position, which is saved in RecStartTime so Stop can return
	''' to it. As with Play, a second click stops the run.
	''' </summary>
	Private Sub BtnRec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRec.Click
		If Not (isPlaying Or isRecording) Then
			RecStartTime = ActiveProject.Clock.CurTime
			ActiveProject.InitRecorder()
			ActiveProject.Seek(ActiveProject.Clock.CurTime)
			
			ResumeDPatternAfterPlayback = DPatternEditorControl1.isPlaying
			DPatternEditorControl1.StopPlayback()
			
			SetDrumPatternTab_Status(False)
			util_setDrumPatternEditor_State(False)
			BtnRec.BackColor = Color.DarkOrange
			isRecording = True
			TmrPlayer.Enabled = True
			ActiveProject.Record()
		ElseIf isRecording Then 
			BtnStop_Click(Nothing, Nothing)
		End If
		
	End Sub
	
	''' <summary>
	''' Gives focus back to the piano control after a left click in the instrument list, so key
	''' presses reach the keyboard instead of the list.
	''' </summary>
	Private Sub ListBox1_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBox1.MouseUp
		If e.Button = Windows.Forms.MouseButtons.Left Then
			Me.PianoLayoutCtrl.Focus()
		End If
	End Sub
	
	''' <summary>
	''' A SelectedIndex of -1 means no selection and changes nothing. A valid index becomes the
	''' channel's patch, is sent to the MIDI output and marks the project as changed.
	''' </summary>
	Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
		If ListBox1.Tag = "disable" Then Exit Sub
		
		Dim cursel As Integer
		Dim wChnl As ChannelClass
		
		cursel = ListBox1.SelectedIndex
		If cursel >= 0 Then
			wChnl = util_GetSelectedChannelOBJ
			wChnl.PatchN = cursel
			
			UpdateChannelsList(ActiveProject.SelectedChannel, Nothing)
			
			ActiveProject.MidiOutput.SetChannelPatch(wChnl.MidiChannelN, cursel)
			ActiveProject.FileChanged = True
		End If
		
	End Sub
	
	''' <summary>
	''' Enables or disables only the direct child controls of the drum pattern tab.
	''' </summary>
	Private Sub SetDrumPatternTab_Status(ByVal Enabled As Boolean)
		For Each ctrl As System.Windows.Forms.Control In Me.TabPageDrumPattern.Controls
			ctrl.Enabled = Enabled
		Next
		
	End Sub
	
	
	
	''' <summary>
	''' Locks or unlocks editing, playback and saving in the drum pattern editor together.
	''' </summary>
	Private Sub util_setDrumPatternEditor_State(ByVal Enabled As Boolean)
		DPatternEditorControl1.AllowEdit = Enabled
		DPatternEditorControl1.AllowPlayback = Enabled
		DPatternEditorControl1.AllowSave = Enabled
	End Sub
	
	''' <summary>
	''' Selecting a pattern loads it only if the editor agrees to close its current file; otherwise
	''' the previous selection comes back.
	''' </summary>
	Private Sub ListBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
			Handles ListBox2.SelectedIndexChanged
		Dim w As String
		
		' Set while the code itself changes the selection, so the restore in the Else branch and
		' FileSaved do not trigger a reload.
		If ListBox2_Skip_SelectedIndexChanged Then Exit Sub
		
		w = ListBox2.SelectedItem
		If w = "" Then
			Exit Sub
		End If
		
		DPatternEditorClosed = False
		
		' DPatternEditorClosed is set to True only by the CloseButton_CLICKED handler, so it is
		' cleared first and read after Close() to learn whether the editor actually closed. If it
		' stays False, the list goes back to PrevDPatternSelection and nothing is loaded.
		DPatternEditorControl1.Close()
		If DPatternEditorClosed Then
			DPatternEditorControl1.LoadFromFile(w)
			' The auto-play check box restarts the pattern from 0, but only while the project is
			' not playing.
			If Not isPlaying Then
				If CheckBox1.Checked Then
					DPatternEditorControl1.StopPlayback()
					DPatternEditorControl1.StartPlayback(0)
				End If
			End If
			' Both the file name and the XML content go into the project, so it keeps the pattern
			' data as well as its name.
			ActiveProject.DrumPattern_FileName = w
			ActiveProject.DrumPattern_XMLString = DPatternEditorControl1.GetXMLString
		Else
			'restore the previous selection
			ListBox2_Skip_SelectedIndexChanged = True
			ListBox2.SelectedItem = PrevDPatternSelection
			ListBox2_Skip_SelectedIndexChanged = False
		End If
		' PrevDPatternSelection keeps the last accepted selection, the target of the next restore.
		PrevDPatternSelection = ListBox2.SelectedItem
		
	End Sub
	
	''' <summary>
	''' The only place that sets DPatternEditorClosed to True, which lets
	''' ListBox2_SelectedIndexChanged find out whether Close succeeded.
	''' </summary>
	Private Sub DPatternEditorControl1_CloseButton_CLICKED() Handles DPatternEditorControl1.CloseButton_CLICKED
		DPatternEditorClosed = True
	End Sub
	
	''' <summary>
	''' Keeps the project's copy of the pattern XML in step with every edit.
	''' </summary>
	Private Sub DPatternEditorControl1_FileChanged_Event() Handles DPatternEditorControl1.FileChanged_Event
		ActiveProject.DrumPattern_XMLString = DPatternEditorControl1.GetXMLString
	End Sub
	
	''' <summary>
	''' After a save, the list is rebuilt and the saved name is selected with the skip flag set, so
	''' the handler does not close and reload the file just saved.
	''' </summary>
	Private Sub DPatternEditorControl1_FileSaved() Handles DPatternEditorControl1.FileSaved
		Try
			ListBox2_Skip_SelectedIndexChanged = True
			Update_DPatternsLISTBOX()
			ListBox2.SelectedItem = DPatternEditorControl1.DefaultName
			ListBox2_Skip_SelectedIndexChanged = False
		Catch
		End Try
	End Sub
	
	''' <summary>
	''' Answers the editor's tempo request through the ByRef argument with the project BPM.
	''' </summary>
	Private Sub DPatternEditorControl1_GetProjectBPM(ByRef wBPM As Single) Handles DPatternEditorControl1.GetProjectBPM
		wBPM = ActiveProject.BPM
	End Sub
	
	Private Sub DPatternEditorControl1_PlaybackSTART() Handles DPatternEditorControl1.PlaybackSTART
		Me.btnDP_Play.Image = My.Resources.stopICON
		btnDP_Play.Text = "Stop"
	End Sub
	
	''' <summary>
	''' The button text switches between "Play" and "Stop" on these events, and btnDP_Play_Click
	''' uses that text to choose its action.
	''' </summary>
	Private Sub DPatternEditorControl1_PlaybackSTOP() Handles DPatternEditorControl1.PlaybackSTOP
		Me.btnDP_Play.Image = My.Resources.PlayICON
		btnDP_Play.Text = "Play"
	End Sub
	
	Private Sub btnDP_Play_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDP_Play.Click
		If btnDP_Play.Text = "Play" Then
			DPatternEditorControl1.StartPlayback(0)
		Else
			DPatternEditorControl1.StopPlayback()
		End If
	End Sub
	
	
	''' <summary>
	''' Stops the pattern, starts a blank one and switches to the editor tab.
	''' </summary>
	Private Sub btnDP_CreateNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDP_CreateNew.Click
		DPatternEditorControl1.StopPlayback()
		DPatternEditorControl1.CreateNewFile()
		TabControl2.SelectedTab = TabPagePatternEditor
	End Sub
	
	
	Private Sub btnDP_Edit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDP_Edit.Click
		TabControl2.SelectedTab = TabPagePatternEditor
	End Sub
	
	
	''' <summary>
	''' The editor is reset to a new file before the delete, so the file being removed is no longer
	''' the one loaded. The path is SavePath, a backslash, the list name and FileExtension.
	''' </summary>
	Private Sub btnDP_Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDP_Delete.Click
		Dim fn As String
		fn = ListBox2.SelectedItem
		If fn = "" Then Exit Sub
		DPatternEditorControl1.StopPlayback()
		DPatternEditorControl1.CreateNewFile()
		
		fn = DPatternEditorControl1.SavePath & "\" & fn & DPatternEditorControl1.FileExtension
		Try
			My.Computer.FileSystem.DeleteFile(fn)
		Catch ex As Exception
			MsgBox("Error deleting file")
		End Try
		Update_DPatternsLISTBOX()
	End Sub
	
	''' <summary>
	''' The increase and decrease buttons share this handler; each Tag holds the step added to the
	''' BPM, so a negative Tag lowers the tempo.
	''' </summary>
	Private Sub BtnINCTempo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnINCTempo.Click, BtnDECTempo.Click
		Dim b As System.Windows.Forms.Button = sender
		Dim n As Single = CDbl(b.Tag)
		ActiveProject.BPM = ActiveProject.BPM + n
	End Sub
	
	Private Sub LabelTempo_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) _
			Handles LabelTempo.DoubleClick
		Dim ris As String
		ris = InputBox("Please insert the new tempo", "Change tempo", ActiveProject.BPM)
		' An empty answer, including Cancel, or one that is not a number leaves the tempo unchanged.
		If IsNumeric(ris) Then
			ActiveProject.BPM = CSng(ris)
		End If
		
	End Sub
	
	''' <summary>
	''' The window title shows the application title and the project file name without folder or
	''' extension.
	''' </summary>
	Private Sub project_FileNameChanged() Handles project.FileNameChanged
		Me.Text = AppTitle & " [" & System.IO.Path.GetFileNameWithoutExtension(ActiveProject.Filename) & "]"
	End Sub
	
	''' <summary>
	''' Shows the new tempo and passes it to the drum pattern editor's clock so both stay in time.
	''' </summary>
	Private Sub project_TempoChanged() Handles project.TempoChanged
		Me.LabelTempo.Text = ActiveProject.BPM
		DPatternEditorControl1.wClock.BPM = ActiveProject.BPM
	End Sub
	
	''' <summary>
	''' After the configuration dialog closes, the project sets up its MIDI output device again.
	''' </summary>
	Private Sub mnuSelectMidiDevice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSelectMidiDevice.Click
		frmConfig.ShowDialog(Me)
		ActiveProject.SetupMidiOutputDevice()
	End Sub
	
	Private Sub BtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.Click
		MnuSave_Click(Nothing, Nothing)
	End Sub
	
	''' <summary>
	''' Unsaved changes are confirmed and any playback is stopped before the file dialog opens; a
	''' Cancel in the confirmation leaves the current project open.
	''' </summary>
	Private Sub MnuOpenFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuOpenFile.Click
		If Not Util_ConfirmIfChanged() Then Exit Sub
		BtnStop_Click(Nothing, Nothing)
		
		OpenFileDialog1.FileName = ""
		OpenFileDialog1.AddExtension = True
		OpenFileDialog1.DefaultExt = Replace$(ProjectsExtension, "*.", "")
		OpenFileDialog1.Filter = ProjectsDescription & "|*" & ProjectsExtension
		OpenFileDialog1.RestoreDirectory = True
		OpenFileDialog1.CheckFileExists = True
		OpenFileDialog1.CheckPathExists = True
		OpenFileDialog1.Multiselect = False
		If OpenFileDialog1.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
			LoadProject(OpenFileDialog1.FileName)
		End If
	End Sub
	
	''' <summary>
	''' Returns False when the user chooses Cancel, or chooses Yes and the project is not saved.
	''' </summary>
	Private Function Util_ConfirmIfChanged() As Boolean
		If ActiveProject.FileChanged Then
			Select Case MsgBox("The project has changed, save changes ?", MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel)
				Case MsgBoxResult.Yes
					MnuSave_Click(Nothing, Nothing)
					' After Yes, the result depends on whether saving cleared FileChanged; a
					' failed or cancelled save keeps the flag set and gives False.
					Return Not ActiveProject.FileChanged
				Case MsgBoxResult.No
					Return True
				Case MsgBoxResult.Cancel
					Return False
			End Select
		End If
		Return True
	End Function
	
	''' <summary>
	''' A project with no file name yet goes through Save As; otherwise it is saved in place and an
	''' error message is shown on failure.
	''' </summary>
	Private Sub MnuSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuSave.Click
		If ActiveProject.Filename = "" Then
			MnuSaveAs_Click(Nothing, Nothing)
		Else
			If Not ActiveProject.SaveProject(ActiveProject.Filename) Then
				MsgBox("Error saving project", MsgBoxStyle.Critical)
			End If
		End If
		
	End Sub
	
	Private Sub MnuSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuSaveAs.Click
		BtnStop_Click(Nothing, Nothing)
		SaveFileDialog1.Title = "Save As..."
		SaveFileDialog1.AddExtension = True
		SaveFileDialog1.DefaultExt = Replace$(ProjectsExtension, "*.", "")
		SaveFileDialog1.Filter = ProjectsDescription & "|*" & ProjectsExtension
		SaveFileDialog1.RestoreDirectory = True
		
		If SaveFileDialog1.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
			If Not ActiveProject.SaveProject(SaveFileDialog1.FileName) Then
				MsgBox("Error saving project", MsgBoxStyle.Critical)
			End If
		End If
		
	End Sub
	
	Private Sub MnuNewFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuNewFile.Click
		If Util_ConfirmIfChanged() Then
			CreateNewProject()
		End If
	End Sub
	
	Private Sub MnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuExit.Click
		Me.Close()
	End Sub
	
	''' <summary>
	''' Shows the captions of the next undo and redo steps; each menu item is disabled when its
	''' caption is empty.
	''' </summary>
	Private Sub project_Undo_UpdateLabels() Handles project.Undo_UpdateLabels
		mnuUndo.Text = "Undo " & project.undo_UNDOCaption
		mnuRedo.Text = "Redo " & project.undo_REDOCaption
		If project.undo_UNDOCaption = "" Then
			mnuUndo.Enabled = False
		Else
			mnuUndo.Enabled = True
		End If
		If project.undo_REDOCaption = "" Then
			mnuRedo.Enabled = False
		Else
			mnuRedo.Enabled = True
		End If
	End Sub
	
	Private Sub mnuUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUndo.Click
		project.undo_UNDO()
	End Sub
	
	Private Sub mnuRedo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRedo.Click
		project.undo_REDO()
	End Sub
	
	Private Sub project_Undo_UpdateProject(ByVal undoType As ProjectClass.UndoClass.UndoType_Enum) Handles project.Undo_UpdateProject
		
		UpdateTimeDisplay()
	End Sub
	
	''' <summary>
	''' The undo entry is added before the events are cleared, so the step can restore them. The
	''' clock length is then recomputed from the now shorter content.
	''' </summary>
	Private Sub mnuClearChannel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClearChannel.Click
		Dim wChnl As ChannelClass = util_GetSelectedChannelOBJ
		
		ActiveProject.undo_AddUNDO(ProjectClass.UndoClass.UndoType_Enum.ChannelEventChange, "clear channel", ActiveProject.SelectedChannel)
		wChnl.Events.ClearEvents()
		ActiveProject.util_UpdateClock_by_Length()
		UpdateTimeDisplay()
		MsgBox("Channel is now empty")
		
	End Sub
	
	''' <summary>
	''' The prompt dialog appears once per session, with a wait time of 5; later exports skip it
	''' because BuyDialogShown stays True.
	''' </summary>
	Private Sub MnuExportToMidi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuExportToMidi.Click
		If Not BuyDialogShown Then
			wSharewareDialog = New frmSharewareDialog
			wSharewareDialog.Label1.Text = "Like Little Piano ?"
			wSharewareDialog.WaitTime = 5
			wSharewareDialog.ShowDialog(Me)
			BuyDialogShown = True
		End If
		
		SaveFileDialog1.Title = "Export to midi..."
		SaveFileDialog1.AddExtension = True
		SaveFileDialog1.DefaultExt = "mid"
		SaveFileDialog1.Filter = "Midi file|*.mid"
		SaveFileDialog1.RestoreDirectory = True
		' The export runs only if a file is chosen; Cancel skips it.
		If SaveFileDialog1.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
			ActiveProject.ExportToMidiFile(SaveFileDialog1.FileName)
		End If
	End Sub
End Class
