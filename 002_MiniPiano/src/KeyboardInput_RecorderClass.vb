' Records key presses as timed note and chord events. A press stores the mapped event and the
' clock time in a per-key slot. The release stamps that event with its start time and held
' duration and appends it to a collection. AddEventsToChannel later copies the collected events
' into a channel's event list. wClock is never created here and must be assigned before recording,
' and Start and Stop only switch recording on and off.
Option Strict On
Option Explicit On


Public Class KeyboardInput_RecorderClass
    Public wClock As ClockClass
    ''' <summary>
    ''' Finished events, in the order their keys were released.
    ''' </summary>
    Private eventsCol As New Collection
    Private KeyEvents(255) As KeyEvents_Struct
    Private isActive As Boolean = False
    Private keySetupObj As KeyboardSetupClass
    Private WithEvents keyInputObj As KeyboardInputClass
    Private Structure KeyEvents_Struct
        Dim EventObj As Object
        Dim Stime As Double
    End Structure

    Sub New(ByVal keyboardInputObj As KeyboardInputClass, ByVal keyboardSetupObj As KeyboardSetupClass)
        Me.keyInputObj = keyboardInputObj
        Me.keySetupObj = keyboardSetupObj
    End Sub
    ''' <summary>
    ''' This drops both finished events and presses still waiting for their release.
    ''' </summary>
    Public Sub ClearEvents()
        Me.eventsCol.Clear()
        Me.util_ClearKeyEvents()
    End Sub
    Private Sub util_ClearKeyEvents()
        ReDim KeyEvents(KeyEvents.GetUpperBound(0))
        Dim i As Integer
        For i = 0 To KeyEvents.GetUpperBound(0)
            KeyEvents(i).EventObj = Nothing
        Next
    End Sub

    Public Sub Start()
        ' Start neither clears earlier events nor resets the clock, so a new recording appends to
        ' the previous one.
        Me.isActive = True
    End Sub
    Public Sub [Stop]()
        Me.isActive = False
    End Sub

    Public Sub AddEventsToChannel(ByVal wChannel As ChannelClass)
        Dim CurEventObj As Object
        For Each CurEventObj In Me.eventsCol
            ' Events of type NONE are skipped.
            If Util_EventsClass.GetEventType(CurEventObj) <> Util_EventsClass.EventTypeEnum.NONE Then
                wChannel.Events.AddEvent(CurEventObj)
            End If
        Next
    End Sub

    Public ReadOnly Property TotalRecordedEvents() As Integer
        Get
            Return eventsCol.Count
        End Get
    End Property

    Private Sub keyInputObj_KeyPressed(ByVal KeyN As Integer) Handles keyInputObj.KeyPressed
        If Not Me.isActive Then Exit Sub

        Dim keyEvent As Object
        keyEvent = Me.keySetupObj.GetKeyEvent(KeyN)

        Select Case Util_EventsClass.GetEventType(keyEvent)
            ' Empty keys and octave-change keys are never recorded.
            Case Util_EventsClass.EventTypeEnum.NONE, Util_EventsClass.EventTypeEnum.Input_OctaveChange
                'ne facciamo nulla
            Case Else
                ' The start time is taken at the press and applied to the event only on release.
                Me.KeyEvents(KeyN).Stime = Me.wClock.CurTime
                Me.KeyEvents(KeyN).EventObj = keyEvent
        End Select
    End Sub
    Private Sub keyInputObj_KeyReleased(ByVal KeyN As Integer) Handles keyInputObj.KeyReleased
        If Not Me.isActive Then Exit Sub
        ' A release with no stored press is ignored, for example when the key went down before
        ' Start.
        If Not Me.KeyEvents(KeyN).EventObj Is Nothing Then
            ' An event stored at press time that is neither a Note nor a Chord is discarded here
            ' without being collected.
            Select Case Util_EventsClass.GetEventType(Me.KeyEvents(KeyN).EventObj)
                Case Util_EventsClass.EventTypeEnum.Note
                    Dim NOBJ As ChEvent_Note_Class
                    NOBJ = CType(Me.KeyEvents(KeyN).EventObj, ChEvent_Note_Class)
                    NOBJ.Stime = Me.KeyEvents(KeyN).Stime
                    ' For example, a press at 2.5 and a release at 4.0 give Stime 2.5 and Length
                    ' 1.5, in whatever units CurTime uses.
                    NOBJ.Length = Me.wClock.CurTime - NOBJ.Stime
                    Me.eventsCol.Add(NOBJ)
                Case Util_EventsClass.EventTypeEnum.Chord
                    Dim ChordOBJ As ChEvent_Chord_Class
                    ChordOBJ = CType(Me.KeyEvents(KeyN).EventObj, ChEvent_Chord_Class)
                    ChordOBJ.Stime = Me.KeyEvents(KeyN).Stime
                    ChordOBJ.Length = Me.wClock.CurTime - ChordOBJ.Stime
                    Me.eventsCol.Add(ChordOBJ)
            End Select
            Me.KeyEvents(KeyN).EventObj = Nothing
        End If


    End Sub
End Class
