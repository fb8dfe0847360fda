''' <summary>
''' Builds a multi-track MIDI file in memory and writes it to disk. The outer class keeps the track
''' writers in the order they were added. AddNewTrack creates a track, copies the current PPQN into
''' it and makes it the current track; callers then queue timed events on it through CurrentTrack.
''' SaveToFile writes a 14-byte header that carries the track count and PPQN, then asks each track
''' in turn for its finished chunk. Each track sorts its events by time, encodes the gaps between
''' them as variable-length tick counts, and appends an end marker and the chunk length.
''' </summary>
Public Class MidiFileWritterClass
    Private TrackCol As New Collection
    Private wCurrentTrack As TrackWriterClass
    Public Filename As String
    ''' <summary>
    ''' Ticks per quarter note. Each track copies this value when it is created, so it must be set
    ''' before AddNewTrack; the header always uses the value current at save time.
    ''' </summary>
    Public PPQN As Integer = 192

    Public Sub New()
    End Sub
    ''' <summary>
    ''' The track made here always gets the default PPQN of 192, because the caller has no chance to
    ''' change PPQN before this call.
    ''' </summary>
    Public Sub New(ByVal TempoBPM As Single)
        'Agrega automaticamente el tempo
        Me.AddNewTrack()
        Me.wCurrentTrack.wTempo(0, TempoBPM)
        ' Clearing the reference leaves the tempo track in the collection but makes CurrentTrack
        ' return Nothing until AddNewTrack is called again.
        wCurrentTrack = Nothing
    End Sub
    Public ReadOnly Property CurrentTrack() As TrackWriterClass
        Get
            Return wCurrentTrack
        End Get
    End Property
    ''' <summary>
    ''' Each call makes the new track current. Tracks added earlier stay in the collection and are
    ''' still saved, but can no longer be reached through CurrentTrack.
    ''' </summary>
    Public Sub AddNewTrack()
        wCurrentTrack = New TrackWriterClass
        wCurrentTrack.PPQN = Me.PPQN
        TrackCol.Add(wCurrentTrack)
    End Sub
    Public Function SaveToFile() As Boolean
        If Filename = "" Then MsgBox("SaveToFile: Invalid filename") : Return False

        Dim FileHeader(13) As Byte
        FileHeader(0) = &H4D
        FileHeader(1) = &H54
        FileHeader(2) = &H68
        FileHeader(3) = &H64
        FileHeader(4) = &H0
        FileHeader(5) = &H0
        FileHeader(6) = &H0
        FileHeader(7) = &H6
        FileHeader(8) = &H0
        FileHeader(9) = &H1
        FileHeader(10) = &H0
        FileHeader(11) = &H0
        FileHeader(12) = &H0
        FileHeader(13) = &H0
        Dim i As Integer
        i = TrackCol.Count
        ' Bytes 10–11 hold the track count and bytes 12–13 hold PPQN, high byte first. For
        ' example, PPQN 192 gives 0 and 192.
        FileHeader(10) = util_Getbyte_from_Int(i, 2) 'The mayor part of the bytes
        FileHeader(11) = util_Getbyte_from_Int(i, 1)
        FileHeader(12) = util_Getbyte_from_Int(PPQN, 2) 'The mayor part of the bytes
        FileHeader(13) = util_Getbyte_from_Int(PPQN, 1)

        Dim fnum As Integer = FreeFile()
        Try
            ' Opening in Output mode and closing at once empties any existing file. Without this,
            ' the Binary-mode write would overwrite only the start of a longer old file and leave
            ' its tail in place.
            FileOpen(fnum, Filename, OpenMode.Output, OpenAccess.Write)
            FileClose(fnum)
            FileOpen(fnum, Filename, OpenMode.Binary, OpenAccess.Write)
        Catch ex As Exception
            MsgBox("Error creating file: " & vbCrLf & Filename)
            Return False
        End Try
        FilePut(fnum, FileHeader)


        Dim arr() As Byte
        ' Tracks are written in the order they were added, so the tempo track from the tempo
        ' constructor comes first.
        For Each wTrack As TrackWriterClass In TrackCol
            wTrack.GetTrackArray(arr)
            FilePut(fnum, arr)
        Next
        FileClose(fnum)
        Return True
    End Function

    ''' <summary>
    ''' Byte 1 is the lowest 8 bits and byte 4 the highest. For example, 500000 gives byte 3 = 7,
    ''' byte 2 = 161 and byte 1 = 32. Any other byte number returns Nothing, which becomes 0 for a
    ''' Byte.
    ''' </summary>
    Public Shared Function util_Getbyte_from_Int(ByVal longValue As Integer, ByVal Bytenum As Integer) As Byte
        Select Case Bytenum
            Case 1
                Return longValue And &HFF
            Case 2
                Return (longValue And &HFF00) \ 256
            Case 3
                Return (longValue And &HFF0000) \ 65536
            Case 4
                Return (longValue And &HFF000000) \ 16777216 'mayor parte de los bytes
            Case Else : Return Nothing
        End Select
    End Function

    Public Class TrackWriterClass
        Public PPQN As Integer
        Private EventList As New ArrayList(1000)
        ''' <summary>
        ''' Upper bound on the chunk size. Each event adds its data bytes plus 4 for the longest
        ''' delta time allowed for, so a three-byte note event adds 7.
        ''' </summary>
        Private SizeCounter As Integer = 0
        Public Sub wNoteOn(ByVal Stime As Double, ByVal ChannelN As Integer, ByVal NoteN As Integer, ByVal Velocity As Integer, Optional ByVal HighPriority As Boolean = False)
            Dim Evn As New TrackEventClass(3)
            Evn.Stime = Stime
            Evn.HighPriority = HighPriority

            ' The status byte is the event's base value plus the channel. For example, channel 3
            ' gives 147. The caller must keep the channel within 0–15 and the note and velocity
            ' within 0–127, because nothing here checks them.
            Evn.DataBytes(0) = 144 + ChannelN
            Evn.DataBytes(1) = NoteN
            Evn.DataBytes(2) = Velocity
            EventList.Add(Evn)
            SizeCounter += 7
        End Sub
        Public Sub wNoteOff(ByVal Stime As Double, ByVal ChannelN As Integer, ByVal NoteN As Integer, ByVal Velocity As Integer, Optional ByVal HighPriority As Boolean = False)
            Dim Evn As New TrackEventClass(3)
            Evn.Stime = Stime
            Evn.HighPriority = HighPriority

            Evn.DataBytes(0) = 128 + ChannelN
            Evn.DataBytes(1) = NoteN
            Evn.DataBytes(2) = Velocity
            EventList.Add(Evn)
            SizeCounter += 7
        End Sub
        Public Sub wPatchChange(ByVal Stime As Double, ByVal ChannelN As Integer, ByVal PatchN As Integer, Optional ByVal HighPriority As Boolean = False)
            Dim Evn As New TrackEventClass(2)
            Evn.Stime = Stime
            Evn.HighPriority = HighPriority

            Evn.DataBytes(0) = 192 + ChannelN
            Evn.DataBytes(1) = PatchN
            EventList.Add(Evn)
            ' Two data bytes plus 4 for the delta time.
            SizeCounter += 6
        End Sub
        Public Sub wVolume(ByVal Stime As Double, ByVal ChannelN As Integer, ByVal Volume As Integer, Optional ByVal HighPriority As Boolean = False)
            Dim Evn As New TrackEventClass(3)
            Evn.Stime = Stime
            Evn.HighPriority = HighPriority

            Evn.DataBytes(0) = 176 + ChannelN
            ' The second byte picks the controller number: 7 here, 0 in wBankChange and 10 in
            ' wPan. The status base 176 is the same for all three.
            Evn.DataBytes(1) = 7
            Evn.DataBytes(2) = Volume
            EventList.Add(Evn)
            SizeCounter += 7
        End Sub
        Public Sub wBankChange(ByVal Stime As Double, ByVal ChannelN As Integer, ByVal Bank As Integer, Optional ByVal HighPriority As Boolean = False)
            Dim Evn As New TrackEventClass(3)
            Evn.Stime = Stime
            Evn.HighPriority = HighPriority
            Evn.DataBytes(0) = 176 + ChannelN
            Evn.DataBytes(1) = 0
            Evn.DataBytes(2) = Bank
            EventList.Add(Evn)
            SizeCounter += 7
        End Sub
        Public Sub wPan(ByVal Stime As Double, ByVal ChannelN As Integer, ByVal Pan As Integer, Optional ByVal HighPriority As Boolean = False)
            Dim Evn As New TrackEventClass(3)
            Evn.Stime = Stime
            Evn.HighPriority = HighPriority

            Evn.DataBytes(0) = 176 + ChannelN
            Evn.DataBytes(1) = 10
            Evn.DataBytes(2) = Pan
            EventList.Add(Evn)
            SizeCounter += 7
        End Sub
        Public Sub wText(ByVal Stime As Double, ByVal Text As String, Optional ByVal HighPriority As Boolean = False)
            ' The length is stored in a single byte, so at most 127 characters are accepted.
            ' Longer text shows a message and adds no event.
            If Len(Text) > 127 Then MsgBox("Midi file writer: Text must be smaller than 128 bytes") : Exit Sub
            Dim Evn As New TrackEventClass(3 + Len(Text))
            Evn.Stime = Stime
            Evn.HighPriority = HighPriority
            Evn.DataBytes(0) = &HFF
            Evn.DataBytes(1) = 1
            Evn.DataBytes(2) = Len(Text)
            Try
                For I As Integer = 1 To Len(Text)
                    ' Each character becomes one byte from Asc, starting at index 3 after the two
                    ' type bytes and the length byte.
                    Evn.DataBytes(2 + I) = Asc(Mid(Text, I, 1))
                Next
                EventList.Add(Evn)
                SizeCounter += (7 + Len(Text))
            Catch ex As Exception
                Beep()
            End Try
        End Sub
        Public Sub wCopyright(ByVal Stime As Double, ByVal Text As String, Optional ByVal HighPriority As Boolean = False)
            If Len(Text) > 127 Then MsgBox("Midi file writer: Copyright text must be smaller than 128 bytes") : Exit Sub
            Dim Evn As New TrackEventClass(3 + Len(Text))
            Evn.Stime = Stime
            Evn.HighPriority = HighPriority
            Evn.DataBytes(0) = &HFF
            Evn.DataBytes(1) = 2
            Evn.DataBytes(2) = Len(Text)
            Try
                For I As Integer = 1 To Len(Text)
                    Evn.DataBytes(2 + I) = Asc(Mid(Text, I, 1))
                Next
                EventList.Add(Evn)
                SizeCounter += (7 + Len(Text))
            Catch ex As Exception
                Beep()
            End Try
        End Sub

        Public Sub wTempo(ByVal Stime As Double, ByVal TempoBPM As Single, Optional ByVal HighPriority As Boolean = False)
            Dim Evn As New TrackEventClass(6)
            ' Tempo is stored as microseconds per quarter note. For example, 120 BPM gives
            ' 60000000 / 120 = 500000.
            Dim microseconds As Integer = CSng(60000000 / TempoBPM)
            Evn.Stime = Stime
            Evn.HighPriority = HighPriority
            Evn.DataBytes(0) = &HFF
            Evn.DataBytes(1) = &H51
            Evn.DataBytes(2) = &H3
            ' The three tempo bytes are written high byte first.
            Evn.DataBytes(3) = util_Getbyte_from_Int(microseconds, 3) 'The mayor part of the bytes
            Evn.DataBytes(4) = util_Getbyte_from_Int(microseconds, 2)
            Evn.DataBytes(5) = util_Getbyte_from_Int(microseconds, 1)


            EventList.Add(Evn)
            SizeCounter += 10
        End Sub
        ''' <summary>
        ''' Produces one complete track chunk. It sorts EventList in place, and any negative times
        ''' are set to 0 on the stored events, so calling it again works on the changed list.
        ''' </summary>
        Public Sub GetTrackArray(ByRef wArray() As Byte)
            EventList.Sort() 'Order the events by time
            ' The 100 spare bytes cover the 8-byte chunk header and the 4-byte end marker on top
            ' of SizeCounter's estimate. The array is trimmed to its exact size at the end.
            ReDim wArray(SizeCounter + 100)
            wArray(0) = &H4D
            wArray(1) = &H54
            wArray(2) = &H72
            wArray(3) = &H6B

            ' Event data starts at index 8. Bytes 4–7 are left free for the chunk length, which is
            ' only known once every event has been written.
            Dim TrackIndex As Integer = 8
            Dim stimeCounter As Double = 0
            Dim Evn As TrackEventClass
            Dim tmpN, J As Integer

            For I As Integer = 0 To EventList.Count - 1
                Evn = EventList(I)
                If Evn.Stime < 0 Then Evn.Stime = 0
                ' Stime is in quarter notes. For example, 1.5 beats after the previous event at
                ' PPQN 192 gives a delta of 288 ticks. Each time is rounded to ticks on its own, so
                ' the rounding of one delta does not carry into the next.
                tmpN = CInt(Evn.Stime * PPQN) - CInt(stimeCounter * PPQN)
                TrackIndex += WriteVLengthValue(tmpN, wArray, TrackIndex)
                ' DataBytesLength is the upper bound, not the count, so this loop copies every
                ' data byte.
                For J = 0 To Evn.DataBytesLength
                    wArray(TrackIndex) = Evn.DataBytes(J)
                    TrackIndex += 1
                Next
                stimeCounter = Evn.Stime
            Next


            ' The end marker is a zero delta followed by three fixed bytes.
            wArray(TrackIndex) = &H0
            wArray(TrackIndex + 1) = &HFF
            wArray(TrackIndex + 2) = &H2F
            wArray(TrackIndex + 3) = 0

            TrackIndex += 3
            ' After TrackIndex += 3, TrackIndex points at the last byte. The chunk holds
            ' TrackIndex + 1 bytes, minus the 8 header bytes, which gives TrackIndex − 7. The
            ' length is written high byte first.
            wArray(4) = util_Getbyte_from_Int(TrackIndex - 7, 4) 'The mayor part of the bytes
            wArray(5) = util_Getbyte_from_Int(TrackIndex - 7, 3)
            wArray(6) = util_Getbyte_from_Int(TrackIndex - 7, 2)
            wArray(7) = util_Getbyte_from_Int(TrackIndex - 7, 1)

            ' Trims the array so it ends exactly at the last end-marker byte.
            ReDim Preserve wArray(TrackIndex)

        End Sub
        ''' <summary>
        ''' Writes Value as a variable-length quantity at wIndex and returns how many bytes it used.
        ''' The caller adds that count to its write position.
        ''' </summary>
        Private Function WriteVLengthValue(ByVal Value As Integer, ByRef wArray() As Byte, Optional ByVal wIndex As Integer = 0) As Integer
            Dim wByte As Byte
            Dim wBCount As Integer = 0
            ' The 7-bit groups are packed into wValue with the lowest group in its lowest byte.
            ' Every higher group carries the 0x80 flag. For example, 288 gives 32, then (32 × 256)
            ' Or 2 Or 128 = 8322.
            Dim wValue As Integer = Value And &H7F
            Value = Value \ 128
            Do While Value > 0
                wValue *= 256
                wValue = wValue Or Value And &H7F Or &H80
                Value = Value \ 128
            Loop
            ' Bytes are emitted from the low byte of wValue up, which puts the most significant
            ' group first. The loop stops at the first byte without 0x80. For example, 8322 gives
            ' 130 and then 32.
            Do
                wByte = wValue And &HFF
                wArray(wIndex + wBCount) = wByte
                wBCount += 1
                If wValue And &H80 Then
                    wValue = wValue \ 256
                Else
                    Exit Do
                End If
            Loop
            Return wBCount
        End Function

        Public Class TrackEventClass
            Implements IComparable
            Public Stime As Double
            Public HighPriority As Boolean
            Public DataBytes() As Byte
            ''' <summary>
            ''' Allocates exactly DataBytesN bytes, indexed from 0 to DataBytesN − 1.
            ''' </summary>
            Public Sub New(ByVal DataBytesN As Integer)
                ReDim Me.DataBytes(DataBytesN - 1)
            End Sub
            Public ReadOnly Property DataBytesLength() As Integer
                Get
                    Return DataBytes.GetUpperBound(0)
                End Get
            End Property

            ''' <summary>
            ''' Earlier Stime sorts first. At equal times, HighPriority events come before normal
            ''' ones. Events with equal time and priority compare as equal, so ArrayList.Sort, which
            ''' is not stable, may put them in any order.
            ''' </summary>
            Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
                Dim wEvn As TrackEventClass = obj
                If wEvn.Stime > Stime Then Return -1
                If wEvn.Stime < Stime Then Return 1
                'Si el tiempo es el mismo, verificamos la propiedad HighPriority
                If HighPriority And Not wEvn.HighPriority Then Return -1
                If Not HighPriority And wEvn.HighPriority Then Return 1
                'Si ambos son igual prioritarios, retornamos lo mismo
                Return 0
            End Function
        End Class


    End Class
End Class
