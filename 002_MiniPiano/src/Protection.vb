''' <summary>
''' Decides whether the program may run, either as a trial dated in the registry or as a registered
''' copy. CheckTime reads one comma-separated value under HKLM, divides its even-indexed fields by a
''' factor and cross-checks them, then accepts a start date no more than SharewareDays old.
''' InitFullVersion loads a user name and key from reg.dat into App, and ValidKey tests them, first
''' through ValidTimeKey's month-limited form and then against a character sum of the name.
''' </summary>
Module Protection
    'This is a first version of the protection scheme
    Public Const SharewareDays As Integer = 30

    Function CheckTime() As Boolean
        Dim k As Microsoft.Win32.RegistryKey = _
            My.Computer.Registry.LocalMachine.OpenSubKey("Software\Little Piano")
        Dim s As String
        If k IsNot Nothing Then
            s = CStr(k.GetValue("Installation"))
            Dim a() As String = Split(s, ",")
            If a.GetLength(0) = 9 Then
                Try
                    ' Factor is field 0 without its last character; fields 2, 4, 6 and 8 must each
                    ' be exact multiples of it, e.g. factor 3 and field 36 give day 12.
                    Dim Factor As Integer = CInt(Left(a(0), Len(a(0)) - 1))
                    Dim d As Single = CInt(a(2)) / Factor '--Day
                    Dim m As Single = CInt(a(4)) / Factor '--Month
                    Dim y As Single = (CInt(a(6)) / Factor) + 2000 '--Year
                    Dim t As Single = CInt(a(8)) / Factor
                    If d <> Int(d) Or m <> Int(m) Or y <> Int(y) Or t <> Int(t) Then
                        Return False
                    End If
                    ' Check total: with day 12, month 3 and year offset 24, t must be 24 + 480 +
                    ' 1500 = 2004.
                    If (y - 2000 + (d * 40) + (m * 500)) <> t Then
                        Return False
                    End If
                    'Analyze the decrypted values 
                    Dim k1 As Date = Date.Today
                    Dim k2 As New Date(CInt(y), CInt(m), CInt(d))
                    If k1 < k2 Then
                        Return False
                    End If
                    Dim kSpan As New TimeSpan(SharewareDays, 0, 0, 0) 'This is shareware for 30 days only
                    ' k3 is today minus 30 days, so a start date exactly 30 days back still passes
                    ' and one 31 days back fails.
                    Dim k3 As Date = k1.Subtract(kSpan)
                    If k3 > k2 Then
                        Return False
                    End If
                    Return True
                Catch ex As Exception
                    Return False
                End Try
            End If
        End If
        Return False
    End Function

    Function InitFullVersion() As Boolean
        Dim wRegFile As Integer = FreeFile()
        Dim wFilename As String
        wFilename = Util_Class.GetAbsolutePath("{CommonApplicationData}\Little Piano\reg.dat")
        If My.Computer.FileSystem.FileExists(wFilename) = True Then
            Try
                FileOpen(wRegFile, wFilename, OpenMode.Input, OpenAccess.Read)
                App.Username = LineInput(wRegFile)
                App.Key = LineInput(wRegFile)
            Catch ex As Exception
            Finally
                ' Closing in Finally frees the file number even when a short file makes LineInput
                ' throw; validation then uses whatever App holds at that point.
                FileClose(wRegFile)
            End Try
            If ValidKey(App.Username, App.Key) Then
                Return True 'Valid Key
            End If
        End If
        Return False 'no valid registration file
    End Function

    Function ValidKey(ByVal Username As String, _
            ByVal key As String) As Boolean
        key = UCase(key)
        On Error GoTo NotValidKey
        If Left(key, 3) <> "LP-" Then
            Return False
        End If
        If ValidTimeKey(key) Then
            Return True
        End If
        Dim wCode1, wCode2, wCode3 As Integer
        ' Only digits are kept; the last four are a divisor, and the rest divided by it and
        ' rounded to Integer give wCode1, e.g. 12340010 gives 1234 / 10 → 123. Fewer than five
        ' digits or a zero divisor raises an error that ends at NotValidKey.
        Dim wKey As String = RemoveHex(key)
        wCode3 = Right(wKey, 4)
        wCode1 = Left(wKey, Len(wKey) - 4)
        wCode1 = wCode1 / wCode3
        wCode2 = 0
        Dim wCnt As Integer
        For wCnt = 1 To Len(Username)
            wCode2 += Asc(Mid(Username, wCnt, 1))
        Next wCnt
        ' Mod binds looser than *, so this is wCode2 Mod (1000 * Len(Username)); for "AB" the sum
        ' 131 Mod 2000 gives 131, and an empty name divides by zero and ends at NotValidKey.
        If (wCode2 Mod 1000 * Len(Username) <> wCode1) Then
            Return False
        Else
            Return True
        End If
NotValidKey:
        Return False
    End Function
    Private Function ValidTimeKey(ByVal Key As String)
        On Error GoTo InvalidKey
        ' The text compare matches case-insensitively, so it finds "-MM-" in the uppercased key;
        ' the key must then split into exactly three dash-separated parts.
        If InStr(1, Key, "-mm-", CompareMethod.Text) > 0 Then
            Dim a() = Split(Key, "-")
            If UBound(a) = 2 Then
                Dim v As String = ""
                Dim n As Integer
                For n = 1 To Len(a(2))
                    If IsNumeric(Mid(a(2), n, 1)) Then
                        v = v & Mid(a(2), n, 1)
                    End If
                Next n
                ' The first three digits are the factor, and the remaining digits divided by it
                ' give the last allowed month count, e.g. 744 / 3 = 248 allows counts up to 248.
                ' Fewer than three digits makes Right fail and ends at InvalidKey.
                Dim Factor As Integer = Val(Left(v, 3))
                Dim Months As Integer = Val(Right(v, Len(v) - 3)) / Factor
                Dim ms As Integer = Month(Today()) + ((Year(Today) - 2005) * 12)
                If ms > Months Then
                    MsgBox("You key has expired, please request a new key (free of charge) at: " & vbNewLine & _
                        "support@vendor.example", MsgBoxStyle.Exclamation)
                    ' This function has no return type, so Exit Function here returns Nothing,
                    ' which the If in ValidKey does not treat as True.
                    Exit Function
                Else
                    Return True
                End If
            End If
        End If
InvalidKey:
        Return False
    End Function
    Private Function RemoveHex(ByVal wString) As String
        Dim r As String, x As String
        r = ""

        For n = 1 To Len(wString)
            x = Mid(wString, n, 1)
            If IsNumeric(x) Then
                r = r & x
            End If
        Next n
        RemoveHex = r
    End Function
End Module
