Imports System.Xml

''' <summary>
''' One of a project's ten channels: its MIDI channel, instrument, volume, pan and recorded events.
''' Key is "0" to "9"; the tenth channel is MIDI channel 9, the General MIDI percussion channel.
''' </summary>
Public Class ChannelClass
    Public Key As String
    Public MidiChannelN As Integer
    Public PatchN As Integer = 0
    Public Volume As Integer = 100 ' 0 - 127
    Public Pan As Integer = 64 ' 0 - 127, 64 is centre
    Public Muted As Boolean = False
    Public Events As New ChannelEventsClass

    ''' <summary>
    ''' Key and MidiChannelN both come from ChannelN, so channel 3 gets Key "3" and MIDI channel 3,
    ''' and only ChannelN 9 makes isPercussion true.
    ''' </summary>
    Public Sub New(ByVal ChannelN As Integer)
        Key = CStr(ChannelN)
        MidiChannelN = ChannelN
    End Sub

    Public ReadOnly Property isPercussion() As Boolean
        Get
            Return MidiChannelN = 9
        End Get
    End Property

    Public Sub SaveToXML(ByVal xml As XmlTextWriter)
        xml.WriteElementString("Key", Key)
        ' Str puts a leading space before a non-negative number, so 100 is written as " 100"; CInt
        ' in LoadFromXML accepts that space when reading it back.
        xml.WriteElementString("MidiChannelN", Str(MidiChannelN))
        xml.WriteElementString("PatchN", Str(PatchN))
        xml.WriteElementString("Volume", Str(Volume))
        xml.WriteElementString("Pan", Str(Pan))
        ' CInt(True) is -1, so Muted is stored as "-1" or " 0", and CInt of "-1" converts back to
        ' True on load.
        xml.WriteElementString("Muted", Str(CInt(Muted)))
        xml.WriteStartElement("Events")
        Events.SaveToXML(xml)
        xml.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Reads elements until the end tag named EndElementString, comparing names case-insensitively
    ''' through LCase; elements with other names set nothing.
    ''' </summary>
    Public Sub LoadFromXML(ByVal xml As XmlTextReader, ByVal EndElementString As String)
        Do While xml.Read
            If xml.NodeType = XmlNodeType.Element Then
                Select Case LCase(xml.Name)
                    Case LCase("Key") : Key = Trim(xml.ReadString)
                    Case LCase("MidiChannelN") : MidiChannelN = CInt(xml.ReadString)
                    Case LCase("PatchN") : PatchN = CInt(xml.ReadString)
                    Case LCase("Volume") : Volume = CInt(xml.ReadString)
                    Case LCase("Pan") : Pan = CInt(xml.ReadString)
                    Case LCase("Muted") : Muted = CInt(xml.ReadString)
                    ' Passes "Events" as the end tag for the nested load to stop at.
                    Case LCase("Events") : Events.LoadFromXML(xml, "Events")
                End Select
            ElseIf xml.NodeType = XmlNodeType.EndElement Then
                If LCase(xml.Name) = LCase(EndElementString) Then Exit Do
            End If
        Loop
    End Sub
End Class
