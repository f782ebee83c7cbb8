Imports System.Drawing


''' <summary>
''' Collects the branding one implementation supplies to the host: tab background images,
''' application name, report title indicator and extra trademark text. It also supplies the upload
''' plug-in, so one object carries both the look and the upload behaviour.
''' </summary>
Public Interface ICustomFunctionalityHandler

    ''' <summary>
    ''' The custom background (if any) for the Download tab
    ''' </summary>
    ReadOnly Property DownloadTabBackground() As Image

    ''' <summary>
    ''' The custom background for the Settings tag
    ''' </summary>
    ReadOnly Property SettingsTabBackground() As Image

    ''' <summary>
    ''' The name of the application, eg "TEMPpro"
    ''' </summary>
    ReadOnly Property ApplicationName() As String
    ''' <summary>
    ''' Version indicator with which to append report title, eg PDF://
    ''' </summary>
    ReadOnly Property VersionIndicator() As String

    ''' <summary>
    ''' Return any additional trademarks to be added to the Report
    ''' </summary>
    ReadOnly Property AdditionalTrademark As String

    ''' <summary>
    ''' Hands the upload contract to the host through the branding object, so a caller reaches
    ''' uploading only by way of an ICustomFunctionalityHandler.
    ''' </summary>
    ReadOnly Property OnlineDatabaseHandler As IOnlineDatabaseHandler
End Interface
