' Holds a keyboard preset written as tagged text and turns it into a 256-entry table mapping key
' numbers to note events. The name, text and chord flag can be changed only until Lock is called.
' Lock parses the text once, after which every setter throws ObjectLockedException. Before Lock,
' GetKeyEvent returns Nothing for every index.
Option Strict On
Option Explicit On


Public Class KeyboardPresetClass
    ''' <summary>
    ''' Indexed by key number, and keys that no keymap mentions stay Nothing.
    ''' </summary>
    Private KeyEvents(255) As Object
    Private wPresetString As String
    Private wPresetName As String
    Private wAllowsChords As Boolean
    Private Locked As Boolean
    Public Sub Lock()
        ' A second Lock call does nothing, so the text is parsed only once.
        If Not Me.Locked Then
            Me.Locked = True
            Me.GenerateKeyEvents()
        End If
    End Sub

    Public Function GetKeyEvent(ByVal Index As Integer) As Object
        Return Me.KeyEvents(Index)
    End Function

    ''' <summary>
    ''' Scans each "&lt;" up to the next "&gt;" to read a tag name. An opening tag pushes the
    ''' position just after its "&gt;". A closing tag pops that position and takes the text up to
    ''' its own "&lt;" as the content.
    ''' </summary>
    Private Sub GenerateKeyEvents()
        Dim curMidiStartNote As Integer
        Dim tmpS As String
        Dim i As Integer
        Dim curI As Integer
        Dim endI As Integer
        Dim contentStart As Integer
        Dim contentStarts As New Stack

        i = InStr(wPresetString, "<")
        Do While i > 0
            ' If no ">" follows, endI is 0 and the negative length passed to Mid throws.
            endI = InStr(i, wPresetString, ">")
            tmpS = Mid(wPresetString, i + 1, endI - i - 1)
            tmpS = Trim(tmpS)
            ' Any "/" makes the tag a closing tag, and every slash is removed before the name is
            ' compared.
            If InStr(tmpS, "/") > 0 Then
                'end of an item
                tmpS = Replace(tmpS, "/", "")
                Select Case LCase(tmpS)
                    Case LCase("row") : 'siamo a fine riga
                    Case LCase("startmidinote")
                        'punitno di inizio
                        contentStart = CInt(contentStarts.Pop)
                        ' The content must convert to an integer, or CInt throws.
                        curMidiStartNote = CInt(Trim(Mid(wPresetString, contentStart, i - contentStart)))
                    Case LCase("keymap")
                        Dim tmpA() As String
                        Dim tmpStr As String
                        Dim chEventN As ChEvent_Note_Class
                        contentStart = CInt(contentStarts.Pop)
                        ' Splitting on single spaces leaves empty cells for repeated spaces, and
                        ' IsNumeric skips them. With startmidinote 60 and keymap "65 87 68", keys
                        ' 65, 87 and 68 get notes 60, 61 and 62.
                        tmpA = Split(Trim(Mid(wPresetString, contentStart, i - contentStart)), " ")
                        'assegnamo un channel event per ogni cella
                        For Each tmpStr In tmpA
                            If IsNumeric(Trim(tmpStr)) Then
                                chEventN = New ChEvent_Note_Class
                                chEventN.NoteN = curMidiStartNote
                                chEventN.Volume = 100
                                ' A key number above 255 throws, and a key listed twice keeps its
                                ' last note.
                                Me.KeyEvents(CInt(Trim(tmpStr))) = chEventN
                                ' The counter carries on into any later keymap unless a new
                                ' startmidinote resets it.
                                curMidiStartNote += 1
                            End If
                        Next
                End Select

            Else
                'item start
                contentStarts.Push(endI + 1)
                Select Case LCase(tmpS)
                    Case LCase("row") : 'siamo a inizio riga
                    Case LCase("startmidinote")
                        'punitno di inizio
                    Case LCase("keymap")
                        'mappatura dei tasti
                End Select
            End If


            ' The search resumes just after the current "<", reaching every tag in order.
            i = InStr(i + 1, wPresetString, "<")
        Loop

    End Sub

    Public Property PresetString() As String
        Get
            Return Me.wPresetString
        End Get
        Set(ByVal Value As String)
            If Me.Locked Then
                Throw New ObjectLockedException
            Else
                Me.wPresetString = Value
            End If
        End Set
    End Property

    Public Property PresetName() As String
        Get
            Return Me.wPresetName
        End Get
        Set(ByVal Value As String)
            If Me.Locked Then
                Throw New ObjectLockedException
            Else
                Me.wPresetName = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' The value is only stored, and the parser does not read it.
    ''' </summary>
    Public Property AllowsChords() As Boolean
        Get
            Return Me.wAllowsChords
        End Get
        Set(ByVal Value As Boolean)
            If Me.Locked Then
                Throw New ObjectLockedException
            Else
                Me.wAllowsChords = Value
            End If
        End Set
    End Property
End Class
