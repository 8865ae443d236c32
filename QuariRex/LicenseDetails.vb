Imports Microsoft.Win32
Imports System.Xml.XPath

Public Class LicenseDetails
    ''' <summary>
    ''' Prefix of every key path GetKey builds; the app name and, optionally, REGISTRATION_NODE are
    ''' appended, so app "Demo" gives this prefix followed by "Demo\Registration".
    ''' </summary>
    Private Const COMPANY_NAME_NODE As String = "Software\RalvoNex\"
    Private Const REGISTRATION_NODE As String = "\Registration"
    Private Const EMAIL_KEY As String = "RegisteredEmail"
    Private Const REGISTRATION_KEY As String = "RegisteredKey"
    Private Const POPUPSHOWN_KEY As String = "PopUpShown"

    ''' <summary>
    ''' The version picks the registry hive in GetKey: RETAIL_VERSION uses the current user's hive,
    ''' and any other value uses the local machine hive. ENTERPRISE_VERSION makes every reader and
    ''' writer except GetPopUpShownDate report success without touching any values.
    ''' </summary>
    Public Enum enumLicenseVersion
        RETAIL_VERSION = 1
        TERMINAL_SERVER_VERSION = 2
        ENTERPRISE_VERSION = 3
    End Enum

    Public Structure License
        Dim sRegistrationKey As String
        Dim sEmailAddress As String
    End Structure

    ''' <summary>
    ''' Reads both values from the app's Registration subkey into pLD and returns True only when
    ''' both exist. If the subkey or either value is missing, pLD keeps its prior contents and the
    ''' result is False. Enterprise returns True with pLD left unfilled.
    ''' </summary>
    Function GetLicenseDetails(ByVal psAppName As String, ByVal piLicenseType As enumLicenseVersion, ByRef pLD As License) As Boolean

        Dim Key As RegistryKey = GetKey(psAppName, piLicenseType)
        Dim sEml As String
        Dim sKey As String
        
        GetLicenseDetails = False

        If piLicenseType = enumLicenseVersion.ENTERPRISE_VERSION Then
            GetLicenseDetails = True
            Exit Function
        ElseIf Not IsNothing(Key) Then
            
            sEml = CStr(Key.GetValue(EMAIL_KEY))
            sKey = CStr(Key.GetValue(REGISTRATION_KEY))

            If Not IsNothing(sKey) And Not IsNothing(sEml) And Not IsNothing(sKey) Then
                pLD.sEmailAddress = sEml
                pLD.sRegistrationKey = sKey
                GetLicenseDetails = True
            End If
        End If

    End Function

    ''' <summary>
    ''' Opens the existing Registration subkey writable and stores both fields. The subkey is not
    ''' created, so if it is absent the result is False. Errors from SetValue, such as having no
    ''' write access to the local machine hive, surface as exceptions.
    ''' </summary>
    Function WriteLicenseDetails(ByVal psAppName As String, ByVal piLicenseVersion As enumLicenseVersion, ByVal pLicense As License) As Boolean

        Dim Key As RegistryKey = GetKey(psAppName, piLicenseVersion, True)

        WriteLicenseDetails = False

        If piLicenseVersion = enumLicenseVersion.ENTERPRISE_VERSION Then
            WriteLicenseDetails = True
        ElseIf Not IsNothing(Key) Then

            Key.SetValue(EMAIL_KEY, pLicense.sEmailAddress)
            Key.SetValue(REGISTRATION_KEY, pLicense.sRegistrationKey)

            WriteLicenseDetails = True
        End If

    End Function

    
    ''' <summary>
    ''' pNode chooses between the Registration subkey (True) and the app's own key (False). pbWrite
    ''' is passed to OpenSubKey, which returns Nothing when the path does not exist.
    ''' </summary>
    Private Function GetKey(ByVal psAppName As String, ByVal piLicenseVersion As enumLicenseVersion, _
                    Optional ByVal pbWrite As Boolean = False, Optional ByVal pNode As Boolean = True) As RegistryKey

        Dim sNode As String

        If pNode Then
            sNode = COMPANY_NAME_NODE & psAppName & REGISTRATION_NODE
        Else
            sNode = COMPANY_NAME_NODE & psAppName
        End If

        If piLicenseVersion = enumLicenseVersion.RETAIL_VERSION Then
            GetKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(sNode, pbWrite)
        Else
            GetKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(sNode, pbWrite)
        End If
    End Function

    ''' <summary>
    ''' Writes today's date, with the time stripped, as PopUpShown under the app key itself, not
    ''' under Registration. The Date is stored in its string form.
    ''' </summary>
    Function WriteReminderShownDate(ByVal psAppName As String, ByVal piLicenseVersion As enumLicenseVersion) As Boolean

        Dim Key As RegistryKey = GetKey(psAppName, piLicenseVersion, True, False)

        WriteReminderShownDate = False

        If piLicenseVersion = enumLicenseVersion.ENTERPRISE_VERSION Then
            WriteReminderShownDate = True
        ElseIf Not IsNothing(Key) Then

            Key.SetValue(POPUPSHOWN_KEY, Now.Date)

            WriteReminderShownDate = True
        End If
    End Function

    ''' <summary>
    ''' Returns "" only when the app key cannot be opened. No enterprise shortcut applies here, so
    ''' the hive chosen by the version is always read.
    ''' </summary>
    Function GetPopUpShownDate(ByVal psAppName As String, ByVal piLicenseVersion As enumLicenseVersion) As String

        Dim Key As RegistryKey = GetKey(psAppName, piLicenseVersion, False, False)

        GetPopUpShownDate = ""

        If Not IsNothing(Key) Then
            GetPopUpShownDate = CStr(Key.GetValue(POPUPSHOWN_KEY))
        End If

    End Function

End Class
