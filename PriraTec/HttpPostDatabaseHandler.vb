Imports System.Xml.Linq

''' <summary>
''' Sends each label's XML to the online database by HTTP POST, to the upload address kept in the
''' user's settings (sUploadAddress). Its control on the Settings tab shows that address for the
''' user to edit, and the download tab's heading names it.
''' </summary>
Public Class HttpPostDatabaseHandler
    Implements IOnlineDatabaseHandler

    Private m_UserControl As New UserControl
    Private WithEvents m_txtUploadAddress As New TextBox

    Public Event UpdateTitle(ByVal szTitle As String) Implements IOnlineDatabaseHandler.UpdateTitle

    Public Sub New()
        Dim box As New GroupBox With {.Text = "Online Database", .Dock = DockStyle.Fill}
        box.Controls.Add(New Label With {.Text = "Upload address", .Location = New Point(9, 22), .AutoSize = True})
        m_txtUploadAddress.Location = New Point(9, 42)
        m_txtUploadAddress.Width = 322
        box.Controls.Add(m_txtUploadAddress)
        m_UserControl.Size = New Size(340, 128)
        m_UserControl.Controls.Add(box)
    End Sub

    Public ReadOnly Property UserControl() As UserControl Implements IOnlineDatabaseHandler.UserControl
        Get
            Return m_UserControl
        End Get
    End Property

    ''' <summary>
    ''' Loads the upload address into the control, which retitles the download tab; False when the
    ''' user settings cannot be read.
    ''' </summary>
    Public Function GetUserSettings() As Boolean Implements IOnlineDatabaseHandler.GetUserSettings
        Try
            m_txtUploadAddress.Text = My.Settings.sUploadAddress
            Return True
        Catch ex As Exception
            msgException(ex, "Could not read the online database settings.")
            Return False
        End Try
    End Function

    Public Sub SaveUserSettings() Implements IOnlineDatabaseHandler.SaveUserSettings
        My.Settings.sUploadAddress = m_txtUploadAddress.Text
        My.Settings.Save()
    End Sub

    Private Sub m_txtUploadAddress_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles m_txtUploadAddress.TextChanged
        RaiseEvent UpdateTitle("Download Labels to " & m_txtUploadAddress.Text)
    End Sub

    ''' <summary>
    ''' Posts the XML, in the UTF-16 its declaration names, to the upload address; a failed post
    ''' throws, with the reason in its message.
    ''' </summary>
    Public Sub UploadData(ByVal xml As String) Implements IOnlineDatabaseHandler.UploadData
        Using client As New System.Net.WebClient
            client.Headers(System.Net.HttpRequestHeader.ContentType) = "text/xml; charset=utf-16"
            client.Encoding = System.Text.Encoding.Unicode
            client.UploadString(m_txtUploadAddress.Text, xml)
        End Using
    End Sub

    Public Sub AddUserSettingsToXML(ByVal doc As XDocument) Implements IOnlineDatabaseHandler.AddUserSettingsToXML
        doc.Root.Add(New XElement("uploadSettings", New XAttribute("address", m_txtUploadAddress.Text)))
    End Sub
End Class
