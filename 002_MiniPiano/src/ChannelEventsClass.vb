''' <summary>
''' Keeps a channel's note and chord events sorted by start time, with a cursor a player reads
''' forward. AddEvent inserts in order and shifts the cursor to stay on the same event, Seek places
''' it on the first event starting at or after a time, and GetNextEvent_Stime peeks at it while
''' GetNextEvent consumes. DeleteEvents removes a time range, and the XML methods save the list and
''' rebuild it through AddEvent.
''' </summary>
Public Class ChannelEventsClass

  Private EventsList As New ArrayList

  ''' <summary>
  ''' Index of the next event to hand out; at -1 GetNextEvent_Stime reports -1, so nothing is handed
  ''' out until Seek finds an event.
  ''' </summary>
  Private SeekIndex As Integer = -1

  Private IDCounter As Integer = 0


  Public ReadOnly Property TotalEvents() As Integer
    Get
      Return EventsList.Count
    End Get
  End Property

  Public Sub ClearEvents()
    EventsList.Clear()
    SeekIndex = -1
  End Sub

  Public Sub AddEvent(ByVal wEvent As Object)

    Dim wListItem As ChEvent_Wrapper_Class = _
      New ChEvent_Wrapper_Class(wEvent)
    Dim i As Integer

    If ManageIDs Then
      Select Case Util_EventsClass.GetEventType(wEvent)
        Case Util_EventsClass.EventTypeEnum.Chord
          wListItem.ChordOBJ.ID = IDCounter
        Case Util_EventsClass.EventTypeEnum.Note
          wListItem.NoteOBJ.ID = IDCounter
      End Select
      IDCounter += 1
    End If

    i = 0

    Dim wOBJ As Object

    Dim wListItem2 As ChEvent_Wrapper_Class

    For Each wOBJ In EventsList

      wListItem2 = New ChEvent_Wrapper_Class(wOBJ)

      ' Inserting before the first event whose start is not earlier puts a new event ahead of
      ' existing ones with the same start.
      If wListItem.Stime <= wListItem2.Stime Then
        EventsList.Insert(i, wEvent)
        ' Keeps the cursor on its event: with starts [0, 2, 4] and the cursor on 2 (index 1),
        ' adding start 1 inserts at 1 and moves the cursor to 2.
        If i <= SeekIndex Then SeekIndex += 1
        Exit Sub
      End If


      i += 1
    Next


    EventsList.Add(wEvent)

  End Sub

  ''' <summary>
  ''' With starts [0, 2, 4], Seek(3) puts the cursor on 4, while Seek(5) finds none and leaves -1,
  ''' so no further events are handed out.
  ''' </summary>
  Public Sub Seek(ByVal wTime As Double)

    Dim i As Integer = 0

    SeekIndex = -1

    Dim wOBJ As Object
    Dim wListItem2 As ChEvent_Wrapper_Class

    For Each wOBJ In EventsList

      wListItem2 = New ChEvent_Wrapper_Class(wOBJ)

      If wListItem2.Stime >= wTime Then
        SeekIndex = i
        Exit Sub
      End If

      i += 1

    Next


  End Sub

  Private Function PeekNextEvent() As Object
    If SeekIndex > EventsList.Count - 1 Or SeekIndex < 0 Then Return Nothing

    Return EventsList(SeekIndex)

  End Function

  ''' <summary>
  ''' Advances even when the cursor holds nothing, so callers check GetNextEvent_Stime first, as the
  ''' channel player does.
  ''' </summary>
  Public Function GetNextEvent() As Object

    Dim wEvent As Object = PeekNextEvent()
    SeekIndex += 1
    Return wEvent
  End Function


  Public Function GetNextEvent_Stime() As Double
    Dim wEvent As Object = PeekNextEvent()

    If Not wEvent Is Nothing Then
      Dim wItem2 As New ChEvent_Wrapper_Class(wEvent)
      Return wItem2.Stime
    Else
      Return -1
    End If

  End Function


  ''' <summary>
  ''' Removes starts within Stime..EndTime inclusive, one run in the sorted list: with starts [0, 1,
  ''' 2, 3, 5], DeleteEvents(1, 3) finds StartIndex 1 and EndIndex 4 and removes three.
  ''' </summary>
  Public Sub DeleteEvents(ByVal Stime As Double, ByVal EndTime As Double)

    Dim i As Integer = 0

    Dim StartIndex As Integer = -1
    Dim EndIndex As Integer = -1

    Dim LI As Object


    Dim wCompare As ChEvent_Wrapper_Class

    For Each LI In EventsList

      wCompare = New ChEvent_Wrapper_Class(LI)

      If wCompare.Stime >= Stime Then
        If wCompare.Stime <= EndTime Then
          If StartIndex = -1 Then
            StartIndex = i
          End If
        Else
          EndIndex = i
          Exit For
        End If
      End If

      i += 1
    Next

    If EndIndex = -1 Then EndIndex = i

    If StartIndex <> -1 Then
      Dim wCount As Integer = EndIndex - StartIndex
      If wCount > 0 Then
        EventsList.RemoveRange(StartIndex, wCount)
        ' The cursor moves back by the events removed before it.
        If SeekIndex > StartIndex Then SeekIndex -= Math.Min(wCount, SeekIndex - StartIndex)
      End If
    End If

  End Sub

  ''' <summary>
  ''' Latest start plus length over all events; 0 for an empty list.
  ''' </summary>
  Public Function GetChannelLength() As Double
    Dim OBJ As Object
    Dim wReturnLength As Double = 0
    Dim wCompare As ChEvent_Wrapper_Class

    For Each OBJ In EventsList

      wCompare = New ChEvent_Wrapper_Class(OBJ)

      If (wCompare.Length + wCompare.Stime) > wReturnLength Then
        wReturnLength = wCompare.Length + wCompare.Stime
      End If

    Next

    Return wReturnLength

  End Function

  Public ManageIDs As Boolean = True

  Public Sub New()
    EventsList.Capacity = 100
  End Sub

  Public Sub SaveToXML(ByVal xml As System.Xml.XmlTextWriter)

    Dim OBJ As Object
    Dim wChEvent As ChEvent_Wrapper_Class
    Dim i As Integer = 0

    For Each OBJ In EventsList

      xml.WriteStartElement("Event")
      xml.WriteAttributeString("Item", CStr(i))
      wChEvent = New ChEvent_Wrapper_Class(OBJ)

      Select Case Util_EventsClass.GetEventType(OBJ)
        Case Util_EventsClass.EventTypeEnum.Chord
          xml.WriteAttributeString("Type", "chord")
          wChEvent.ChordOBJ.SaveToXML(xml)
        Case Util_EventsClass.EventTypeEnum.Note
          xml.WriteAttributeString("Type", "note")
          wChEvent.NoteOBJ.SaveToXML(xml)
      End Select
      xml.WriteEndElement()
      i += 1
    Next
  End Sub

  ''' <summary>
  ''' The reader must sit on the container element, as an empty one returns at once with the list
  ''' cleared; reading stops at the end tag EndElementString, compared case-insensitively, and an
  ''' Event whose Type is neither note nor chord is skipped yet still uses an ID.
  ''' </summary>
  Public Sub LoadFromXML(ByVal xml As System.Xml.XmlTextReader, ByVal EndElementString As String)

    Dim i As Integer = 0

    IDCounter = 0
    SeekIndex = -1
    EventsList.Clear()

    If xml.IsEmptyElement Then Exit Sub

    Do While xml.Read
      If xml.NodeType = System.Xml.XmlNodeType.Element Then
        If LCase(xml.Name) = LCase("Event") Then
          If xml.MoveToAttribute("Type") Then
            Select Case LCase(Trim(xml.Value))
              Case "note"
                Dim wNote As New ChEvent_Note_Class(xml, IDCounter, "Event")
                Me.AddEvent(wNote)
              Case "chord"
                Dim wChord As New ChEvent_Chord_Class(xml, IDCounter, "Event")
                Me.AddEvent(wChord)
            End Select
            IDCounter += 1

          End If
        End If

      ElseIf xml.NodeType = System.Xml.XmlNodeType.EndElement Then
        If LCase(xml.Name) = LCase(EndElementString) Then Exit Do
      End If
    Loop
  End Sub

End Class
