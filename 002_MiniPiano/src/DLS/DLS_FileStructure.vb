Option Explicit On

Namespace DLS


#Region "Articulator (art1) Connection Information"
''' <summary>
''' One articulator connection block, filled whole by ReadData_Structure, so the field order must
''' match the order of the fields in the file's block; Art1_Class also uses Marshal.SizeOf of this
''' structure to work out how many blocks fit in the chunk.
''' </summary>
Public Structure Art1_ConnectionBlock_Struct
    Public usSource As art1_Sources
    Public usControl As art1_Sources
    Public usDestination As art1_Destinations
    Public usTransform As art1_Transforms
    Public lScale As Integer ' not uInt32
    ''' <summary>
    ''' True only when all four enum fields are NONE and lScale is zero at the same time.
    ''' </summary>
    Public Function isEmpty() As Boolean
        If usSource = art1_Sources.CONN_SRC_NONE And usControl = art1_Sources.CONN_SRC_NONE And _
            usDestination = art1_Destinations.CONN_DST_NONE And usTransform = art1_Transforms.CONN_TRN_NONE And _
            lScale = 0 Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Builds five lines separated by CRLF; a field value that matches no enum member gets no name
    ''' from Enum.GetName, so its line shows only the label.
    ''' </summary>
    Overrides Function ToString() As String
        Dim Text As String
        Text = "Source     : " & System.Enum.GetName(usSource.GetType, usSource) & vbCrLf & _
               "Control    : " & System.Enum.GetName(usControl.GetType, usControl) & vbCrLf & _
               "Destination: " & System.Enum.GetName(usDestination.GetType, usDestination) & vbCrLf & _
               "Transform  : " & System.Enum.GetName(usTransform.GetType, usTransform) & vbCrLf & _
               "lScale     : " & lScale
        Return Text
    End Function
End Structure
Public Class Art1_Class
    Public cConnectionBlocks As Integer
    Public Connections() As Art1_ConnectionBlock_Struct   ' First one is dummy.
    ''' <summary>
    ''' Reads the two Int32 header fields, the offset of the first block and the block count, then
    ''' reads the blocks starting at that offset.
    ''' </summary>
    Public Sub New(ByVal f As RiffParserClass, ByVal wI As Integer)
        f.ReadData_SetPosition(wI, 0)
        Dim dataoffset As Integer, q As Integer, t As Object
        f.ReadData_Int32(dataoffset)
        f.ReadData_Int32(cConnectionBlocks)
        Dim blockSize As Integer = Runtime.InteropServices.Marshal.SizeOf(GetType(Art1_ConnectionBlock_Struct))
        ' Long arithmetic stops the subtraction and the count times size product from overflowing
        ' on bad header values.
        Dim available As Long = CLng(f.Chunk(wI).DataSize) - CLng(dataoffset)
        If available < 0 Then available = 0
        If cConnectionBlocks < 0 Then cConnectionBlocks = 0
        ' Limits the count to the blocks that fit in the chunk: with 40 bytes available, 12-byte
        ' blocks and a claimed count of 5, 60 > 40, so the count becomes 40 \ 12 = 3.
        If CLng(cConnectionBlocks) * blockSize > available Then cConnectionBlocks = CInt(available \ blockSize)
        ' ReDim creates cConnectionBlocks + 1 slots, so the loop fills indices 1 to the count; a
        ' read that returns Nothing leaves that slot at its default value.
        ReDim Connections(cConnectionBlocks)
        f.ReadData_SetPosition(wI, dataoffset)
        For q = 1 To cConnectionBlocks
            t = f.ReadData_Structure(GetType(Art1_ConnectionBlock_Struct)) : If t IsNot Nothing Then Connections(q) = CType(t, Art1_ConnectionBlock_Struct)
        Next
    End Sub
End Class
#End Region

