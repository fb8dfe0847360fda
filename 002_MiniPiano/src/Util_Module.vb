''' <summary>
''' Maps keyboard scan codes to readable key names and expands folder placeholders in paths.
''' Init_UtilModule fills the caption table and has to run first; until then Util_GetKeyboardCaption
''' returns Nothing for every code.
''' </summary>
Module Util_Module
    ''' <summary>
    ''' Slots 0–255 are indexed by scan code, and codes that are never assigned stay Nothing.
    ''' </summary>
    Private KeyCode_Caption(255) As String 'array with the key captions
    ''' <summary>
    ''' Makes the same substitutions as Util_Class.GetAbsolutePath; the two are separate copies, so
    ''' a placeholder added to one is not recognised by the other.
    ''' </summary>
    Public Function GetAbsolutePath(ByVal RelativePath As String) As String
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
    Public Sub Init_UtilModule()
        'functions to fill keyboard captions
        '--Keyboard key scan codes and captions
        KeyCode_Caption(1) = "Escape"
        KeyCode_Caption(14) = "BackSpace"
        KeyCode_Caption(15) = "Tab"
        KeyCode_Caption(28) = "Enter"
        KeyCode_Caption(201) = "Page Up"
        KeyCode_Caption(209) = "Page Down"
        KeyCode_Caption(207) = "End"
        KeyCode_Caption(199) = "Home"
        KeyCode_Caption(203) = "Left arrow"
        KeyCode_Caption(200) = "Up arrow"
        KeyCode_Caption(205) = "Right arrow"
        KeyCode_Caption(208) = "Down Arrow"
        KeyCode_Caption(210) = "Insert"
        KeyCode_Caption(211) = "Delete"
        KeyCode_Caption(59) = "F1"
        KeyCode_Caption(60) = "F2"
        KeyCode_Caption(61) = "F3"
        KeyCode_Caption(62) = "F4"
        KeyCode_Caption(63) = "F5"
        KeyCode_Caption(64) = "F6"
        KeyCode_Caption(65) = "F7"
        KeyCode_Caption(66) = "F8"
        KeyCode_Caption(67) = "F9"
        KeyCode_Caption(68) = "F10"
        KeyCode_Caption(87) = "F11"
        KeyCode_Caption(88) = "F12"
        KeyCode_Caption(11) = "0"
        KeyCode_Caption(2) = "1"
        KeyCode_Caption(3) = "2"
        KeyCode_Caption(4) = "3"
        KeyCode_Caption(5) = "4"
        KeyCode_Caption(6) = "5"
        KeyCode_Caption(7) = "6"
        KeyCode_Caption(8) = "7"
        KeyCode_Caption(9) = "8"
        KeyCode_Caption(10) = "9"
        KeyCode_Caption(12) = "-"
        KeyCode_Caption(13) = "="
        KeyCode_Caption(82) = "numpad 0"
        KeyCode_Caption(79) = "numpad 1"
        KeyCode_Caption(80) = "numpad 2"
        KeyCode_Caption(81) = "numpad 3"
        KeyCode_Caption(75) = "numpad 4"
        KeyCode_Caption(76) = "numpad 5"
        KeyCode_Caption(77) = "numpad 6"
        KeyCode_Caption(71) = "numpad 7"
        KeyCode_Caption(72) = "numpad 8"
        KeyCode_Caption(73) = "numpad 9"
        KeyCode_Caption(55) = "*"
        KeyCode_Caption(78) = "+"
        KeyCode_Caption(74) = "-"
        KeyCode_Caption(181) = "/"
        KeyCode_Caption(83) = "."
        KeyCode_Caption(16) = "Q"
        KeyCode_Caption(17) = "W"
        KeyCode_Caption(18) = "E"
        KeyCode_Caption(19) = "R"
        KeyCode_Caption(20) = "T"
        KeyCode_Caption(21) = "Y"
        KeyCode_Caption(22) = "U"
        KeyCode_Caption(23) = "I"
        KeyCode_Caption(24) = "O"
        KeyCode_Caption(25) = "P"
        KeyCode_Caption(30) = "A"
        KeyCode_Caption(31) = "S"
        KeyCode_Caption(32) = "D"
        KeyCode_Caption(33) = "F"
        KeyCode_Caption(34) = "G"
        KeyCode_Caption(35) = "H"
        KeyCode_Caption(36) = "J"
        KeyCode_Caption(37) = "K"
        KeyCode_Caption(38) = "L"
        KeyCode_Caption(44) = "Z"
        KeyCode_Caption(45) = "X"
        KeyCode_Caption(46) = "C"
        KeyCode_Caption(47) = "V"
        KeyCode_Caption(48) = "B"
        KeyCode_Caption(49) = "N"
        KeyCode_Caption(50) = "M"
        KeyCode_Caption(26) = "["
        KeyCode_Caption(27) = "]"
        KeyCode_Caption(39) = ";"
        KeyCode_Caption(40) = "'"
        KeyCode_Caption(43) = "\"
        KeyCode_Caption(51) = ","
        KeyCode_Caption(52) = "."
        KeyCode_Caption(53) = "/"
    End Sub

    Public Function Util_GetKeyboardCaption(ByVal KeyN As Integer) As String
        'return the key caption based on the KeyN parameter
        Try
            ' A code outside 0–255 throws IndexOutOfRangeException, which is caught and turned
            ' into ""; an unassigned code inside the range returns Nothing instead.
            Util_GetKeyboardCaption = KeyCode_Caption(KeyN)
        Catch ex As Exception
            'Key is invalid
            Util_GetKeyboardCaption = ""
        End Try
    End Function
End Module
