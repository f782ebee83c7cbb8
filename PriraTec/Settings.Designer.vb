Option Strict On
Option Explicit On


<Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "9.0.0.0"), _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
Friend NotInheritable Class Settings
    Inherits Global.System.Configuration.ApplicationSettingsBase

    Private Shared defaultInstance As Settings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New Settings), Settings)

#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
    Private Shared addedHandler As Boolean

    Private Shared addedHandlerLockObject As New Object

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
        If My.Application.SaveMySettingsOnExit Then
            My.Settings.Save()
        End If
    End Sub
#End If
#End Region

    Public Shared ReadOnly Property [Default]() As Settings
        Get

#If _MyType = "WindowsForms" Then
            If Not addedHandler Then
                SyncLock addedHandlerLockObject
                    If Not addedHandler Then
                        AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                        addedHandler = True
                    End If
                End SyncLock
            End If
#End If
            Return defaultInstance
        End Get
    End Property

    <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("False")> _
    Public ReadOnly Property sPQIAsUsed() As Boolean
        Get
            Return CType(Me("sPQIAsUsed"), Boolean)
        End Get
    End Property

    <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("False")> _
    Public ReadOnly Property sFirstDataPointHackEnabled() As Boolean
        Get
            Return CType(Me("sFirstDataPointHackEnabled"), Boolean)
        End Get
    End Property


    <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("0")> _
    Public ReadOnly Property sTimeColumn() As Integer
        Get
            Return CType(Me("sTimeColumn"), Integer)
        End Get
    End Property

    <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("1")> _
    Public ReadOnly Property sTempColumn() As Integer
        Get
            Return CType(Me("sTempColumn"), Integer)
        End Get
    End Property

    <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("2")> _
    Public ReadOnly Property sFirstAlertColumn() As Integer
        Get
            Return CType(Me("sFirstAlertColumn"), Integer)
        End Get
    End Property

    <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("3")> _
    Public ReadOnly Property sSecondAlertColumn() As Integer
        Get
            Return CType(Me("sSecondAlertColumn"), Integer)
        End Get
    End Property

    <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("6")> _
    Public ReadOnly Property sPQIColumn() As Integer
        Get
            Return CType(Me("sPQIColumn"), Integer)
        End Get
    End Property

    <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("4")> _
    Public ReadOnly Property sFirstAlertTimerColumn() As Integer
        Get
            Return CType(Me("sFirstAlertTimerColumn"), Integer)
        End Get
    End Property

    <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("5")> _
    Public ReadOnly Property sSecondAlertTimerColumn() As Integer
        Get
            Return CType(Me("sSecondAlertTimerColumn"), Integer)
        End Get
    End Property

    <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("7")> _
    Public ReadOnly Property sAlertLabelColumn() As Integer
        Get
            Return CType(Me("sAlertLabelColumn"), Integer)
        End Get
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("1")> _
    Public Property sTimeOutOfSpecVisibleOnGraph() As Integer
        Get
            Return CType(Me("sTimeOutOfSpecVisibleOnGraph"), Integer)
        End Get
        Set(ByVal value As Integer)
            Me("sTimeOutOfSpecVisibleOnGraph") = value
        End Set
    End Property

    <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("True")> _
    Public ReadOnly Property sExcelAutoScale() As Boolean
        Get
            Return CType(Me("sExcelAutoScale"), Boolean)
        End Get
    End Property

    <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("True")> _
    Public ReadOnly Property sColorCodeTimerColumns() As Boolean
        Get
            Return CType(Me("sColorCodeTimerColumns"), Boolean)
        End Get
    End Property

    <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("True")> _
    Public ReadOnly Property sImprovedLimitStrings() As Boolean
        Get
            Return CType(Me("sImprovedLimitStrings"), Boolean)
        End Get
    End Property

    <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("2")> _
    Public ReadOnly Property sReaderMajorVersion() As Byte
        Get
            Return CType(Me("sReaderMajorVersion"), Byte)
        End Get
    End Property

    <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("0")> _
    Public ReadOnly Property sReaderMinorVersion() As Byte
        Get
            Return CType(Me("sReaderMinorVersion"), Byte)
        End Get
    End Property

    <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("4")> _
    Public ReadOnly Property sReaderBuildVersion() As UShort
        Get
            Return CType(Me("sReaderBuildVersion"), UShort)
        End Get
    End Property

    <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("\ReaderUpdateUtility")> _
    Public ReadOnly Property sReaderUpdateUtilityDirectory() As String
        Get
            Return CType(Me("sReaderUpdateUtilityDirectory"), String)
        End Get
    End Property

    <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("\WeldaRioUSBBootloader.exe ")> _
    Public ReadOnly Property sReaderUpdateUtility() As String
        Get
            Return CType(Me("sReaderUpdateUtility"), String)
        End Get
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("ReaderFirmware-{0}{1}{2}{3}.hex")> _
    Public Property sReaderUpdateUtilityArguments() As String
        Get
            Return CType(Me("sReaderUpdateUtilityArguments"), String)
        End Get
        Set(ByVal value As String)
            Me("sReaderUpdateUtilityArguments") = value
        End Set
    End Property

    <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("0")> _
    Public ReadOnly Property sReaderBetaBuildVersion() As Byte
        Get
            Return CType(Me("sReaderBetaBuildVersion"), Byte)
        End Get
    End Property

    <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("3")> _
    Public ReadOnly Property sMaxIORetries() As Integer
        Get
            Return CType(Me("sMaxIORetries"), Integer)
        End Get
    End Property

    <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("BootloadDriverSetupInstructions.mht")> _
    Public ReadOnly Property sBootloadDriverInstFilename() As String
        Get
            Return CType(Me("sBootloadDriverInstFilename"), String)
        End Get
    End Property

    <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("True")> _
    Public ReadOnly Property sExcel2007Perf() As Boolean
        Get
            Return CType(Me("sExcel2007Perf"), Boolean)
        End Get
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("True")> _
    Public Property sClearReader() As Boolean
        Get
            Return CType(Me("sClearReader"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("sClearReader") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("")> _
    Public Property sRecvDestination() As String
        Get
            Return CType(Me("sRecvDestination"), String)
        End Get
        Set(ByVal value As String)
            Me("sRecvDestination") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("")> _
    Public Property sRecvTimeZone() As String
        Get
            Return CType(Me("sRecvTimeZone"), String)
        End Get
        Set(ByVal value As String)
            Me("sRecvTimeZone") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("")> _
    Public Property sTemperatureScale() As String
        Get
            Return CType(Me("sTemperatureScale"), String)
        End Get
        Set(ByVal value As String)
            Me("sTemperatureScale") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("")> _
    Public Property sSavePath() As String
        Get
            Return CType(Me("sSavePath"), String)
        End Get
        Set(ByVal value As String)
            Me("sSavePath") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("False")> _
    Public Property sPQI() As Boolean
        Get
            Return CType(Me("sPQI"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("sPQI") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("WeldaRioGraphLogo.jpg")> _
    Public Property sGraphLogoFilename() As String
        Get
            Return CType(Me("sGraphLogoFilename"), String)
        End Get
        Set(ByVal value As String)
            Me("sGraphLogoFilename") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("False")> _
    Public Property sZoomTool() As Boolean
        Get
            Return CType(Me("sZoomTool"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("sZoomTool") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1:8731/")> _
    Public Property sUploadAddress() As String
        Get
            Return CType(Me("sUploadAddress"), String)
        End Get
        Set(ByVal value As String)
            Me("sUploadAddress") = value
        End Set
    End Property

    <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("False")> _
    Public ReadOnly Property sIncludeMKT() As Boolean
        Get
            Return CType(Me("sIncludeMKT"), Boolean)
        End Get
    End Property
End Class

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As Global.PriraTec.Settings
            Get
                Return Global.PriraTec.Settings.Default
            End Get
        End Property
    End Module
End Namespace
