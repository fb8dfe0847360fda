' Holds three independent pieces: a lock-guarded message stack for passing text between threads,
' DLS articulation connection codes, and a module that wraps winmm MIDI output. Each MIDI command
' fills the shared status, data1 and data2 fields, then SendMidiMsg packs them into one short
' message and sends it to the handle saved when the device was opened. MidiOpenDevice must succeed
' before any command is sent. MidiGetDevices fills MidiDeviceName shifted by one, so index 0 holds
' device ID -1.
Imports System.Runtime.InteropServices
Imports MiniPiano.DLS

Public Class Util_ThreadMessageClass


    Private ThreadLock As New Object
    Private Class MessageClass
        Public wMessageType As MessageTypeEnum
        Public wMessage As String
    End Class
    ''' <summary>
    ''' Last-in, first-out, so GetMessage always looks at the newest message first.
    ''' </summary>
    Private wStack As New Stack
    Public ReadOnly Property NewMessageReady() As Boolean
        Get
            If wStack.Count > 0 Then Return True Else Return False
        End Get
    End Property
    Public Sub SetMessage(ByVal Message As String, ByVal MessageType As MessageTypeEnum)
        Dim wMessageClass As MessageClass
        ' The same lock guards GetMessage, so a push never interleaves with its pops.
        SyncLock ThreadLock
            wMessageClass = New MessageClass
            wMessageClass.wMessage = Message
            wMessageClass.wMessageType = MessageType
            wStack.Push(wMessageClass)
        End SyncLock
    End Sub
    ''' <summary>
    ''' Pops from newest to oldest. A MustRead message is returned at once, and older messages stay
    ''' stacked. A Normal message is returned only if it was the last one left, otherwise it is
    ''' dropped. Example: push Normal A, MustRead B, Normal C; the first call drops C and returns B,
    ''' and the next call returns A. An empty stack gives "".
    ''' </summary>
    Public Function GetMessage() As String
        Dim wMessageClass As MessageClass
        SyncLock ThreadLock
            Do Until wStack.Count <= 0
                wMessageClass = wStack.Pop
                If wMessageClass.wMessageType = MessageTypeEnum.Normal Then
                    If wStack.Count = 0 Then Return wMessageClass.wMessage
                Else
                    Return wMessageClass.wMessage
                End If
            Loop
            Return ""
        End SyncLock
    End Function
    Public Enum MessageTypeEnum
        Normal
        MustRead
    End Enum
End Class

Namespace DLS
Public Structure RangeStruct
    Public Low As Short
    Public High As Short
End Structure


''' <summary>
''' Values of &amp;H80 and above are a MIDI controller number plus &amp;H80, so CC1 is &amp;H81 and
''' CC10 is &amp;H8A.
''' </summary>
Public Enum art1_Sources As UShort
    CONN_SRC_NONE = &H0US
    CONN_SRC_LFO = &H1US
    ''' <summary>
    ''' A value of 0H to 7FH representing silence through to maximum
    ''' velocity
    ''' </summary>
    ''' <remarks></remarks>
    CONN_SRC_KEYONVELOCITY = &H2US
    ''' <summary>
    ''' MIDI key number to use as the source.
    ''' </summary>
    CONN_SRC_KEYNUMBER = &H3US
    ''' <summary>
    ''' Envelope Generator 1 output
    ''' </summary>
    CONN_SRC_EG1 = &H4US
    CONN_SRC_EG2 = &H5US
    ''' <summary>
    ''' A value of 8000H to 7FFFH representing full bend down to full
    ''' bend up
    ''' </summary>
    ''' <remarks></remarks>
    CONN_SRC_PITCHWHEEL = &H6US
    CONN_SRC_CC1 = &H81US
    CONN_SRC_CC7 = &H87US
    CONN_SRC_CC10 = &H8AUS
    CONN_SRC_CC11 = &H8BUS
End Enum
''' <summary>
''' The high byte groups destinations: 0 for general, 1 for LFO, 2 for EG1 and 3 for EG2.
''' </summary>
Public Enum art1_Destinations As UShort
    CONN_DST_NONE = &H0US
    CONN_DST_ATTENUATION = &H1US
    CONN_DST_RESERVED = &H2US
    CONN_DST_PITCH = &H3US
    CONN_DST_PAN = &H4US

    CONN_DST_LFO_FREQUENCY = &H104US
    CONN_DST_LFO_STARTDELAY = &H105US

    CONN_DST_EG1_ATTACKTIME = &H206US
    CONN_DST_EG1_DECAYTIME = &H207US
    CONN_DST_EG1_RESERVED = &H208US
    CONN_DST_EG1_RELEASETIME = &H209US
    CONN_DST_EG1_SUSTAINLEVEL = &H20AUS

    CONN_DST_EG2_ATTACKTIME = &H30AUS
    CONN_DST_EG2_DECAYTIME = &H30BUS
    CONN_DST_EG2_RESERVED = &H30CUS
    CONN_DST_EG2_RELEASETIME = &H30DUS
    CONN_DST_EG2_SUSTAINLEVEL = &H30EUS
