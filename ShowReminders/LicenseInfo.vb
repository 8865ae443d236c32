' Shows the add-in's licence or trial state and lets the user register a key. Load reads the
' shared ThisAddIn state (iLicenseStatus, stLicenseDetails, rmStringMsgs) to choose which group
' boxes appear and where the licence box sits. The register button checks the entered email and
' key with LicenseFunctions, saves them through LicenseDetails, and then changes the shared status
' and layout the same way Load does for a valid licence. Both link labels open the purchase page.
Imports QuariRex

Public Class LicenseInfo

  Const PURCHASE_URL As String = "www.ralvonex.com/Pages/ShowReminders.aspx"

  Dim logger As NLog.Logger = NLog.LogManager.GetCurrentClassLogger()
  ''' <summary>
  ''' Design-time positions captured in Load; btnRegister_Click reuses ptGBLicenseNoTrialPosition,
  ''' so it depends on Load having run first.
  ''' </summary>
  Dim ptGBTrial As Point
  Dim ptGBLicenseTrialPosition As Point
  Dim ptGBLicenseNoTrialPosition As Point

  Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
    ' Cancel is returned whether or not a registration succeeded.
    Me.DialogResult = Windows.Forms.DialogResult.Cancel
    Me.Close()
    ' Clears the shared popup flag only after Close has been called.
    ThisAddIn.bPopUpShow = False
  End Sub

  Private Sub LicenseInfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    Try

      Dim lf As New LicenseFunctions()

      Me.Text = ThisAddIn.rmStringMsgs.GetString("LicenseInfo_DialogTitle")

      ' The designer places the trial box above the licence box; without the trial box, the
      ' licence box takes its place.
      ptGBTrial = Me.gbTrial.Location
      ptGBLicenseTrialPosition = Me.gbLicenseDetails.Location
      ptGBLicenseNoTrialPosition = Me.gbTrial.Location

      ' Check the current license status
      Select Case ThisAddIn.iLicenseStatus
        Case LicenseFunctions.enumLicenseStatuses.VALID_TRIAL
          Me.gbTrial.Visible = True
          Me.gbTrial.Text = ThisAddIn.rmStringMsgs.GetString("LicenseInfo_TrialLabel")
          ' The days left fill the single format placeholder, e.g. a result of 12 is inserted as
          ' "12".
          Me.llPurchaseNow.Text = String.Format(ThisAddIn.rmStringMsgs.GetString("LicenseInfo_TrialText"), lf.GetTrialDaysLeft(ThisAddIn.iTrialDaysDuration).ToString())
          ' Both trial cases put the boxes back at their captured design positions.
          Me.gbTrial.Location = ptGBTrial
          Me.gbLicenseDetails.Location = ptGBLicenseTrialPosition
          Me.btnRegister.Visible = True

        Case LicenseFunctions.enumLicenseStatuses.TRIAL_EXPIRED
          Me.gbTrial.Visible = True
          Me.gbTrial.Text = ThisAddIn.rmStringMsgs.GetString("LicenseInfo_TrialLabel_Expired")
          Me.llPurchaseNow.Text = ThisAddIn.rmStringMsgs.GetString("LicenseInfo_TrialText_Expired")
          Me.gbTrial.Location = ptGBTrial
          Me.gbLicenseDetails.Location = ptGBLicenseTrialPosition
          Me.btnRegister.Visible = True

        Case LicenseFunctions.enumLicenseStatuses.VALID_LICENSE
          Me.gbTrial.Visible = False
          Me.gbLicenseDetails.Location = ptGBLicenseNoTrialPosition
          ' A valid licence shows the stored email and key instead of the trial box.
          Me.txtEmailAddress.Text = ThisAddIn.stLicenseDetails.sEmailAddress
          Me.txtRegistrationKey.Text = ThisAddIn.stLicenseDetails.sRegistrationKey
          Me.btnRegister.Visible = False
      End Select


    Catch ex As Exception
      ' Any failure is only logged, and the dialog still opens with whatever was set before the
      ' exception.
      logger.Error("Error in License Popup Dialog" + ex.ToString())
    End Try

  End Sub

  Private Sub llPurchaseNow_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llPurchaseNow.LinkClicked
    ' Both link labels start the same page through the shell's default handler.
    System.Diagnostics.Process.Start(PURCHASE_URL)
  End Sub

  Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
    System.Diagnostics.Process.Start(PURCHASE_URL)
  End Sub

  Private Sub btnRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegister.Click
    logger.Trace("Starting btnRegister_Click")
    Dim iReturnValue As Integer

    ' Check to see if an email address and registration key were entered
    If Me.txtEmailAddress.Text = "" Then
      ' Only an exactly empty box is rejected; whitespace goes on to validation, and the email is
      ' checked first, so each click shows at most one message.
      MsgBox(ThisAddIn.rmStringMsgs.GetString("LicenseInfo_MissingEmailAddress"), vbOKOnly, ThisAddIn.rmStringMsgs.GetString("ShowReminders_MessageBoxTitle"))
    ElseIf Me.txtRegistrationKey.Text = "" Then
      MsgBox(ThisAddIn.rmStringMsgs.GetString("LicenseInfo_MissingRegistrationKey"), vbOKOnly, ThisAddIn.rmStringMsgs.GetString("ShowReminders_MessageBoxTitle"))
    Else
      ' Check the registration key entered to see if it is valid
      Dim licFunctions As New QuariRex.LicenseFunctions
      ' Only enumValidationStatus.VALID_LICENSE counts as valid; every other return value is reported
      ' as invalid.
      iReturnValue = licFunctions.ValidateLicense(Me.txtEmailAddress.Text, Me.txtRegistrationKey.Text)

      If (iReturnValue = LicenseFunctions.enumValidationStatus.VALID_LICENSE) Then
        ' License entered is valid
        ' Store the registration information in the registry
        Dim objLicenseDetails As New QuariRex.LicenseDetails
        ' The shared details take the entered values before the write, so if the write fails they
        ' still hold them while iLicenseStatus is unchanged.
        ThisAddIn.stLicenseDetails.sEmailAddress = Me.txtEmailAddress.Text
        ThisAddIn.stLicenseDetails.sRegistrationKey = Me.txtRegistrationKey.Text

        If objLicenseDetails.WriteLicenseDetails("ShowReminders", QuariRex.LicenseDetails.enumLicenseVersion.RETAIL_VERSION, ThisAddIn.stLicenseDetails) = True Then

          ' Set the license state to licensed (not trial)
          MsgBox(ThisAddIn.rmStringMsgs.GetString("LicenseInfo_SuccessfulRegistration"), vbOKOnly, ThisAddIn.rmStringMsgs.GetString("ShowReminders_MessageBoxTitle"))
          ' The status changes only after a successful write, and the layout changes below match
          ' the VALID_LICENSE branch of Load.
          ThisAddIn.iLicenseStatus = LicenseFunctions.enumLicenseStatuses.VALID_LICENSE
          gbTrial.Visible = False
          gbLicenseDetails.Location = ptGBLicenseNoTrialPosition
          Me.txtEmailAddress.Text = ThisAddIn.stLicenseDetails.sEmailAddress
          Me.txtRegistrationKey.Text = ThisAddIn.stLicenseDetails.sRegistrationKey
          Me.btnRegister.Visible = False
        Else
          logger.Error("Unable to write registration details to registry.")
          MsgBox(ThisAddIn.rmStringMsgs.GetString("LicenseInfo_CannotWriteToRegistry"), vbOKOnly, ThisAddIn.rmStringMsgs.GetString("ShowReminders_MessageBoxTitle"))
        End If
      Else
        ' Tell user that the registration information is invalid and to please try again
        MsgBox(ThisAddIn.rmStringMsgs.GetString("LicenseInfo_InvalidRegistration"), vbOKOnly, ThisAddIn.rmStringMsgs.GetString("ShowReminders_MessageBoxTitle"))
        ' Only the email is logged, never the key.
        logger.Error("Invalid registration entered - Email address: " & Me.txtEmailAddress.Text)
      End If
    End If
    logger.Trace("DONE with btnRegister_Click")
  End Sub


End Class
