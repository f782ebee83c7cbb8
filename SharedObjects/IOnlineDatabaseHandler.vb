Imports System.Xml.Linq
Imports System.Windows.Forms

''' <summary>
''' Contract for sending XML data online. It loads and saves the user's upload settings
''' (GetUserSettings, SaveUserSettings), writes those settings into a host XDocument, shows a
''' control, and raises UpdateTitle so the host can change a title. The host calls the members; none
''' of them returns upload results.
''' </summary>
Public Interface IOnlineDatabaseHandler
    ''' <param name="xml">The data to be uploaded in valid XML format</param>
    Sub UploadData(ByVal xml As String)

    ''' <summary>
    ''' A Windows Forms control that the implementation creates and the host places in its own
    ''' window.
    ''' </summary>
    ReadOnly Property UserControl As UserControl

    ''' <summary>
    ''' Obtains user-specific settings (if any) to be used for uploading data
    ''' </summary>
    Function GetUserSettings() As Boolean

    ''' <summary>
    ''' Saves any user-specific settings to be used for uploading data
    ''' </summary>
    Sub SaveUserSettings()

    ''' <remarks>See EV_nexTraceCustomizations.IOnlineDatabaseHandler for example usages.</remarks>
    Event UpdateTitle(ByVal szTitle As String)

    ''' <summary>
    ''' Serializes the settings to an XML document
    ''' </summary>
    ''' <param name="doc">The XML document to add the serialized data to. It is assumed the root element has already been
    ''' serialized to the document.</param>
    ''' <remarks>All implementations of this class should keep in mind that EV_nexTrace (and all clones) may be run on
    ''' multiple computers, and so use of absolute paths or paths to machine-specific programs should be avoided or
    ''' adjusted when the value is retrieved.</remarks>
    Sub AddUserSettingsToXML(ByVal doc As XDocument)
End Interface