End Enum
Public Enum art1_Transforms As UShort
    CONN_TRN_NONE = 0
    CONN_TRN_CONCAVE = 1
End Enum
End Namespace 'DLS

Module winMM

    Private Declare Function midiOutClose Lib "winmm.dll" (ByVal hMidiOut As Integer) As Integer

    Private Declare Function midiOutOpen Lib "winmm.dll" (ByRef lphMidiOut As Integer, ByVal uDeviceID As Integer, ByVal dwCallback As Integer, ByVal dwInstance As Integer, ByVal dwFlags As Integer) As Integer

    Private Declare Function midiOutShortMsg Lib "winmm.dll" (ByVal hMidiOut As Integer, ByVal dwMsg As Integer) As Integer

    Private Declare Function midiOutGetNumDevs Lib "winmm.dll" () As Integer

    Private Declare Function midiOutSetVolume Lib "winmm.dll" (ByVal uDeviceID As Integer, ByVal vol As Integer) As Integer

    Private Declare Function midiOutGetVolume Lib "winmm.dll" (ByVal uDeviceID As Integer, ByRef vol As Integer) As Integer

    ''' <summary>
    ''' Filled ByRef by the ANSI midiOutGetDevCapsA. szPname is marshaled as a fixed 60-char array,
    ''' so names come back padded.
    ''' </summary>
    Structure midioutcaps
        Dim wMid As Short
        Dim wPid As Short
        Dim version As Integer
        <VBFixedString(60), System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Public szPname() As Char
    End Structure

    Private Declare Function midiOutGetDevCaps Lib "winmm.dll" Alias "midiOutGetDevCapsA" (ByVal uDeviceID As Integer, ByRef lcaps As midioutcaps, ByVal wSize As Integer) As Integer

    ''' <summary>
    ''' Shared by every command: status byte, data1 and data2. Each command sets all three before
    ''' calling SendMidiMsg.
    ''' </summary>
    Dim MidiEventOut As Integer, MidiNoteOut As Integer, MidiVelOut As Integer, hMidiOut As Integer
    Public hMidiOutCopy As Integer, lMidiMessage As Integer
    Public MidiDeviceNum As Integer
    ''' <summary>
    ''' -1000 marks that no device is open.
    ''' </summary>
    Public MidiDeviceName(20) As String, CurMididevice As Integer = -1000

    ''' <summary>
    ''' Closes any open device first, then opens mdev with no callback. A nonzero winmm result
    ''' returns False and leaves CurMididevice at -1000.
    ''' </summary>
    Public Function MidiOpenDevice(ByRef mdev As Integer) As Boolean
        Dim errval As Short
        If CurMididevice <> -1000 Then
            MidiCloseDevice()
            CurMididevice = -1000
        End If
        errval = CShort(midiOutOpen(hMidiOut, mdev, 0, 0, 0))
        'MidiOpenDevice is used to get the handle to the midi device
        If errval <> 0 Then Return False
        CurMididevice = mdev
        hMidiOutCopy = hMidiOut
        Return True
    End Function
    Private Sub SendMidiMsg()
        Dim lmsg As Integer

        ' The status goes in the low byte, data1 in the next byte and data2 in the third. Example:
        ' note on, channel 0, note 60, velocity 100 gives 144 + 60*256 + 100*65536 = 6569104
        ' (&H643C90).
        lmsg = MidiNoteOut * 256 + MidiEventOut
        lmsg = lmsg + MidiVelOut * 256 * 256
        lMidiMessage = lmsg
        midiOutShortMsg(hMidiOutCopy, lmsg)
    End Sub

    Public Sub MidiCloseDevice()
        midiOutClose(hMidiOutCopy)

    End Sub

    Public Sub MidiNote(ByVal MidiChannelOut As Integer, ByVal n As Integer, ByVal MidiVelocity As Integer)
        ' 144 is &H90, the note-on status; adding the channel (0 to 15) selects the channel.
        MidiEventOut = MidiChannelOut + 144
        MidiVelOut = MidiVelocity
        MidiNoteOut = n
        SendMidiMsg()
    End Sub
    Public Sub MidiNoteOff(ByVal MidiChannelOut As Integer, ByVal n As Integer, ByVal MidiVelocity As Integer)
        ' 128 is &H80, the note-off status.
        MidiEventOut = MidiChannelOut + 128
        MidiVelOut = MidiVelocity
        MidiNoteOut = n
        SendMidiMsg()
    End Sub
    Public Sub MidiSetChannelPatch(ByVal MidiChannelOut As Integer, ByVal newpatch As Integer)
        '/* The patch number is used as the parameter to midiOutShortMsg. So it should be
        '/*  from 0 - 127.
        MidiEventOut = &HC0 + MidiChannelOut
        MidiNoteOut = newpatch
        ' Program change carries only one data byte, so data2 is zeroed.
        MidiVelOut = 0
        SendMidiMsg()
    End Sub
    Public Sub MidiSetChannelPan(ByVal MidiChannelOut As Integer, ByVal value As Integer)
        MidiEventOut = &HB0 + MidiChannelOut
        MidiVelOut = value
        ' Controller &HA is pan; value becomes the controller value.
        MidiNoteOut = &HA
        SendMidiMsg()
    End Sub
    Public Sub MidiSetChannelVolume(ByVal MidiChannelOut As Integer, ByVal value As Integer)
        MidiEventOut = &HB0 + MidiChannelOut
        MidiVelOut = value
        ' Controller 7 is channel volume.
        MidiNoteOut = 7
        SendMidiMsg()
    End Sub
    Public Sub MidiMuteChannel(ByVal ChannelN As Integer)
        ' The mask keeps the channel within 0 to 15. Controller &H78 is All Sound Off.
        MidiEventOut = &HB0 + (ChannelN And 15)
        MidiVelOut = 0
        MidiNoteOut = &H78
        SendMidiMsg()
    End Sub
    Public Sub MidiAllNotesOff()
        Dim i As Integer

        ' Sends All Sound Off on all 16 channels.
        For i = 0 To 15
            MidiEventOut = &HB0 + i
            MidiVelOut = 0
            MidiNoteOut = &H78
            SendMidiMsg()
        Next i
    End Sub
    Public Sub MidiGetDevices()
        Dim errval As Integer, s1 As String, i As Integer, d As Integer
        Array.Clear(MidiDeviceName, 0, MidiDeviceName.Length)
        MidiDeviceNum = midiOutGetNumDevs()
        Dim midicaps As midioutcaps
        ' Starts at -1 so device ID -1 is listed too; each name is stored at d + 1.
        For d = -1 To MidiDeviceNum - 1
            errval = midiOutGetDevCaps(d, midicaps, 60)
            s1 = New String(midicaps.szPname)
            MidiDeviceName(d + 1) = Trim(s1)
            ' The fixed buffer is null-padded, so the name is cut at the first null character.
            i = InStr(MidiDeviceName(d + 1), vbNullChar)
            If i > 0 Then MidiDeviceName(d + 1) = Mid(MidiDeviceName(d + 1), 1, i - 1)
        Next d
    End Sub
End Module
