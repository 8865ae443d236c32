Imports System.Runtime.InteropServices
Imports ShowReminders
Imports Status = QuariRex.LicenseFunctions.enumLicenseStatuses

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The add-in as Outlook runs it: loaded and started once by the Outlook stand-in (only one
''' ThisAddIn can be built in a process), whose windows live on a UI thread of their own.
''' </summary>
Public Class AddInTests
    ''' <summary>
    ''' The title LicenseInfo_Load sets from the LicenseInfo_DialogTitle resource; the tests compare
    ''' the titles of closed modal windows with it.
    ''' </summary>
    Private Const LICENSE_INFO_TITLE As String = "ShowReminders License Information"
    ''' <summary>
    ''' Lazy gives one start per test run, shared by every test, so ThisAddIn's shared fields carry
    ''' over from one test to the next.
    ''' </summary>
    Private Shared ReadOnly outlook As New Lazy(Of OutlookHost.MainWindow)(AddressOf StartOutlook)

    Private Shared Function StartOutlook() As OutlookHost.MainWindow
        ' A fresh install: the trial counts from the date of the folder that holds the add-in.
        IO.Directory.SetLastWriteTime(AppDomain.CurrentDomain.BaseDirectory, Now)
        ' The calling thread blocks on this until the UI thread has built and shown the window or
        ' failed, so window and failure are set before they are read.
        Dim started As New Threading.ManualResetEventSlim
        Dim window As OutlookHost.MainWindow = Nothing
        Dim failure As Exception = Nothing
        Dim ui As New Threading.Thread(Sub()
                                           Try
                                               window = OutlookHost.Start("ShowReminders.dll")
                                               window.Show()
                                           Catch ex As Exception
                                               failure = ex
                                           End Try
                                           ' Set runs before Application.Run, which does not
                                           ' return while Outlook runs; waiting for the loop to
                                           ' end would block forever.
                                           started.Set()
                                           If failure Is Nothing Then Application.Run(window)
                                       End Sub) With {.IsBackground = True}
        ' WinForms windows and their message loop need a single-threaded apartment; this must be
        ' set before Start.
        ui.SetApartmentState(Threading.ApartmentState.STA)
        ui.Start()
        started.Wait()
        ' A start-up exception is rethrown on the test's thread, so the failure surfaces in the
        ' test that first touched outlook.Value.
        If failure IsNot Nothing Then Throw New InvalidOperationException("Outlook did not start", failure)
        Return window
    End Function

    ''' <summary>
    ''' Runs the action on the UI thread, closes each modal window it opens (message boxes,
    ''' dialogs) and returns their titles. A UI thread that does not come back fails the test.
    ''' </summary>
    Private Shared Function OnUi(ByVal action As Action) As List(Of String)
        Dim titles As New List(Of String)
        Dim failure As Exception = Nothing
        Dim run = outlook.Value.BeginInvoke(Sub()
                                                ' The timer ticks on the UI thread while a modal
                                                ' window runs its own message loop, so it can close
                                                ' a message box or dialog that would otherwise block
                                                ' action forever.
                                                Dim closer As New Timer With {.Interval = 300}
                                                AddHandler closer.Tick, Sub()
                                                                            ' The last modal form in OpenForms is taken. A
                                                                            ' MsgBox is not a WinForms Form, yet the tests
                                                                            ' expect its title, so in this setup it must appear
                                                                            ' among OpenForms.
                                                                            Dim open = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal)
                                                                            If open Is Nothing Then Return
                                                                            titles.Add(open.Text)
                                                                            open.Close()
                                                                        End Sub
                                                closer.Start()
                                                Try
                                                    ' An exception is kept, not thrown, so that
                                                    ' BeginInvoke's callback does not break the UI
                                                    ' thread; it is rethrown on the test's thread.
                                                    action()
                                                Catch ex As Exception
                                                    failure = ex
                                                Finally
                                                    closer.Dispose()
                                                End Try
                                            End Sub)
        ' 60 seconds allows for several modal windows closed one per 300 ms tick; a hang fails the
        ' test instead of blocking the run.
        Assert.True(run.AsyncWaitHandle.WaitOne(TimeSpan.FromSeconds(60)), "the UI thread did not come back")
        If failure IsNot Nothing Then Throw New Exception("on the UI thread: " & failure.Message, failure)
        Return titles
    End Function

    Private Shared Function Find(ByVal form As Form, ByVal name As String) As Control
        ' Find searches nested controls too; Single throws if the name matches no control or more
        ' than one.
        Return form.Controls.Find(name, True).Single()
    End Function

    <Fact>
    Public Sub StartUpOnAFreshInstallIsInTrialWithTheRemindersHooked()
        OnUi(Sub()
                 Assert.Equal(Status.VALID_TRIAL, CType(ThisAddIn.iLicenseStatus, Status))
                 ' The add-in must have subscribed to the same Reminders object the host's
                 ' Application hands out through GetService.
                 Assert.Same(outlook.Value.Application.Reminders, CType(outlook.Value.AddIn, ThisAddIn).objReminders)
             End Sub)
    End Sub

    <Fact>
    Public Sub TheRibbonXmlGivesAShowRemindersButtonThatOpensLicenseInfo()
        Dim titles = OnUi(Sub()
                              Dim bar = outlook.Value.Controls(0).Controls.Cast(Of Control)()
                              ' The ShowReminders button is built by MainWindow from the label of
                              ' a ribbon XML button and runs its onAction callback by reflection.
                              CType(bar.Single(Function(c) c.Text = "ShowReminders"), Button).PerformClick()
                          End Sub)
        Assert.Equal({LICENSE_INFO_TITLE}, titles)
    End Sub

    ''' <summary>
    ''' For VALID_TRIAL, a 14-day trial and a folder dated now give 14 as the format string's {0},
    ''' so "14 days left" is expected.
    ''' </summary>
    <Theory>
    <InlineData(Status.VALID_TRIAL, "Trial Period", "14 days left")>
    <InlineData(Status.TRIAL_EXPIRED, "Trial Period Expired", "Your trial has expired")>
    <InlineData(Status.VALID_LICENSE, Nothing, Nothing)>
    Public Sub LicenseInfoShowsTheStatusWithItsBoxesWhereTheDesignerPutsThem(ByVal licenseStatus As Status, ByVal trialTitle As String, ByVal trialText As String)
        OnUi(Sub()
                 ThisAddIn.iLicenseStatus = licenseStatus
                 ' Stored details are set so the VALID_LICENSE case can check that Load copies
                 ' them into the text boxes.
                 ThisAddIn.stLicenseDetails = New QuariRex.LicenseDetails.License With {.sEmailAddress = "user@example.com", .sRegistrationKey = "stored key"}
                 Try
                     Using form As New LicenseInfo
                         form.Show()
                         Dim trial = Find(form, "gbTrial"), licence = Find(form, "gbLicenseDetails")
                         If licenseStatus = Status.VALID_LICENSE Then
                             Assert.False(trial.Visible)
                             ' With a valid licence, Load moves the licence box to the point the
                             ' designer gave the trial box, so both Locations are equal.
                             Assert.Equal(trial.Location, licence.Location)
                             Assert.Equal("user@example.com", Find(form, "txtEmailAddress").Text)
                             Assert.Equal("stored key", Find(form, "txtRegistrationKey").Text)
                             Assert.False(Find(form, "btnRegister").Visible)
                         Else
                             Assert.True(trial.Visible)
                             ' The trial layout keeps the designer's positions, with the header
                             ' label, the trial box and the licence box stacked in that order.
                             Assert.True(trial.Top > Find(form, "lblDescription").Bottom AndAlso licence.Top > trial.Bottom, "trial box below the header, licence box below it")
                             Assert.Equal(trialTitle, trial.Text)
                             Assert.Contains(trialText, Find(form, "llPurchaseNow").Text)
                             Assert.True(Find(form, "btnRegister").Visible)
                         End If
                     End Using
                 Finally
                     ' Restored even when an assertion fails, because later tests read the shared
                     ' status and expect a trial.
                     ThisAddIn.iLicenseStatus = Status.VALID_TRIAL
                 End Try
             End Sub)
    End Sub

    <Fact>
    Public Sub RegisterAsksForTheEmailThenRejectsAKeyThatFailsTheCheck()
        Dim titles = OnUi(Sub()
                              Using form As New LicenseInfo
                                  form.Show()
                                  Dim register = CType(Find(form, "btnRegister"), Button)
                                  ' The first click has an empty email, so only the missing-email
                                  ' message appears and the key is not checked.
                                  register.PerformClick()
                                  Find(form, "txtEmailAddress").Text = "user@example.com"
                                  ' This key is expected to fail ValidateLicense, so the second
                                  ' click gives the invalid-registration message and leaves
                                  ' Register visible.
                                  Find(form, "txtRegistrationKey").Text = "123-456781"
                                  register.PerformClick()
                                  Assert.True(register.Visible)
                              End Using
                          End Sub)
        ' Both message boxes take their title from ShowReminders_MessageBoxTitle, so one
        ' missing-email box and one invalid-registration box give two equal titles.
        Assert.Equal({"ShowReminders", "ShowReminders"}, titles)
        ' Status changes only after a valid key has been written, so a rejected key leaves it
        ' VALID_TRIAL.
        Assert.Equal(Status.VALID_TRIAL, CType(ThisAddIn.iLicenseStatus, Status))
    End Sub

    <DllImport("libX11.so.6")>
    Private Shared Function XOpenDisplay(ByVal name As IntPtr) As IntPtr
    End Function

    <DllImport("libX11.so.6")>
    Private Shared Function XDefaultRootWindow(ByVal display As IntPtr) As IntPtr
    End Function

    <DllImport("libX11.so.6")>
    Private Shared Function XQueryTree(ByVal display As IntPtr, ByVal window As IntPtr, ByRef root As IntPtr, ByRef parent As IntPtr, ByRef children As IntPtr, ByRef count As Integer) As Integer
    End Function

    ''' <summary>The window in front of all others: XQueryTree lists them from the bottom up.</summary>
    Private Shared Function FrontWindow() As Integer
        Dim display = XOpenDisplay(IntPtr.Zero)
        Dim root, parent, children As IntPtr, count As Integer
        XQueryTree(display, XDefaultRootWindow(display), root, parent, children, count)
        ' Each entry of the children array is pointer-sized, so the last one, the front window, is
        ' at offset (count - 1) * IntPtr.Size; 32 bits are read to compare with the Integer
        ' target_hwnd.
        Return Marshal.ReadInt32(children, (count - 1) * IntPtr.Size)
    End Function

    <Fact>
    Public Sub EachReminderThatComesDueBringsTheReminderWindowToTheFront()
        ' target_hwnd is a private instance field, read by reflection from the add-in the host
        ' created.
        Dim handle = GetType(ThisAddIn).GetField("target_hwnd", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        ' Closing the Reminder window dismisses it; Outlook makes a new one after the next ReminderFire.
        Dim dismiss = Sub() OnUi(Sub() Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Text = "Reminder")?.Close())
        Dim remind = Sub(subject As String)
                         ' No modal window should appear while the trial is valid.
                         Assert.Empty(OnUi(Sub()
                                               outlook.Value.Subject.Text = subject
                                               outlook.Value.RemindNow()
                                           End Sub))
                         ' Read after OnUi returns, when ReminderFire and the window the stub made
                         ' afterwards have both been handled.
                         Dim reminderWindow = CInt(handle.GetValue(outlook.Value.AddIn))
                         Assert.NotEqual(0, reminderWindow)
                         Assert.Equal(reminderWindow, FrontWindow())
                     End Sub
        ' Starting with no Reminder window makes the first reminder take the stub's path that
        ' builds a new window after ReminderFire.
        dismiss()
        remind("Team meeting")
        ' The window is now open, so the stub lists this reminder in it and brings the main window
        ' back in front; the add-in must raise it again.
        remind("Dentist")
        dismiss()
        ' After another dismissal, a new Reminder window, with a new handle, must be found and
        ' brought to the front.
        remind("Call back")
    End Sub

    <Fact>
    Public Sub InAnExpiredTrialAReminderShowsTheExpiryMessageThenLicenseInfo()
        ' As where the pop-up has never been shown.
        Using key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\RalvoNex\ShowReminders", True)
            ' Removing PopUpShown makes the run look as though the expiry pop-up has never been
            ' shown.
            If key IsNot Nothing Then key.DeleteValue("PopUpShown", False)
        End Using
        Dim titles = OnUi(Sub()
                              ThisAddIn.iLicenseStatus = Status.TRIAL_EXPIRED
                              Try
                                  outlook.Value.RemindNow()
                              Finally
                                  ThisAddIn.iLicenseStatus = Status.VALID_TRIAL
                              End Try
                          End Sub)
        ' The timer closes the expiry warning first, then the LicenseInfo dialog, so the titles
        ' come in that order.
        Assert.Equal({"WARNING!", LICENSE_INFO_TITLE}, titles)
    End Sub
End Class
