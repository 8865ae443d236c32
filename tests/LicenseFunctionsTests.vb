''' <summary>
''' Checks license key validation and the trial clock, which runs from the last-write time of the
''' folder holding the LicenseFunctions assembly. The key tests pass straight to ValidateLicense.
''' The trial tests move that folder's timestamp to set how many days have passed since install. The
''' expired test puts the timestamp back to Now when it finishes, and the fresh-install test sets
''' its own.
''' </summary>
Public Class LicenseFunctionsTests
    Private ReadOnly functions As New LicenseFunctions

    ' The trial counts from the date of the folder that holds QuariRex.dll.
    Private Shared ReadOnly installFolder As String = IO.Path.GetDirectoryName(GetType(LicenseFunctions).Assembly.Location)

    ''' <summary>
    ''' Measured against the well-formed "123-456781", the first key has one trailing digit too few,
    ''' the second an extra leading digit, and the third uses letters.
    ''' </summary>
    <Theory>
    <InlineData("123-45678")>
    <InlineData("1234-56789")>
    <InlineData("ABC-DEFGHI")>
    Public Sub KeysOfTheWrongShapeAreInvalidFormat(ByVal key As String)
        Assert.Equal(LicenseFunctions.enumValidationStatus.INVALID_FORMAT, CType(functions.ValidateLicense("user@example.com", key), LicenseFunctions.enumValidationStatus))
    End Sub

    <Fact>
    Public Sub WellFormedKeyWhoseDigitSumIsNotDivisibleByNineIsInvalidNumber()
        ' The digits sum to 1+2+3+4+5+6+7+8+1 = 37, and 37 mod 9 = 1.
        Assert.Equal(LicenseFunctions.enumValidationStatus.INVALID_NUMBER, CType(functions.ValidateLicense("user@example.com", "123-456781"), LicenseFunctions.enumValidationStatus))
    End Sub

    <Fact>
    Public Sub FreshInstallIsInTrialEvenWithStoredDetailsThatFailTheCheck()
        ' A write time of Now means zero elapsed days, so all 14 trial days remain.
        IO.Directory.SetLastWriteTime(installFolder, Now)
        Dim failing As New LicenseDetails.License With {.sEmailAddress = "user@example.com", .sRegistrationKey = "123-456781"}

        Assert.Equal(LicenseFunctions.enumLicenseStatuses.VALID_TRIAL, CType(functions.GetLicenseStatus(LicenseFunctions.enumLicenseStatuses.VALID_TRIAL, Nothing, 14), LicenseFunctions.enumLicenseStatuses))
        Assert.Equal(LicenseFunctions.enumLicenseStatuses.VALID_TRIAL, CType(functions.GetLicenseStatus(LicenseFunctions.enumLicenseStatuses.VALID_TRIAL, failing, 14), LicenseFunctions.enumLicenseStatuses))
        Assert.Equal(14, functions.GetTrialDaysLeft(14))
    End Sub

    <Fact>
    Public Sub MoreDaysInstalledThanTheTrialLengthIsExpired()
        IO.Directory.SetLastWriteTime(installFolder, Now.AddDays(-20))
        Try
            Assert.Equal(LicenseFunctions.enumLicenseStatuses.TRIAL_EXPIRED, CType(functions.GetLicenseStatus(LicenseFunctions.enumLicenseStatuses.VALID_TRIAL, Nothing, 14), LicenseFunctions.enumLicenseStatuses))
            ' Twenty elapsed days against a 14-day trial gives 14 − 20 = −6, and the result is not
            ' clamped at zero.
            Assert.Equal(-6, functions.GetTrialDaysLeft(14))
        Finally
            IO.Directory.SetLastWriteTime(installFolder, Now)
        End Try
    End Sub
End Class
