''' <summary>
''' The custom functionality handler that DraleRio loads from the assembly the
''' customFunctionalitySettings section names (this one): PriraTec's name, version indicator and
''' trademark text, no tab backgrounds of its own (so the designer's images stay), and the online
''' database handler that uploads each label's XML.
''' </summary>
Public Class CustomFunctionalityHandler
    Implements ICustomFunctionalityHandler

    Private m_OnlineDatabaseHandler As IOnlineDatabaseHandler = New HttpPostDatabaseHandler

    Public ReadOnly Property DownloadTabBackground() As Image Implements ICustomFunctionalityHandler.DownloadTabBackground
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property SettingsTabBackground() As Image Implements ICustomFunctionalityHandler.SettingsTabBackground
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property ApplicationName() As String Implements ICustomFunctionalityHandler.ApplicationName
        Get
            Return "PriraTec"
        End Get
    End Property

    Public ReadOnly Property VersionIndicator() As String Implements ICustomFunctionalityHandler.VersionIndicator
        Get
            Return "p"
        End Get
    End Property

    Public ReadOnly Property AdditionalTrademark() As String Implements ICustomFunctionalityHandler.AdditionalTrademark
        Get
            Return "PriraTec is a trademark of WeldaRio, Inc."
        End Get
    End Property

    Public ReadOnly Property OnlineDatabaseHandler() As IOnlineDatabaseHandler Implements ICustomFunctionalityHandler.OnlineDatabaseHandler
        Get
            Return m_OnlineDatabaseHandler
        End Get
    End Property
End Class
