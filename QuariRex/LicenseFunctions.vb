Imports System.Reflection
Imports System.IO

Public Class LicenseFunctions
    ''' <summary>
    ''' Default trial length in days, used by GetLicenseStatus, GetTrialDaysLeft and
    ''' CheckTrialStatus.
    ''' </summary>
    Const iTrialDays As Integer = 14


    Public Enum enumValidationStatus
        VALID_LICENSE = 0
        INVALID_FORMAT = 1
        INVALID_NUMBER = 2
    End Enum

    ''' <summary>
    ''' GetLicenseStatus returns these values as an Integer.
    ''' </summary>
    Public Enum enumLicenseStatuses
        VALID_LICENSE = 1
        VALID_TRIAL = 2
        TRIAL_EXPIRED = 3
    End Enum

    ''' <summary>
    ''' An empty or Nothing registration key falls back to the install-age trial check. Otherwise
    ''' the Integer from ValidateLicense is used as a Boolean. A valid key gives 0 (False), so the
    ''' result is VALID_LICENSE. A bad format (1) or bad number (2) is True and leads to the trial
    ''' check.
    ''' </summary>
    Function GetLicenseStatus(ByVal piLicenseVersion As enumLicenseStatuses, Optional ByVal pLD As LicenseDetails.License = Nothing, _
    Optional ByVal piTrialDays As Integer = iTrialDays) As Integer

        GetLicenseStatus = enumLicenseStatuses.TRIAL_EXPIRED

        ' A piLicenseVersion equal to TRIAL_EXPIRED (3) returns 0 at once, without looking at pLD
        ' or the install date.
        If piLicenseVersion = enumLicenseStatuses.TRIAL_EXPIRED Then
            GetLicenseStatus = enumValidationStatus.VALID_LICENSE
        ElseIf IsNothing(pLD) Or pLD.sRegistrationKey = "" Then
            GetLicenseStatus = CheckTrialStatus(piTrialDays)

        Else
            If ValidateLicense(pLD.sEmailAddress, pLD.sRegistrationKey) Then
                GetLicenseStatus = CheckTrialStatus(piTrialDays)
            Else
                GetLicenseStatus = enumLicenseStatuses.VALID_LICENSE
            End If
        End If

    End Function

    ''' <summary>
    ''' Goes negative once the trial is over. For example, installed 20 days ago with 14 trial days
    ''' gives -6.
    ''' </summary>
    Function GetTrialDaysLeft(Optional ByVal piTrialDays As Integer = iTrialDays) As Integer
        Dim iResult As Integer = GetInstalledDays()

        GetTrialDaysLeft = piTrialDays - iResult

    End Function

    Private Function CheckTrialStatus(Optional ByVal piTrialDays As Integer = iTrialDays) As Integer
        ' Get File Information/Date/Time
        ' Determine Days since Installed
        ' If greater than 14 return trial expired

        Dim iDays As Integer = GetInstalledDays()

        ' The comparison is strict, so with 14 trial days day 14 is still VALID_TRIAL and day 15
        ' is TRIAL_EXPIRED.
        If iDays > piTrialDays Then
            CheckTrialStatus = enumLicenseStatuses.TRIAL_EXPIRED
        Else
            CheckTrialStatus = enumLicenseStatuses.VALID_TRIAL
        End If


    End Function

    ''' <summary>
    ''' Install age is measured from the creation time of the folder that holds the running
    ''' assembly. TimeSpan.Days truncates, so 13 days 23 hours counts as 13.
    ''' </summary>
    Private Function GetInstalledDays() As Integer

        Dim FileInstalled As Assembly = Assembly.GetExecutingAssembly()
        Dim fName As String = FileInstalled.Location

        Dim InstallDate As Date
        Dim TimeDifference As TimeSpan
        ' Turns the CodeBase URI into a local file path so Path.GetDirectoryName can take its
        ' folder.
        Dim sPath As String = New Uri(FileInstalled.CodeBase).LocalPath.ToString
        Dim dir As String = Path.GetDirectoryName(sPath)
        
        ' This reads the folder's creation time, not the assembly file's, so recreating or copying
        ' the folder resets the count.
        InstallDate = File.GetCreationTime(dir)

        TimeDifference = Now - InstallDate
        GetInstalledDays = TimeDifference.Days


    End Function


    ''' <summary>
    ''' Worked example: "123-456789" becomes "123456789". Its digits sum to 45, and 45 Mod 9 = 0, so
    ''' the result is VALID_LICENSE (0). "123-456788" sums to 44 and gives INVALID_NUMBER (2).
    ''' </summary>
    Function ValidateLicense(ByVal psEmail As String, ByVal psRegKey As String) As Integer
        ' Registration Key as 123-456789 (3 digit character, 6 digit number)
        ' Add up all nine digits of the key
        ' If the sum is divisible by 9, pass
        ' Return relevant number response
    
        ValidateLicense = enumValidationStatus.INVALID_FORMAT
        Dim sStringWithinKey As String


        ' Mid is 1-based, so the dash must be the fourth of exactly ten characters, leaving nine
        ' digit positions around it.
        If Len(psRegKey) = 10 And Mid(psRegKey, 4, 1) = "-" Then


            'psRegKey format validated
            sStringWithinKey = Mid(psRegKey, 1, 3) & Mid(psRegKey, 5)

            ' A non-numeric body keeps the INVALID_FORMAT default set at entry.
            If IsNumeric(sStringWithinKey) Then
                'Read in each char (integer - of course)
                Dim iLicenseByte As Integer = 0
                ' Each of the nine characters is converted and added, so the sum ranges from 0 to
                ' 81.
                For i = 1 To 9
                    'Add each char
                    iLicenseByte += CDbl(Mid(sStringWithinKey, i, 1))

                Next
                'Check sum divisible by 9
                '   If Yes, valid (0)
                '   If No, invalid (2)
                If iLicenseByte Mod 9 = 0 Then
                    ValidateLicense = enumValidationStatus.VALID_LICENSE
                Else
                    ValidateLicense = enumValidationStatus.INVALID_NUMBER
                End If
            End If
        Else
            ' INVALID FORMAT - needs to be 123-123456 or whatever
            ValidateLicense = enumValidationStatus.INVALID_FORMAT
        End If

    End Function

    Private Function ConvertByteToHexString(ByVal b As Byte) As String


        ' Gives two uppercase hex digits, for example 10 becomes "0A".
        ConvertByteToHexString = b.ToString("X2")

    End Function

    ''' <summary>
    ''' Uses the same folder creation time as GetInstalledDays but returns the date itself instead
    ''' of an age in days.
    ''' </summary>
    Function GetInstalledDate() As Date
        Dim FileInstalled As Assembly = Assembly.GetExecutingAssembly()
        Dim fName As String = FileInstalled.Location

        Dim InstallDate As Date
        Dim sPath As String = New Uri(FileInstalled.CodeBase).LocalPath.ToString
        Dim dir As String = Path.GetDirectoryName(sPath)

        InstallDate = File.GetCreationTime(dir)

        GetInstalledDate = InstallDate
    End Function
End Class
