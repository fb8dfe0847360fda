' Holds an octave value and whether it targets chords or notes, and cannot be changed after
' construction; the copy constructor lets lookups hand out duplicates.
Option Strict On
Public Class MiscEvent_ChangeOctave
    Public Enum TargetEnum As Integer
        Chords = 0
        Notes
    End Enum
    Private wTarget As TargetEnum
    Private wOctave As Integer

    Public Sub New(ByVal Target As TargetEnum, ByVal Octave As Integer)
        wTarget = Target
        wOctave = Octave
    End Sub

    ''' <summary>
    ''' SrcObj must not be Nothing; reading its properties would raise NullReferenceException.
    ''' </summary>
    Public Sub New(ByVal SrcObj As MiscEvent_ChangeOctave)
        wTarget = SrcObj.Target
        wOctave = SrcObj.Octave
    End Sub

    Public ReadOnly Property Target() As TargetEnum
        Get
            Return wTarget
        End Get
    End Property

    Public ReadOnly Property Octave() As Integer
        Get
            Return wOctave
        End Get
    End Property

End Class
