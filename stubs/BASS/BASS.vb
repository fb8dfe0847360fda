' SKELETON - to be filled in by the audio export work.
Public Class BASSMain
    Public Shared Function BASS_Init(ByVal device As Integer, ByVal freq As Integer, ByVal flags As Integer, ByVal win As IntPtr) As Boolean
        Return True
    End Function
    Public Shared Function BASS_Free() As Boolean
        Return True
    End Function
    Public Shared Function BASS_ChannelGetData(ByVal handle As Integer, ByVal buffer() As Short, ByVal length As Integer) As Integer
    End Function
End Class
Public Class BASSWMA
    Public Shared Function BASS_WMA_EncodeOpenFile(ByVal freq As Integer, ByVal chans As Integer, ByVal flags As Integer, ByVal bitrate As Integer, ByVal file As String) As Integer
    End Function
    Public Shared Function BASS_WMA_EncodeWrite(ByVal handle As Integer, ByVal buffer() As Short, ByVal length As Integer) As Boolean
    End Function
    Public Shared Function BASS_WMA_EncodeClose(ByVal handle As Integer) As Boolean
    End Function
End Class
Public Class BASSMidiBot
    Public Enum MidiControlParams
        MainVolume = 7
        Pan = 10
    End Enum
End Class
