''' <summary>
''' Listens to the application's key messages and reports keys by PC keyboard scan code (16 = Q,
''' 30 = A, 59 = F1; extended keys such as the arrows are the scan code Or &amp;H80, e.g. 200 = Up).
''' The messages are not swallowed, so keys still reach the controls.
''' </summary>
Public Class KeyboardInputClass
    Implements IMessageFilter

    Public Event KeyPressed(ByVal KeyN As Integer)
    Public Event KeyReleased(ByVal KeyN As Integer)

    Private Const WM_KEYDOWN As Integer = &H100, WM_KEYUP As Integer = &H101
    Private Const WM_SYSKEYDOWN As Integer = &H104, WM_SYSKEYUP As Integer = &H105

    Private wKeyState(255) As Byte
    Private isListening As Boolean = False
    ' Mono's lParam carries the X keycode, not the PC scan code, so the scan code is taken from the
    ' virtual key code (wParam) through this table.
    Private Shared ScanOfVK(255) As Integer

    Shared Sub New()
        ' The virtual key codes of letters and digits are their ASCII codes.
        MapKeyRow("1234567890", 2) : MapKeyRow("QWERTYUIOP", 16) : MapKeyRow("ASDFGHJKL", 30) : MapKeyRow("ZXCVBNM", 44)
        For i As Integer = 0 To 9
            ScanOfVK(&H70 + i) = 59 + i 'F1-F10
        Next
        ' Pairs of virtual key code, scan code: Escape, BackSpace, Tab, Enter, F11, F12, punctuation,
        ' numeric pad, then the extended keys Page Up ... Delete.
        Dim p() As Integer = {&H1B, 1, &H8, 14, &H9, 15, &HD, 28, &H7A, 87, &H7B, 88, _
            &HBD, 12, &HBB, 13, &HDB, 26, &HDD, 27, &HBA, 39, &HDE, 40, &HDC, 43, &HBC, 51, &HBE, 52, &HBF, 53, _
            &H60, 82, &H61, 79, &H62, 80, &H63, 81, &H64, 75, &H65, 76, &H66, 77, &H67, 71, &H68, 72, &H69, 73, _
            &H6A, 55, &H6B, 78, &H6D, 74, &H6E, 83, &H6F, 181, _
            &H21, 201, &H22, 209, &H23, 207, &H24, 199, &H25, 203, &H26, 200, &H27, 205, &H28, 208, &H2D, 210, &H2E, 211}
        For i As Integer = 0 To p.Length - 1 Step 2
            ScanOfVK(p(i)) = p(i + 1)
        Next
    End Sub

    Private Shared Sub MapKeyRow(ByVal Keys As String, ByVal FirstScanCode As Integer)
        For i As Integer = 0 To Keys.Length - 1
            ScanOfVK(AscW(Keys(i))) = FirstScanCode + i
        Next
    End Sub

    Public Sub StartInput()
        If isListening Then Exit Sub
        Application.AddMessageFilter(Me)
        isListening = True
    End Sub

    Public Sub EndInput()
        If Not isListening Then Exit Sub
        Application.RemoveMessageFilter(Me)
        isListening = False
        Array.Clear(wKeyState, 0, wKeyState.Length)
    End Sub

    Private Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
        Dim wDown As Boolean
        Select Case m.Msg
            Case WM_KEYDOWN, WM_SYSKEYDOWN : wDown = True
            Case WM_KEYUP, WM_SYSKEYUP : wDown = False
            Case Else : Return False
        End Select
        Dim wKeyN As Integer = ScanOfVK(m.WParam.ToInt32 And 255)
        If wKeyN = 0 Then Return False
        ' Auto-repeat sends further key downs with the key already down: they raise nothing.
        If wDown = (wKeyState(wKeyN) <> 0) Then Return False
        wKeyState(wKeyN) = If(wDown, CByte(1), CByte(0))
        If wDown Then RaiseEvent KeyPressed(wKeyN) Else RaiseEvent KeyReleased(wKeyN)
        Return False
    End Function

    Public Sub GetKeysState(ByRef Keys() As Byte)
        Array.Copy(wKeyState, Keys, wKeyState.Length)
    End Sub

    Public Shared Function GetKeyCaption(ByVal KeyN As Integer) As String
        Return Util_GetKeyboardCaption(KeyN)
    End Function
End Class
