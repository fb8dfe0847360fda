#Region " frmMain: Imports "

Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.Threading
#End Region

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every WithEvents control field is Nothing until InitializeComponent assigns it, and its
    ''' Handles clauses only attach then. Nothing that touches a control may run before this
    ''' call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes MyBase.Dispose run even if disposing the components container throws,
        ' so the form's window handle and controls are still released.
        Try
            ' The container is disposed only when disposing is True. On the finalizer path the
            ' objects it holds may already be finalized. It can also be Nothing when no
            ' designer component needed a container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Must come last so the base form tears down its controls after the components
            ' they may use are gone.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Custom control created by InitializeComponent. Its events bind through Handles only
    ''' after that assignment.
    ''' </summary>
    Friend WithEvents PianoLayoutCtrl As PianoLayoutControl
    ''' <summary>
    ''' Runs on the UI thread like TmrPlayer, so it shares the form's state with the other
    ''' handlers without locking.
    ''' </summary>
    Friend WithEvents TimerKeyPresses As System.Windows.Forms.Timer
    Friend WithEvents PanelPianoLayout As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboKeyboarPresets As System.Windows.Forms.ComboBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPageChannels As System.Windows.Forms.TabPage
    Friend WithEvents BtnChannel9 As System.Windows.Forms.Button
    Friend WithEvents BtnChannel8 As System.Windows.Forms.Button
    Friend WithEvents BtnChannel7 As System.Windows.Forms.Button
    Friend WithEvents BtnChannel6 As System.Windows.Forms.Button
    Friend WithEvents BtnChannel5 As System.Windows.Forms.Button
    Friend WithEvents BtnChannel1 As System.Windows.Forms.Button
    Friend WithEvents BtnChannel2 As System.Windows.Forms.Button
    Friend WithEvents BtnChannel3 As System.Windows.Forms.Button
    Friend WithEvents BtnChannel4 As System.Windows.Forms.Button
    Friend WithEvents TabControl2 As System.Windows.Forms.TabControl
    Friend WithEvents TabPageChords As System.Windows.Forms.TabPage
    Friend WithEvents TabPageDrumPattern As System.Windows.Forms.TabPage
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents BtnNotesOctave2 As System.Windows.Forms.Button
    Friend WithEvents BtnNotesOctave1 As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents BtnNotesOctave5 As System.Windows.Forms.Button
    Friend WithEvents BtnNotesOctave4 As System.Windows.Forms.Button
    Friend WithEvents BtnNotesOctave3 As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents TrackBar1 As System.Windows.Forms.TrackBar
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents LabelChannelPan As System.Windows.Forms.Label
    Friend WithEvents LabelChannelVolume As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TrackBar2 As System.Windows.Forms.TrackBar
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TrackBar3 As System.Windows.Forms.TrackBar
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents PanelBigButtons As System.Windows.Forms.Panel
    Friend WithEvents BtnForward As System.Windows.Forms.Button
    Friend WithEvents BtnBack As System.Windows.Forms.Button
    Friend WithEvents BtnRewind As System.Windows.Forms.Button
    Friend WithEvents BtnStop As System.Windows.Forms.Button
    Friend WithEvents BtnPlay As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents LabelTimePos As System.Windows.Forms.Label
    Friend WithEvents BtnRec As System.Windows.Forms.Button
    Friend WithEvents PanelChordButtons As System.Windows.Forms.Panel
    Friend WithEvents BtnChord7 As System.Windows.Forms.Button
    Friend WithEvents BtnChord6 As System.Windows.Forms.Button
    Friend WithEvents BtnChord5 As System.Windows.Forms.Button
    Friend WithEvents BtnChord4 As System.Windows.Forms.Button
    Friend WithEvents BtnChord3 As System.Windows.Forms.Button
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuUndo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRedo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuClearChannel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BtnSave As System.Windows.Forms.Button
    Friend WithEvents BtnDECTempo As System.Windows.Forms.Button
    Friend WithEvents BtnINCTempo As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents LabelTempo As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents TimerDialog As System.Windows.Forms.Timer
    Friend WithEvents mnuExportToWMA As System.Windows.Forms.ToolStripMenuItem

#Region " frmMain: Shared Consts "
    Public Const DefaultKeyboardPreset As String = "Notes and Chords"

    ' How many seconds will the Pos Forward/Backwards buttons
    '   will jump?
    Public Const PositionJumpSECS As Double = 5
#End Region

#Region " frmMain: Shared Vars "
    ''' <summary>
    ''' Field initializers run before the constructor body, so this is False before
    ''' InitializeComponent runs.
    ''' </summary>
    Dim BuyDialogShown As Boolean = False
    ''' <summary>
    ''' Same WithEvents rule as project: keyboard events reach the form only while this field
    ''' holds the instance that raises them.
    ''' </summary>
    Dim WithEvents KeyInputObj As KeyboardInputClass       ' Handler for the keyboard inputs
    ''' <summary>
    ''' Because of WithEvents, assigning a new project detaches the form's handlers from the old
    ''' one and attaches them to the new one. Setting it to Nothing stops all its events
    ''' reaching the form.
    ''' </summary>
    Dim WithEvents project As ProjectClass             ' Project that contains Midi Devices, Input Device and Channels
    Dim DPatternEditorClosed As Boolean

    Dim PrevDPatternSelection As Object

    ' Shareware Dialog
    Dim wSharewareDialog As frmSharewareDialog

    ''' <summary>
    ''' isPlaying and isRecording are plain fields with no locking. They stay consistent only
    ''' while every reader and writer runs on the UI thread.
    ''' </summary>
    Dim isPlaying As Boolean            ' Sets when song playback
    Dim isRecording As Boolean          ' Sets when song is being recorded
    Dim ResumeDPatternAfterPlayback As Boolean 'Sets when to start playing the Drum Pattern after song playback is stopped.

    ' Notes and Chords Popup Menu:
    Dim mnuChordSelection As New ContextMenu()
    ''' <summary>
    ''' This one delegate is created once and shared, so MenuChordSelection_Click has to tell
    ''' the chosen chord item apart by its sender.
    ''' </summary>
    Dim mnuChordEventHandler As New EventHandler(AddressOf MenuChordSelection_Click)

    ' Presets Collection
    Dim KeyboardPresetsCol As New Collection()

    ' Keyboard Preset currently active
    ' - Map each key to an Event Class, it can be any Type of event. (Drums/Notes/custom classes)
    Dim KeyChordSetting(7) As ChEvent_Chord_Class ' Chord/Event assigned to each key.

    ' Set this boolean when the Event is generated from the ListBox
    ' - This is to avoid it from Regenerating it on the SelectedIndexChanged Event.
    Dim ListBox2_Skip_SelectedIndexChanged As Boolean

    ' Set this value to force Closing the piano application no matter what. (a song might be still playing)
    Dim ForceShutDown As Boolean = False

    'Checks for key just pressed and added yet - to stop repetitions
    Dim PrevKeyState(255) As Byte   ' Store the states of each keyboard key 
    Dim RecStartTime As Double      ' Marks when a Recording begins.

    ' Add the WebBrowser Control
    Private wBrowser As System.Windows.Forms.WebBrowser

#End Region

End Class
