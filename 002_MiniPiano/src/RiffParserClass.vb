' Loads a whole RIFF file into a pinned byte array and walks its chunk tree, recording each
' chunk's four-character ID, sizes, data offset, nesting depth and containing chunk in a growable
' list. OpenFile must run first: it pins the bytes, sets DataPtr and resets the lists. ParseFile
' then fills the list using the FilePos cursor and a stack of open RIFF/LIST containers. Callers
' then find chunks by index or FindChunk and read data whole-chunk or through the separate
' ReadDataPostion cursor. They may overwrite Int16 data in memory, write it out with SaveFile and
' release the pin with CloseFile.
Option Explicit On
Option Strict On
Imports System.Runtime.InteropServices

Public Class RiffParserClass
    Private ff As Integer = -1
    ''' <summary>
    ''' Cursor used only by the ReadData_* functions; set it with ReadData_SetPosition, and each
    ''' successful read advances it by the bytes consumed.
    ''' </summary>
    Private ReadDataPostion As Long = 1
    Private FileData() As Byte
    Private FileOpened As Boolean = False
    ''' <summary>
    ''' Address of the first byte of FileData, valid only while gh keeps the array pinned; every
    ''' pointer read and write is this base plus a byte offset.
    ''' </summary>
    Private DataPtr As IntPtr
    Private gh As GCHandle
    ''' <summary>
    ''' Parse cursor used by ParseFile and the util_ReadFile_* helpers, independent of
    ''' ReadDataPostion.
    ''' </summary>
    Private FilePos As Long = 0
    Private FileLength As Integer = 0
    '-------------------
    Private ChunkList() As ChunkStruct
    ''' <summary>
    ''' Index of the last used ChunkList entry, -1 when empty; the array itself keeps spare capacity
    ''' beyond it.
    ''' </summary>
    Private ChunkC As Integer
    ''' <summary>
    ''' Stack of RIFF/LIST containers still open at the current parse position; OrderI is the top
    ''' index, -1 when empty.
    ''' </summary>
    Private OrderList() As OrderStruct
    Private OrderI As Integer
    '--------------------------------------------
    Private Structure ChunkStruct
        Dim ID As String
        Dim ExtraData As String
        Dim DataSize As Integer
        Dim AlignedDataSize As Integer
        ''' <summary>
        ''' Offset just past the 8-byte header; for RIFF and LIST this is where the 4-byte type
        ''' string sits, so that string counts inside DataSize.
        ''' </summary>
        Dim Data_FilePos As Integer
        ''' <summary>
        ''' Stack top at the time the chunk was read, so top-level chunks get -1 and direct children
        ''' of the first RIFF get 0.
        ''' </summary>
        Dim order As Integer
        ''' <summary>
        ''' Index of the innermost enclosing RIFF/LIST chunk, or -1 at top level.
        ''' </summary>
        Dim OwnerChunkI As Integer
    End Structure
    Private Structure OrderStruct
        Dim ChunkI As Integer
        Dim EndPos As Long
    End Structure
    '------------------------------------------
    Class ChunkInfoCLASS
        Public ID As String
        Public ExtraId As String
        Public OwnerChunkIndex As Integer
        Public DataSize As Integer
        Public OrderN As Integer
        Public DataOffset As Integer

    End Class
    ''' <summary>
    ''' Any exception, such as an index past the array's allocated bounds, yields Nothing; an index
    ''' past ChunkC but inside spare capacity returns empty default fields.
    ''' </summary>
    Default Public ReadOnly Property Chunk(ByVal Index As Integer) As ChunkInfoCLASS
        Get
            Try
                Dim value As New ChunkInfoCLASS
                value.ID = ChunkList(Index).ID
                value.ExtraId = ChunkList(Index).ExtraData
                value.OwnerChunkIndex = ChunkList(Index).OwnerChunkI
                value.DataSize = ChunkList(Index).DataSize
                value.OrderN = ChunkList(Index).order
                value.DataOffset = ChunkList(Index).Data_FilePos
                Return value
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Returns the index of the last chunk, not the count: three parsed chunks give 2, none gives
    ''' -1.
    ''' </summary>
    ReadOnly Property TotalChunks() As Integer
        Get
            Return ChunkC
        End Get
    End Property
    '-------------
    Private Sub InitData()
        ' Both arrays start with 101 slots and grow on demand in AddNewChunk and INC_OrderI.
        ReDim ChunkList(100)
        ReDim OrderList(100)
        ChunkC = -1
        OrderI = -1
    End Sub
    '-----------------------
    Function OpenFile(ByVal Filename As String) As Boolean
        If FileOpened Then Return False
        Try
            FileData = My.Computer.FileSystem.ReadAllBytes(Filename)
            ' Files of 8 bytes or fewer are refused before pinning, so FileOpened stays False.
            If UBound(FileData) < 8 Then Return False

            ' Pinning stops the garbage collector moving the array, which keeps DataPtr valid for
            ' all later pointer arithmetic.
            gh = GCHandle.Alloc(FileData, GCHandleType.Pinned)
            DataPtr = gh.AddrOfPinnedObject
            FileLength = FileData.Length
            FileOpened = True
        Catch ex As Exception
            Return False
        End Try
        InitData()

        Return True
    End Function

    '--------------
    Sub CloseFile()
        If ff <> -1 Then FileClose(ff)
        ' Releasing the pin makes DataPtr unsafe to use until OpenFile pins a new array.
        If gh.IsAllocated Then gh.Free()
        FileOpened = False
    End Sub
    '-----------------
    Sub ParseFile()
        Dim ci As Integer
        Dim Spos As Long
        Dim NewPos As Long

        FilePos = 0

        Do While FilePos < FileLength
            Spos = FilePos

            ' Pops every container whose data ends at or before the current position, so the next
            ' chunk gets the right owner and depth.
            Do While Spos < FileLength
                If OrderI <> -1 Then
                    If Spos >= OrderList(OrderI).EndPos Then
                        OrderI = OrderI - 1
                    Else
                        Exit Do
                    End If
                Else
                    Exit Do
                End If
            Loop

            ci = ReadNextChunk()

            If ci = -1 Then
                Exit Do
            ElseIf ci = 0 And ChunkList(ci).ID <> "RIFF" Then
                Exit Do
            Else


                If OrderI <> -1 Then
                    ChunkList(ci).OwnerChunkI = OrderList(OrderI).ChunkI
                Else
                    ChunkList(ci).OwnerChunkI = -1
                End If

                Select Case ChunkList(ci).ID
                    Case "RIFF"
                        ' The "1234" placeholder only sets the length, so exactly 4 bytes (the
                        ' form or list type) are read, leaving FilePos at the first child chunk.
                        ChunkList(ci).ExtraData = "1234"
                        util_ReadFile_ToString(ChunkList(ci).ExtraData)
                        Call INC_OrderI()
                        OrderList(OrderI).ChunkI = ci
                        ' Example: RIFF at offset 0 with size 1000 has Data_FilePos 8, so its
                        ' children end at 1008; the cursor continues at 12 after the type.
                        OrderList(OrderI).EndPos = CLng(ChunkList(ci).Data_FilePos) + ChunkList(ci).AlignedDataSize
                    Case "LIST"
                        ChunkList(ci).ExtraData = "1234"
                        util_ReadFile_ToString(ChunkList(ci).ExtraData)
                        Call INC_OrderI()
                        OrderList(OrderI).ChunkI = ci
                        OrderList(OrderI).EndPos = CLng(ChunkList(ci).Data_FilePos) + ChunkList(ci).AlignedDataSize
                    Case Else

                        ' Leaf chunks are skipped whole: "fmt " with data at 20 and size 16 moves
                        ' the cursor to 36.
                        NewPos = CLng(ChunkList(ci).Data_FilePos) + ChunkList(ci).AlignedDataSize
                        FilePos = NewPos
                End Select

            End If

        Loop

    End Sub
    '-----------------------------------
    Sub Print_ParsedData(ByVal OutFileName As String, ByVal OrderPrintMode As Integer)
        Dim fnum As Integer = FreeFile()

        ' Text is written via the VB file-number API; the argumentless FileClose at the end closes
        ' every file opened that way.
        FileOpen(fnum, OutFileName, OpenMode.Output)
        Dim LS As String
        Dim Depth As Integer
        For i As Integer = 0 To ChunkC
            ' Depth is order + 1, so a top-level RIFF prints at depth 0 and its children at 1,
            ' indented four spaces per level in mode 0.
            Depth = ChunkList(i).order + 1
            If OrderPrintMode = 0 Then
                LS = Space(Depth * 4)
            Else
                LS = CStr(Depth) + " "
            End If

            Select Case ChunkList(i).ID
                Case "RIFF", "LIST"
                    PrintLine(fnum, LS + ChunkList(i).ID + "   '" + ChunkList(i).ExtraData + "' ")
                Case Else
                    PrintLine(fnum, LS + "<" + ChunkList(i).ID + ">")
            End Select

        Next
        FileClose()
    End Sub
    '------------------
    Private Function ReadNextChunk() As Integer
        Dim ldata As String
        Dim dataSize As Integer
        Dim ChunkI As Integer

        ' The placeholder's length makes util_ReadFile_ToString read 4 ID bytes; a short read at
        ' end of file is caught by the size read that follows.
        ldata = "1234"
        On Error GoTo Err
        util_ReadFile_ToString(ldata)
        If Not util_ReadFile_ToInt(dataSize) Then Return -1
        ' Sizes of 2^31 or more read back negative and end the parse.
        If dataSize < 0 Then Return -1
        ChunkI = AddNewChunk()
        ChunkList(ChunkI).ID = ldata
        ChunkList(ChunkI).DataSize = dataSize
        ChunkList(ChunkI).AlignedDataSize = dataSize
        ' RIFF pads odd-sized data with one byte, so a size of 5 occupies 6 bytes in the file.
        If (dataSize Mod 2) <> 0 Then ChunkList(ChunkI).AlignedDataSize = dataSize + 1
        ChunkList(ChunkI).order = OrderI
        ChunkList(ChunkI).Data_FilePos = CInt(FilePos)
        Return ChunkI
Err:
        Return -1
    End Function
    Private Sub INC_OrderI()
        OrderI = OrderI + 1
        If OrderI > UBound(OrderList) Then
            ' Grows by 100 slots past the new top while keeping existing entries.
            ReDim Preserve OrderList(OrderI + 100)
        End If
    End Sub

    Private Function AddNewChunk() As Integer
        ChunkC = ChunkC + 1
        If ChunkC > UBound(ChunkList) Then
            ReDim Preserve ChunkList(ChunkC + 100)
        End If
        Return ChunkC
    End Function

    '--------------
    Public Function FindChunk(ByVal StartI As Integer, ByVal ID As String, Optional ByVal ExtraId As String = "", Optional ByVal ParentChunkI As Integer = -10) As Integer
        Dim I As Integer
        Dim Sid As String

        ' Only the first four characters of ID are compared, matching the 4-byte IDs stored by the
        ' parser.
        Sid = Left(ID, 4)
        For I = StartI To ChunkC
            If ChunkList(I).ID = Sid Then
                If ExtraId = "" Or ChunkList(I).ExtraData = ExtraId Then
                    ' -10 means no parent filter; otherwise the chunk must be ParentChunkI itself
                    ' or nested anywhere below it.
                    If ParentChunkI <> -10 Then
                        If IsParent(I, ParentChunkI) Then Return I
                    Else
                        Return I
                    End If
                End If
            End If
        Next
        Return -1
    End Function
    '--------------
    Function IsParent(ByVal ChunkI As Integer, ByVal ParentI As Integer) As Boolean
        If ChunkI <> ParentI Then
            ' Walks the owner chain upward until it meets ParentI or reaches a top-level chunk.
            Do While ChunkList(ChunkI).OwnerChunkI <> -1
                If ChunkList(ChunkI).OwnerChunkI = ParentI Then Return True
                ChunkI = ChunkList(ChunkI).OwnerChunkI
            Loop
            Return False
        Else
            'same chunk
            Return True
        End If
    End Function
    '----------------
    Function ValidChunk(ByVal Index As Integer) As Boolean
        If (Index <= ChunkC) And (Index >= 0) Then Return True
        Return False
    End Function
    '------------------
    Function GetChunkInfo(ByVal index As Integer, ByRef ID As String, ByRef ExtraId As String, ByRef OwnerChunkI As Integer, ByRef DataSize As Integer) As Boolean
        ' Only an index outside the array's allocated bounds throws and gives False; the ByRef
        ' outputs are left unchanged in that case.
        Try
            ID = ChunkList(index).ID
            ExtraId = ChunkList(index).ExtraData
            OwnerChunkI = ChunkList(index).OwnerChunkI
            DataSize = ChunkList(index).DataSize
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    '---------
    Function GetChunkDataPos(ByVal index As Integer) As Integer
        Return ChunkList(index).Data_FilePos
    End Function
    '----------------------
    Sub ReadAllChunkData_ToString(ByVal ChunkI As Integer, ByRef WString As String, Optional ByVal DataSize As Integer = -10000)
        Dim LPtr As IntPtr
        ' -10000 means use the chunk's own DataSize; bytes are decoded as ANSI and WString stays
        ' unchanged when the range is invalid.
        If DataSize = -10000 Then DataSize = ChunkList(ChunkI).DataSize
        If DataSize <= 0 Then Exit Sub
        If Not DataRangeValid(ChunkList(ChunkI).Data_FilePos, DataSize) Then Exit Sub
        LPtr = New IntPtr(DataPtr.ToInt64 + ChunkList(ChunkI).Data_FilePos)
        WString = Marshal.PtrToStringAnsi(LPtr, DataSize)
    End Sub
    '----------------------
    Sub ReadAllChunkData_ToInt16Array(ByVal ChunkI As Integer, ByRef wArray() As Int16, Optional ByVal DataSizeBytes As Integer = -10000)
        Dim LPtr As IntPtr
        If DataSizeBytes = -10000 Then DataSizeBytes = ChunkList(ChunkI).DataSize
        If DataSizeBytes <= 0 Then Exit Sub
        ' Only whole Int16 values are moved: 7 bytes copy 3 values and the odd byte is ignored.
        ' wArray must already hold at least that many elements.
        If Not DataRangeValid(ChunkList(ChunkI).Data_FilePos, CLng(DataSizeBytes \ 2) * 2) Then Exit Sub
        LPtr = New IntPtr(DataPtr.ToInt64 + ChunkList(ChunkI).Data_FilePos)
        Marshal.Copy(LPtr, wArray, 0, DataSizeBytes \ 2)
    End Sub
    '----------------------
    Sub Write_Int16ArrayToChunk(ByVal ChunkI As Integer, ByRef wArray() As Int16, Optional ByVal DataSizeBytes As Integer = -10000)
        Dim LPtr As IntPtr
        If DataSizeBytes = -10000 Then DataSizeBytes = ChunkList(ChunkI).DataSize
        If DataSizeBytes <= 0 Then Exit Sub
        If Not DataRangeValid(ChunkList(ChunkI).Data_FilePos, CLng(DataSizeBytes \ 2) * 2) Then Exit Sub
        LPtr = New IntPtr(DataPtr.ToInt64 + ChunkList(ChunkI).Data_FilePos)
        ' Writes into the pinned FileData in memory only; the file changes only when SaveFile is
        ' called.
        Marshal.Copy(wArray, 0, LPtr, DataSizeBytes \ 2)
    End Sub
    '----------------------
    Sub SaveFile(ByVal Filename As String)
        ' Writes the whole in-memory buffer, including any edits from Write_Int16ArrayToChunk.
        My.Computer.FileSystem.WriteAllBytes(Filename, FileData, False)
    End Sub
    '---------------
    Function ReadData_SetPosition(ByVal ChunkI As Integer, Optional ByVal Offset As Integer = 0) As Boolean
        If ValidChunk(ChunkI) Then
            ' Offset is not checked here; each ReadData_* call checks its own range before
            ' reading.
            ReadDataPostion = ChunkList(ChunkI).Data_FilePos + Offset
            Return True
        Else
            Return False
        End If
    End Function
    '-------------------------
    Function ReadData_Int32(ByRef Value As Int32) As Boolean
        Dim LPtr As IntPtr
        Try
            If Not DataRangeValid(ReadDataPostion, 4) Then Return False
            LPtr = New IntPtr(DataPtr.ToInt64 + ReadDataPostion)
            Value = Marshal.ReadInt32(LPtr, 0)
            ' The cursor moves only after a successful read, so a failed read leaves it where it
            ' was.
            ReadDataPostion += Marshal.SizeOf(Value)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    '----------------------
    Function ReadData_Structure(ByVal structureType As Type) As Object
        Dim Spt As IntPtr
        Try
            If Not DataRangeValid(ReadDataPostion, Marshal.SizeOf(structureType)) Then Return Nothing
            Spt = New IntPtr(DataPtr.ToInt64 + ReadDataPostion)
            ' The cursor advances before conversion, so an exception from PtrToStructure still
            ' leaves it past the structure.
            ReadDataPostion += Marshal.SizeOf(structureType)
            Return Marshal.PtrToStructure(Spt, structureType)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    Function ReadData_Int32Array(ByRef wArray() As Int32, Optional ByVal CopySize As Integer = -1) As Boolean
        Dim LPtr As IntPtr
        Try
            LPtr = New IntPtr(DataPtr.ToInt64 + ReadDataPostion)
            ' With CopySize -1 the whole array is filled, e.g. a 10-element array reads 40 bytes.
            If CopySize = -1 Then CopySize = UBound(wArray) + 1
            If Not DataRangeValid(ReadDataPostion, CLng(CopySize) * 4) Then Return False
            Marshal.Copy(LPtr, wArray, 0, CopySize)
            ReadDataPostion += (CopySize * 4)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    '-----------------------
    Function ReadData_Int16(ByRef Value As Int16) As Boolean
        Dim LPtr As IntPtr
        Try
            If Not DataRangeValid(ReadDataPostion, 2) Then Return False
            LPtr = New IntPtr(DataPtr.ToInt64 + ReadDataPostion)
            Value = Marshal.ReadInt16(LPtr, 0)
            ReadDataPostion += Marshal.SizeOf(Value)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    '--------------
    Private Function DataRangeValid(ByVal Position As Long, ByVal Size As Long) As Boolean
        If FileData Is Nothing Then Return False
        ' Long arithmetic keeps Position + Size from overflowing before the comparison with the
        ' array length.
        Return Position >= 0 AndAlso Size >= 0 AndAlso Position + Size <= FileData.LongLength
    End Function
    Private Function util_ReadFile_ToString(ByRef wString As String) As Boolean
        Dim ll As Integer
        Dim Lpt As IntPtr
        ' The incoming string's length sets how many bytes to read; the read is cut short at end
        ' of file, and nothing left returns False with the string unchanged.
        ll = Len(wString)
        If FilePos < 0 Then Return False

        If (FilePos + ll) > FileLength Then
            ll = CInt(FileLength - FilePos)
        End If

        If ll > 0 Then
            Lpt = New IntPtr(DataPtr.ToInt64 + FilePos)
            wString = Marshal.PtrToStringAnsi(Lpt, ll)
            FilePos += ll
            Return True
        End If
        Return False
    End Function
    Private Function util_ReadFile_ToInt(ByRef wInt As Integer) As Boolean
        Dim ll As Integer
        Dim Lpt As IntPtr
        ll = 4 ' very important.  sizeof(int)

        If FilePos < 0 OrElse (FilePos + ll) > FileLength Then
            Return False
        End If
        Lpt = New IntPtr(DataPtr.ToInt64 + FilePos)
        ' Reads the 4 bytes in the machine's native byte order and fails without moving FilePos if
        ' fewer than 4 remain.
        wInt = Marshal.ReadInt32(Lpt, 0)
        FilePos += ll
        Return True
    End Function

End Class
