' Plays several channels at once by polling one player per channel from a background thread. Init
' builds the channel players and passes each the shared clock and MIDI objects. Play starts each
' player and the thread, and Stop signals the thread, waits for it, then stops the players. The
' thread ends by itself once no channel reports more to play.
Imports System.Threading

Public Class PlayerClass
    Public Event PlaybackStart()
    Public Event PlayBackStop()
    Public Event Event_EndReached()

    Private wEndReached As Boolean

    Public ReadOnly Property EndReached() As Boolean
        Get
            EndReached = wEndReached
        End Get
    End Property

    Private isPlaying As Boolean

    Dim wThread As Thread
    Dim endThread As Boolean

    Dim Players As New Collection
    Public wClock As ClockClass
    Public Midi As MidiApiClass

    ''' <summary>
    ''' Does nothing while playing. wClock and Midi must be assigned before this call because they
    ''' are handed to each channel player here.
    ''' </summary>
    Public Sub Init(ByVal ChannelCollection As Collection)
        If isPlaying Then Exit Sub

        'Close previous Player
        Players.Clear()

        'Creates Player
        Dim ch As ChannelClass
        For Each ch In ChannelCollection
            Dim ChP As New ChannelPlayerClass()
            ChP.wClock = wClock
            ChP.Midi = Midi
            ChP.Init(ch)

            ' Players are keyed by ch.Key; if adding with that key throws ArgumentException, for
            ' example on a duplicate key, the player is added without a key.
            Try
                Players.Add(ChP, ch.Key)
            Catch ex As ArgumentException
                Players.Add(ChP)
            End Try
        Next

        ' A Thread can be started only once, so Init must run again before each Play that follows
        ' a Stop.
        wThread = New Thread(AddressOf PlayerThread)
    End Sub

    Public Sub Seek(ByVal TimePos As Double)
        Dim CPlayer As ChannelPlayerClass

        For Each CPlayer In Players
            CPlayer.Seek(TimePos)
        Next
    End Sub

    Public Sub Play()
        If isPlaying Then Exit Sub
        isPlaying = True

        wEndReached = False

        endThread = False

        Dim CPlayer As ChannelPlayerClass
        For Each CPlayer In Players
            CPlayer.Play()
        Next

        wThread.Start()
        RaiseEvent PlaybackStart()
    End Sub

    Public Sub [Stop]()
        If isPlaying = False Then Exit Sub

        endThread = True

        ' Waits up to one second for the loop to notice endThread, then stops the channel players
        ' either way.
        If wThread.IsAlive Then wThread.Join(1000)

        Dim CPlayer As ChannelPlayerClass
        For Each CPlayer In Players
            CPlayer.Stop()
        Next

        isPlaying = False
        RaiseEvent PlayBackStop()
    End Sub

    Private Sub PlayerThread()
        Dim anyPlaying As Boolean
        Dim CPlayer As ChannelPlayerClass

        Do While Not endThread
            anyPlaying = False

            For Each CPlayer In Players
                ' Every player's PlayFunction is called on each pass; a True result from any of
                ' them keeps the loop running.
                anyPlaying = CPlayer.PlayFunction() Or anyPlaying
            Next

            If Not anyPlaying Then
                wEndReached = True
                ' Raised on the worker thread; isPlaying stays True until Stop is called.
                RaiseEvent Event_EndReached()
                Exit Do
            End If

            ' The roughly 2-millisecond pause sets how often the channel players are polled.
            Thread.Sleep(2)
        Loop
    End Sub

End Class
