' SKELETON (signatures only) - to be filled in by the keyboard/MIDI work.
Public Class KeyboardInputClass
    Public Event KeyPressed(ByVal KeyN As Integer)
    Public Event KeyReleased(ByVal KeyN As Integer)

    Public Sub StartInput()
    End Sub
    Public Sub EndInput()
    End Sub
    Public Sub GetKeysState(ByRef Keys() As Byte)
    End Sub
    Public Shared Function GetKeyCaption(ByVal KeyN As Integer) As String
        Return Util_GetKeyboardCaption(KeyN)
    End Function
End Class
