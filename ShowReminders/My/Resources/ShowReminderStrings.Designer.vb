Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")>  _
    Friend Class ShowReminderStrings
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        Friend Sub New()
            MyBase.New()
        End Sub
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("ShowReminders.ShowReminderStrings", GetType(ShowReminderStrings).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Friend Shared ReadOnly Property LicenseInfo_CannotWriteToRegistry() As String
            Get
                Return ResourceManager.GetString("LicenseInfo_CannotWriteToRegistry", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LicenseInfo_DialogTitle() As String
            Get
                Return ResourceManager.GetString("LicenseInfo_DialogTitle", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LicenseInfo_Header() As String
            Get
                Return ResourceManager.GetString("LicenseInfo_Header", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LicenseInfo_InvalidRegistration() As String
            Get
                Return ResourceManager.GetString("LicenseInfo_InvalidRegistration", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LicenseInfo_MissingEmailAddress() As String
            Get
                Return ResourceManager.GetString("LicenseInfo_MissingEmailAddress", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LicenseInfo_MissingName() As String
            Get
                Return ResourceManager.GetString("LicenseInfo_MissingName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LicenseInfo_MissingRegistrationKey() As String
            Get
                Return ResourceManager.GetString("LicenseInfo_MissingRegistrationKey", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LicenseInfo_ShowReminderDescription() As String
            Get
                Return ResourceManager.GetString("LicenseInfo_ShowReminderDescription", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LicenseInfo_SuccessfulRegistration() As String
            Get
                Return ResourceManager.GetString("LicenseInfo_SuccessfulRegistration", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LicenseInfo_TrialLabel() As String
            Get
                Return ResourceManager.GetString("LicenseInfo_TrialLabel", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LicenseInfo_TrialLabel_Expired() As String
            Get
                Return ResourceManager.GetString("LicenseInfo_TrialLabel_Expired", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LicenseInfo_TrialText() As String
            Get
                Return ResourceManager.GetString("LicenseInfo_TrialText", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LicenseInfo_TrialText_Expired() As String
            Get
                Return ResourceManager.GetString("LicenseInfo_TrialText_Expired", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReadEmailRibbon_ExpiredTrial() As String
            Get
                Return ResourceManager.GetString("ReadEmailRibbon_ExpiredTrial", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReadEmailRibbon_PurchaseLicense() As String
            Get
                Return ResourceManager.GetString("ReadEmailRibbon_PurchaseLicense", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReadEmailRibbon_TrialMessage() As String
            Get
                Return ResourceManager.GetString("ReadEmailRibbon_TrialMessage", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ShowReminders_MessageBoxTitle() As String
            Get
                Return ResourceManager.GetString("ShowReminders_MessageBoxTitle", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