Public Class WaveFormatInfo_Class
    Public wFormatTag As Short
    Public wChannels As Short
    Public dwSamplesPerSec As Integer
    Public dwAvgBytesPerSec As Integer
    Public wBlockAlign As Short
    Public wBitsPerSample As Short
    ''' <summary>
    ''' Reads the six format fields in order from the start of the chunk; the parameterless
    ''' constructor leaves them all zero.
    ''' </summary>
    Public Sub New(ByVal f As RiffParserClass, ByVal wIndex As Integer)
        f.ReadData_SetPosition(wIndex, 0)
        f.ReadData_Int16(wFormatTag) : f.ReadData_Int16(wChannels) : f.ReadData_Int32(dwSamplesPerSec)
        f.ReadData_Int32(dwAvgBytesPerSec) : f.ReadData_Int16(wBlockAlign) : f.ReadData_Int16(wBitsPerSample)
    End Sub
    Public Sub New()
    End Sub
End Class

#Region "Wave Information"
Public Class WaveSampleInfo_Class
    Public WaveFormat As WaveFormatInfo_Class
    Public SampleUsageInfo As New SampleUsageInfo_Class
    Public Data() As Short
    Public DataOffset As Integer = -1
    Public Name As String
    Private Handle As Runtime.InteropServices.GCHandle
    Private Locked As Boolean = False

    ''' <summary>
    ''' Matches the loop to the padded Data array built by the constructor. The loop start moves 3
    ''' past the three leading pad samples, then four samples from the loop start are copied past
    ''' the loop end so reads a few samples ahead wrap into the loop. With start 100 and length 50,
    ''' start becomes 103 and Data(153..156) = Data(103..106). Each call shifts the start again, and
    ''' Data must already be loaded.
    ''' </summary>
    Public Sub PrepareDataForInterpolation()
        If SampleUsageInfo IsNot Nothing Then
            If SampleUsageInfo.cSampleLoops Then
                With SampleUsageInfo
                    .ulLoopStart += 3
                    For t As Integer = 0 To 3
                        Data(.ulLoopStart + .ulLoopLength + t) = Data(.ulLoopStart + t)
                    Next
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' Walks the chunks from wI while they stay under the starting chunk; wI is ByRef, so the
    ''' caller resumes after this wave's chunks. A "fmt " chunk must come before "data", because the
    ''' data case reads WaveFormat.
    ''' </summary>
    Public Sub New(ByVal f As RiffParserClass, ByRef wI As Integer, Optional ByVal SkipSampleData As Boolean = False)
        Dim BaseLevel As Integer = wI
        Do While f.ValidChunk(wI) And f.IsParent(wI, BaseLevel)
            With f.Chunk(wI)
                Select Case .ID
                    Case "fmt "
                        WaveFormat = New WaveFormatInfo_Class(f, wI)
                    Case "wsmp"
                        SampleUsageInfo = New SampleUsageInfo_Class(f, wI)
                    Case "data"
                        ' The offset is stored even when the samples are skipped or the format is
                        ' not PCM; it stays -1 if there is no data chunk.
                        DataOffset = .DataOffset
                        If WaveFormat.wFormatTag = 1 Then ' PCM
                            If WaveFormat.wBitsPerSample = 16 And Not SkipSampleData Then ' 16 bits per sample
                                ' DataSize \ 2 is the upper bound, so 200 bytes give 101 slots,
                                ' indices 0 to 100.
                                ReDim Data(.DataSize \ 2)
                                f.ReadAllChunkData_ToInt16Array(wI, Data, -10000)
                                Dim HiIndex As Integer = Data.GetUpperBound(0)
                                ' With HiIndex 100, Data2 runs from 0 to 108: three zero pad
                                ' samples, the samples at 3 to 103, then five free slots that
                                ' PrepareDataForInterpolation writes into.
                                Dim Data2(HiIndex + 8) As Short
                                For t As Integer = 0 To HiIndex
                                    Data2(t + 3) = Data(t)
                                Next
                                Data = Data2
                            End If
                        End If
                    Case "INAM"
                        ' The read length leaves out the last byte of the chunk.
                        f.ReadAllChunkData_ToString(wI, Name, .DataSize - 1)
                End Select
                wI += 1
            End With
        Loop
    End Sub
    ''' <summary>
    ''' Pins the array Data refers to at this moment so its address stays fixed; Locked stops a
    ''' second handle from being allocated.
    ''' </summary>
    Public Sub Lock()
        If Not Locked Then
            Handle = System.Runtime.InteropServices.GCHandle.Alloc(Data, Runtime.InteropServices.GCHandleType.Pinned)
            Locked = True
        End If
    End Sub
