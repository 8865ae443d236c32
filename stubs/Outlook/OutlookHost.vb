' Stand-in for Outlook itself: Outlook.exe loads the add-in named on its command line, starts it
' as the add-in runtime does and shows a main window with the add-in's ribbon buttons and a way
' to make a reminder come due.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Tools.Outlook
Imports Microsoft.VisualStudio.Tools.Applications.Runtime
Imports Microsoft.Office.Interop

Public Module OutlookHost
    <STAThread>
    Public Sub Main(ByVal args() As String)
        Windows.Forms.Application.Run(Start(args(0)))
    End Sub

    ''' <summary>
    ''' Loads the add-in assembly (a path relative to Outlook.exe's folder), creates the class
    ''' marked StartupObject with a Factory and a service provider, runs its start-up and returns
    ''' the main window.
    ''' </summary>
    Public Function Start(ByVal addInFile As String) As MainWindow
        Dim addInAssembly = Reflection.Assembly.LoadFrom(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, addInFile))
        Dim addInType = addInAssembly.GetTypes().First(Function(t) t.IsDefined(GetType(StartupObjectAttribute), False))
        Dim services As New HostServices
        Dim addIn = CType(Activator.CreateInstance(addInType, New Factory, services), OutlookAddInBase)
        addIn.Start()
        Return New MainWindow(services.Application, addIn)
    End Function

    Private Class HostServices
        Implements IServiceProvider

        Public ReadOnly Application As New Outlook.Application

        Public Function GetService(ByVal serviceType As Type) As Object Implements IServiceProvider.GetService
            Return If(serviceType Is GetType(Outlook.Application), Application, Nothing)
        End Function
    End Class

    ''' <summary>What the ribbon callbacks receive as the ribbon and as the clicked control.</summary>
    Private Class RibbonHandle
        Implements IRibbonUI, IRibbonControl
    End Class

    Public Class MainWindow
        Inherits Windows.Forms.Form

        Public ReadOnly AddIn As OutlookAddInBase
        Public ReadOnly Application As Outlook.Application
        Public ReadOnly Subject As New Windows.Forms.TextBox With {.Width = 200}

        Friend Sub New(ByVal application As Outlook.Application, ByVal addIn As OutlookAddInBase)
            Me.Application = application
            Me.AddIn = addIn
            Text = "Outlook"
            Dim bar As New Windows.Forms.FlowLayoutPanel With {.Dock = Windows.Forms.DockStyle.Fill}
            Controls.Add(bar)

            ' One button per <button> of the add-in's ribbon XML; onLoad and onAction name methods
            ' of the ribbon object.
            Dim ribbon As IRibbonExtensibility = addIn.Ribbon()
            Dim customUI = XDocument.Parse(ribbon.GetCustomUI("Microsoft.Outlook.Explorer")).Root
            Dim onLoad = customUI.Attribute("onLoad")
            If onLoad IsNot Nothing Then Callback(ribbon, onLoad.Value).Invoke(ribbon, {New RibbonHandle})
            For Each button In customUI.Descendants().Where(Function(e) e.Name.LocalName = "button")
                Dim onAction = Callback(ribbon, button.Attribute("onAction").Value)
                Dim ribbonButton As New Windows.Forms.Button With {.Text = button.Attribute("label").Value, .AutoSize = True}
                AddHandler ribbonButton.Click, Sub() onAction.Invoke(ribbon, {New RibbonHandle})
                bar.Controls.Add(ribbonButton)
            Next

            Dim remind As New Windows.Forms.Button With {.Text = "Remind", .AutoSize = True}
            AddHandler remind.Click, Sub() RemindNow()
            bar.Controls.AddRange({Subject, remind})
        End Sub

        Private Shared Function Callback(ByVal ribbon As Object, ByVal name As String) As Reflection.MethodInfo
            Dim method = ribbon.GetType().GetMethod(name)
            If method Is Nothing Then Throw New MissingMethodException(ribbon.GetType().FullName, name)
            Return method
        End Function

        ''' <summary>Makes a reminder for the subject typed in come due now.</summary>
        Public Sub RemindNow()
            Application.Reminders.Remind(Subject.Text, Me)
        End Sub

        Protected Overrides Sub OnFormClosed(ByVal e As Windows.Forms.FormClosedEventArgs)
            AddIn.Shutdown()
            MyBase.OnFormClosed(e)
        End Sub
    End Class
End Module
