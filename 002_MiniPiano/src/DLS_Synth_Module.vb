''' <summary>
''' Times filling an array of wSize+1 elements (VB bounds are inclusive) with Rnd()*20000 rounded
''' into Int16 or Int32; values stay below 20000, so both types hold them.
''' </summary>
Module DLS_Synth_Module

    Public Sub TestWrite16(ByVal wSize As Integer)

        Dim BUF(wSize) As Int16

        Dim t As Integer = Environment.TickCount

        For N As Integer = 0 To wSize

            BUF(N) = Rnd() * 20000

        Next N

        Dim tDone As Integer = Environment.TickCount - t

    End Sub

    Public Sub TestWrite32(ByVal wSize As Integer)

        Dim BUF(wSize) As Int32

        Dim t As Integer = Environment.TickCount

        For N As Integer = 0 To wSize

            BUF(N) = Rnd() * 20000

        Next N

        Dim tDone As Integer = Environment.TickCount - t


    End Sub


End Module