End Class

Public Class SampleUsageInfo_Class
    Public usUnityNote As Short
    Public sFineTune As Short
    Public lAttenuation As Integer
    Public fulOptions As Integer
    Public cSampleLoops As Integer = 0
    Public ulLoopStart As Integer 'uint
    Public ulLoopLength As Integer  'uint
    ''' <summary>
    ''' The first Int32 is the header size, used as the offset of the loop records. Loop data is
    ''' read only when there is exactly one loop: two Int32 fields are skipped, then loop start and
    ''' loop length.
    ''' </summary>
    Sub New(ByVal f As RiffParserClass, ByVal wIndex As Integer)
        f.ReadData_SetPosition(wIndex, 0)
        Dim dataoffset As Integer
        f.ReadData_Int32(dataoffset)
        f.ReadData_Int16(usUnityNote)
        f.ReadData_Int16(sFineTune)
        f.ReadData_Int32(lAttenuation)
        f.ReadData_Int32(fulOptions)
        f.ReadData_Int32(cSampleLoops)
        If cSampleLoops = 1 Then 'We Need the Infos of this kind
            f.ReadData_SetPosition(wIndex, dataoffset)
            f.ReadData_Int32(Nothing)
            f.ReadData_Int32(Nothing)
            f.ReadData_Int32(ulLoopStart)
            f.ReadData_Int32(ulLoopLength)
        End If
    End Sub
    ''' <summary>
    ''' Default with no loops and unity note 60.
    ''' </summary>
    Sub New()
        usUnityNote = 60
    End Sub
End Class
#End Region

Public Class DLS_Instrument_REGION
    Public art1 As Art1_Class
    Public RangeKey As RangeStruct
    Public RangeVelocity As RangeStruct
    Public KeyGroup As Short
    Public SampleUsageInfo As SampleUsageInfo_Class
    Public Sample_fusOptions As Short
    Public Sample_usPhaseGroup As Short
    Public Sample_ulChannel As UInteger
    Public Sample_ulTableIndex As Integer
    Public SampleOBJ As WaveSampleInfo_Class

    ''' <summary>
    ''' Reads the region's child chunks the same way the wave constructor does, moving the caller's
    ''' wI forward. A wsmp chunk here fills the region's own SampleUsageInfo, separate from the one
    ''' on the wave.
    ''' </summary>
    Public Sub New(ByVal f As RiffParserClass, ByRef wI As Integer)
        Dim BaseLevel As Integer = wI
        Do While f.ValidChunk(wI) And f.IsParent(wI, BaseLevel)
            With f.Chunk(wI)
                Select Case .ID
#Region "Articulation"
                    Case "art1"
                        art1 = New Art1_Class(f, wI)
#End Region
                    Case "wlnk"
                        With f
                            .ReadData_SetPosition(wI, 0)
                            .ReadData_Int16(Sample_fusOptions)
                            .ReadData_Int16(Sample_usPhaseGroup)
                            Dim TMPChannel As Integer
                            .ReadData_Int32(TMPChannel)
                            .ReadData_Int32(Sample_ulTableIndex)
                            ' The channel is read as a signed Int32 and mapped to its unsigned
                            ' value, so -1 becomes 4294967295.
                            If TMPChannel < 0 Then
                                Sample_ulChannel = CUInt(4294967296.0 + TMPChannel)
                            Else
                                Sample_ulChannel = CUInt(TMPChannel)
                            End If
                        End With
                    Case "rgnh" ' Regions Header
                        With f
                            .ReadData_SetPosition(wI, 0)
                            .ReadData_Int16(RangeKey.Low)
                            .ReadData_Int16(RangeKey.High)
                            .ReadData_Int16(RangeVelocity.Low)
                            .ReadData_Int16(RangeVelocity.High)
                            ' Skips one Int16 between the velocity range and the key group.
                            .ReadData_Int16(Nothing)
                            .ReadData_Int16(KeyGroup)
                        End With
                    Case "wsmp"
                        SampleUsageInfo = New SampleUsageInfo_Class(f, wI)
                End Select
                wI += 1
            End With
        Loop
    End Sub
End Class
End Namespace
