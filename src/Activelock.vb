Imports ActiveLock3_6NET
Imports System.IO

Module Activelock

    ''' <summary>
    ''' Returns "No license" when Acquire throws. It returns the Levele text when Acquire succeeds
    ''' and Levels is non-empty, and "permanent" when Levels is empty. MyActiveLock and
    ''' ActiveLockEventSink are assigned through ByRef so the caller keeps both the configured
    ''' instance and its event notifier.
    ''' </summary>
    Public Function ActiveLockInit(ByRef MyActiveLock As _IActiveLock, ByRef ActiveLockEventSink As ActiveLockEventNotifier) As String
        Dim path As String
        Dim encodedstring As String
        Dim Levels As String
        Dim Levele As String
        Dim strReg As String
        Dim strInfo As String
        Dim in1 As String
        Dim out1 As String
        Dim in1Qty As String
        Dim out1Qty As String
        Dim out1Qty1 As String
        Dim out1Qty2 As String
        Dim out1Qty3 As String
        Dim parameter As String
        Dim Acquire As Boolean
        Dim TrialLicense As Boolean

        path = "RSA1024<RSAKeyValue><Modulus>reCEAXUk/IZmVlmhDpm6WIX/MlantUc1hsC0mBnjlbvbU2hu/P8JH61xhhjMq2ve2tr33HRxnnpMyRHErvk0WQlJ0ajlX50n4jVrXBae43MajUJ3tqnOZzxB1fqIZ/NwErW7C56qKIOpNPMdd4MVQoGWqvJjeqvhJl5NOT9f4xE=</Modulus><Exponent>AQAB</Exponent></RSAKeyValue>"
        ' The key text goes through Enc here and comes back through Dec when SoftwareCode is set.
        ' For ordinary characters, Enc followed by Dec returns the original text.
        encodedstring = Activelock.Enc(path)

        Dim globals As New Globals()

        ' Initialize global variables
        Levels = ""
        Levele = ""
        strReg = ""
        strInfo = ""
        in1 = ""
        out1 = ""
        in1Qty = ""
        out1Qty = ""
        out1Qty1 = ""
        out1Qty2 = ""
        out1Qty3 = ""

        ' Every property below is set on this new instance before Init is called, and Acquire only
        ' runs after Init.
        MyActiveLock = globals.NewInstance()

        With MyActiveLock
            .SoftwareName = "Capability Architect"
            .SoftwareVersion = "1.0"

            'this password is used to protect the Activelock from export and
            'import of critical properties.
            .SoftwarePassword = "<SOFTWARE_PASSWORD>"

            .LicenseKeyType = IActiveLock.ALLicenseKeyTypes.alsRSA

            .TrialType = IActiveLock.ALTrialTypes.trialDays
            .TrialLength = 90

            ' The hide types are bit flags, so Or combines all three storage methods into one
            ' value.
            .TrialHideType = IActiveLock.ALTrialHideTypes.trialSteganography Or IActiveLock.ALTrialHideTypes.trialHiddenFolder Or IActiveLock.ALTrialHideTypes.trialRegistryPerUser
            .TrialWarning = IActiveLock.ALTrialWarningTypes.trialWarningPersistent

            .SoftwareCode = Activelock.Dec(encodedstring)

            .LockType = IActiveLock.ALLockTypes.lockNone

            ' The folder is created first because the auto-register path built next points into
            ' it.
            If Directory.Exists("c:\temp") = False Then Directory.CreateDirectory("c:\temp")

            ' With the values above, this gives "c:\temp\Capability Architect1.0.all".
            parameter = "c:\temp\" & .SoftwareName & .SoftwareVersion & ".all"
            .AutoRegisterKeyPath = parameter
            If File.Exists(parameter) Then Acquire = True

            .AutoRegister = IActiveLock.ALAutoRegisterTypes.alsEnableAutoRegistration

            .CheckTimeServerForClockTampering = IActiveLock.ALTimeServerTypes.alsDontCheckTimeServer
            .CheckSystemFilesForClockTampering = IActiveLock.ALSystemFilesTypes.alsDontCheckSystemFiles

            .LicenseFileType = IActiveLock.ALLicenseFileTypes.alsLicenseFilePlain
            .KeyStoreType = IActiveLock.LicStoreType.alsFile
            ' path is reused here because encodedstring has already been derived from its earlier
            ' value. This gives, for example, "<current directory>\Capability Architect1.0.lic".
            path = System.IO.Directory.GetCurrentDirectory & "\" & .SoftwareName & .SoftwareVersion & ".lic"
            .KeyStorePath = path
            ' The notifier is handed out before Init so the caller can attach handlers before any
            ' license events are raised.
            ActiveLockEventSink = .EventNotifier
            .Init(System.Windows.Forms.Application.StartupPath, parameter)
        End With

        Try
            With MyActiveLock
                ' if Acquire is not successful, an exception is returned, requiring this command to be wrapped in a try catch
                .Acquire(Levels, Levele, strReg, strInfo, in1, out1, in1Qty, out1Qty, out1Qty1, out1Qty2, out1Qty3, "")
            End With

        Catch ex As Exception

            ' Only errors whose description mentions "no valid license" get a message box. Any
            ' other Acquire failure still falls through to the "No license" return.
            If Err.Description.Contains("no valid license") And Not TrialLicense Then
                MsgBox(Err.Number & ": " & Err.Description)
            End If

            ' Acquire may already have filled Levels before throwing, and if so that text is shown
            ' to the user.
            If Levels <> "" Then
                MsgBox(Levels, vbInformation, "Capability Architect")
            End If

            Return "No license"
        End Try

        ' A non-empty Levels after a successful Acquire is handled as a limited license, whose
        ' Levele text is shown and returned.
        If Levels <> "" Then
            Dim strNotification() As String = Levels.Split(vbCr) 'Break into array by cr

            Dim TotalTrial As Integer

            TotalTrial = MyActiveLock.RemainingTrialDays Or MyActiveLock.RemainingTrialRuns

            Dim _LicenseType As Integer
            Dim _UnitID As Integer
            Dim _MaintenanceDate As Integer

            ' These conversions sit outside the Try, so non-numeric text in Levele, strReg or
            ' strInfo makes CInt throw out of this function.
            TotalTrial = CInt(Levele)
            _LicenseType = CInt(strReg)
            _UnitID = CInt(strInfo)
            _MaintenanceDate = CInt(strInfo)

            Dim splash As New frmSplash(CStr(Levele))

            ' ShowDialog refuses a form that is already visible, so the splash is hidden first.
            ' ShowDialog then blocks until the user closes it.
            splash.Visible = False
            splash.ShowDialog()   'Show licence info.

            ActiveLockInit = CStr(Levele)
        Else
            Dim sDate As String = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern()
            Dim sTime As String = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern()

            ActiveLockInit = "permanent" 'everything is great, continue running the app below here
        End If
    End Function

    ''' <summary>
    ''' Reads ActiveLock3_6Net.dll from the startup folder, computes its CRC32 and returns it as
    ''' eight hex digits. If the file is missing, or the digits differ from the embedded value, the
    ''' process stops with End.
    ''' </summary>
    Public Function VerifyActiveLockNETdll() As String
        '***********************************************************
        ' VerifyActiveLockNETdll returns -
        '       a non zero value if a valid ActiveLock3_6Net.dll
        '       is resident in the folder.
        '       This number id the CRC value of the ActiveLock3_6Net.dll
        '***********************************************************
        Dim hash As New ActiveLock3_6NET.CRC32
        Dim CRC As Integer = 0
        Dim fs As System.IO.FileStream
        Dim strEnc As String
        Dim strActiveLockDllFilePath As String

        strActiveLockDllFilePath = Application.StartupPath & "\ActiveLock3_6Net.dll"

        ' End terminates the whole application at once, so callers never see a return value in
        ' this case.
        If Not (File.Exists(strActiveLockDllFilePath)) Then
            strEnc = "42B.441.4FC.483.512.457.4A4.4C5.441.499.231.35A.2F7.39C.1FA.44C.4A4.4A4.160.4BA.4C5.4FC.160.462.4C5.507.4BA.44C"
            MsgBox(Activelock.Dec(strEnc))
            End
        End If

        ' The file is opened read-only with FileShare.Read, so other readers of the DLL are not
        ' blocked while the CRC is computed.
        fs = New System.IO.FileStream(Application.StartupPath & "\ActiveLock3_6Net.dll", System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read, 8192)
        CRC = hash.GetCrc32(fs)

        ' X8 pads to eight uppercase digits, so a CRC of 255 gives "000000FF". A negative Integer
        ' is formatted as its two's complement, so -1 gives "FFFFFFFF".
        VerifyActiveLockNETdll = String.Format("{0:X8}", CRC)
        'Check that the CRC matches the embedded value

        fs.Close()

        Debug.WriteLine("Hash: " & CStr(CRC))

        'Does the "expected" value = actual value
        strEnc = Enc(VerifyActiveLockNETdll)
        ' This is an exact string comparison, so the decoded embedded value must equal the
        ' eight-digit uppercase text produced above.
        If VerifyActiveLockNETdll <> Dec("2CB.268.2CB.21B.21B.25D.2EC.273") Then
            strEnc = "42B.441.4FC.483.512.457.4A4.4C5.441.499.231.35A.2F7.39C.1FA.44C.4A4.4A4.160.478.42B.4F1.160.436.457.457.4BA.160.441.4C5.4E6.4E6.507.4D0.4FC.457.44C.1FA"
            MsgBox(Activelock.Dec(strEnc) & vbCrLf & vbCrLf & "If you are getting this error message, it might mean that the Activelock DLL might be corrupted," & vbCrLf & "tampered with or the CRC of the Activelock DLL in your application directory does not match" & vbCrLf & "the CRC value embedded in your application." & vbCrLf & vbCrLf & "Just change the VerifyActiveLockNETdll() routine to make the embedded CRC the same as the" & vbCrLf & "actual CRC.", MsgBoxStyle.Information)
            End
        End If

    End Function

    ''' <summary>
    ''' Multiplies each character code by 11 and writes it in hex, joining the pieces with dots. For
    ''' example, "Z" is 90 × 11 = 990, which gives "3DE". An empty input skips the loop and returns
    ''' Nothing.
    ''' </summary>
    Public Function Enc(ByRef strdata As String) As String
        ' take in the data string and return encoded result
        Dim i As Integer
        Dim length As Integer
        Dim result As Integer
        Dim hexresult As String = Nothing

        length = Len(strdata)
        For i = 1 To length
            result = Asc(Mid(strdata, i, 1)) * 11
            If hexresult = "" Then
                hexresult = Hex(result)
            Else
                hexresult = hexresult & "." & Hex(result)
            End If
        Next i
        Enc = hexresult
    End Function

    Public Function Dec(ByRef strdata As String) As String
        'data string containes delimited&"." with hex val of each ascii character
        'this function is used to decode the data string and return the ascii string

        Dim result As Integer
        Dim s() As String = Nothing

        s = Split(strdata, ".")
        Dec = ""
        For result = LBound(s) To UBound(s)
            ' Reverses Enc by reading each dot-separated piece as hex and dividing by 11. For
            ' example, "3DE" is 990, 990 / 11 = 90, which gives "Z".
            Dec = Dec & Chr(CInt("&h" & s(result)) / 11)
        Next result
    End Function

End Module
