Imports Microsoft.Win32

''' <summary>
''' LicenseDetails opens its keys and never creates them: Setup does, and so does this test, under
''' an application name of its own.
''' </summary>
Public Class LicenseDetailsTests
    Private Const APP As String = "QuariRexTests"
    Private Const APP_KEY As String = "Software\RalvoNex\" & APP
    Private Const RETAIL As LicenseDetails.enumLicenseVersion = LicenseDetails.enumLicenseVersion.RETAIL_VERSION

    <Fact>
    Public Sub DetailsAndPopUpDateWrittenToTheRegistryComeBackOnceTheKeysExist()
        Dim details As New LicenseDetails
        Dim license As New LicenseDetails.License With {.sEmailAddress = "user@example.com", .sRegistrationKey = "any stored text"}
        Dim read As LicenseDetails.License
        ' The False flag stops the delete from throwing when the key is absent, so every run
        ' starts with no keys.
        Registry.CurrentUser.DeleteSubKeyTree(APP_KEY, False)

        ' Both calls return False while the Registration subkey is missing.
        Assert.False(details.WriteLicenseDetails(APP, RETAIL, license))
        Assert.False(details.GetLicenseDetails(APP, RETAIL, read))

        ' Only the Registration subkey is created, and Close releases the handle that CreateSubKey
        ' returns.
        Registry.CurrentUser.CreateSubKey(APP_KEY & "\Registration").Close()
        Try
            Assert.True(details.WriteLicenseDetails(APP, RETAIL, license))
            Assert.True(details.GetLicenseDetails(APP, RETAIL, read))
            Assert.Equal(license, read)

            Assert.True(details.WriteReminderShownDate(APP, RETAIL))
            ' The stored date must convert back to midnight of the current day to equal Today.
            Assert.Equal(Today, CDate(details.GetPopUpShownDate(APP, RETAIL)))
        Finally
            ' Without the False flag this throws if the key is missing, and it removes
            ' Registration along with the rest of the test key.
            Registry.CurrentUser.DeleteSubKeyTree(APP_KEY)
        End Try
    End Sub
End Class
