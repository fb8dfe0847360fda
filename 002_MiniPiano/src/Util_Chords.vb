''' <summary>
''' Holds the twelve note names and the chord definitions. Get_SingleNote_Caption picks the sharp or
''' flat spelling according to SingleNote_Mode, and Util_GetNoteN_From_Caption maps either spelling
''' back to its index. Util_InitChordTypeList parses the init strings into Global_ChordType and has
''' to run before that array is read.
''' </summary>
Module Util_Chords
    ''' <summary>
    ''' The index is the semitone count from C; enharmonic pairs list the sharp first and the flat
    ''' second, matching the enum values.
    ''' </summary>
    Public Global_Notes() As String = {"C", "C#/Db", "D", "D#/Eb", "E", _
        "F", "F#/Gb", "G", "G#/Ab", "A", "A#/Bb", "B"}
    ''' <summary>
    ''' Each entry has the form "Title: Suffix: intervals"; Major's suffix is empty.
    ''' </summary>
    Private Init_ChordTypeList() As String = {"Major: : 0, 4, 7", _
        "Minor: m :0, 3, 7", "Diminished: ° : 0, 3, 6"}
    ''' <summary>
    ''' Only the first three slots are filled by the init list; the rest keep empty fields.
    ''' </summary>
    Public Global_ChordType(30) As ChordType_Struct
    Public SingleNote_Mode As SingleNote_Mode_ENUM = SingleNote_Mode_ENUM.Sharp

    Public Enum SingleNote_Mode_ENUM
        Sharp = 0
        Flat = 1
    End Enum
    ''' <summary>
    ''' Returns the caption of the single note
    ''' </summary>
    Public Function Get_SingleNote_Caption(ByVal NoteN As Integer) As String
        Dim wResult As String = Global_Notes(NoteN)
        If InStr(wResult, "/") > 0 Then
            Dim wNotesPar() As String = Split(wResult, "/")
            ' NoteN 1 in Flat mode returns "Db". A NoteN outside 0–11 throws at the lookup above.
            Return wNotesPar(SingleNote_Mode)
        End If
        Return wResult
    End Function
    Sub Util_InitChordTypeList()
        '--Read Init list and put in ChordType array
        Dim wCnt As Integer = 0
        '--Init list    Major: : 
        For Each WS As String In Init_ChordTypeList
            Dim wTitleAndSuffixAndNotes() As String = _
               Split(WS, ":")
            Global_ChordType(wCnt).Title = Trim(wTitleAndSuffixAndNotes(0))
            Global_ChordType(wCnt).Suffix = Trim(wTitleAndSuffixAndNotes(1))
            Dim wNotesPar() As String = Split(wTitleAndSuffixAndNotes(2), ",")
            ReDim Global_ChordType(wCnt).Notes(wNotesPar.GetUpperBound(0))
            Dim n As Integer
            For n = 0 To wNotesPar.GetUpperBound(0)
                ' CInt accepts the spaces left by splitting on ", ", so Minor gets Notes {0, 3,
                ' 7}.
                Global_ChordType(wCnt).Notes(n) = CInt(wNotesPar(n))
            Next n
            wCnt += 1
        Next WS
    End Sub
    Function Util_GetNoteN_From_Caption(ByVal NoteCaption As String) As Integer
        'Returns the noten or -1 in case of errror
        'Will accept upper and lower case captions
        Dim wNoteParts() As String = Split(LCase(NoteCaption), "/")
        Dim wCnt, wCnt1 As Integer
        For wCnt = 0 To Global_Notes.GetUpperBound(0)
            Dim wCaptionParts() As String = Split(LCase(Global_Notes(wCnt)), "/")
            For wCnt1 = 0 To wNoteParts.GetUpperBound(0)
                Dim wCnt2 As Integer
                For wCnt2 = 0 To wCaptionParts.GetUpperBound(0)
                    If Trim(wNoteParts(wCnt1)) = Trim(wCaptionParts(wCnt2)) Then
                        Return wCnt
                    End If
                Next wCnt2
            Next wCnt1
        Next wCnt
        Return -1
    End Function
    Public Structure ChordType_Struct
        '--example (Minor chord)  Title=Minor, Suffix=m, Notes=0,3,7 (differences between the notes on the chord
        Dim Title As String
        Dim Suffix As String
        Dim Notes() As Integer
    End Structure
End Module
