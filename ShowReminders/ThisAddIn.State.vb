''' <summary>
''' The add-in's shared state, read by the ribbon and LicenseInfo, and the user32 calls that bring
''' the reminder window to the front.
''' </summary>
Partial Public NotInheritable Class ThisAddIn
    Const APPNAME As String = "ShowReminders"
    Const gbEnterprise As Boolean = False
    ' Days between the pop-ups once the trial has expired.
    Const popUpTime As Integer = 7

    Public Shared iLicenseStatus As Integer
    Public Shared stLicenseDetails As QuariRex.LicenseDetails.License
    Public Shared iTrialDaysDuration As Integer = 14
    Public Shared bTrialMessageDisplayed As Boolean = False
    Public Shared bPopUpShow As Boolean = True
    Public Shared rmStringMsgs As Global.System.Resources.ResourceManager = My.Resources.ShowReminderStrings.ResourceManager

    ' The handle of Outlook's reminder window, once found.
    Dim target_hwnd As Integer

    Shared ReadOnly HWND_TOPMOST As New IntPtr(-1)

    Enum ShowWindowCommands
        Restore = 9
    End Enum

    <Flags()>
    Enum SetWindowPosFlags As UInteger
        IgnoreResize = &H1
        IgnoreMove = &H2
    End Enum

    <Global.System.Runtime.InteropServices.DllImport("user32.dll")>
    Private Shared Function FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    End Function

    <Global.System.Runtime.InteropServices.DllImport("user32.dll")>
    Private Shared Function IsWindow(ByVal hWnd As IntPtr) As Boolean
    End Function

    <Global.System.Runtime.InteropServices.DllImport("user32.dll")>
    Private Shared Function SetWindowPos(ByVal hWnd As IntPtr, ByVal hWndInsertAfter As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal uFlags As SetWindowPosFlags) As Boolean
    End Function

    <Global.System.Runtime.InteropServices.DllImport("user32.dll")>
    Private Shared Function ShowWindow(ByVal hWnd As IntPtr, ByVal nCmdShow As ShowWindowCommands) As Boolean
    End Function
End Class
