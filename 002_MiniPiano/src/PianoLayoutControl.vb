' Draws a piano keyboard user control and tracks which MIDI notes are shown as pressed. Paint
' fills a gradient background, then draws the white keys starting at MidiStartNote across
' TotalOctaves. It then lays the black keys over the top of the white keys and finishes with a
' border whose color depends on focus. Pressed state and captions are kept in 128-entry arrays
' indexed by MIDI note. keyInput_KeyPressed and keyInput_KeyReleased use KeyEvents to record which
' notes each computer key lit, so a release clears exactly those notes.
Imports System.Drawing.Drawing2D

Public Class PianoLayoutControl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Left and right colors of the background gradient, as RGB components; the gradient runs
    ''' horizontally across the client width.
    ''' </summary>
    Private Const Background_R1 As Integer = 230
    Private Const Background_G1 As Integer = 230
    Private Const Background_B1 As Integer = 220

    Private Const Background_R2 As Integer = 255
    Private Const Background_G2 As Integer = 255
    Private Const Background_B2 As Integer = 255

    Private HasFocus As Boolean

    ''' <summary>
    ''' One flag per MIDI note 0..127; Paint reads these to choose the pressed brush for a key.
    ''' </summary>
    Private MidiNotesPressed(127) As Boolean
    Private MidiNotesCaption(127) As String

    ''' <summary>
    ''' For each computer key number 0..255, the MIDI notes that key turned on, so a release turns
    ''' off the same notes even if the key mapping changes after the press.
    ''' </summary>
    Private KeyEvents(255) As Collection

    ''' <summary>
    ''' Each octave holds seven white keys, so the client width is split into 7 * TotalOctaves equal
    ''' columns; setting this does not repaint.
    ''' </summary>
    Private vTotalOctaves As Integer = 4

    <System.ComponentModel.Description("Number of octaves in the control"), _
        System.ComponentModel.Browsable(True)> _
    Public Property TotalOctaves() As Integer
        Get
            TotalOctaves = vTotalOctaves
        End Get
        Set(ByVal Value As Integer)
            vTotalOctaves = Value
        End Set
    End Property

    ''' <summary>
    ''' The white-key step pattern in Paint starts on a C, so this should be a multiple of 12; 24
    ''' gives C1, and keys run up to 24 + 12 * TotalOctaves - 1 (71 with four octaves), which must
    ''' stay within 127.
    ''' </summary>
    Private vMidiStartNote As Integer = 24

    <System.ComponentModel.Description("Midi note of the first note displayed on the control"), _
        System.ComponentModel.Browsable(True)> _
    Public Property MidiStartNote() As Integer
        Get
            MidiStartNote = vMidiStartNote
        End Get
        Set(ByVal Value As Integer)
            vMidiStartNote = Value
        End Set
    End Property

    ''' <summary>
    ''' Percentage of ClientSize.Height; for example 25 on a 120-pixel control gives 30-pixel black
    ''' keys.
    ''' </summary>
    Private vBlackKeysHeight As Integer = 25

    <System.ComponentModel.Description("Height of the black piano keys (in % of the control height)"), _
        System.ComponentModel.Browsable(True)> _
    Public Property BlackKeysHeight() As Integer
        Get
            BlackKeysHeight = vBlackKeysHeight
        End Get
        Set(ByVal Value As Integer)
            vBlackKeysHeight = Value
        End Set
    End Property

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Private Sub PianoLayoutControl_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles Me.GotFocus
        ' Focus only changes the border color; Refresh repaints right away so the change shows.
        HasFocus = True
        Refresh()
    End Sub

    Private Sub PianoLayoutControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles MyBase.Load
        
    End Sub

    Private Sub PianoLayoutControl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles Me.LostFocus
        HasFocus = False
        Refresh()
    End Sub

    Private Sub PianoLayoutControl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) _
    Handles MyBase.Paint
        Dim n As Integer
        Dim BlackKeysHeightPix As Integer

        'Draw background
        Using KeysBackBrush As New LinearGradientBrush(New Point(0, 0), _
                        New Point(ClientSize.Width, 0), _
                        Color.FromArgb(255, Background_R1, Background_G1, Background_B1), _
                        Color.FromArgb(255, Background_R2, Background_G2, Background_B2))
            e.Graphics.FillRectangle(KeysBackBrush, 0, 0, ClientSize.Width, ClientSize.Height)
        End Using

        ' The Integer product divided by 100 is computed as a Double and rounded back to an
        ' Integer on assignment.
        BlackKeysHeightPix = ClientSize.Height * vBlackKeysHeight / 100

        ' For example, a 560-pixel width with 4 octaves gives 28 white keys of 20 pixels; black
        ' keys are 18 pixels wide and centered on the boundary between two white keys.
        Dim whiteKey_w As Double = ClientSize.Width / (7 * vTotalOctaves)

        Dim blackKey_w As Double = ClientSize.Width / (7 * vTotalOctaves) - 2

        Dim WhiteKeyBrushP As New LinearGradientBrush(New Point(0, 0), _
                                                        New Point(ClientSize.Width, 0), _
                                                        Color.FromArgb(255, 50, 152, 232), _
                                                        Color.FromArgb(255, 180, 200, 230))
        Dim BlackKeyBrush As New LinearGradientBrush(New Point(0, 0), _
                                                        New Point(ClientSize.Width, 0), _
                                                        Color.FromArgb(255, 80, 80, 80), _
                                                        Color.FromArgb(255, 180, 180, 180))

        'White notes
        Dim MidiNote As Integer = MidiStartNote - 1
        Dim CaptionSize As SizeF
        Dim i As Integer
        Dim NText As String

        'Pressed keys
        For n = 1 To (7 * vTotalOctaves)
            MidiNote = MidiNote + 1

            If MidiNotesPressed(MidiNote) Then
                ' The pressed fill is inset by 1 pixel inside the key column so it does not cover
                ' the separator lines.
                e.Graphics.FillRectangle(WhiteKeyBrushP, CInt((n - 1) * whiteKey_w) + 1, 1, CInt(whiteKey_w) - 1, ClientSize.Height - 2)
            End If

            e.Graphics.DrawLine(Pens.Black, CInt(n * whiteKey_w), 0, CInt(n * whiteKey_w), ClientSize.Height)

            'Caption
            NText = MidiNotesCaption(MidiNote)
            CaptionSize = e.Graphics.MeasureString(NText, Font)
            ' The caption is centered horizontally in the key column and vertically at 80% of the
            ' control height.
            e.Graphics.DrawString(NText, Font, Brushes.Black, CInt((n - 1) * whiteKey_w + whiteKey_w / 2) - CaptionSize.Width / 2, CSng(ClientSize.Height * 0.8 - CaptionSize.Height / 2))

            If (MidiNote Mod 12) = 0 Then
                'Draw "C" note value
                NText = "C" & (MidiNote / 12 - 1)
                CaptionSize = e.Graphics.MeasureString(NText, Font)
                e.Graphics.DrawString(NText, Font, Brushes.Gray, CInt((n - 1) * whiteKey_w + whiteKey_w / 2) - CaptionSize.Width / 2, ClientSize.Height - (CaptionSize.Height + 5))
            End If

            ' Each white key advances one semitone, plus one more to step over its black key,
            ' except after E (n Mod 7 = 3) and B (n Mod 7 = 0), which have none; from 24 this
            ' gives C24, D26, E28, F29, G31, A33, B35, then C36.
            i = n Mod 7

            If (Not (i = 0)) And (Not (i = 3)) Then
                MidiNote = MidiNote + 1
            End If
        Next

        'Black notes
        MidiNote = MidiStartNote - 1
        ' The second pass repeats the same note walk so the black keys paint over the upper part
        ' of the white keys; the black key after white key n sits on the boundary n * whiteKey_w
        ' and holds the skipped note.
        For n = 1 To (7 * vTotalOctaves)
            MidiNote = MidiNote + 1

            i = n Mod 7

            If (Not (i = 0)) And (Not (i = 3)) Then
                MidiNote = MidiNote + 1

                If MidiNotesPressed(MidiNote) Then
                    e.Graphics.FillRectangle(WhiteKeyBrushP, CInt(n * whiteKey_w - blackKey_w / 2), 0, CInt(blackKey_w), BlackKeysHeightPix)
                Else
                    e.Graphics.FillRectangle(BlackKeyBrush, CInt(n * whiteKey_w - blackKey_w / 2), 0, CInt(blackKey_w), BlackKeysHeightPix)
                End If

                e.Graphics.DrawRectangle(Pens.Black, CInt(n * whiteKey_w - blackKey_w / 2), 0, CInt(blackKey_w), BlackKeysHeightPix)

                'Caption
                NText = MidiNotesCaption(MidiNote)
                CaptionSize = e.Graphics.MeasureString(NText, Font)
                ' The white caption is centered on the black key at half its height.
                e.Graphics.DrawString(NText, Font, Brushes.White, CInt(n * whiteKey_w) - CaptionSize.Width / 2, CSng(BlackKeysHeightPix * 0.5 - CaptionSize.Height / 2))
            End If
        Next

        ' The border is drawn last so no key fill covers it.
        If HasFocus Then
            e.Graphics.DrawRectangle(System.Drawing.Pens.DodgerBlue, 0, 0, ClientSize.Width - 1, ClientSize.Height - 1)
        Else
            e.Graphics.DrawRectangle(System.Drawing.Pens.Black, 0, 0, ClientSize.Width - 1, ClientSize.Height - 1)
        End If
        ' These brushes were created without Using, so they are released here at the end of Paint.
        WhiteKeyBrushP.Dispose() : BlackKeyBrush.Dispose()
    End Sub

    Public Sub SetKeyCaption(ByVal MidiNoteN As Integer, ByVal Caption As String)
        ' Takes effect on the next paint; MidiNoteN must be in 0..127.
        MidiNotesCaption(MidiNoteN) = Caption
    End Sub

    Public Sub ClearKeysCaption()
        ' ReDim replaces the array with a fresh one of Nothing entries; this does not repaint.
        MidiNotesCaption = Nothing
        ReDim MidiNotesCaption(127)
    End Sub

    Public Sub ResetKeyPresses()
        Dim i As Integer

        ' Clears every pressed flag and forgets the key-to-note records, so releasing a key that
        ' was pressed earlier changes nothing.
        MidiNotesPressed = Nothing
        ReDim MidiNotesPressed(127)

        For i = 0 To KeyEvents.GetUpperBound(0)
            KeyEvents(i) = Nothing
        Next

        Refresh()
    End Sub

    Public Sub Test_KeyPressed(ByVal MidiKeyNoteN As Integer)
        ' Does not repaint; the caller must call Refresh for the change to show.
        MidiNotesPressed(MidiKeyNoteN) = True
    End Sub

    Public Sub Test_KeyReleased(ByVal MidiKeyNoteN As Integer)
        MidiNotesPressed(MidiKeyNoteN) = False
    End Sub

    Public Sub keyInput_KeyPressed(ByVal KeyN As Integer)
        ' The keyboard setup maps the computer key number to an event; only Note events light a
        ' key, and any other type leaves no record for this key.
        Dim ev As Object = ActiveProject.KeyboardSetup.GetKeyEvent(KeyN)
        Dim EvType As Util_EventsClass.EventTypeEnum = Util_EventsClass.GetEventType(ev)
        Dim CurrentNoteEvent As ChEvent_Note_Class
        Dim nC As Collection

        Select Case EvType
            Case Util_EventsClass.EventTypeEnum.Note
                nC = New Collection()
                CurrentNoteEvent = DirectCast(ev, ChEvent_Note_Class)

                ' Write key pressed
                MidiNotesPressed(CurrentNoteEvent.MidiNoteN) = True
                nC.Add(CurrentNoteEvent.MidiNoteN)

                ' Replaces any earlier record for this key number.
                KeyEvents(KeyN) = nC

                Refresh()
        End Select
    End Sub

    Public Sub keyInput_KeyReleased(ByVal KeyN As Integer)
        ' A key whose press produced no note has no record, so its release does nothing.
        If KeyEvents(KeyN) IsNot Nothing Then
            Dim MidiNoteN As Integer

            For Each MidiNoteN In KeyEvents(KeyN)
                MidiNotesPressed(MidiNoteN) = False
            Next

            KeyEvents(KeyN) = Nothing
            Refresh()
        End If
    End Sub

End Class
