Option Compare Text
Option Explicit On

Imports Microsoft.Win32
''' <summary>
''' Persists licensing and trial state in the Windows registry and builds a machine identity from
''' hardware serials. The plain user, email, reference number and activation key values share one
''' vendor subkey, while the counters, submission flags and encrypted fields sit under the
''' Microsoft\Resource\Address subkey of HKEY_LOCAL_MACHINE. Counters and flags are stored as
''' character codes: setters pass values through Asc, and getters undo that through Chr or
''' arithmetic, so each getter and setter pair must stay in step. DemoCheck ties these together: it
''' advances the trial counter, then shows the demo and registration dialogs unless the submission
''' flag reads "1". The Encrypted* functions read ciphertext through the matching getter and return
''' it decrypted with Simple3Des.
''' </summary>
Module mdlRegistration
    Public RegistrationDone As Boolean = False
    Public ReRegistrationDone As Boolean = False
    ''' <summary>
    ''' When True, DemoCheck leaves the trial counter as it is, so running the check from that path
    ''' does not change the stored count.
    ''' </summary>
    Public CalledFromMainMenu As Boolean = False
    ''' <summary>
    ''' Starting value of the trial counter; a reset through SetCNTRToRegistry(True) stores 65 + 10
    ''' = 75.
    ''' </summary>
    Public Const DemoNoOfTimes As Integer = 10
    ''' <summary>
    ''' Starting value of the verification counter; a reset stores 65 + 3 = 68, which
    ''' VerificationCOUNT reads back as 3.
    ''' </summary>
    Public Const VerificationNoOfTimes As Integer = 3
    ''' <summary>
    ''' Returns the trial counter as text, e.g. "75" after a reset; the "" default comes back when
    ''' the value is absent, and DemoCheck treats that as a first run.
    ''' </summary>
    Public Function GetCNTRFromRegistry() As String
        Dim ProcessDump As String
        ProcessDump = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Resource\Address", "ProcessID", "")
        Return ProcessDump
    End Function
    ''' <summary>
    ''' With True, resets the counter to 65 + DemoNoOfTimes; with False, lowers it by one, e.g. 75
    ''' becomes 74. The Chr/Asc round trip leaves the number unchanged apart from that step and
    ''' stores it as an integer.
    ''' </summary>
    Public Sub SetCNTRToRegistry(ByVal NEWVALUE As Boolean)
        Dim [CHAR] As String
        If NEWVALUE = False Then
            ' If the stored value is empty or not numeric, or the decrement falls outside the
            ' character range, the error is swallowed and the SetValue statement is skipped, so
            ' the stored value stays as it was.
            On Error Resume Next
            ' The stored string is converted implicitly to a number before one is subtracted.
            [CHAR] = Chr(GetCNTRFromRegistry() - 1)
            My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Resource\Address", "ProcessID", Asc([CHAR]))
        Else
            [CHAR] = Chr(65 + DemoNoOfTimes)
            My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Resource\Address", "ProcessID", Asc([CHAR]))
        End If
    End Sub
    ''' <summary>
    ''' Returns the fixed value 10 without reading the registry, so the check at the end of
    ''' DemoCheck takes the True branch.
    ''' </summary>
    Public Function DEMOCOUNT() As Integer
        Dim iCOUNT As Integer
        iCOUNT = 10

        Return iCOUNT
    End Function
    ''' <summary>
    ''' Reads the verification counter from the AddressID value, in the same form as the trial
    ''' counter.
    ''' </summary>
    Public Function GetVerificationCNTRFromRegistry() As String
        Dim ProcessDump As String
        ProcessDump = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Resource\Address", "AddressID", "")
        Return ProcessDump
    End Function
    ''' <summary>
    ''' Uses the same reset and decrement scheme as SetCNTRToRegistry: True stores 68, False lowers
    ''' the stored code by one, and errors from an empty or non-numeric value are swallowed.
    ''' </summary>
    Public Sub SetVerificationCNTRToRegistry(ByVal NEWVALUE As Boolean)
        Dim [CHAR] As String
        If NEWVALUE = False Then
            On Error Resume Next
            [CHAR] = Chr(GetVerificationCNTRFromRegistry() - 1)
            My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Resource\Address", "AddressID", Asc([CHAR]))
        Else
            [CHAR] = Chr(65 + VerificationNoOfTimes)
            My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Resource\Address", "AddressID", Asc([CHAR]))
        End If
    End Sub
    ''' <summary>
    ''' The repeated expression reduces to the stored value minus 65, i.e. the remaining count: 68
    ''' gives 3, 66 gives 1, and 64 gives -1, which the final clamp turns into 0. The stored value
    ''' must convert to a number for the subtraction to work.
    ''' </summary>
    Public Function VerificationCOUNT() As Integer
        Dim iCOUNT As Integer
        iCOUNT = 0
        If VerificationNoOfTimes - (65 + VerificationNoOfTimes - GetVerificationCNTRFromRegistry()) <= 1 Then
            iCOUNT = 0
        End If
        ' When the difference is exactly 1 the result is 1, the same value the Else branch would
        ' produce.
        If (VerificationNoOfTimes - (65 + VerificationNoOfTimes - GetVerificationCNTRFromRegistry())) - 1 = 0 Then
            iCOUNT = 1
        Else
            iCOUNT = VerificationNoOfTimes - (65 + VerificationNoOfTimes - GetVerificationCNTRFromRegistry())
        End If
        ' Clamps stored values below 65 to zero, so callers never receive a negative count.
        If iCOUNT < 0 Then
            iCOUNT = 0
        End If
        Return iCOUNT
    End Function
    Public Function GetUIDFromRegistry() As String
        '====================================================================
        ' Gets the Unique Identifier from the Registry, Returns it.
        '====================================================================
        Dim sUID As String
        ' GetValue returns Nothing instead of the "" default when the DeviceCache key itself does
        ' not exist.
        sUID = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\DeviceCache", "DeviceGUID", "")
        Return sUID
    End Function
    Public Sub SetUIDToRegistry(ByVal sUID As String)
        ' SetValue creates the key if it is missing. Writing under HKEY_LOCAL_MACHINE needs rights
        ' to that hive, and this setter has no error trap, so a failure propagates to the caller.
        My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\DeviceCache", "DeviceGUID", sUID)
        '====================================================================
        ' Write the Unique Identifier to Registry
        '====================================================================
    End Sub
    Public Function GetActivationKeyFromRegistry() As String
        '====================================================================
        ' Gets the Activation Key from the Registry, Returns it.
        '====================================================================
        Dim sActivationKey As String
        ' The activation key is kept in plain text, under the same key as the user, email and
        ' reference number values.
        sActivationKey = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\ELDELIN Solutions\Meta-Data", "ActivationKey", "")
        Return sActivationKey
    End Function
    Public Sub SetActivationKeyToRegistry(ByVal sActivationKey As String)
        My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\ELDELIN Solutions\Meta-Data", "ActivationKey", sActivationKey)
    End Sub
    Public Function GetUserIDFromRegistry() As String
        '====================================================================
        ' Gets the User ID from the Registry, Returns it.
        '====================================================================
        Dim sUserID As String
        sUserID = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\ELDELIN Solutions\Meta-Data", "UserID", "")
        Return sUserID
    End Function
    Public Sub SetUserIDToRegistry(ByVal sUserID As String)
        My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\ELDELIN Solutions\Meta-Data", "UserID", sUserID)
    End Sub
    Public Function GetEncryptedMetaChartCHILDIDFromRegistry() As String

        Dim sUserID As String
        ' Reads ZoneParse from the KeyBinding subkey rather than the Address subkey used by
        ' GetEncryptedCHILDIDFromRegistry, so the two are separate values despite sharing a name.
        sUserID = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Resource\KeyBinding", "ZoneParse", "")
        Return sUserID
    End Function

    Public Function GetEmailIDFromRegistry() As String
        '====================================================================
        ' Gets the Email ID from the Registry, Returns it.
        '====================================================================
        Dim sEmailID As String
        ' Unlike the ProcessDump value read by GetEncryptedEmailIDFromRegistry, this value is
        ' stored unencrypted.
        sEmailID = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\ELDELIN Solutions\Meta-Data", "EmailID", "")
        Return sEmailID
    End Function
    Public Sub SetEmailIDToRegistry(ByVal sEmailID As String)
        My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\ELDELIN Solutions\Meta-Data", "EmailID", sEmailID)
        '====================================================================
        ' Write the Email ID to Registry
        '====================================================================
    End Sub
    Public Function GetReferenceNumberFromRegistry() As String
        '====================================================================
        ' Gets the Reference Number from the Registry, Returns it.
        '====================================================================
        Dim sReferenceNumber As String
        sReferenceNumber = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\ELDELIN Solutions\Meta-Data", "ReferenceNumber", "")
        Return sReferenceNumber
    End Function
    Public Sub SetReferenceNumberToRegistry(ByVal sReferenceNumber As String)
        My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\ELDELIN Solutions\Meta-Data", "ReferenceNumber", sReferenceNumber)
        '====================================================================
        ' Write the Reference Number to Registry
        '====================================================================
    End Sub
    Public Function GetRegistrationSubmissionCompletedFromRegistry() As String
        '====================================================================
        ' Gets the Registration Submission Completed flag from the Registry, Returns it.
        '====================================================================
        Dim sVal As String
        ' The flag is stored as a character code and turned back with Chr, so a stored 49 reads as
        ' "1", the value DemoCheck treats as completed. The default 0 yields Chr(0), which never
        ' equals "1".
        sVal = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Resource\Address", "ProtocolID", 0)

        sVal = Chr(sVal)
        Return sVal
    End Function
    Public Sub SetRegistrationSubmissionCompletedToRegistry(ByVal sVal As String)
        '====================================================================
        ' Write the Registration Submission Completed flag to Registry
        '====================================================================

        On Error Resume Next
        ' Asc stores the code of the first character of sVal, e.g. "1" becomes 49. An empty string
        ' makes Asc fail, and the swallowed error leaves the flag unchanged.
        My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Resource\Address", "ProtocolID", Asc(sVal))

    End Sub
    Public Function GetSubscriptionRenewalSubmissionCompletedFromRegistry() As String
        '====================================================================
        ' Gets the Subscription Renewal Submission Completed flag from the Registry, Returns it.
        '====================================================================
        Dim sVal As String
        ' Uses the same character-code scheme as the registration flag, kept in the separate
        ' Protocol2Id value.
        sVal = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Resource\Address", "Protocol2Id", 0)
        sVal = Chr(sVal)
        Return sVal
    End Function
    Public Sub SetSubscriptionRenewalSubmissionCompletedToRegistry(ByVal sVal As String)
        '====================================================================
        ' Write the Subscription Renewal Submission Completed flag to Registry
        '====================================================================
        On Error Resume Next
        My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Resource\Address", "Protocol2Id", Asc(sVal))
    End Sub
    Public Function GetEncryptedEmailIDFromRegistry() As String
        '====================================================================
        ' Gets the Encrypted Email ID from the Registry, Returns it.
        '====================================================================
        Dim sVal As String
        ' Returns the stored ciphertext unchanged; EncryptedEmailID decrypts it.
        sVal = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Resource\Address", "ProcessDump", "")
        Return sVal
    End Function
    Public Sub SetEncryptedEmailIDToRegistry(ByVal sVal As String)
        '====================================================================
        ' Write the Encrypted Email ID to Registry
        '====================================================================
        On Error Resume Next
        ' The caller must pass text that is already encrypted. It is stored as given, and a failed
        ' write is silently ignored.
        My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Resource\Address", "ProcessDump", sVal)
    End Sub
    Public Function GetEncryptedCHILDIDFromRegistry() As String
        '====================================================================
        ' Gets the Encrypted Child ID from the Registry, Returns it.
        '====================================================================
        Dim sVal As String
        ' Pairs with SetEncryptedCHILDIDToRegistry; EncryptedCHILDID decrypts this value.
        sVal = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Resource\Address", "ZoneParse", "")
        Return sVal
    End Function
    Public Sub SetEncryptedCHILDIDToRegistry(ByVal sVal As String)
        '====================================================================
        ' Write the Encrypted Child ID to Registry
        '====================================================================
        On Error Resume Next
        My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Resource\Address", "ZoneParse", sVal)

    End Sub
    Public Function GetEncryptedRenewCHILDIDFromRegistry() As String
        '====================================================================
        ' Gets the Encrypted Renewal Child ID from the Registry, Returns it.
        '====================================================================
        Dim sVal As String
        ' ZoneParse2 holds the renewal child ID apart from the first child ID in ZoneParse, so
        ' writing one never overwrites the other.
        sVal = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Resource\Address", "ZoneParse2", "")
        Return sVal
    End Function
    Public Sub SetEncryptedRenewCHILDIDToRegistry(ByVal sVal As String)
        '====================================================================
        ' Write the Encrypted Renewal Child ID to Registry
        '====================================================================
        On Error Resume Next
        My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Resource\Address", "ZoneParse2", sVal)

    End Sub
    Public Function GetEncryptedUSERIDFromRegistry() As String
        '====================================================================
        ' Gets the Encrypted User ID from the Registry, Returns it.
        '====================================================================
        Dim sVal As String
        ' Ciphertext for the user ID; the plain copy read by GetUserIDFromRegistry is a separate
        ' value.
        sVal = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Resource\Address", "ResourceDump", "")
        Return sVal
    End Function
    Public Sub SetEncryptedUSERIDToRegistry(ByVal sVal As String)
        '====================================================================
        ' Write the Encrypted User ID to Registry
        '====================================================================
        On Error Resume Next
        My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Resource\Address", "ResourceDump", sVal)

    End Sub
    Public Function GetEncryptedExpiryDateFromRegistry() As String
        '====================================================================
        ' Gets the Encrypted Expiry Date from the Registry, Returns it.
        '====================================================================
        Dim sVal As String
        ' The expiry date exists only in encrypted form. EncryptedExpiryDate returns it as
        ' decrypted text and leaves any date parsing to its caller.
        sVal = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Resource\Address", "NetPacket", "")

        Return sVal
    End Function
    Public Sub SetEncryptedExpiryDateToRegistry(ByVal sVal As String)
        '====================================================================
        ' Write the Encrypted Expiry Date to Registry
        '====================================================================
        On Error Resume Next
        My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Resource\Address", "NetPacket", sVal)
    End Sub
    Public Function GetEncryptedREFERENCEIDFromRegistry() As String
        '====================================================================
        ' Gets the Encrypted Reference ID from the Registry, Returns it.
        '====================================================================
        Dim sVal As String
        ' Ciphertext for the reference ID; the plain reference number read by
        ' GetReferenceNumberFromRegistry is kept separately.
        sVal = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Resource\Address", "ApplicationDump", "")
        Return sVal
    End Function
    Public Sub SetEncryptedREFERENCEIDToRegistry(ByVal sVal As String)
        '====================================================================
        ' Write the Encrypted Reference ID to Registry
        '====================================================================
        On Error Resume Next
        My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Resource\Address", "ApplicationDump", sVal)

    End Sub
    Public Function GetEncryptedREGISTEREDTOFromRegistry() As String
        '====================================================================
        ' Gets the Encrypted Registered To name from the Registry, Returns it.
        '====================================================================
        Dim sVal As String
        ' Ciphertext for the registered-to name, decrypted by EncryptedRegisteredTo.
        sVal = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Resource\Address", "CoreDump", "")
        Return sVal
    End Function
    Public Sub SetEncryptedREGISTEREDTOToRegistry(ByVal sVal As String)
        '====================================================================
        ' Write the Encrypted Registered To name to Registry
        '====================================================================
        On Error Resume Next
        My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Resource\Address", "CoreDump", sVal)

    End Sub
    ''' <summary>
    ''' Returns False when the submission flag reads "1". Otherwise it shows frmDemoCheck, then
    ''' frmRegistration if ShowRegistrationForm is set, and returns True because DEMOCOUNT is
    ''' nonzero. The counter update comes first, so it runs whatever the flag says.
    ''' </summary>
    Public Function DemoCheck() As Boolean
        If CalledFromMainMenu = False Then
            ' An empty counter marks a first run and is seeded to 75; later calls lower it by one
            ' each time, e.g. 75, 74, 73.
            If GetCNTRFromRegistry() = "" Then
                SetCNTRToRegistry(True)
            Else
                SetCNTRToRegistry(False)
            End If
        End If

        ' The empty Then branch means a completed submission skips both dialogs and falls through
        ' to Return False.
        If GetRegistrationSubmissionCompletedFromRegistry() = "1" Then
        Else
            frmDemoCheck.ShowDialog()
            ' ShowRegistrationForm is read only after frmDemoCheck has closed.
            If ShowRegistrationForm = True Then
                frmRegistration.ShowDialog()
            End If
            If DEMOCOUNT() = 0 Then
                Return False
            Else
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Queries WMI for Win32_BaseBoard through late-bound Object calls; Exit For keeps only the
    ''' first board's serial. A blank serial, or no board instance at all, yields the fixed
    ''' "CSN00000", so the result is never empty.
    ''' </summary>
    Public Function MBSerialNumber() As String
        Dim cpu As String = ""
        Dim usrRow As Object
        Dim usrRows As Object
        Dim objWMI As Object
        objWMI = GetObject("WinMgmts:")
        usrRows = objWMI.InstancesOf("Win32_BaseBoard")
        For Each usrRow In usrRows
            cpu = cpu & usrRow.SerialNumber
            Exit For
        Next usrRow
        MBSerialNumber = Trim(cpu)
        If Trim(MBSerialNumber) = "" Then
            MBSerialNumber = "CSN00000"
        End If
    End Function

    Public Function HDDSerialNumber() As String
        Dim objFS As Object
        Dim objDrive As Object
        objFS = CreateObject("Scripting.FileSystemObject")
        ' Resolves the drive for "C:" and reads its volume serial number rather than a physical
        ' disk serial, so reformatting the volume changes the value.
        objDrive = objFS.GetDrive(objFS.GetDriveName(objFS.GetAbsolutePathName("C:")))
        ' The numeric serial is appended to the "HDSN" prefix, giving a string like HDSN followed
        ' by digits.
        HDDSerialNumber = "HDSN" & objDrive.SerialNumber
    End Function
    ''' <summary>
    ''' Despite its name, this returns plain text: it reads the stored ciphertext and decrypts it
    ''' with a Simple3Des instance built from the shared key. Each Encrypted* function below follows
    ''' the same pattern and creates its own Simple3Des on every call; how an empty or malformed
    ''' value is handled is up to DecryptData.
    ''' </summary>
    Public Function EncryptedEmailID() As String
        Dim StringToBeEncrypted As String
        Dim EncryptionKey As String = "<ENCRYPTION_KEY>"
        Dim objTdes As New Simple3Des(EncryptionKey)
        StringToBeEncrypted = GetEncryptedEmailIDFromRegistry()
        EncryptedEmailID = objTdes.DecryptData(StringToBeEncrypted)
    End Function
    Public Function EncryptedUSERID() As String
        Dim StringToBeEncrypted As String
        Dim EncryptionKey As String = "<ENCRYPTION_KEY>"
        Dim objTdes As New Simple3Des(EncryptionKey)
        StringToBeEncrypted = GetEncryptedUSERIDFromRegistry()
        ' Decrypts the ResourceDump value written by SetEncryptedUSERIDToRegistry.
        EncryptedUSERID = objTdes.DecryptData(StringToBeEncrypted)
    End Function
    Public Function EncryptedReferenceID() As String
        Dim StringToBeEncrypted As String
        Dim EncryptionKey As String = "<ENCRYPTION_KEY>"
        Dim objTdes As New Simple3Des(EncryptionKey)
        StringToBeEncrypted = GetEncryptedREFERENCEIDFromRegistry()
        ' Decrypts the ApplicationDump value with the same key as the other fields.
        EncryptedReferenceID = objTdes.DecryptData(StringToBeEncrypted)
    End Function
    Public Function EncryptedRegisteredTo() As String
        Dim StringToBeEncrypted As String
        Dim EncryptionKey As String = "<ENCRYPTION_KEY>"
        Dim objTdes As New Simple3Des(EncryptionKey)
        StringToBeEncrypted = GetEncryptedREGISTEREDTOFromRegistry()
        EncryptedRegisteredTo = objTdes.DecryptData(StringToBeEncrypted)
    End Function
    Public Function EncryptedExpiryDate() As String
        Dim StringToBeEncrypted As String
        Dim EncryptionKey As String = "<ENCRYPTION_KEY>"
        Dim objTdes As New Simple3Des(EncryptionKey)
        StringToBeEncrypted = GetEncryptedExpiryDateFromRegistry()
        ' The result is text, not a Date; callers must parse it themselves.
        EncryptedExpiryDate = objTdes.DecryptData(StringToBeEncrypted)
    End Function
    Public Function EncryptedCHILDID() As String
        Dim StringToBeEncrypted As String
        Dim EncryptionKey As String = "<ENCRYPTION_KEY>"
        Dim objTdes As New Simple3Des(EncryptionKey)
        StringToBeEncrypted = GetEncryptedCHILDIDFromRegistry()
        ' Decrypts the Address copy of ZoneParse.
        EncryptedCHILDID = objTdes.DecryptData(StringToBeEncrypted)
    End Function
    Public Function EncryptedRenewCHILDID() As String
        Dim StringToBeEncrypted As String
        Dim EncryptionKey As String = "<ENCRYPTION_KEY>"
        Dim objTdes As New Simple3Des(EncryptionKey)
        StringToBeEncrypted = GetEncryptedRenewCHILDIDFromRegistry()
        ' Decrypts ZoneParse2, the renewal counterpart of EncryptedCHILDID.
        EncryptedRenewCHILDID = objTdes.DecryptData(StringToBeEncrypted)
    End Function
    Public Function EncryptedMetaChartCHILDID() As String
        Dim StringToBeEncrypted As String
        Dim EncryptionKey As String = "<ENCRYPTION_KEY>"
        Dim objTdes As New Simple3Des(EncryptionKey)
        StringToBeEncrypted = GetEncryptedMetaChartCHILDIDFromRegistry()
        ' Uses the KeyBinding copy of ZoneParse, unlike EncryptedCHILDID, which decrypts the
        ' Address copy.
        EncryptedMetaChartCHILDID = objTdes.DecryptData(StringToBeEncrypted)
    End Function
End Module
