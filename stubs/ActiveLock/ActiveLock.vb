' Stand-in for the ActiveLock3_6NET licence library, which can't be had here.
' It has only the types and members that src/Activelock.vb and src/Main.vb use, written from
' those callers. It grants no licence: Acquire always fails with "no valid license"; there is
' no key and no trial.

''' <summary>The enumerations the caller sets on the licence object.</summary>
Public Interface IActiveLock
    Enum ALLicenseKeyTypes
        alsRSA = 1
    End Enum
    Enum ALTrialTypes
        trialDays = 1
    End Enum
    <Flags()> Enum ALTrialHideTypes
        trialSteganography = 1
        trialHiddenFolder = 2
        trialRegistryPerUser = 4
    End Enum
    Enum ALTrialWarningTypes
        trialWarningPersistent = 1
    End Enum
    Enum ALLockTypes
        lockNone = 0
    End Enum
    Enum ALAutoRegisterTypes
        alsEnableAutoRegistration = 1
    End Enum
    Enum ALTimeServerTypes
        alsDontCheckTimeServer = 0
    End Enum
    Enum ALSystemFilesTypes
        alsDontCheckSystemFiles = 0
    End Enum
    Enum ALLicenseFileTypes
        alsLicenseFilePlain = 0
    End Enum
    Enum LicStoreType
        alsFile = 1
    End Enum
End Interface

''' <summary>The licence object the caller configures and asks for a licence.</summary>
Public Interface _IActiveLock
    Property SoftwareName As String
    Property SoftwareVersion As String
    Property SoftwarePassword As String
    Property SoftwareCode As String
    Property LicenseKeyType As IActiveLock.ALLicenseKeyTypes
    Property TrialType As IActiveLock.ALTrialTypes
    Property TrialLength As Integer
    Property TrialHideType As IActiveLock.ALTrialHideTypes
    Property TrialWarning As IActiveLock.ALTrialWarningTypes
    Property LockType As IActiveLock.ALLockTypes
    Property AutoRegisterKeyPath As String
    Property AutoRegister As IActiveLock.ALAutoRegisterTypes
    Property CheckTimeServerForClockTampering As IActiveLock.ALTimeServerTypes
    Property CheckSystemFilesForClockTampering As IActiveLock.ALSystemFilesTypes
    Property LicenseFileType As IActiveLock.ALLicenseFileTypes
    Property KeyStoreType As IActiveLock.LicStoreType
    Property KeyStorePath As String
    ReadOnly Property EventNotifier As ActiveLockEventNotifier
    ReadOnly Property RemainingTrialDays As Integer
    ReadOnly Property RemainingTrialRuns As Integer
    Sub Init(ByVal appPath As String, ByRef autoLicString As String)
    Sub Acquire(ByRef strMsg As String, ByRef strRemainingTrialDays As String, ByRef strRegisteredLevel As String,
                ByRef strRegisteredInfo As String, ByRef str1 As String, ByRef str2 As String, ByRef str3 As String,
                ByRef str4 As String, ByRef str5 As String, ByRef str6 As String, ByRef str7 As String,
                ByVal str8 As String)
End Interface

''' <summary>Events of the licence object (the caller holds it WithEvents and handles none).</summary>
Public Class ActiveLockEventNotifier
End Class

''' <summary>Gives the caller its licence object.</summary>
Public Class Globals
    Public Function NewInstance() As _IActiveLock
        Return New ActiveLockStandIn()
    End Function
End Class

''' <summary>CRC of a file, as VerifyActiveLockNETdll asks.</summary>
Public Class CRC32
    Public Function GetCrc32(ByVal stream As IO.Stream) As Integer
        Dim crc As UInteger = &HFFFFFFFFUI
        Dim b = stream.ReadByte()
        Do While b >= 0
            crc = crc Xor CUInt(b)
            For i = 1 To 8
                crc = If((crc And 1UI) <> 0, (crc >> 1) Xor &HEDB88320UI, crc >> 1)
            Next
            b = stream.ReadByte()
        Loop
        Return CInt(crc Xor &HFFFFFFFFUI) ' wraps like the unchecked Int32 a CRC is kept in
    End Function
End Class

Friend Class ActiveLockStandIn
    Implements _IActiveLock

    Public Property SoftwareName As String Implements _IActiveLock.SoftwareName
    Public Property SoftwareVersion As String Implements _IActiveLock.SoftwareVersion
    Public Property SoftwarePassword As String Implements _IActiveLock.SoftwarePassword
    Public Property SoftwareCode As String Implements _IActiveLock.SoftwareCode
    Public Property LicenseKeyType As IActiveLock.ALLicenseKeyTypes Implements _IActiveLock.LicenseKeyType
    Public Property TrialType As IActiveLock.ALTrialTypes Implements _IActiveLock.TrialType
    Public Property TrialLength As Integer Implements _IActiveLock.TrialLength
    Public Property TrialHideType As IActiveLock.ALTrialHideTypes Implements _IActiveLock.TrialHideType
    Public Property TrialWarning As IActiveLock.ALTrialWarningTypes Implements _IActiveLock.TrialWarning
    Public Property LockType As IActiveLock.ALLockTypes Implements _IActiveLock.LockType
    Public Property AutoRegisterKeyPath As String Implements _IActiveLock.AutoRegisterKeyPath
    Public Property AutoRegister As IActiveLock.ALAutoRegisterTypes Implements _IActiveLock.AutoRegister
    Public Property CheckTimeServerForClockTampering As IActiveLock.ALTimeServerTypes Implements _IActiveLock.CheckTimeServerForClockTampering
    Public Property CheckSystemFilesForClockTampering As IActiveLock.ALSystemFilesTypes Implements _IActiveLock.CheckSystemFilesForClockTampering
    Public Property LicenseFileType As IActiveLock.ALLicenseFileTypes Implements _IActiveLock.LicenseFileType
    Public Property KeyStoreType As IActiveLock.LicStoreType Implements _IActiveLock.KeyStoreType
    Public Property KeyStorePath As String Implements _IActiveLock.KeyStorePath
    Public ReadOnly Property EventNotifier As New ActiveLockEventNotifier Implements _IActiveLock.EventNotifier
    ''' <summary>
    ''' Never assigned here, so both read 0; the real library reports the days and runs left in the
    ''' trial.
    ''' </summary>
    Public ReadOnly Property RemainingTrialDays As Integer Implements _IActiveLock.RemainingTrialDays
    Public ReadOnly Property RemainingTrialRuns As Integer Implements _IActiveLock.RemainingTrialRuns

    Public Sub Init(ByVal appPath As String, ByRef autoLicString As String) Implements _IActiveLock.Init
    End Sub

    Public Sub Acquire(ByRef strMsg As String, ByRef strRemainingTrialDays As String, ByRef strRegisteredLevel As String,
                       ByRef strRegisteredInfo As String, ByRef str1 As String, ByRef str2 As String, ByRef str3 As String,
                       ByRef str4 As String, ByRef str5 As String, ByRef str6 As String, ByRef str7 As String,
                       ByVal str8 As String) Implements _IActiveLock.Acquire
        Throw New ApplicationException("There is no valid license (the licence library is a stand-in that grants none).")
    End Sub
End Class
