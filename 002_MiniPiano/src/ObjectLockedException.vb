' Thrown when a setter is used after the object is locked, with a default message or a
' caller-supplied message and inner exception.
Option Strict On
Option Explicit On


Public Class ObjectLockedException
    Inherits System.ApplicationException

    Public Sub New()
        MyBase.New("The object is locked")
    End Sub

    Public Sub New(ByVal wMessage As String)
        MyBase.New(wMessage)
    End Sub

    Public Sub New(ByVal wMessage As String, ByVal inner_exception As Exception)
        MyBase.New(wMessage, inner_exception)
    End Sub
End Class
