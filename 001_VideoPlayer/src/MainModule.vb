Imports System.Xml

Module MainModule
    ''' <summary>
    ''' Reads a .videoscript: Event elements, each with a start time in seconds (Stime) and a Text
    ''' whose paragraphs are split by "&gt;&gt;".
    ''' </summary>
    Public Function LoadFile(ByVal ScriptFile As String) As VideoEventsClass
        Dim wEvents As New VideoEventsClass
        Dim xml As New XmlTextReader(ScriptFile)
        Try
            Do While xml.Read
                If xml.NodeType = XmlNodeType.Element Then
                    If LCase(xml.Name) = LCase("Event") Then wEvents.AddEvent(New VideoEventClass(xml, "Event"))
                End If
            Loop
        Finally
            xml.Close()
        End Try
        Return wEvents
    End Function
End Module
