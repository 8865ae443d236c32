' An Outlook add-in that, when a reminder fires and the stored license status allows it, finds
' Outlook's reminder window and restores it or forces it topmost; otherwise it shows license
' prompts on a day schedule. The constructor stores the factory, Initialize gets the host
' Application and builds the task pane collection, and FinishInitialization starts the Startup
' handler, which reads the license status into iLicenseStatus and hooks the Reminders collection.
' ShowRemindersRibbon, created here, reads the same iLicenseStatus when its button is pressed.
' target_hwnd carries the found window handle from one reminder fire to the next.
Imports NLog
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports System.Diagnostics

<Global.Microsoft.VisualStudio.Tools.Applications.Runtime.StartupObjectAttribute(0),  _
 Global.System.Security.Permissions.PermissionSetAttribute(Global.System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")>  _
Partial Public NotInheritable Class ThisAddIn
    Inherits Global.Microsoft.Office.Tools.Outlook.OutlookAddInBase

    Friend WithEvents CustomTaskPanes As Global.Microsoft.Office.Tools.CustomTaskPaneCollection

    Friend WithEvents Application As Global.Microsoft.Office.Interop.Outlook.Application

    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Sub New(ByVal factory As Global.Microsoft.Office.Tools.Outlook.Factory, ByVal serviceProvider As Global.System.IServiceProvider)
        MyBase.New(factory, serviceProvider, "AddIn", "ThisAddIn")
        ' Must be set here, before Initialize runs, because InitializeControls creates the task
        ' pane collection through Globals.Factory.
        Globals.Factory = factory
    End Sub

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "10.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Protected Overrides Sub Initialize()
        MyBase.Initialize()
        ' ThisAddIn_Startup later reads Application.Reminders, so this host lookup must have
        ' succeeded before Startup runs.
        Me.Application = Me.GetHostItem(Of Global.Microsoft.Office.Interop.Outlook.Application)(GetType(Global.Microsoft.Office.Interop.Outlook.Application), "Application")
        Globals.ThisAddIn = Me
        Global.System.Windows.Forms.Application.EnableVisualStyles()
        ' The order matters: CustomTaskPanes exists only after InitializeControls, and
        ' BeginInitialization, EndInitialization and OnShutdown all call into it.
        Me.InitializeCachedData()
        Me.InitializeControls()
        Me.InitializeComponents()
        Me.InitializeData()
    End Sub

    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "10.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Protected Overrides Sub FinishInitialization()
        ' OnStartup raises the Startup event, so ThisAddIn_Startup runs only after Initialize has
        ' set Application.
        Me.OnStartup()
    End Sub

    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "10.0.0.0")>  _
    Protected Overrides Sub InitializeDataBindings()
        ' BeginInit and EndInit bracket the empty BindToData; EndInitialization closes them in
        ' reverse order, panes first and then the add-in.
        Me.BeginInitialization()
        Me.BindToData()
        Me.EndInitialization()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "10.0.0.0")>  _
    Private Sub InitializeCachedData()
        ' With no data host there is no cache to fill, so the add-in starts with nothing cached.
        If (Me.DataHost Is Nothing) Then
            Return
        End If
        If Me.DataHost.IsCacheInitialized Then
            Me.DataHost.FillCachedData(Me)
        End If
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "10.0.0.0")>  _
    Private Sub InitializeData()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "10.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)>  _
    Private Sub BindToData()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Private Sub StartCaching(ByVal MemberName As String)
        ' This helper and StopCaching, IsCached and NeedsFill pass Me and the member name straight
        ' to DataHost, so they need DataHost to be non-Nothing.
        Me.DataHost.StartCaching(Me, MemberName)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Private Sub StopCaching(ByVal MemberName As String)
        Me.DataHost.StopCaching(Me, MemberName)
    End Sub

    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function IsCached(ByVal MemberName As String) As Boolean
        Return Me.DataHost.IsCached(Me, MemberName)
    End Function

    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "10.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Sub BeginInitialization()
        Me.BeginInit()
        Me.CustomTaskPanes.BeginInit()
    End Sub

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "10.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Sub EndInitialization()
        Me.CustomTaskPanes.EndInit()
        Me.EndInit()
    End Sub

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "10.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)>  _
    Private Sub InitializeControls()
        Me.CustomTaskPanes = Globals.Factory.CreateCustomTaskPaneCollection(Nothing, Nothing, "CustomTaskPanes", "CustomTaskPanes", Me)
    End Sub

    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "10.0.0.0")>  _
    Private Sub InitializeComponents()
    End Sub

    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function NeedsFill(ByVal MemberName As String) As Boolean
        Return Me.DataHost.NeedsFill(Me, MemberName)
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "10.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)>  _
    Protected Overrides Sub OnShutdown()
        ' The panes are disposed before the base shutdown runs.
        Me.CustomTaskPanes.Dispose()
        MyBase.OnShutdown()
    End Sub


    'Code for reminders
    Dim WithEvents appt As Outlook.AppointmentItem
    Public WithEvents objReminders As Microsoft.Office.Interop.Outlook.Reminders
    Dim logger As NLog.Logger = NLog.LogManager.GetCurrentClassLogger()

    Private Sub ThisAddIn_Startup() Handles Me.Startup
        ' The logged license type is the fixed enum name RETAIL_VERSION, not a value read from the
        ' license store.
        logger.Trace("STARTING ADDIN STARTUP. gbEnterprise value: " & gbEnterprise.ToString() & "; LICENSE_TYPE: " & QuariRex.LicenseDetails.enumLicenseVersion.RETAIL_VERSION.ToString())

        objReminders = Application.Reminders

        Dim objLicenseDetails As New QuariRex.LicenseDetails
        Dim objLicenseFunctions As New QuariRex.LicenseFunctions
        Dim stLicense As QuariRex.LicenseDetails.License

        Try

            ' If no stored details are found, the status is computed from the local stLicense,
            ' which nothing in this method has set; otherwise from stLicenseDetails as passed to
            ' GetLicenseDetails.
            If objLicenseDetails.GetLicenseDetails(APPNAME, QuariRex.LicenseDetails.enumLicenseVersion.RETAIL_VERSION, stLicenseDetails) = False Then
                logger.Trace("License details not found. Setting stLicenseDetails to nothing")
                iLicenseStatus = objLicenseFunctions.GetLicenseStatus(QuariRex.LicenseFunctions.enumLicenseStatuses.VALID_TRIAL, stLicense, iTrialDaysDuration)
            Else
                iLicenseStatus = objLicenseFunctions.GetLicenseStatus(QuariRex.LicenseFunctions.enumLicenseStatuses.VALID_TRIAL, stLicenseDetails, iTrialDaysDuration)
            End If
            logger.Trace("iLicenseStatus set to: " & iLicenseStatus)

        Catch ex As Exception
            logger.Error(ex.ToString)
            MsgBox("Error while initializing Brightwick ShowReminders. Please contact support")
        End Try

    End Sub

    Protected Overrides Function CreateRibbonExtensibilityObject() As Microsoft.Office.Core.IRibbonExtensibility
        ' The ribbon's GetCustomUI returns the embedded ShowRemindersRibbon.xml markup, so the
        ' button callbacks named there must exist on ShowRemindersRibbon.
        Return New ShowRemindersRibbon
    End Function

    Private Sub objReminders_ReminderFire(ByVal ReminderObject As Microsoft.Office.Interop.Outlook.Reminder) Handles objReminders.ReminderFire
        logger.Trace("STARTING objReminders_ReminderFire")
        Try
            ' Only statuses 1 and 2 reach the window handling; every other value, 3 included, goes
            ' to the prompt branch.
            If iLicenseStatus = 2 Or iLicenseStatus = 1 Then
                logger.Trace("Valid License. Reminder type is: " & ReminderObject.GetType().ToString())
                If ReminderObject.IsVisible() Then
                    logger.Trace("Reminder object is visible")
                    ' A handle found on an earlier fire is reused while its window still stands;
                    ' a dismissed window's is looked up again. The UCase makes the "REMINDER"
                    ' title test case-insensitive.
                    If target_hwnd > 0 AndAlso IsWindow(target_hwnd) Then
                        logger.Trace("Target_HWnd variable has a value. Getting process ID from GetCurrentProcess")
                        ' The add-in runs inside Outlook's process, so this is Outlook's own
                        ' process and main window.
                        Dim CurrProcess As Process = Process.GetCurrentProcess
                        If InStr(UCase(CurrProcess.MainWindowTitle), "REMINDER") > 0 Then
                            logger.Trace("The reminder window has been minimized - using ShowWindow to restore it")
                            ' ShowWindow restores the main window only when its title contains the
                            ' reminder text; the saved target_hwnd is not used on this path.
                            ShowWindow(CurrProcess.MainWindowHandle, ShowWindowCommands.Restore)
                        Else
                            logger.Trace("Reminder window is in the background. Using SetWindowPos to bring to the front")
                            ' IgnoreMove and IgnoreResize make SetWindowPos skip the 10, 10, 50,
                            ' 50 position and size, so only the z-order changes, to topmost.
                            SetWindowPos(target_hwnd, HWND_TOPMOST, 10, 10, 50, 50, SetWindowPosFlags.IgnoreMove Or SetWindowPosFlags.IgnoreResize)
                        End If
                        ' Disposing releases the Process object's handle; a new one is taken on
                        ' each fire.
                        CurrProcess.Dispose()
                    Else
                        logger.Trace("No TargetHWnd, Finding handle using FindWindow")
                        ' FindWindow is tried up to 101 times for a window titled exactly
                        ' "Reminder". Setting mycounter to 100 ends the loop after the first hit.
                        ' The handle stays in target_hwnd for later fires.
                        ' Outlook makes the window after ReminderFire, so a miss lets Outlook handle
                        ' its messages, then waits 50 ms before the next try.
                        For mycounter = 0 To 100
                            ' vbNullString passes a null class name, so any window class matches
                            ' as long as the title is exactly "Reminder".
                            target_hwnd = FindWindow(vbNullString, "Reminder")
                            If target_hwnd > 0 Then
                                logger.Trace("Found window handle. Using SetWindowPos to bring window to the front")
                                SetWindowPos(target_hwnd, HWND_TOPMOST, 10, 10, 50, 50, SetWindowPosFlags.IgnoreMove Or SetWindowPosFlags.IgnoreResize)
                                mycounter = 100
                            Else
                                ' On a total miss the loop runs 101 times with 50 ms sleeps, about
                                ' 5 seconds, on the thread that raised ReminderFire.
                                Global.System.Windows.Forms.Application.DoEvents()
                                Threading.Thread.Sleep(50)
                            End If
                        Next
                    End If
                End If
            Else
                logger.Trace("Invalid license. Displaying registration box")
                Try

                    Dim objLicenseDetails As New QuariRex.LicenseDetails
                    Dim objLicenseFunctions As New QuariRex.LicenseFunctions

                    ' When bPopUpShow is False, nothing at all happens on this branch, not even
                    ' the expiry message.
                    If bPopUpShow Then


                        Dim myDateInstalled As String = objLicenseDetails.GetPopUpShownDate(APPNAME, QuariRex.LicenseDetails.enumLicenseVersion.RETAIL_VERSION)
                        ' An empty stored date means no prompt has been recorded yet. That case
                        ' shows the system-modal warning and the license form, then writes a date,
                        ' so later fires take the scheduled branch.
                        If myDateInstalled = "" Then

                            MsgBox("Thank you for trying out ShowReminders. Your 14 day trial period has expired. Please purchase a license to continue using ShowReminders.", MsgBoxStyle.SystemModal, "WARNING!")


                            Dim frm As New LicenseInfo
                            frm.ShowDialog()
                            objLicenseDetails.WriteReminderShownDate(APPNAME, QuariRex.LicenseDetails.enumLicenseVersion.RETAIL_VERSION)

                            logger.Error("Trial expired. Warning and Pop up shown")

                        Else

                            ' Convert.ToDateTime throws on a stored string it cannot parse; the
                            ' inner catch logs it and rethrows.
                            Dim ts As TimeSpan = Now() - Convert.ToDateTime(myDateInstalled)
                            Dim iSelectedDay As Integer = popUpTime

                            ' The form appears only when the whole-day gap equals one of five
                            ' multiples of popUpTime. For example, popUpTime 7 matches days 7, 14,
                            ' 21, 28 and 35; a day with no reminder fires skips its prompt. Once
                            ' ts.Days passes 5 × popUpTime, no value of i can match.
                            For i = 1 To 5
                                iSelectedDay = popUpTime * i
                                ' ts.Days does not change inside the loop, so for a nonzero
                                ' popUpTime at most one i can match. If popUpTime is 0, every i
                                ' matches on day 0 and the form is shown five times.
                                If ts.Days = iSelectedDay And bPopUpShow = True Then


                                    Dim frm As New LicenseInfo
                                    frm.ShowDialog()
                                    objLicenseDetails.WriteReminderShownDate(APPNAME, QuariRex.LicenseDetails.enumLicenseVersion.RETAIL_VERSION)

                                    logger.Error("Trial expired. Pop up shown")


                                End If
                            Next
                        End If
                    End If

                Catch ex As Exception
                    logger.Error("Error in PopUpReminder after 14 days" & ex.ToString)
                    ' Rethrowing sends the error to the outer catch as well, which logs it again
                    ' and shows the generic support message.
                    Throw
                End Try

            End If

            logger.Trace("DONE with ReminderFire")

        Catch ex As Exception
            logger.Error("error in reminderFire" & ex.ToString)
            ' Every failure in the handler ends here, so an exception never leaves ReminderFire
            ' and reaches Outlook.
            MsgBox("ShowReminders is unable to change reminder window settings. Please contact Brightwick Support")
        End Try

    End Sub

End Class
