Imports System.Xml

Public Class VideoEventClass
    Public Stime As Double
    Public Text As String = ""

    Public Sub New(ByVal xml As XmlTextReader, ByVal EndElementString As String)
        Do While xml.Read
            If xml.NodeType = XmlNodeType.Element Then
                Select Case LCase(xml.Name)
                    ' Val reads a period as the decimal separator on any locale.
                    Case LCase("Stime") : Stime = Val(xml.ReadString)
                    Case LCase("Text") : Text = xml.ReadString
                End Select
            ElseIf xml.NodeType = XmlNodeType.EndElement Then
                If LCase(xml.Name) = LCase(EndElementString) Then Exit Do
            End If
        Loop
    End Sub
End Class

''' <summary>
''' The script's events in time order, with a cursor on the next event to show.
''' </summary>
Public Class VideoEventsClass
    Private EventsList As New List(Of VideoEventClass)
    Private CurIndex As Integer

    Public Sub AddEvent(ByVal wEvent As VideoEventClass)
        Dim i As Integer = 0
        ' Placed after the events starting at the same time or earlier, so file order is kept.
        Do While i < EventsList.Count AndAlso EventsList(i).Stime <= wEvent.Stime
            i += 1
        Loop
        EventsList.Insert(i, wEvent)
    End Sub

    ''' <summary>
    ''' Puts the cursor on the first event starting at or after Seconds.
    ''' </summary>
    Public Sub Seek(ByVal Seconds As Double)
        CurIndex = 0
        Do While CurIndex < EventsList.Count AndAlso EventsList(CurIndex).Stime < Seconds
            CurIndex += 1
        Loop
    End Sub

    ''' <summary>
    ''' The event under the cursor, or Nothing past the last one.
    ''' </summary>
    Public ReadOnly Property CurEvent() As VideoEventClass
        Get
            If CurIndex < EventsList.Count Then Return EventsList(CurIndex)
            Return Nothing
        End Get
    End Property

    Public Sub MoveToNextEvent()
        If CurIndex < EventsList.Count Then CurIndex += 1
    End Sub
End Class
