' Stand-in for the BASS audio library (bass.dll) and its WMA encoder add-on (basswma.dll), native
' Windows libraries that can't be had here. It plays nothing: BASS_Init only records that the
' library is started, a push stream is a FIFO of the bytes put into it and read back with
' BASS_ChannelGetData, and the "WMA" encoder writes the 16-bit samples it is given into the named
' file as PCM in a RIFF WAVE.
Imports System.IO

Public Class BASSMain
    Private Shared Initialized As Boolean
    Private Shared Streams As New Dictionary(Of Integer, PushStream)
    Private Shared NextHandle As Integer = 1

    Private Class PushStream
        Public BlockAlign As Integer
        Public Data As New List(Of Byte)
    End Class

    Public Shared Function BASS_Init(ByVal device As Integer, ByVal freq As Integer, ByVal flags As Integer, ByVal win As IntPtr) As Boolean
        If Initialized Then Return False
        Initialized = True
        Return True
    End Function
    Public Shared Function BASS_Free() As Boolean
        If Not Initialized Then Return False
        Initialized = False
        Return True
    End Function
    ''' <summary>A 16-bit push stream; returns its handle.</summary>
    Public Shared Function BASS_StreamCreatePush(ByVal freq As Integer, ByVal chans As Integer) As Integer
        SyncLock Streams
            Dim wStream As New PushStream
            wStream.BlockAlign = chans * 2
            Streams.Add(NextHandle, wStream)
            NextHandle += 1
            Return NextHandle - 1
        End SyncLock
    End Function
    Public Shared Function BASS_StreamPutData(ByVal handle As Integer, ByVal buffer() As Short, ByVal length As Integer) As Boolean
        SyncLock Streams
            If Not Streams.ContainsKey(handle) Then Return False
            Dim wBytes(length - 1) As Byte
            System.Buffer.BlockCopy(buffer, 0, wBytes, 0, length)
            Streams(handle).Data.AddRange(wBytes)
            Return True
        End SyncLock
    End Function
    Public Shared Function BASS_StreamFree(ByVal handle As Integer) As Boolean
        SyncLock Streams
            Return Streams.Remove(handle)
        End SyncLock
    End Function
    ''' <summary>Moves up to length bytes (whole sample frames) out of the stream into buffer;
    ''' returns the number of bytes moved, or -1 for an unknown handle.</summary>
    Public Shared Function BASS_ChannelGetData(ByVal handle As Integer, ByVal buffer() As Short, ByVal length As Integer) As Integer
        SyncLock Streams
            If Not Streams.ContainsKey(handle) Then Return -1
            Dim wStream As PushStream = Streams(handle)
            Dim wCount As Integer = Math.Min(Math.Min(length, wStream.Data.Count), buffer.Length * 2)
            wCount -= wCount Mod wStream.BlockAlign
            System.Buffer.BlockCopy(wStream.Data.GetRange(0, wCount).ToArray, 0, buffer, 0, wCount)
            wStream.Data.RemoveRange(0, wCount)
            Return wCount
        End SyncLock
    End Function
End Class

Public Class BASSWMA
    Private Shared Encoders As New Dictionary(Of Integer, Encoder)
    Private Shared NextHandle As Integer = 1

    Private Class Encoder
        Public Writer As BinaryWriter
        Public BlockAlign As Integer
        Public DataSize As Integer
    End Class

    Public Shared Function BASS_WMA_EncodeOpenFile(ByVal freq As Integer, ByVal chans As Integer, ByVal flags As Integer, ByVal bitrate As Integer, ByVal file As String) As Integer
        Dim wEnc As New Encoder
        Try
            wEnc.Writer = New BinaryWriter(New FileStream(file, FileMode.Create, FileAccess.Write))
        Catch ex As Exception
            Return 0
        End Try
        wEnc.BlockAlign = chans * 2
        ' The RIFF and data sizes are written on close.
        With wEnc.Writer
            .Write(Text.Encoding.ASCII.GetBytes("RIFF")) : .Write(0) : .Write(Text.Encoding.ASCII.GetBytes("WAVEfmt "))
            .Write(16) : .Write(CShort(1)) : .Write(CShort(chans)) : .Write(freq) : .Write(freq * wEnc.BlockAlign)
            .Write(CShort(wEnc.BlockAlign)) : .Write(CShort(16))
            .Write(Text.Encoding.ASCII.GetBytes("data")) : .Write(0)
        End With
        SyncLock Encoders
            Encoders.Add(NextHandle, wEnc)
            NextHandle += 1
            Return NextHandle - 1
        End SyncLock
    End Function
    ''' <summary>Appends length bytes of buffer, cut to whole sample frames.</summary>
    Public Shared Function BASS_WMA_EncodeWrite(ByVal handle As Integer, ByVal buffer() As Short, ByVal length As Integer) As Boolean
        If Not Encoders.ContainsKey(handle) Then Return False
        Dim wEnc As Encoder = Encoders(handle)
        Dim wCount As Integer = Math.Min(length, buffer.Length * 2)
        wCount -= wCount Mod wEnc.BlockAlign
        Dim wBytes(wCount - 1) As Byte
        System.Buffer.BlockCopy(buffer, 0, wBytes, 0, wCount)
        wEnc.Writer.Write(wBytes)
        wEnc.DataSize += wCount
        Return True
    End Function
    Public Shared Function BASS_WMA_EncodeClose(ByVal handle As Integer) As Boolean
        If Not Encoders.ContainsKey(handle) Then Return False
        Dim wEnc As Encoder = Encoders(handle)
        Encoders.Remove(handle)
        With wEnc.Writer
            .Seek(4, SeekOrigin.Begin) : .Write(36 + wEnc.DataSize)
            .Seek(40, SeekOrigin.Begin) : .Write(wEnc.DataSize)
            .Close()
        End With
        Return True
    End Function
End Class

Public Class BASSMidiBot
    Public Enum MidiControlParams
        MainVolume = 7
        Pan = 10
    End Enum
End Class
