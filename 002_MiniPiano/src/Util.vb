''' <summary>
''' Shared helpers for XML round-trips, placeholder path expansion, time captions and file-name
''' cleanup, plus three small classes. The XML helpers supply the document shell and root element,
''' and ChannelClass or ChannelEventsClass writes or reads the content inside it. Util_TagSplitter
''' splits a control's Tag into up to five parts, and Util_ControlArrayClass uses it to index the
''' Buttons and Labels whose Tag reads "name:index". Util_EventRaiserClass lets any caller fire a
''' parameterless event on demand.
''' </summary>
Class Util_Class
    ''' <summary>
    ''' Generate an XML string from the current object
    ''' </summary>
    ''' <param name="RootElementName">The Root element of the XML string</param>
    Public Shared Function GetXMLString_FromOBJ(ByVal wOBJ As Object, _
            ByVal RootElementName As String) As String
        ' XML is built in memory; the object writes its content between the root start element and
        ' WriteEndDocument.
        Dim wStrWrtr As New System.IO.StringWriter
        Dim wXMLWrtr As New Xml.XmlTextWriter(wStrWrtr)
        wXMLWrtr.Formatting = Xml.Formatting.Indented
        wXMLWrtr.WriteStartDocument()
        wXMLWrtr.WriteStartElement(RootElementName) 'Root
        ' Only these two types are handled; any other type throws an ArgumentException to the
        ' caller before the writer is closed.
        If TypeOf wOBJ Is ChannelClass Then
            Dim wRow As ChannelClass = CType(wOBJ, ChannelClass)
            wRow.SaveToXML(wXMLWrtr)
        ElseIf TypeOf wOBJ Is ChannelEventsClass Then
            Dim wRow As ChannelEventsClass = CType(wOBJ, ChannelEventsClass)
            wRow.SaveToXML(wXMLWrtr)
        Else
            Throw New ArgumentException("Invalid wOBJ type. Add type to if block to fix")
        End If
        ' WriteEndDocument closes every element still open, including the root, so SaveToXML does
        ' not need to close it.
        wXMLWrtr.WriteEndDocument()
        wXMLWrtr.Close()
        Return wStrWrtr.ToString
    End Function
    Public Shared Function LoadXMLString_ToOBJ(ByVal wOBJ As Object, _
                                            ByVal RootElementName As String, _
                                            ByVal XmlString As String) As Boolean
        'Load XML string into ChannelClass object
        Dim wStrRd As New System.IO.StringReader(XmlString)
        Dim wXMLRd As New Xml.XmlTextReader(wStrRd)
        Try
            ' The reader advances node by node until it sits on a start element with the root
            ' name; DoEvents processes pending window messages on each step.
            While wXMLRd.IsStartElement(RootElementName) = False And wXMLRd.EOF = False
                Application.DoEvents()
                wXMLRd.Read()
            End While
            ' Reaching EOF throws into the Catch just below, so a missing root and malformed XML
            ' both show the same message and return False.
            If wXMLRd.EOF Then Throw New Xml.XmlException("Root element not found")
        Catch ex As Exception
            MsgBox("Error: Root element not found")
            Return False
        End Try
        If TypeOf wOBJ Is ChannelClass Then
            Dim wRow As ChannelClass = CType(wOBJ, ChannelClass)
            wRow.LoadFromXML(wXMLRd, RootElementName)
        ElseIf TypeOf wOBJ Is ChannelEventsClass Then
            Dim wRow As ChannelEventsClass = CType(wOBJ, ChannelEventsClass)
            wRow.LoadFromXML(wXMLRd, RootElementName)
        Else
            Throw New ArgumentException("Invalid wOBJ type. Add type to if block to fix")
        End If
        Return True
    End Function
    ''' <summary>
    ''' Each placeholder is replaced case-insensitively with its special folder, and any other text
    ''' is left as given. The braces keep "{ApplicationData}" from matching inside
    ''' "{CommonApplicationData}", so the order of the replacements does not matter.
    ''' </summary>
    Public Shared Function GetAbsolutePath(ByVal RelativePath As String) As String
        Dim wValue As String
        wValue = RelativePath
        '--Get the application path
        wValue = Replace(wValue, "{AppEXE}", My.Application.Info.DirectoryPath, , , CompareMethod.Text)
        wValue = Replace(wValue, "{MyDocuments}", Environment.GetFolderPath(Environment.SpecialFolder.Personal), , , CompareMethod.Text)
        wValue = Replace(wValue, "{ApplicationData}", Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), , , CompareMethod.Text)
        wValue = Replace(wValue, "{CommonApplicationData}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), , , CompareMethod.Text)
        wValue = Replace(wValue, "{LocalApplicationData}", Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), , , CompareMethod.Text)
        wValue = Replace(wValue, "{Sys}", Environment.GetFolderPath(Environment.SpecialFolder.System), , , CompareMethod.Text)
        Return wValue
    End Function
    ''' <summary>
    ''' Returns the mm:ss caption of the seconds parameter.
    ''' </summary>
    Public Shared Function Get_MMSS_Caption(ByVal Seconds As Double, _
            Optional ByVal DisplayHH As Boolean = False) As String
        ' For 125.7 seconds, wM = 2 and wS = Int(5.7) = 5, giving "02:05"; minutes above 99 print
        ' all their digits.
        Dim wM As Integer = Int(Seconds / 60)
        Dim wS As Integer = Int(Seconds - (wM * 60))
        Dim wHH As String = ""
        If DisplayHH Then
            wHH = ".0"
        End If
        ' wS is a whole number, so with DisplayHH the ".0" part is always zero, e.g. "02:05.0".
        Return Format(wM, "00") & ":" & Format(wS, "00" & wHH)
    End Function
    ''' <summary>
    ''' Trims the name, then turns every character whose Asc code lies outside 32–126 and every
    ''' reserved path character into a space; the result is as long as the trimmed input, e.g.
    ''' "a:b?.txt" → "a b .txt".
    ''' </summary>
    Public Shared Function FixFileName(ByVal filename As String) As String
        'Replace invalid characters with SPACE
        Dim wFilename As String
        Dim wNewFilename As String
        Dim wChar As String
        wFilename = Trim(filename)
        wNewFilename = ""
        For wCnt As Integer = 1 To Len(wFilename)
            wChar = Mid(wFilename, wCnt, 1)
            If Asc(wChar) >= 32 And Asc(wChar) <= 126 Then
                Select Case wChar
                    Case "\", "/", ":", "*", "?", """", "<", ">", "|"
                        wChar = " "
                End Select
            Else
                wChar = " "
            End If
            wNewFilename = wNewFilename & wChar
        Next wCnt
        Return wNewFilename
    End Function
End Class
''' <summary>
''' Keeps only the first five delimiter-separated parts; extra parts are dropped and missing ones
''' stay Nothing.
''' </summary>
Class Util_TagSplitter
    'Splits TAG property of controls or other objects and exposes properties to retrieve the indiv. parameters
    Private wPar1 As String
    Private wPar2 As String
    Private wPar3 As String
    Private wPar4 As String
    Private wPar5 As String
    Private wValid As Boolean
    Public Sub New(ByVal wTag As String, ByVal Delimiter As String, Optional ByVal NumberOfParameters As Integer = -1)
        'if NumberOfParameters > 0 validates the number of parameters
        wValid = False
        If Delimiter = "" Then
            Throw New ArgumentException("Invalid delimiter")
        End If
        Dim wS() As String = Split(wTag, Delimiter)
        Dim wT As Integer = wS.GetUpperBound(0) + 1
        If wT > 0 Then wPar1 = wS(0)
        If wT > 1 Then wPar2 = wS(1)
        If wT > 2 Then wPar3 = wS(2)
        If wT > 3 Then wPar4 = wS(3)
        If wT > 4 Then wPar5 = wS(4)
        ' When a count is given, the split must yield exactly that many parts, e.g. "a:b:c" with 2
        ' is not valid; -1 accepts any count.
        If NumberOfParameters <> -1 Then
            If wT = NumberOfParameters Then
                wValid = True
            End If
        Else
            wValid = True
        End If
    End Sub
    Public ReadOnly Property Par1() As String
        Get
            Return wPar1
        End Get
    End Property
    Public ReadOnly Property Par2() As String
        Get
            Return wPar2
        End Get
    End Property
    Public ReadOnly Property Par3() As String
        Get
            Return wPar3
        End Get
    End Property
    Public ReadOnly Property Par4() As String
        Get
            Return wPar4
        End Get
    End Property
    Public ReadOnly Property Par5() As String
        Get
            Return wPar5
        End Get
    End Property
End Class 'Tag splitter
''' <summary>
''' Builds an array of the form's direct child Buttons and Labels, each placed at the index taken
''' from its Tag.
''' </summary>
Public Class Util_ControlArrayClass
    'Simulates VB Control Arrays
    Private ControlsArray(20) As Object
    Private wLbound As Integer
    Private wUbound As Integer
    Public ReadOnly Property UBound() As Integer
        Get
            Return wUbound
        End Get
    End Property
    Public ReadOnly Property LBound() As Integer
        Get
            Return wLbound
        End Get
    End Property
    Public Sub New(ByVal ControlsCollection As System.Windows.Forms.Control.ControlCollection, _
                   ByVal ControlTag As String)
        'Validate Control Name and build collection
        Dim wT As String
        ' These are sentinels; if no control matches, UBound stays -1 and LBound stays 1000000.
        wUbound = -1
        wLbound = 1000000 'high starting value
        For Each WCtrl As Object In ControlsCollection
            wT = ""
            If TypeOf WCtrl Is Button Then
                Dim wB As Button = CType(WCtrl, Button)
                ' Tag is an Object; an empty Tag converts to Nothing, which VB compares equal to
                ' "", so the control is skipped.
                wT = wB.Tag
            End If
            If TypeOf WCtrl Is Label Then
                Dim wL As Label = CType(WCtrl, Label)
                wT = wL.Tag
            End If
            If wT <> "" Then
                Dim T As Util_TagSplitter = New Util_TagSplitter(wT, ":")
                If LCase(Trim(T.Par1)) = LCase(ControlTag) Then
                    'Process the control
                    Dim wIndex As Integer = CInt(Trim(T.Par2))
                    ' Grows with ten spare slots, e.g. index 25 gives an upper bound of 35.
                    If wIndex > ControlsArray.GetUpperBound(0) Then
                        'Redim the array
                        ReDim Preserve ControlsArray(wIndex + 10)
                    End If
                    If wIndex > wUbound Then
                        wUbound = wIndex
                    End If
                    If wIndex < wLbound Then
                        wLbound = wIndex
                    End If
                    ' If two controls carry the same index, the later one replaces the earlier.
                    ControlsArray(wIndex) = WCtrl
                End If
            End If
        Next WCtrl
    End Sub
    Public Function GetObject(ByVal Index As Integer) As Object
        ' Indexes between LBound and UBound that no control used return Nothing; indexes beyond
        ' the array throw.
        Return ControlsArray(Index)
    End Function
    Public Function GetButton(ByVal Index As Integer) As Button
        ' Throws InvalidCastException when the slot holds a Label.
        Return CType(ControlsArray(Index), Button)
    End Function

End Class
Public Class Util_EventRaiserClass
    ' Declare the event.
    Public Event EventRaised()
    ' Declare the procedure to raise the event.
    Sub [RaiseEvent]()
        ' Raise the event.
        RaiseEvent EventRaised()
    End Sub
End Class
