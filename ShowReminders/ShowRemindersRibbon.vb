Imports NLog
Imports Microsoft.Office.Core
Imports Office = Microsoft.Office.Core

''' <summary>
''' Office reaches the ribbon callbacks through COM, so this class must stay COM-visible or
''' Ribbon_Load and btnShowReminders are never called.
''' </summary>
<System.Runtime.InteropServices.ComVisible(True)> _
Public Class ShowRemindersRibbon
    Implements Office.IRibbonExtensibility

    Private ribbon As Microsoft.Office.Core.IRibbonUI
    Dim logger As NLog.Logger

    Public Sub New()
        logger = NLog.LogManager.GetCurrentClassLogger()
    End Sub


#Region "IRibbonExtensibility Members"


    Public Function GetCustomUI(ByVal ribbonID As String) As String Implements Office.IRibbonExtensibility.GetCustomUI
        ' This name must match the embedded XML's manifest resource name, otherwise
        ' GetResourceText returns Nothing.
        Return GetResourceText("ShowReminders.ShowRemindersRibbon.xml")
    End Function

#End Region

#Region "Ribbon Callbacks"
    'Create callback methods here. For more information about adding callback methods, visit http://go.microsoft.com/fwlink/?LinkID=271226

    Sub Ribbon_Load(ByVal ribbonUI As Office.IRibbonUI)
        ribbon = ribbonUI
    End Sub



    ''' <summary>
    ''' With status 1 or 2 the dialog opens only once per session, guarded by the shared flag.
    ''' Status 3 opens it on every click, and any other status does nothing.
    ''' </summary>
    Sub btnShowReminders(ByVal control As IRibbonControl)
        If ThisAddIn.iLicenseStatus = 2 Or ThisAddIn.iLicenseStatus = 1 Then
            If ThisAddIn.bTrialMessageDisplayed = False Then
                Dim frm As New LicenseInfo
                frm.ShowDialog()

                ThisAddIn.bTrialMessageDisplayed = True
            End If
        ElseIf ThisAddIn.iLicenseStatus = 3 Then

            Dim frm As New LicenseInfo
            frm.ShowDialog()
        End If

    End Sub

    ''' <summary>
    ''' Returns the string contents of the specified embedded resource file.
    ''' </summary>
    ''' <param name="resourceName">Filename of the required resource.</param>
    ''' <returns>Contents of specified resource file as a string.</returns>
    ''' <remarks></remarks>
    Private Shared Function GetResourceText(ByVal resourceName As String) As String
        Dim asm As Reflection.Assembly
        Dim resourceNames() As String
        Dim i As Int32
        Dim resourceFound As Boolean
        Dim resourceStream As System.IO.StreamReader

        ' Determine path to resource file.
        asm = Reflection.Assembly.GetExecutingAssembly()
        resourceNames = asm.GetManifestResourceNames()
        For i = 0 To resourceNames.Length - 1
            ' The match ignores case and the first match wins.
            If String.Compare(resourceName, resourceNames(i),
                              StringComparison.OrdinalIgnoreCase) = 0 Then
                resourceStream = New System.IO.StreamReader(
                                  asm.GetManifestResourceStream(resourceNames(i)))
                resourceFound = True
                Exit For
            End If
        Next

        ' Load resource content into the string using the stream reader.
        If resourceFound Then
            Using resourceStream
                If resourceStream IsNot Nothing Then
                    Return resourceStream.ReadToEnd()
                End If
            End Using
        End If

        ' Reached when no manifest resource matches, so callers get Nothing instead of an
        ' exception.
        Return Nothing
    End Function

#End Region

End Class
