' Stand-in for Windows Media Player's ActiveX control, which can't be had here: it decodes no
' video. Setting URL starts playback, and the position advances with the clock while playing.
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Windows.Forms

Namespace WMPLib
    ''' <summary>
    ''' This stub's enum defines only five states, unlike Windows Media Player's WMPPlayState, which
    ''' also has scanning, buffering, waiting, transitioning, ready and reconnecting states.
    ''' </summary>
    Public Enum WMPPlayState
        wmppsUndefined = 0
        wmppsStopped = 1
        wmppsPaused = 2
        wmppsPlaying = 3
        wmppsMediaEnded = 8
    End Enum
End Namespace

Namespace AxWMPLib
    Public Class _WMPOCXEvents_PositionChangeEvent
        Public oldPosition As Double
        Public newPosition As Double
        Public Sub New(ByVal oldPosition As Double, ByVal newPosition As Double)
            Me.oldPosition = oldPosition
            Me.newPosition = newPosition
        End Sub
    End Class

    Public Delegate Sub _WMPOCXEvents_PositionChangeEventHandler(ByVal sender As Object, ByVal e As _WMPOCXEvents_PositionChangeEvent)

    Public Class AxWindowsMediaPlayer
        Inherits Control
        Implements ISupportInitialize

        Private wURL As String = ""
        Private wPlayState As WMPLib.WMPPlayState = WMPLib.WMPPlayState.wmppsUndefined
        Private wControls As PlayerControls

        Public Event PositionChange As _WMPOCXEvents_PositionChangeEventHandler

        Public Sub New()
            wControls = New PlayerControls(Me)
            BackColor = Drawing.Color.Black
        End Sub

        Public Property OcxState As AxHost.State

        Public Property URL As String
            Get
                Return wURL
            End Get
            Set(ByVal value As String)
                wURL = value
                wControls.SetPosition(0)
                wControls.play()
            End Set
        End Property

        Public ReadOnly Property playState As WMPLib.WMPPlayState
            Get
                Return wPlayState
            End Get
        End Property

        Public ReadOnly Property Ctlcontrols As PlayerControls
            Get
                Return wControls
            End Get
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public Class PlayerControls
            Private Owner As AxWindowsMediaPlayer
            Private Clock As New Stopwatch
            Private BasePosition As Double

            Friend Sub New(ByVal Owner As AxWindowsMediaPlayer)
                Me.Owner = Owner
            End Sub

            Friend Sub SetPosition(ByVal Seconds As Double)
                BasePosition = Seconds
                If Clock.IsRunning Then Clock.Restart() Else Clock.Reset()
            End Sub

            Public Sub play()
                If Owner.wURL = "" Then Return
                Clock.Start()
                Owner.wPlayState = WMPLib.WMPPlayState.wmppsPlaying
            End Sub

            Public Sub pause()
                Clock.Stop()
                Owner.wPlayState = WMPLib.WMPPlayState.wmppsPaused
            End Sub

            Public Property currentPosition As Double
                Get
                    ' The position grows with the clock without limit, and playState never becomes
                    ' wmppsMediaEnded, unlike Windows Media Player, which ends playback at the
                    ' media's duration.
                    Return BasePosition + Clock.Elapsed.TotalSeconds
                End Get
                Set(ByVal value As Double)
                    Dim OldPosition As Double = currentPosition
                    SetPosition(value)
                    RaiseEvent_PositionChange(OldPosition, value)
                End Set
            End Property

            Private Sub RaiseEvent_PositionChange(ByVal OldPosition As Double, ByVal NewPosition As Double)
                Owner.OnPositionChange(New _WMPOCXEvents_PositionChangeEvent(OldPosition, NewPosition))
            End Sub
        End Class

        Friend Sub OnPositionChange(ByVal e As _WMPOCXEvents_PositionChangeEvent)
            RaiseEvent PositionChange(Me, e)
        End Sub
    End Class
End Namespace
