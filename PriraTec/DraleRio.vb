Imports SharedObjects.ReaderData
Imports System.Configuration
Imports SharedObjects
Imports System.Xml
Imports System.Collections.ObjectModel

''' <summary>
''' Runs the receiving window: it finds the USB label reader through the HIDagent ActiveX control,
''' asks it which labels it holds, and lets the user move labels from the read list to the received
''' list while stamping them with a receipt date, time, zone and location. On Finish each received
''' label is downloaded block by block into the shared gReaderData, parsed and checksum-checked,
''' turned into statistics, posted as XML to the online database handler when one exists, and
''' graphed into an Excel file in a per-run folder; the reader can then be erased.
''' gLabelStatusArray, mLabelsRecv and the hidden index column of both list views all use the same
''' list position, which ties these steps together. Long operations stay responsive by calling
''' IsCancel, which pumps window messages and reports the mCancel flag set by the Cancel button or
''' by a failed field check.
''' </summary>
Public Class DraleRio

    ''' <summary>
    ''' Root folder for the log file and the per-run Excel folders; kept equal to txtSaveFolder by
    ''' the Browse and TextChanged handlers and written back to settings when the form closes.
    ''' </summary>
    Public gSaveFolder As String
    Public gIsSaveToExcel As Boolean = True
    ''' <summary>
    ''' One LabelStatus per in-use label on the reader, rebuilt from scratch by each
    ''' DisplayReaderStatus call. A label's position in this list is the key shared by mLabelsRecv
    ''' and the hidden index column of both list views.
    ''' </summary>
    Public gLabelStatusArray As System.Collections.ArrayList
    Private mProgressPercentage As Integer
    ''' <summary>
    ''' True until Shown has opened the reader itself, so that OnConnect events raised during
    ''' startup do not open the interfaces a second time.
    ''' </summary>
    Private JustStarting As Boolean = True
    Private IsInitializing As Boolean = True
    ''' <summary>
    ''' Also set by FieldError when receipt input fails validation; only the Receive, Un-Receive and
    ''' Finish handlers clear it, so a cancel stays in force until one of them runs.
    ''' </summary>
    Private mCancel As Boolean   ' user click cancel button if true
    ''' <summary>
    ''' One-based Visual Basic Collection of THIDReader objects, one per physical reader; nearly
    ''' every device call below works only when it holds exactly one entry.
    ''' </summary>
    Private HIDReader As New Collection
    ''' <summary>
    ''' Created by LoadCustomFunctionalityHandlers; supplies the application name, version suffix,
    ''' tab images, trademark text and the online database handler.
    ''' </summary>
    Private m_CustomFunctionalityHandler As ICustomFunctionalityHandler
    ''' <summary>
    ''' Declared WithEvents so its UpdateTitle event can retitle the download tab; when Nothing,
    ''' uploads and the user-setting calls are skipped.
    ''' </summary>
    Private WithEvents m_OnlineDatabaseHandler As IOnlineDatabaseHandler

    Private printFont As Drawing.Font
    Private LineIndex As Integer
    Private LineCount As Integer
    Private LineArray() As String

    Private mMajorVersion As Integer
    Private mMinorVersion As Integer
    ''' <summary>
    ''' Current phase of the form; EnableOtherButtons reads it to offer Erase Reader Now only in the
    ''' Ready state.
    ''' </summary>
    Private mState As StateEnum
    Private Const m_szNone As String = "None"
    Private Const m_szHTTPPost As String = "HTTPPost"
    Private Const m_szWebService As String = "WebService"
    ''' <summary>
    ''' Appended to the version string when the sIncludeMKT setting is on.
    ''' </summary>
    Private Const m_szMKTVersionIndicator As String = "m"

    ''' <summary>
    ''' Read when the form object is built; names the handler assembly and holds the XML layout that
    ''' WriteXml follows.
    ''' </summary>
    Private m_CustomFunctionalitySettings As CustomFunctionalitySettingsSection = _
        ConfigurationManager.GetSection("customFunctionalitySettings")

    ''' <summary>
    ''' Excel wrapper created on the first Finish that has labels to process, then reused for later
    ''' runs and disposed when the form closes.
    ''' </summary>
    Public mExcelData As ExcelData
    ''' <summary>
    ''' Timestamped folder for the current Finish run, set by MakeExcelDir and opened in Explorer by
    ''' OpenExplorerWindow.
    ''' </summary>
    Private mActualSavePath As String

    ' read/recv info for each label
    Private mLabelsRecv() As LabelsRecvClass

    ''' <summary>
    ''' Handler for when the form is loaded.  This is so we have a chance to do some exception handling
    ''' for the InitializeSaveFolder routine to output a user-friendly message if it fails.
    ''' </summary>
    Private Sub DraleRio_Load(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles Me.Load
        ' Steps run in a fixed order: the save folder must exist before the log is pointed at it,
        ' and the handlers must be loaded before the version string and the product-specific
        ' controls that read from them.
        Try
            ' Initialize our save folder
            Try
                ' If even the fallback folder in My Documents cannot be created, the form shows an
                ' error and closes before anything else is set up.
                InitializeSaveFolder()
            Catch
                MessageBox.Show(My.Resources.Resources.ErrorUnableToInitializeSaveFolder)
                Me.Close()
                Exit Sub
            End Try
            ' For Mono: its Log adds a file listener of its own beside the shared one in app.config,
            ' and both would open the same file; drop it so the shared one, which the library's Log
            ' holds too, writes alone.
            For Each listener As TraceListener In My.Application.Log.TraceSource.Listeners.Cast(Of TraceListener).ToArray()
                If TypeOf listener Is Logging.FileLogTraceListener AndAlso listener IsNot My.Application.Log.DefaultFileLogWriter Then
                    My.Application.Log.TraceSource.Listeners.Remove(listener)
                End If
            Next
            ' Tell the trace listener where the logfile folder is so it doesn't go to the
            ' default folder of the my documents folder
            My.Application.Log.DefaultFileLogWriter.Location = Logging.LogFileLocation.Custom
            My.Application.Log.DefaultFileLogWriter.CustomLocation = gSaveFolder
            ' Add the DateTime to TraceOutput
            My.Application.Log.DefaultFileLogWriter.TraceOutputOptions = TraceOptions.DateTime
            ' Now load our custom functionality handlers (settings, database access, reporting, etc).
            ' We do this after InitializeSaveFolder, so that errors can be logged to the 
            ' files in the save folder.
            Try
                ' Throws if the configured assembly cannot be loaded; if it holds no matching
                ' class the handler stays Nothing and the next line throws, so either case lands
                ' in the catch below and the form closes.
                LoadCustomFunctionalityHandlers()
                ApplicationName = m_CustomFunctionalityHandler.ApplicationName
                ' Needs the handler loaded, since the version suffix comes from its
                ' VersionIndicator.
                BuildVersionString = GetApplicationVersionString()
            Catch ex As Exception
                Dim msg As String = "Could not load custom functionality handlers from library.  Exception: " & ex.Message
                ' Log to the trace listener
                My.Application.Log.WriteEntry("Error to log: " & msg & vbCrLf & "    " & GetApplicationVersionNumber() & _
                    "   Log time: ", TraceEventType.Error)

                MessageBox.Show(My.Resources.Resources.ErrorUnableToLoadComponent)
                Me.Close()
                Exit Sub
            End Try

            mState = StateEnum.Initializing
            mMajorVersion = 0
            mMinorVersion = 0

            ' Must run before any receipt is taken, because GetRecvInfo reads the receipt time
            ' zone from the list filled here.
            SetDefaultTimeZone()
            InitializeDisplay()
            ' Initialize the various product-specific UI items (labels, background
            ' images, settings tab (local reader stuff or online database control)
            ' at the bottom of the form)
            InitializeProductSpecificDisplayElements()
        Catch ex As Exception
            msgException(ex)
            Me.Close()
        End Try
    End Sub


    ''' <summary>
    ''' Creates the reader ActiveX control at run time, starts it and opens every matching reader
    ''' interface. Each interface that opens raises OnOpenIntf, which binds it into HIDReader and
    ''' refreshes the form once a reader is fully bound; when nothing opens, the form is refreshed
    ''' here so it shows the reader as missing. An online database handler that cannot get its user
    ''' settings ends the application.
    ''' </summary>
    Private Sub DraleRio_Shown(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles Me.Shown
        Try
            JustStarting = True
            ' The control's saved state is taken from the DraleRio resource set; OcxState is set
            ' between BeginInit and EndInit, before the control is added to the form and started.
            Dim resources As System.ComponentModel.ComponentResourceManager = _
                New System.ComponentModel.ComponentResourceManager(GetType(DraleRio))
            Me.HIDagent = New AxHIDagentXControl1.AxHIDagentX
            CType(Me.HIDagent, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.HIDagent.OcxState = CType(resources.GetObject("HIDagent.OcxState"), System.Windows.Forms.AxHost.State)
            ' Kept hidden; it exists only to talk to the reader.
            Me.HIDagent.Visible = False
            Me.Controls.Add(Me.HIDagent)
            CType(Me.HIDagent, System.ComponentModel.ISupportInitialize).EndInit()

            CreateHidObjects()
            mState = StateEnum.Loading

            If OpenOurHid() = False Then
                DisplayFormInStartingState()
            End If

            ' GetUserSettings returning False ends the program; with no database handler this
            ' check is skipped.
            If m_OnlineDatabaseHandler Is Nothing = False _
                AndAlso m_OnlineDatabaseHandler.GetUserSettings() = False Then
                Application.Exit()
            End If

            ' From here on, OnConnect reopens interfaces whenever a reader is plugged in.
            JustStarting = False

        Catch ex As Exception
            msgException(ex)
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Saves the save folder, receipt time zone, zoom option and scale, plus the database handler's
    ''' own settings. The time zone is stored by StandardName, which is the key SetDefaultTimeZone
    ''' matches on at the next start.
    ''' </summary>
    Private Sub DraleRio_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) _
            Handles MyBase.FormClosing
        Try
            My.Settings.sSavePath = gSaveFolder
            If cmbRecvTimeZone.SelectedItem Is Nothing = False Then
                My.Settings.sRecvTimeZone = CType(cmbRecvTimeZone.SelectedItem, TimeZoneInfo).StandardName
            End If
            My.Settings.sZoomTool = chkZoomTool.Checked
            My.Settings.sTemperatureScale = cmbTemperatureScale.Text
            My.Settings.Save()
            If m_OnlineDatabaseHandler Is Nothing = False Then
                m_OnlineDatabaseHandler.SaveUserSettings()
            End If
        Catch ex As Exception
            msgException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs after FormClosing has saved settings; shuts the reader control down and releases the
    ''' Excel wrapper.
    ''' </summary>
    Private Sub MainForm_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        Try
            DestroyHidObjects()
            If mExcelData Is Nothing = False Then
                mExcelData.Dispose()
                mExcelData = Nothing
            End If
        Catch ex As Exception
            msgException(ex)
        End Try
        ' For Mono: it never closes the log when the process ends, so close it here, the last thing
        ' the window does, to write out what is pending.
        My.Application.Log.DefaultFileLogWriter.Close()
    End Sub


#Region "User Interface Action Functions"

    ''' <summary>
    ''' Must run after the control is created in Shown and before OpenOurHid; operation display and
    ''' verbose output are turned off before Startup.
    ''' </summary>
    Private Sub CreateHidObjects()
        Me.HIDagent.ShowOperations = False
        Me.HIDagent.Verbose = False
        Me.HIDagent.Startup()
    End Sub

    Private Sub DestroyHidObjects()
        If Me.HIDagent Is Nothing = False Then
            Me.HIDagent.Shutdown()
        End If
    End Sub

    ''' <summary>
    ''' Restricts the search to one USB vendor and product ID pair, then opens every interface that
    ''' matches. Returns False when none open; any that do open are reported through OnOpenIntf.
    ''' </summary>
    Private Function OpenOurHid() As Boolean
        Me.HIDagent.VID_To_Match = MY_VID
        Me.HIDagent.PID_to_Match = MY_PID
        Me.HIDagent.SearchOnPID = True
        Me.HIDagent.SearchOnVID = True
        Return Me.HIDagent.OpenAllMatchingIntfs()
    End Function

    ''' <summary>
    ''' Lets the user pick the save folder and points the log writer at it at once. The Finally
    ''' block copies the text box into gSaveFolder even when the dialog is cancelled or throws, so
    ''' the two never drift apart.
    ''' </summary>
    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnBrowse.Click

        Try
            FolderBrowserDialog1.Description = "Please select the default location for saved data files."
            FolderBrowserDialog1.SelectedPath = txtSaveFolder.Text
            If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                txtSaveFolder.Text = FolderBrowserDialog1.SelectedPath
                My.Application.Log.DefaultFileLogWriter.CustomLocation = txtSaveFolder.Text
                ' Closing the open log file makes the next entry start the file in the new folder.
                My.Application.Log.DefaultFileLogWriter.Close()
            End If
        Catch ex As Exception
            msgException(ex)
        Finally
            gSaveFolder = txtSaveFolder.Text
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                Handles btnCancel.Click
        mCancel = True
    End Sub

    ''' <summary>
    ''' Flushes pending log entries first so the file exists and is complete before Notepad opens
    ''' it; the path is quoted so folders with spaces work.
    ''' </summary>
    Private Sub btnViewLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnViewLog.Click
        Try
            My.Application.Log.DefaultFileLogWriter.Flush()
            If My.Computer.FileSystem.FileExists(My.Application.Log.DefaultFileLogWriter.FullLogFileName) _
                Then
                Shell("notepad """ & My.Application.Log.DefaultFileLogWriter.FullLogFileName & """", AppWinStyle.NormalNoFocus)
            Else
                msgInfo("The Log is empty")
            End If
        Catch ex As Exception
            msgException(ex)
        End Try
    End Sub

    Private Sub btnOpenLogFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles btnOpenLogFolder.Click
        Try
            ' Opens the save folder, which also receives the log file, in Explorer.
            Shell("explorer """ & gSaveFolder & """", AppWinStyle.NormalNoFocus)
        Catch ex As Exception
            msgException(ex)
        End Try
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles DownloadTabHelpButton.Click
        Try
            ' The help PDF is expected beside the executable. Mono does not hand a document to the
            ' desktop's opener itself, so the opener is started with the document and the option
            ' string as its arguments.
            Dim fName As String = System.IO.Path.Combine(Application.StartupPath, "WeldaRio_Help.pdf")
            Dim options As String = "view=fitH toolbar=0 statusbar=0"
            Process.Start("xdg-open", """" & fName & """ " & options)
        Catch ex As Exception
            msgException(ex)
        End Try
    End Sub

    Private Sub txtSaveFolder_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles txtSaveFolder.TextChanged
        Try
            gSaveFolder = txtSaveFolder.Text
        Catch ex As Exception
            msgException(ex)
        End Try
    End Sub

#End Region

#Region "HID event Functions"
    ''' <summary>
    ''' Tells every reader that an interface closed, drops readers that own the closed handle, then
    ''' rebinds the survivors to the interfaces still open and refreshes the form.
    ''' </summary>
    Private Sub HIDagent_OnCloseIntf(ByVal eventSender As System.Object, ByVal eventArgs As AxHIDagentXControl1.IHIDagentXEvents_OnCloseIntfEvent) Handles HIDagent.OnCloseIntf
        Try
            Dim iReader As Integer
            Dim reader As THIDReader
            ' Walks backward because Remove shifts later entries of the one-based Collection;
            ' walking forward would skip the reader after a removed one.
            For iReader = HIDReader.Count To 1 Step -1
                reader = CType(HIDReader(iReader), THIDReader)
                reader.HidClosed(Me, eventArgs.numStillOpen, eventArgs.intfName, eventArgs.intfHandle)
                If reader.HasHandle(eventArgs.intfHandle) Then
                    reader.Shutdown()
                    HIDReader.Remove(iReader)
                    reader = Nothing
                End If
            Next
            ' Reader n is bound to opened interface n - 1, since the agent numbers interfaces from
            ' zero while the Collection starts at one. Example: with two readers left, reader 1
            ' takes interface 0 and reader 2 takes interface 1.
            For iReader = 1 To HIDReader.Count
                reader = CType(HIDReader(iReader), THIDReader)
                Dim iSelect As Integer = HIDagent.SelectOpenedIntf(iReader - 1)
                HIDagent.SetCurrentIntfNum(iSelect)
                reader.ReBind(Me.HIDagent)
            Next
            ' Passing False lists the labels unchecked and, unlike DisplayFormInStartingState,
            ' keeps the receipt date and time the user typed.
            DisplayFormInProcessingState(False)
        Catch ex As Exception
            msgException(ex)
        End Try
    End Sub

    Private Sub HIDagent_OnConnect(ByVal eventSender As System.Object, ByVal eventArgs As AxHIDagentXControl1.IHIDagentXEvents_OnConnectEvent) Handles HIDagent.OnConnect
        Try
            ' During startup Shown opens the interfaces itself; after that a newly plugged reader
            ' is opened here, which raises OnOpenIntf.
            If JustStarting = False Then
                HIDagent.OpenAllMatchingIntfs()
            End If
        Catch ex As Exception
            msgException(ex)
        End Try
    End Sub

    Private Sub HIDagent_OnDisconnect(ByVal eventSender As System.Object, ByVal eventArgs As AxHIDagentXControl1.IHIDagentXEvents_OnDisconnectEvent) Handles HIDagent.OnDisconnect
        Try
        Catch ex As Exception
            msgException(ex)
        End Try
    End Sub

    Private Sub HIDagent_OnDisplay(ByVal eventSender As System.Object, ByVal eventArgs As AxHIDagentXControl1.IHIDagentXEvents_OnDisplayEvent) Handles HIDagent.OnDisplay
        Try
        Catch ex As Exception
            msgException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' One physical reader can raise several OnOpenIntf events, one per interface, each binding
    ''' more of its variables. A new THIDReader is started when the collection is empty or the
    ''' latest reader has nothing left to bind; otherwise the latest reader keeps binding.
    ''' </summary>
    Private Sub HIDagent_OnOpenIntf(ByVal eventSender As System.Object, ByVal eventArgs As AxHIDagentXControl1.IHIDagentXEvents_OnOpenIntfEvent) Handles HIDagent.OnOpenIntf
        Try

            Dim athid As THIDReader
            Dim isNewReader As Boolean = True
            If HIDReader.Count = 0 Then
                athid = New THIDReader
            ElseIf LatestHIDReader.UnboundVarCount = 0 Then
                ' this is a fresh pass from a low water call.  It only includes one new unbound reader.
                athid = New THIDReader
            Else
                athid = LatestHIDReader()
                isNewReader = False
            End If

            ' Only a new reader whose bind succeeds with a non-negative result joins the
            ' collection.
            If athid.BindVars(Me.HIDagent) >= 0 Then
                If isNewReader Then
                    HIDReader.Add(athid)
                    TooManyReadersAttached()
                End If
            End If
            ' Once every variable is bound the reader is usable, so the form restamps the receipt
            ' time and rereads the labels.
            If athid.UnboundVarCount = 0 Then
                DisplayFormInStartingState()
            End If
        Catch ex As Exception
            msgException(ex)
        End Try
    End Sub

    Private Sub HIDagent_OnRptArrival(ByVal eventSender As System.Object, ByVal eventArgs As AxHIDagentXControl1.IHIDagentXEvents_OnRptArrivalEvent) Handles HIDagent.OnRptArrival
        Try
            Dim athid As THIDReader
            Dim iReader As Integer

            ' Each report is passed to every reader in the collection, last to first, with its
            ' index within the interface and its overall index.
            For iReader = HIDReader.Count To 1 Step -1
                athid = CType(HIDReader(iReader), THIDReader)
                athid.HidRptArrived(Me, eventArgs.rptIndexInIntf, eventArgs.allRptIndex)
            Next
        Catch ex As Exception
            msgException(ex)
        End Try
    End Sub

    Private Sub HIDagent_OnRptSelection(ByVal eventSender As System.Object, ByVal eventArgs As AxHIDagentXControl1.IHIDagentXEvents_OnRptSelectionEvent) Handles HIDagent.OnRptSelection
        Try
        Catch ex As Exception
            msgException(ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Shows and logs an error naming the reader count when more than one reader is attached; does
    ''' nothing for zero or one.
    ''' </summary>
    Private Sub TooManyReadersAttached()
        Dim iCount As Integer = HIDReader.Count
        If iCount > 1 Then
            msgError(String.Format(My.Resources.TooManyReadersAttached, iCount))
            My.Application.Log.WriteEntry("Too Many Readers Detected: " & iCount)
        End If
    End Sub

    ''' <summary>
    ''' Returns the most recently added reader (index Count, since the Collection is one-based), or
    ''' Nothing when none is attached.
    ''' </summary>
    Private Function LatestHIDReader() As THIDReader
        If HIDReader.Count > 0 Then
            Return CType(HIDReader(HIDReader.Count), THIDReader)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Loads the assembly named in the customFunctionalitySettings section and creates an instance
    ''' of each class in it that implements ICustomFunctionalityHandler. If several classes qualify,
    ''' each overwrites the last, so the last type returned by GetTypes wins, and the online
    ''' database handler is taken from that same instance.
    ''' </summary>
    Private Sub LoadCustomFunctionalityHandlers()
        'get the assembly
        Dim a As System.Reflection.Assembly = System.Reflection.Assembly.Load(m_CustomFunctionalitySettings.CustomFunctionalityHandler)

        'get all types from assembly which implement the ICustomFunctionalityHandler interface
        Dim types = From t In a.GetTypes() Where t.IsClass And (Not t.GetInterface("ICustomFunctionalityHandler") Is Nothing) Select t

        For Each t As System.Type In types
            'create the object, starting from the type (reflection)
            m_CustomFunctionalityHandler = CType(a.CreateInstance(t.FullName, True), ICustomFunctionalityHandler)
            m_OnlineDatabaseHandler = m_CustomFunctionalityHandler.OnlineDatabaseHandler
        Next

    End Sub

    ''' <summary>
    ''' Gets the application version number as a string, including the revision letter (not the beta version)
    ''' </summary>
    ''' <returns>The version number like 2.3.4a</returns>
    Public Function GetApplicationVersionString() As String
        ' Example: if the number part is 2.3.4, VersionIndicator returns a and sIncludeMKT is on,
        ' the result is 2.3.4am.
        Dim version As String = GetApplicationVersionNumber()
        version &= m_CustomFunctionalityHandler.VersionIndicator

        If My.Settings.sIncludeMKT Then
            version &= m_szMKTVersionIndicator
        End If
        Return version
    End Function

    ''' <summary>
    ''' Gets the application version number as a string, not including the revision letter
    ''' </summary>
    ''' <returns>The version number like 2.3</returns>
    Public Function GetApplicationVersionNumber() As String
        ' A non-zero revision marks a beta build and selects the four-part format; otherwise the
        ' revision is left out and the three-part format is used.
        If My.Application.Info.Version.Revision > 0 Then
            Return String.Format(My.Resources.ApplicationVersionBeta, _
                                 My.Application.Info.Version.Major, _
                                 My.Application.Info.Version.Minor, _
                                 My.Application.Info.Version.Build, _
                                 My.Application.Info.Version.Revision)
        Else
            Return String.Format(My.Resources.ApplicationVersion, _
                                 My.Application.Info.Version.Major, _
                                 My.Application.Info.Version.Minor, _
                                 My.Application.Info.Version.Build)
        End If
    End Function


#Region "Initialization Functions"
    ''' <summary>
    ''' Uses the saved path, or My Documents\WeldaRio Data when none is saved. If the saved folder
    ''' cannot be created, falls back to the My Documents folder; if that also fails the exception
    ''' reaches DraleRio_Load, which closes the form. The chosen path is written back to settings in
    ''' both cases.
    ''' </summary>
    Private Sub InitializeSaveFolder()
        gSaveFolder = My.Settings.sSavePath
        If gSaveFolder = "" Then
            gSaveFolder = My.Computer.FileSystem.SpecialDirectories.MyDocuments.ToString & "\WeldaRio Data"
        End If
        Try
            If Not My.Computer.FileSystem.DirectoryExists(gSaveFolder) Then
                My.Computer.FileSystem.CreateDirectory(gSaveFolder)
            End If
            My.Settings.sSavePath = gSaveFolder
        Catch ex As Exception
            gSaveFolder = My.Computer.FileSystem.SpecialDirectories.MyDocuments.ToString & "\WeldaRio Data"
            If Not My.Computer.FileSystem.DirectoryExists(gSaveFolder) Then
                My.Computer.FileSystem.CreateDirectory(gSaveFolder)
            End If
            My.Settings.sSavePath = gSaveFolder
        End Try
    End Sub

    ''' <summary>
    ''' Fills the status line, temperature scale and save folder controls at startup.
    ''' </summary>
    Private Sub InitializeDisplay()

        lblStatus.Text = My.Resources.Initializing

        Dim strTempScale As String
        Dim iTempScale As Integer

        ' With no saved scale, the en-US culture defaults to Fahrenheit and every other culture to
        ' Celsius.
        If My.Settings.sTemperatureScale = "" Then
            If Application.CurrentCulture.Name = "en-US" Then
                strTempScale = "Fahrenheit"
            Else
                strTempScale = "Celsius"
            End If
        Else
            strTempScale = My.Settings.sTemperatureScale
        End If
        ' FindString matches the start of an item's text; with no match it returns -1 and the
        ' combo is left with nothing selected.
        iTempScale = cmbTemperatureScale.FindString(strTempScale)
        cmbTemperatureScale.SelectedIndex = iTempScale

        txtSaveFolder.Text = gSaveFolder

    End Sub
#End Region

#Region "Product Specific Items"
    ''' <summary>
    ''' Initialize various user interface elements which are application-specific (labels, background
    ''' images, settings tab).
    ''' </summary>
    ''' <remarks>Everything in this region would normally be read in as a replaceable XML file</remarks>
    Private Sub InitializeProductSpecificDisplayElements()
        ' Without an online database control, Erase Reader Now is moved into the Reader box
        ' (adding it there takes it out of Utilities) and the Utilities box is widened and
        ' retitled. With one, the handler's control takes the Reader box's place on the Settings
        ' tab and the Reader box is hidden, leaving Erase in Utilities.
        If m_OnlineDatabaseHandler Is Nothing OrElse _
            m_OnlineDatabaseHandler.UserControl Is Nothing Then
            ReaderGroupBox.Controls.Add(btnClearReaderNow)
            btnClearReaderNow.Location = New Point(9, 19)
            GroupBox4.Width = 239
            GroupBox4.Text = My.Resources.LogFile
        Else
            m_OnlineDatabaseHandler.UserControl.Location = New Point(188, 168)
            TabPage2.Controls.Add(m_OnlineDatabaseHandler.UserControl)
            ReaderGroupBox.Visible = False
        End If
        ' Handler images replace the designer backgrounds only when supplied.
        If m_CustomFunctionalityHandler.DownloadTabBackground Is Nothing = False Then
            TabPage1.BackgroundImage = m_CustomFunctionalityHandler.DownloadTabBackground
        End If
        If m_CustomFunctionalityHandler.SettingsTabBackground Is Nothing = False Then
            TabPage2.BackgroundImage = m_CustomFunctionalityHandler.SettingsTabBackground
        End If
        Text = m_CustomFunctionalityHandler.ApplicationName
        ReaderAndSoftwareVersionLabel.Text = Globals.BuildVersionString
        ' The handler's extra trademark line is inserted only when it is non-empty; the contact
        ' resource receives a newline as its format argument.
        AddressEtc.Text = String.Format(My.Resources.ContactInfo, Environment.NewLine) & Environment.NewLine & _
            IIf(String.IsNullOrEmpty(m_CustomFunctionalityHandler.AdditionalTrademark), String.Empty, m_CustomFunctionalityHandler.AdditionalTrademark & Environment.NewLine) & _
            My.Resources.Trademark & Environment.NewLine & _
            My.Resources.Copyright & Environment.NewLine & _
            My.Resources.PatentsPending
    End Sub
#End Region

    ''' <summary>
    ''' Raised by the online database handler to retitle the download tab.
    ''' </summary>
    Private Sub IOnlineDatabaseHandler_UpdateTitle(ByVal szTitle As String) Handles m_OnlineDatabaseHandler.UpdateTitle
        DownloadLabelsLabel.Text = szTitle
    End Sub

    ''' <summary>
    ''' Restamps the receipt date and time with the current short date and short time in the current
    ''' culture, the same text GetRecvInfo parses back, then refreshes with every label checked.
    ''' </summary>
    Private Sub DisplayFormInStartingState()
        txtRecvDate.Text = Date.Now.ToString("d")
        txtRecvTime.Text = Date.Now.ToString("t")
        DisplayFormInProcessingState(True)
    End Sub

    ''' <summary>
    ''' Full refresh from the reader: DisplayReaderStatus rebuilds gLabelStatusArray, InitReceive
    ''' resizes mLabelsRecv to match and marks every label not received, and DisplayLabels redraws
    ''' both lists from the two. The order matters, since DisplayLabels indexes both arrays by the
    ''' same position. Receive marks made before the refresh are lost.
    ''' </summary>
    Private Sub DisplayFormInProcessingState(ByVal CheckAll As Boolean)
        lblStatus.Text = "Getting status of reader"
        IsCancel()
        DisplayReaderStatus()
        ' Count - 1 is the upper bound; an empty reader gives -1, which makes a zero-length array.
        InitReceive(gLabelStatusArray.Count - 1)
        DisplayLabels(CheckAll)
        EnableOtherButtons()
        DisplayButtons()
        txtRecvDate.Focus()
        ProgressBar.Value = 0
    End Sub

#Region "Reading Labels Functions"

    ''' <summary>
    ''' Queries the single attached reader and sets the status text, state and version label from
    ''' the result. gLabelStatusArray is replaced first so callers always find a list, empty when
    ''' there is no reader, too many readers, or a reader still binding. On a device error the
    ''' message is shown, gReaderData is cleared and the exception is rethrown to the caller.
    ''' </summary>
    Public Sub DisplayReaderStatus()
        Try
            gLabelStatusArray = New ArrayList
            If HIDReader.Count = 1 Then
                ' A reader that still has unbound variables is skipped, leaving the label list
                ' empty and the state unchanged.
                If HIDReader(1).UnboundVarCount = 0 Then
                    ReaderAndSoftwareVersionLabel.Text = BuildVersionString & String.Format(My.Resources.ReaderVersion, GetReaderVersionString())
                    GetReaderStatus()
                    Select Case gLabelStatusArray.Count
                        ' See how many labels the reader has.
                        Case 0
                            lblStatus.Text = My.Resources.ReaderReadyEmpty
                            mState = StateEnum.Empty
                        Case 1
                            lblStatus.Text = My.Resources.ReaderReady1Label
                            mState = StateEnum.Ready
                        Case Is > 1
                            lblStatus.Text = String.Format(My.Resources.ReaderReadyLabels, gLabelStatusArray.Count)
                            mState = StateEnum.Ready
                    End Select
                End If
            ElseIf HIDReader.Count > 1 Then
                lblStatus.Text = My.Resources.TooManyReadersAttachedCaption
                mState = StateEnum.TooManyReaders
                ReaderAndSoftwareVersionLabel.Text = BuildVersionString & String.Format(My.Resources.ReaderVersion, My.Resources.ReaderVersionUnavailable)
            ElseIf HIDReader.Count = 0 Then
                lblStatus.Text = My.Resources.ReaderNotFound
                mState = StateEnum.NotFound
                ReaderAndSoftwareVersionLabel.Text = BuildVersionString & String.Format(My.Resources.ReaderVersion, My.Resources.ReaderVersionUnavailable)
            End If
        Catch ex As Exception
            msgException(ex, My.Resources.ReaderError & System.Environment.NewLine & System.Environment.NewLine & _
                              My.Resources.UnplugAndRetry & System.Environment.NewLine & System.Environment.NewLine & _
                                  My.Resources.IfTheProblemPersists)
            gReaderData = Nothing
            lblStatus.Text = My.Resources.ReaderErrorTitle & " " & My.Resources.UnplugAndRetry
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Prepares gReaderData for the label's size, block count, checksum mode and display scale,
    ''' then fetches its blocks. A failed download is only logged; the caller still parses whatever
    ''' blocks arrived.
    ''' </summary>
    Private Sub DownloadLabel(ByVal LabelStatusEntry As LabelStatus)
        StatusInfo(LabelStatusEntry.mSerialNumber & " downloading label")
        gReaderData.InitLabel(LabelStatusEntry.iLabel, _
                              LabelStatusEntry.mNumBytes, _
                              LabelStatusEntry.mNumBlocks, _
                              LabelStatusEntry.mChecksumEnabled, _
                              cmbTemperatureScale.SelectedItem.ToString)
        Dim bSuccess As Boolean = DownloadLabelBlocks(LabelStatusEntry)

        If IsCancel() Then
            Exit Sub
        End If
        If bSuccess = False Then
            msgLog(String.Format(My.Resources.DownloadError, LabelStatusEntry.iLabel))
        End If
    End Sub

    ''' <summary>
    ''' Fetches blocks 0 to mNumBlocks - 1 in order from the first reader. A block that fails every
    ''' attempt makes the result False, but the loop goes on with the next block. Cancel returns
    ''' False at once; an exception shows a message, clears gReaderData and returns False.
    ''' </summary>
    Private Function DownloadLabelBlocks(ByVal LabelStatusEntry As LabelStatus) As Boolean
        Dim currentBlock As Integer = 0
        Dim Device As THIDReader
        Dim bStatus As Boolean
        Dim iAttempt As Integer
        Dim bSuccess As Boolean = False

        Try
            bSuccess = True

            Device = HIDReader(1)
            While currentBlock < LabelStatusEntry.mNumBlocks
                lblStatus.Text = LabelStatusEntry.mSerialNumber & " downloading label block " & currentBlock + 1 _
                                                        & " of " & LabelStatusEntry.mNumBlocks
                iAttempt = 0
                ' The loop repeats while fewer than sMaxIORetries attempts have been made, so with
                ' sMaxIORetries = 3 a failing block is tried 3 times; a value of 0 or 1 still
                ' gives one try.
                Do
                    iAttempt += 1
                    bStatus = GetLabelDataBlock(LabelStatusEntry, currentBlock, gReaderData, Device)
                Loop While iAttempt < My.Settings.sMaxIORetries And bStatus = False
                If (IsCancel()) Then
                    Return False
                End If

                If bStatus = False Then
                    msgLog("DownloadLabelBlocks Failed.  Label:" & LabelStatusEntry.iLabel & _
                        " currentBlock:" & currentBlock)
                    bSuccess = False
                End If
                ' Repaints the form so the block counter in the status line shows during the
                ' download.
                Me.Update()
                currentBlock += 1
            End While
            Return bSuccess

        Catch ex As Exception
            msgException(ex, String.Format(My.Resources.DownloadError, LabelStatusEntry.iLabel) & _
                                System.Environment.NewLine & Environment.NewLine & _
                                My.Resources.UnplugAndRetry & System.Environment.NewLine & System.Environment.NewLine & _
                                    My.Resources.IfTheProblemPersists)
            gReaderData = Nothing
            lblStatus.Text = My.Resources.ReaderErrorTitle & " " & My.Resources.UnplugAndRetry
            Return False
        End Try
    End Function

    ' Read a label from the reader.  Return true if successful, False if not.
    Private Function GetLabelDataBlock(ByVal LabelStatusEntry As LabelStatus, ByVal blockIndex As Integer, _
                                       ByRef rawData As ReaderData, ByRef device As THIDReader) As Boolean
        ' x receives the block's values from GetData; the array holds 63 values, indices 0 to 62.
        Dim x(62) As Integer

        Dim bRtn As Boolean
        Dim iLabel As Byte
        Dim labelChecksum As Byte
        Dim readerChecksum As Byte
        Dim blockID As Int16


        If device.SendDataRequest(LabelStatusEntry.iLabel, blockIndex) Then
            If device.GetData(iLabel, blockID, labelChecksum, readerChecksum, x) Then
                ' When checksums are off for this label but a block starts with two &HFF values,
                ' the label is switched to checksum mode and flagged as having an invalid reader
                ' checksum. The flag stays set for later blocks, and ParseLabel reports label
                ' checksum errors only when it is clear.
                If rawData.mLabelInfo.mChecksumEnabled = False And x(0) = &HFF And _
                    x(1) = &HFF Then
                    ' Set the the label checksum flag to match the reader checksum invalid flag
                    rawData.mLabelInfo.mChecksumEnabled = True
                    rawData.mLabelInfo.mReaderChecksumInvalid = True
                End If
                ' The block counts only if the reader answered the request, returned data, and
                ' ReaderData accepted the block at this index.
                If rawData.AddBlockToLabel(blockIndex, labelChecksum, readerChecksum, x) Then
                    bRtn = True
                Else
                    bRtn = False
                End If
            Else
                bRtn = False
            End If
        Else
            bRtn = False
        End If
        Return bRtn
    End Function

    ''' <summary>
    ''' Parses the downloaded blocks in gReaderData, with PQI values per the Settings tab box, and
    ''' reports header and checksum problems. It returns False only on cancel; an invalid header is
    ''' reported but still returns True, and SaveData then finds the invalid header again and saves
    ''' nothing for that label.
    ''' </summary>
    Private Function ParseLabel(ByVal LabelStatusEntry As LabelStatus) As Boolean
        If IsCancel() = True Then
            Return False
        End If

        Dim strSN As String
        Dim iNumBadChecksums As Integer
        Dim iNumBadReaderChecksums As Integer

        strSN = "unknown"
        gReaderData.ParseLabel(chkPQI.Checked)

        If gReaderData.mLabelInfo.mHeader.IsHeaderValid() = False Then
            msgError(String.Format("The data header was not valid for label {0} -- data will not be used for this label", LabelStatusEntry.mSerialNumber))
            Return True
        End If

        ' An empty serial number in the header is shown as unknown in the messages.
        strSN = gReaderData.mLabelInfo.mHeader.GetSerialNumber()
        If strSN = Nothing Or strSN.Length = 0 Then
            strSN = "unknown"
        End If

        iNumBadChecksums = 0
        iNumBadReaderChecksums = 0
        ' Both counts are output arguments: the number of bad label checksums and the count of
        ' reader checksum problems.
        gReaderData.mLabelInfo.ValidateChecksums(iNumBadChecksums, iNumBadReaderChecksums)

        ' If we have bad label checksums, and the Reader checksums are not invalid, then the data was edited and submitted online, so 
        ' the checksum was regenerated without the label checksum since the values could have valid changes.
        If iNumBadChecksums > 0 AndAlso gReaderData.mLabelInfo.mReaderChecksumInvalid = False Then
            msgError(String.Format(My.Resources.ErrorLabelChecksumCaption & ": " & My.Resources.ErrorLabelChecksum, strSN))
        End If

        ' must do this after we display the device checksum error message - 
        ' this will cause the status control to reset the message
        If iNumBadReaderChecksums > 0 Then
            msgError(String.Format(My.Resources.ErrorReaderChecksumCaption & ": " & My.Resources.ErrorReaderChecksum, strSN))
        End If

        ' Repaints the status label's container so the latest message shows before the next long
        ' step.
        lblStatus.Parent.Update()
        Return True
    End Function

#End Region

    ''' <summary>
    ''' Marks the download finished and restamps the form from the reader.
    ''' </summary>
    Public Sub ResetlblStatus()
        mState = StateEnum.DownloadComplete
        DisplayFormInStartingState()
    End Sub

    ''' <summary>
    ''' Builds gLabelStatusArray by asking the reader about each label index. Indices 0 to &amp;HE
    ''' are all asked with retries, and one that still fails aborts the read with an exception.
    ''' Indices &amp;HF to &amp;HFE are asked once each and the scan stops at the first unused or
    ''' failed index, so no label after a gap is found. Only in-use labels are added, each moving
    ''' the progress bar one step.
    ''' </summary>
    Private Sub GetReaderStatus()
        Dim Device As THIDReader
        If HIDReader.Count = 0 Then
            Exit Sub
        End If
        If HIDReader.Count = 1 Then
            Device = HIDReader(1)
            ProgressBar.Minimum = 0
            ProgressBar.Maximum = MaxLabelsConstContact
            ProgressBar.Value = 0
            ProgressBar.Step = 1
            Dim bSuccess As Boolean
            Dim newStatus As LabelStatus
            Dim iAttempt As Integer
            For i As Integer = 0 To &HE
                newStatus = New LabelStatus(i)
                iAttempt = 0
                Do
                    bSuccess = GetLabelStatus(i, newStatus, Device)
                    iAttempt += 1
                Loop While bSuccess = False And iAttempt <= My.Settings.sMaxIORetries
                If bSuccess Then
                    If newStatus.mLabelIndexInUse Then
                        gLabelStatusArray.Add(newStatus)
                        ProgressBar.PerformStep()
                    End If
                Else
                    Throw New System.Exception("GetLabelStatus failed " & i)
                End If
            Next
            For i As Integer = &HF To &HFE
                newStatus = New LabelStatus(i)
                bSuccess = GetLabelStatus(i, newStatus, Device)
                If bSuccess Then
                    If newStatus.mLabelIndexInUse Then
                        gLabelStatusArray.Add(newStatus)
                        ProgressBar.PerformStep()
                    Else
                        ' Break out on the first label status with an unused label
                        Exit For
                    End If
                Else
                    ' Break out on the first failed label status.
                    Exit For
                End If
            Next
        Else
            'We currently only support 1 reader.
        End If

    End Sub

    ''' <summary>
    ''' Falls back to the unavailable text unless exactly one reader is attached; a non-zero beta
    ''' number selects the four-part format.
    ''' </summary>
    Public Function GetReaderVersionString() As String
        Dim ReaderVersion As String = My.Resources.ReaderVersionUnavailable
        Dim major As Byte
        Dim minor As Byte
        Dim build As Byte
        Dim beta As Byte

        If GetReaderVersion(major, minor, build, beta) Then
            If beta = 0 Then
                ReaderVersion = String.Format(My.Resources.ReaderVersionFormat, major, minor, build)
            Else
                ReaderVersion = String.Format(My.Resources.ReaderVersionBetaFormat, major, minor, build, beta)
            End If
        End If
        Return ReaderVersion
    End Function


#Region "Device Specific Functions"

    ''' <summary>
    ''' Reports False without touching the arguments unless exactly one reader is attached.
    ''' </summary>
    Private Function GetReaderVersion(ByRef major As Byte, ByRef minor As Byte, ByRef build As Byte, ByRef betaBuild As Byte) As Boolean
        Dim Device As THIDReader
        If HIDReader.Count = 1 Then
            Device = HIDReader(1)
            Device.GetDeviceVersion(major, minor, build, betaBuild)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Erases the single attached reader by sending a status request with the &amp;HFF index and
    ''' the third flag set. Attempts continue while the count is &lt;= sMaxIORetries, so
    ''' sMaxIORetries = 3 allows 4 tries. Throws on persistent failure or unless exactly one reader
    ''' is attached; callers catch and show the exception.
    ''' </summary>
    Public Sub SendEraseRequest()
        Dim iAttempt As Integer = 0
        Dim Device As THIDReader
        If HIDReader.Count = 1 Then
            Device = HIDReader(1)
            Dim bResult As Boolean
            Do
                bResult = Device.SendStatusRequest(False, &HFF, True, False)
                iAttempt += 1
            Loop While bResult = False And iAttempt <= My.Settings.sMaxIORetries
            If bResult = True Then
                ' Success
            Else
                Throw New System.Exception("SendEraseRequest - Erase FAILED 3 times")
            End If
        Else
            Throw New System.Exception("SendEraseRequest - too many readers attached")
        End If
    End Sub

    ''' <summary>
    ''' Sends a status request with the &amp;H55 index and the last flag set to the single reader;
    ''' throws if the reader refuses or unless exactly one reader is attached.
    ''' </summary>
    Private Sub SendBootloadModeRequest()
        Dim Device As THIDReader
        If HIDReader.Count = 1 Then
            Device = HIDReader(1)
            If Device.SendStatusRequest(False, &H55, False, True) Then
            Else
                Throw New System.Exception("BootloadModeRequest Failed")
            End If
        Else
            Throw New System.Exception("SendBootloadModeRequest - Too Many readers attached")
        End If
    End Sub

    ''' <summary>
    ''' Asks for one label's status and fills the LabelStatus fields through GetDeviceStatus. An
    ''' in-use label with an empty serial, or one starting with a null character, is renamed Bad SN
    ''' so it still shows in the lists. Success needs both a good reply and a returned label index
    ''' equal to the one asked for.
    ''' </summary>
    Private Function GetLabelStatus(ByVal labelIndex As Integer, ByRef status As LabelStatus, ByRef device As THIDReader) As Boolean
        If device.SendStatusRequest(True, labelIndex, False, False) Then
            Dim bStatus As Boolean = device.GetDeviceStatus(status.iLabel, status.mLabelIndexInUse, status.mSerialNumber, status.mNumBytes, _
                                      status.mNumBlocks, status.mChecksumEnabled)
            If status.mLabelIndexInUse AndAlso (status.mSerialNumber.Length = 0 OrElse status.mSerialNumber(0) = ControlChars.NullChar) Then
                status.mSerialNumber = "Bad SN"
            End If
            If bStatus And status.iLabel = labelIndex Then
                Return True
            End If
        End If
        Return False
    End Function

#End Region

    ''' <summary>
    ''' Every slot Nothing means not received; DisplayLabels puts such labels in the read list.
    ''' </summary>
    Private Sub InitRecvInfo(ByVal iStatusMax As Integer)
        ReDim mLabelsRecv(iStatusMax)
        For i As Integer = 0 To mLabelsRecv.Length - 1
            mLabelsRecv(i) = Nothing
        Next
    End Sub

    ''' <summary>
    ''' Takes the upper bound, not the count.
    ''' </summary>
    Public Sub InitReceive(ByVal iStatusMax As Integer)
        InitRecvInfo(iStatusMax)
    End Sub

    ' handler for clicking the "All" checkbox
    Private Sub chkAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles chkAll.CheckedChanged
        Try
            ' Mirrors the All checkbox onto every row of the read list; DisplayLabels changing
            ' chkAll also runs this.
            For Each itemCurrent As ListViewItem In lstRead.Items

                itemCurrent.Checked = chkAll.Checked
            Next
        Catch ex As Exception
            msgException(ex)
        End Try
    End Sub

    Private Sub btnClearReaderNow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnClearReaderNow.Click
        eraseReader()
    End Sub

    ''' <summary>
    ''' Erases the reader and refreshes; if the erase throws, the error is shown and the refresh is
    ''' skipped.
    ''' </summary>
    Private Sub eraseReader()
        Try
            SendEraseRequest()
            DisplayFormInProcessingState(False)
        Catch ex As Exception
            msgException(ex)
        End Try
    End Sub

    'Handler to copy labels from the "read" listview to the "received" listview.
    Private Sub btnReceive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnReceive.Click
        Try
            ' Cleared first so a cancel or failed validation from an earlier action does not stop
            ' this one.
            mCancel = False
            ReceiveSelectedLabels()
            DisplayButtons()
        Catch ex As Exception
            msgException(ex)
        End Try
    End Sub

    Private Sub btnUnReceive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnUnReceive.Click
        Try
            mCancel = False
            ' Clears every received label, not only selected ones; the refresh that follows
            ' rereads the reader.
            UnReceiveSelectedLabels()
            DisplayFormInProcessingState(False)
        Catch ex As Exception
            msgException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' With nothing received and Clear Reader checked, it offers to erase the reader, but only when
    ''' the read list has labels; with an empty list nothing happens. With labels received, it
    ''' confirms when some are still unreceived, starts Excel on first use, processes every received
    ''' label through FinishAllItems and opens the output folder. A cancelled run restores the
    ''' buttons and keeps the lists; a completed one rereads the reader. Excel screen updating is
    ''' off for the run and restored in Finally.
    ''' </summary>
    Private Sub btnFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnFinish.Click
        mCancel = False
        Try
            If lstReceived.Items.Count = 0 Then
                If chkClearReader.Checked Then
                    Dim dr As DialogResult = DialogResult.Yes

                    ' allow flow to clear reader without clicking on "Receive" button
                    If lstRead.Items.Count > 0 Then
                        dr = MessageBox.Show("Do you want to clear the reader without processing any labels?", m_CustomFunctionalityHandler.ApplicationName, MessageBoxButtons.YesNo)

                        If dr = Windows.Forms.DialogResult.Yes Then
                            StatusInfo("Clearing Reader")
                            IsCancel() ' do here to process any click on cancel button
                            SendEraseRequest()
                            DisplayFormInStartingState()
                        End If
                    End If
                End If
            Else
                Dim dr As DialogResult = DialogResult.Yes
                If lstRead.Items.Count > 0 Then
                    dr = MessageBox.Show("Some labels have not been received yet.  Do you want to Finish?", "Confirm Finish", MessageBoxButtons.YesNo)
                End If
                If dr = Windows.Forms.DialogResult.Yes Then
                    If mExcelData Is Nothing Then
                        StatusInfo("Starting Excel.  Please wait a few moments.")
                        Try
                            CreateExcelObject()
                        Catch ex As Exception
                            msgException(ex, "Could not start Excel.")
                            Throw ex
                        End Try
                    End If
                    mExcelData.TurnOffScreenUpdating()

                    mState = StateEnum.Downloading

                    DisableOtherButtons()
                    FinishAllItems()
                    StatusInfo("Opening folder with Excel graphs")
                    OpenExplorerWindow()
                    If IsCancel() Then
                        EnableOtherButtons()
                        ' On cancel, Erase Reader Now is re-enabled while either list still shows
                        ' labels, whatever the state check in EnableOtherButtons decided.
                        If lstReceived.Items.Count > 0 Or lstRead.Items.Count > 0 Then
                            btnClearReaderNow.Enabled = True
                        End If
                        DisplayButtons()
                        ClearStatusLine()
                    Else
                        DisplayFormInStartingState()
                    End If
                End If
            End If
        Catch ex As Exception
            msgException(ex)
            EnableOtherButtons()
        Finally
            DisplayButtons()
            ProgressBar.Value = 0
            If mExcelData Is Nothing = False Then
                mExcelData.TurnOnScreenUpdating()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Creates the run folder once, then for each received row downloads, parses and saves that
    ''' label into a fresh gReaderData, moving the progress bar one step per row. An exception for
    ''' one label is reported and the loop moves on; the Finally block closes the Excel file each
    ''' time, also when a cancel exits the method. The reader is erased only after the loop, so a
    ''' cancel caught inside the loop leaves it untouched.
    ''' </summary>
    Public Sub FinishAllItems()
        MakeExcelDir()

        'setup progress bar
        ProgressBar.Minimum = 0
        ProgressBar.Maximum = lstReceived.Items.Count
        Dim iIndex As Integer = 0
        For Each itemCurrent As ListViewItem In lstReceived.Items
            Dim iStatusIndex As Integer
            Dim strSerialNumber As String
            gDataProblem = False

            iIndex += 1
            ProgressBar.Value = iIndex
            ' Received rows hold the label's list position in sub-item 2, after the serial number
            ' and receipt date.
            iStatusIndex = Convert.ToInt32(itemCurrent.SubItems(2).Text)
            strSerialNumber = CType(gLabelStatusArray(iStatusIndex), LabelStatus).mSerialNumber

            Try
                ' A new ReaderData per label; DownloadLabel, ParseLabel, SaveData and WriteXml all
                ' read this shared global.
                gReaderData = New ReaderData

                ErrorLog.Clear()

                DownloadLabel(gLabelStatusArray(iStatusIndex))
                If IsCancel() Then
                    Exit Sub
                End If
                ParseLabel(gLabelStatusArray(iStatusIndex))
                If IsCancel() Then
                    Exit Sub
                End If

                ' The reader's status reply and the downloaded header can disagree; the header
                ' serial is the one used for the Excel tag and the XML.
                If CType(gLabelStatusArray(iStatusIndex), LabelStatus).mSerialNumber <> _
                    gReaderData.mLabelInfo.mHeader.GetSerialNumber() Then
                    msgWarning(String.Format("Warning:  Serial Number in first message from reader was {0}.  Serial Number in data header is {1}.  Using {1}.", strSerialNumber, gReaderData.mLabelInfo.mHeader.GetSerialNumber()))
                End If
                mState = StateEnum.Finished
                ' mLabelsRecv is indexed by the same list position, so this is the receipt info
                ' entered when the row was received.
                SaveData(mLabelsRecv(iStatusIndex))
                If IsCancel() Then
                    Exit Sub
                End If

            Catch ex As Exception
                msgException(ex, String.Format(My.Resources.ErrorProcessingFatalMessage, strSerialNumber) & _
                    System.Environment.NewLine & Environment.NewLine & _
                    My.Resources.IfTheProblemPersists)
            Finally
                ' workaround for bug in Excel - it fails to close the downloaded file
                ' when we save it and then open it again on some systems
                mExcelData.CloseExcelFileWithoutSaving()
            End Try
        Next itemCurrent
        ' Runs after the loop, so the reader is erased even if some labels failed above, unless
        ' Cancel is clicked first.
        If chkClearReader.Checked Then
            StatusInfo("Clearing Reader")
            IsCancel() ' do here to process any click on cancel button
            If Not mCancel Then SendEraseRequest()
        End If
        If IsCancel() Then
        End If
    End Sub

    ' receive one item from the "read" list and move it to the "received" list
    Private Sub SaveData(ByVal LabelRecv As LabelsRecvClass)

        ' Computes statistics for the label now in gReaderData and saves them: first the database
        ' upload when a handler exists, then the Excel file. A label whose header is invalid is
        ' skipped here, since ParseLabel has already reported it.
        ClearStatusLine()

        ' shouldn't happen, but just in case.
        ' maybe this can happen if the reader is queried after it has cleared.
        If mLabelsRecv Is Nothing Then
            Exit Sub
        End If
        If IsCancel() Then
            Exit Sub
        End If

        ' get info needed from device
        If gReaderData.mLabelInfo.mHeader.IsHeaderValid() Then
            Dim Stats As StatsClass
            Dim Data As ReaderData.LabelInfo

            Stats = New StatsClass
            Data = gReaderData.mLabelInfo
            StatusInfo(LabelRecv.SerialNumber & " calculating statistics")
            ' MakeSoftData takes the raw hard data and the receipt info; Calc then runs over the
            ' whole label info.
            Stats.MakeSoftData(Data.GetHardData(), LabelRecv.RecvInfo)

            Stats.Calc(Data)
            If IsCancel() Then
                Exit Sub
            End If

            If m_OnlineDatabaseHandler Is Nothing = False Then
                ' Upload comes before Excel; an upload failure is only warned about inside
                ' SendDataToDatabase, but an exception while building the XML leaves this method
                ' and skips the Excel file too.
                SendDataToDatabase(LabelRecv, Stats)
            End If
            SaveExcelData(LabelRecv, Stats)

            If IsCancel() Then
                Exit Sub
            End If
        End If
    End Sub

    'If receive button is clicked, get the status information from the reader.
    Public Sub ReceiveSelectedLabels()
        ' Stamps every checked row of the read list with one RecvInfo built from the date, time,
        ' zone and location fields, which moves those labels to the received list on redraw. All
        ' labels received in one click share the same RecvInfo object. If the fields fail
        ' validation, GetRecvInfo has already set mCancel and nothing is marked.
        Dim iStatusIndex As Integer
        Dim RecvInfo As RecvInfoClass

        ClearStatusLineNoEvents()

        SetAllFieldsToDefaults()

        RecvInfo = GetRecvInfo() ' get the info stored on the screen - need to do here
        If mCancel Then
            Exit Sub
        End If

        For Each itemCurrent As ListViewItem In lstRead.CheckedItems
            ' Read rows hold the list position in sub-item 1, right after the serial number.
            iStatusIndex = Convert.ToInt32(itemCurrent.SubItems(1).Text)
            mLabelsRecv(iStatusIndex) = New LabelsRecvClass
            With mLabelsRecv(iStatusIndex)
                .SerialNumber = itemCurrent.Text
                .RecvInfo = RecvInfo
            End With
        Next itemCurrent
        DisplayLabels(False)
        ClearStatusLineNoEvents()

        If lstRead.Items.Count = 0 Then
            ' no readers left to receive
            mState = StateEnum.Finished
        End If
    End Sub

    ' Unreceive - copy the received labels into the "read" set
    Public Sub UnReceiveSelectedLabels()
        ' Sets every entry named by the received list back to Nothing; the caller then refreshes
        ' from the reader.
        Dim iStatusIndex As Integer

        ClearStatusLineNoEvents()
        SetAllFieldsToDefaults()

        For Each itemCurrent As ListViewItem In lstReceived.Items
            iStatusIndex = Convert.ToInt32(itemCurrent.SubItems(2).Text)
            mLabelsRecv(iStatusIndex) = Nothing
        Next itemCurrent
        mState = StateEnum.Loading
    End Sub

    ' move labels from left (read) to right (received) list
    Public Sub DisplayLabels(ByVal CheckAll As Boolean)
        ' Rebuilds both lists from gLabelStatusArray and mLabelsRecv: a label with no receipt goes
        ' to the read list with its list position in a hidden column, a received one goes to the
        ' received list with its receipt date and position. Both lists sort by serial text, so
        ' rows carry the position instead of relying on their order. CheckAll checks every new
        ' row.
        Dim iList As Integer
        Dim ItemCurrent As ListViewItem
        Dim newItem As ListViewItem

        lstRead.Items.Clear()
        lstReceived.Items.Clear()

        For iList = 0 To gLabelStatusArray.Count - 1
            ' Changing chkAll raises its handler, which sets the same check state on the read rows
            ' already added; with no labels chkAll is left untouched.
            If CheckAll Then
                chkAll.Checked = True
            Else
                chkAll.Checked = False
            End If
            If mLabelsRecv(iList) Is Nothing Then
                'The data for this label has not yet been received.
                ItemCurrent = New ListViewItem(CType(gLabelStatusArray(iList), LabelStatus).mSerialNumber, 0)
                If CheckAll Then
                    ItemCurrent.Checked = True
                End If
                ItemCurrent.SubItems.Add(iList.ToString)
                lstRead.Items.Add(ItemCurrent)
            Else
                newItem = New ListViewItem(mLabelsRecv(iList).SerialNumber, 0) ' make new row in location
                If CheckAll Then
                    newItem.Checked = True
                End If
                ' Short date in the current culture, taken from the receipt stored when the row
                ' was received.
                newItem.SubItems.Add(mLabelsRecv(iList).RecvInfo.RecvDateTime.ToString("d"))
                newItem.SubItems.Add(iList.ToString)
                lstReceived.Items.Add(newItem)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Binds the combo to the system time zone list and selects the saved zone by StandardName, or
    ''' the computer's own zone when none is saved. The match is found by StandardName and then
    ''' located in the combo by DisplayName prefix; if no zone matches, the selection is left as the
    ''' binding set it.
    ''' </summary>
    Public Sub SetDefaultTimeZone()
        Dim tzs As ReadOnlyCollection(Of TimeZoneInfo)
        tzs = TimeZoneInfo.GetSystemTimeZones()
        cmbRecvTimeZone.DataSource = tzs
        cmbRecvTimeZone.DisplayMember = "DisplayName"
        Dim sz As String = My.Settings.sRecvTimeZone
        If sz = "" Then
            sz = TimeZoneInfo.Local.StandardName
        End If

        For Each t As TimeZoneInfo In tzs
            If t.StandardName = sz Then
                cmbRecvTimeZone.SelectedIndex = cmbRecvTimeZone.FindString(t.DisplayName)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Locks the form for a Finish run so only Cancel stays enabled; the save folder is locked
    ''' because the run folder has already been built from it.
    ''' </summary>
    Public Sub DisableOtherButtons()
        btnCancel.Enabled = True
        btnFinish.Enabled = False
        btnReceive.Enabled = False
        btnClearReaderNow.Enabled = False
        btnBrowse.Enabled = False
        txtSaveFolder.Enabled = False
    End Sub

    ''' <summary>
    ''' Unlocks after a run; Erase Reader Now is enabled only when the last reader query left the
    ''' state at Ready.
    ''' </summary>
    Public Sub EnableOtherButtons()
        btnCancel.Enabled = False
        If mState = StateEnum.Ready Then
            btnClearReaderNow.Enabled = True
        Else
            btnClearReaderNow.Enabled = False
        End If
        btnBrowse.Enabled = True
        txtSaveFolder.Enabled = True
    End Sub

    ' enable or disable the Receive / Unreceive buttons.
    Public Sub DisplayButtons()
        ' Three cases: nothing received (Receive on, Finish only while Clear Reader is checked, to
        ' clear the reader without processing), some received with more left (both on), or
        ' everything received (Finish only, with the receipt fields locked because no label is
        ' left to stamp).
        btnCancel.Enabled = False
        If lstReceived.Items.Count = 0 Then
            ' No label is selected for processing.  Allow them to select and process more labels.
            btnReceive.Enabled = True
            btnFinish.Enabled = chkClearReader.Checked
            chkClearReader.Enabled = True
            txtRecvDate.Enabled = True
            txtRecvTime.Enabled = True
            txtRecvDestination.Enabled = True
            cmbRecvTimeZone.Enabled = True
        ElseIf lstRead.Items.Count > 0 Then
            ' one or more items has been selected for processing -- show the finish button.
            btnReceive.Enabled = True
            btnFinish.Enabled = True
            chkClearReader.Enabled = True
            txtRecvDate.Enabled = True
            txtRecvTime.Enabled = True
            txtRecvDestination.Enabled = True
            cmbRecvTimeZone.Enabled = True
        Else
            'There are no more labels to select.  All labels have been moved to the right list.
            btnReceive.Enabled = False
            btnFinish.Enabled = True
            chkClearReader.Enabled = True
            txtRecvDate.Enabled = False
            txtRecvTime.Enabled = False
            txtRecvDestination.Enabled = False
            cmbRecvTimeZone.Enabled = False
        End If
    End Sub

#Region "Excel Data Output"

    ''' <summary>
    ''' Tags the workbook with the header serial and the chosen scale, then graphs and saves it;
    ''' each step is skipped once the user has cancelled.
    ''' </summary>
    Private Sub SaveExcelData(ByVal LabelRecv As LabelsRecvClass, ByVal stats As StatsClass)
        If IsCancel() Then
            Exit Sub
        End If

        StatusInfo(LabelRecv.SerialNumber & " opening Excel file")

        mExcelData.SetupTag(gReaderData.mLabelInfo.mHeader.GetSerialNumber(), cmbTemperatureScale.SelectedItem.ToString)
        If IsCancel() Then
            Exit Sub
        End If

        GraphLabel(LabelRecv.RecvInfo, LabelRecv.SerialNumber, stats)
        If IsCancel() Then
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Starts the Excel wrapper; btnFinish reports a failure here as Excel not starting.
    ''' </summary>
    Public Sub CreateExcelObject()
        mExcelData = New ExcelData
    End Sub

    ''' <summary>
    ''' Builds the run folder under gSaveFolder from the current local time as
    ''' year-month-day_hourminute, zero-padded to 4, 2, 2, 2 and 2 digits, so runs in the same
    ''' minute share one folder. If Setup rejects that path, the user is told and C:\tmp is used; a
    ''' failure there too reaches btnFinish's handler.
    ''' </summary>
    Public Sub MakeExcelDir()
        Dim actualSavePath As String
        mActualSavePath = Nothing
        Dim dt As Date = Date.Now
        actualSavePath = gSaveFolder & "\" & String.Format("{0:0000}-{1:00}-{2:00}_{3:00}{4:00}", dt.Year, dt.Month, dt.Day, dt.Hour, dt.Minute)
        mActualSavePath = actualSavePath
        Try
            mExcelData.Setup(actualSavePath)
        Catch ex As Exception
            mActualSavePath = "C:\tmp"
            msgError(String.Format(My.Resources.ErrorInvalidPathMessage, System.Environment.NewLine & actualSavePath & System.Environment.NewLine & System.Environment.NewLine, System.Environment.NewLine & mActualSavePath & System.Environment.NewLine & System.Environment.NewLine) + System.Environment.NewLine & My.Resources.IfTheProblemPersists)
            mExcelData.Setup(mActualSavePath)
        End Try
    End Sub

    ''' <summary>
    ''' Graphs the label only when it has hard data (MaxItemIndex above 0) and computed soft data,
    ''' with an error message for each missing case. The file is saved either way, with graphData
    ''' telling SaveExcelFile whether a graph was made, and is stamped with the software and reader
    ''' versions.
    ''' </summary>
    Private Sub GraphLabel(ByVal RecvInfo As RecvInfoClass, ByVal currentSerialNumber As String, ByVal pStats As StatsClass)
        Dim graphData As Boolean
        If gReaderData.mLabelInfo.mData.GetHardData().MaxItemIndex <= 0 Then
            ' no hard data
            graphData = False
            msgError(String.Format(My.Resources.ErrorNoDataMessage, currentSerialNumber, System.Environment.NewLine & System.Environment.NewLine) & My.Resources.IfTheProblemPersists)
        ElseIf (pStats.SoftData.Items.Count <= 0) Then
            graphData = False
            msgError(String.Format(My.Resources.ErrorNoSoftData, currentSerialNumber))
        Else
            graphData = True
            StatusInfo(currentSerialNumber & " graphing the data")
            mExcelData.GraphTag(gReaderData.mLabelInfo, RecvInfo, pStats, My.Settings.sIncludeMKT)
        End If

        StatusInfo(currentSerialNumber & " saving the file")
        mExcelData.SaveExcelFile(graphData, BuildVersionString, GetReaderVersionString)


    End Sub

    ''' <summary>
    ''' Does nothing until MakeExcelDir has set a path.
    ''' </summary>
    Private Sub OpenExplorerWindow()
        If mActualSavePath Is Nothing = False Then
            Shell("explorer """ & mActualSavePath & """", AppWinStyle.NormalNoFocus)
        End If
    End Sub

#End Region

#Region "HTTP Post Database Helper Code"

    ''' <summary>
    ''' Builds the upload XML in an XDocument: WriteXml writes through a writer created on the
    ''' document and closes it, which commits the content before the handler adds its user settings.
    ''' The document is then serialised into the StringBuilder and sent; an upload error becomes a
    ''' warning, and the log line is written only on success, so the Excel step still runs.
    ''' </summary>
    Private Sub SendDataToDatabase(ByVal LabelRecv As LabelsRecvClass, ByVal Stats As StatsClass)
        StatusInfo(LabelRecv.SerialNumber & " sending to database")
        Dim xmlOutput As New System.Xml.Linq.XDocument
        Dim strWriter As System.IO.StringWriter
        Dim xmlWriter As System.Xml.XmlWriter
        Dim sb As New System.Text.StringBuilder
        strWriter = New System.IO.StringWriter(sb)
        xmlWriter = xmlOutput.CreateWriter

        WriteXml(LabelRecv.RecvInfo, Stats, xmlWriter)
        m_OnlineDatabaseHandler.AddUserSettingsToXML(xmlOutput)
        xmlOutput.Save(strWriter)
        strWriter.Close()

        ' A cancel here skips the upload after the XML is built.
        If IsCancel() Then
            Exit Sub
        End If

        Try
            m_OnlineDatabaseHandler.UploadData(sb.ToString())
            My.Application.Log.WriteEntry("Sent '" & LabelRecv.SerialNumber & "' to database", TraceEventType.Information)
        Catch ex As Exception
            msgWarning("Error sending '" & LabelRecv.SerialNumber & "' to the on-line database." & _
                                    System.Environment.NewLine & ex.Message)
        End Try
    End Sub

    Public Sub WriteXml(ByVal RecvInfo As RecvInfoClass, ByVal stats As StatsClass, ByVal writer As XmlWriter)
        ' Writes one receipt event using the element and attribute names from the configured
        ' schema. Each section is written only when present in the configuration, and any element
        ' or attribute whose configured name is empty is left out by the helpers, so the
        ' configuration decides the output layout. The writer is closed in Finally, also when a
        ' limit is invalid.
        Dim hdata As TagData.HardData = gReaderData.mLabelInfo.GetHardData()
        Dim info As TagHeader = gReaderData.mLabelInfo.mHeader
        Dim data As TagData = gReaderData.mLabelInfo.mData
        Try
            With writer
                Dim sXML As XMLSchema = m_CustomFunctionalitySettings.XMLSchema
                If sXML.ElementInformation.IsPresent = True Then
                    .WriteStartElement(sXML.Body)
                    Dim station As XMLSchema.CStationID = sXML.StationID
                    If station.ElementInformation.IsPresent = True Then
                        .WriteStartElement(station.Tag)

                        ' Station fields are fixed values; only the local address and culture come
                        ' from the machine.
                        WriteElementIfExists(writer, station.Producer, "WeldaRio")
                        WriteElementIfExists(writer, station.Facility, "WeldaRio")
                        WriteElementIfExists(writer, station.Line, "A")
                        WriteElementIfExists(writer, station.Station, "A")
                        Try
                            ' The code reports the address of the first NIC that can possibly
                            ' be used (not loopback & operational) if this field is present.
                            If station.LocalIP IsNot Nothing AndAlso station.LocalIP.Length > 0 Then
                                ' Takes the first unicast address of the first interface that is
                                ' up and not loopback; only that first interface is tried, so one
                                ' with no addresses writes no address. Any failure while reading
                                ' interfaces leaves the address out.
                                Dim nics() As System.Net.NetworkInformation.NetworkInterface = _
                                    System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces
                                For Each currentNIC As System.Net.NetworkInformation.NetworkInterface In nics
                                    If (currentNIC.NetworkInterfaceType <> Net.NetworkInformation.NetworkInterfaceType.Loopback) And _
                                        (currentNIC.OperationalStatus = Net.NetworkInformation.OperationalStatus.Up) Then
                                        ' now check if the NIC is valid.
                                        Dim addresses As System.Net.NetworkInformation.UnicastIPAddressInformationCollection = _
                                            currentNIC.GetIPProperties.UnicastAddresses
                                        If addresses.Count > 0 Then
                                            WriteElementIfExists(writer, station.LocalIP, addresses(0).Address.ToString)
                                        End If
                                        Exit For ' exit at the first NIC that is operational and is not loopback
                                    End If
                                Next
                            End If
                        Catch ex As Exception
                            ' something failed when trying to get the local IPs
                        End Try

                        WriteElementIfExists(writer, station.Culture, My.Application.Culture.Name)
                        .WriteEndElement()
                    End If

                    If sXML.Events.ElementInformation.IsPresent = True Then
                        .WriteStartElement(sXML.Events.Tag)
                        Dim e As XMLSchema.CSingleEvent = sXML.Events.SingleEvent
                        If e.ElementInformation.IsPresent = True Then
                            .WriteStartElement(e.Tag)
                            WriteAttributeIfExists(writer, e.Name, "WeldaRioRead")
                            WriteAttributeIfExists(writer, e.Version, "1.0")
                            ' Current time converted to UTC in sortable s format,
                            ' yyyy-MM-ddTHH:mm:ss with no zone suffix.
                            WriteAttributeIfExists(writer, e.TimeStamp, System.TimeZone.CurrentTimeZone.ToUniversalTime(System.DateTime.Now).ToString("s"))

                            ' Figure out the AlertSetting Attribute
                            Dim AlertLimits(info.AlertLimits.GetUpperBound(0)) As String
                            Dim tempAlertLimit As TemperatureAlertLimit
                            For iAlertLimit As Integer = 0 To AlertLimits.GetUpperBound(0)
                                tempAlertLimit = info.AlertLimits(iAlertLimit)
                                If tempAlertLimit.IsDefined = False Then
                                    AlertLimits(iAlertLimit) = "N"
                                ElseIf tempAlertLimit.IsOver = True Then
                                    AlertLimits(iAlertLimit) = "A"
                                ElseIf tempAlertLimit.IsUnder = True Then
                                    AlertLimits(iAlertLimit) = "B"
                                Else
                                    Throw New System.ArgumentOutOfRangeException("invalid AlertLimit" & iAlertLimit & " setting")
                                End If
                            Next

                            If sXML.Events.SingleEvent.Label.ElementInformation.IsPresent = True Then
                                Dim label As XMLSchema.CLabel = sXML.Events.SingleEvent.Label
                                .WriteStartElement(label.Tag)
                                WriteAttributeIfExists(writer, label.LoadReceivingStatus, "Received")
                                WriteAttributeIfExists(writer, label.SerialNumber, info.GetSerialNumber)
                                ' Part and customer numbers are joined into one product number.
                                WriteAttributeIfExists(writer, label.ProductNumber, info.GetPartNumber() + info.GetCustomerNumber())
                                ' Both header values are multiplied by 5, the same step used below
                                ' to space temperature points in minutes; a stored 6 is written as
                                ' 30.
                                WriteAttributeIfExists(writer, label.WaitBeforeAlert, CStr(info.GetWaitB4Alert() * TimeCountMinutes))
                                WriteAttributeIfExists(writer, label.TemperatureRecordInterval, CStr(info.GetMaxTimeBetweenWrite * TimeCountMinutes))
                                WriteAttributeIfExists(writer, label.LabelActivationDateTime, data.GetStartDate().ToString("s"))
                                WriteAttributeIfExists(writer, label.RecvDateTime, GetUTC(RecvInfo.RecvDateTime, RecvInfo.RecvTimeZone).ToString("s"))
                                WriteAttributeIfExists(writer, label.RecvDestination, RecvInfo.RecvDestination)
                                ' Base UTC offset in hours, ignoring daylight saving: -5 for
                                ' UTC-05:00, 5.5 for UTC+05:30. Daylight saving is reported
                                ' separately below.
                                WriteAttributeIfExists(writer, label.RecvTimeZone, CStr(Convert.ToSingle(RecvInfo.RecvTimeZone.BaseUtcOffset.TotalHours)))
                                Dim enddate As DateTime
                                ' For a full label the reference time is the start of the last
                                ' soft data item; otherwise it is the receipt time. That time
                                ' decides whether the daylight or standard zone name is written,
                                ' and the 0 or 1 flag.
                                If info.IsFull AndAlso stats.SoftData.Items.Count > 0 Then
                                    enddate = DirectCast(stats.SoftData.Items(stats.SoftData.Items.Count - 1), StatsClass.SoftDataItem).StartTime
                                Else
                                    enddate = RecvInfo.RecvDateTime
                                End If
                                Dim bDaylightSavingsTime As Boolean = RecvInfo.RecvTimeZone.IsDaylightSavingTime(enddate)
                                WriteAttributeIfExists(writer, label.RecvTimeZoneString, IIf(bDaylightSavingsTime, RecvInfo.RecvTimeZone.DaylightName, RecvInfo.RecvTimeZone.StandardName))
                                WriteAttributeIfExists(writer, label.DaylightSavingsTime, IIf(bDaylightSavingsTime, "1", "0"))
                                ' Only the first letter of the scale name, C or F.
                                WriteAttributeIfExists(writer, label.TemperatureScale, Mid(gReaderData.mLabelInfo.GetTemperatureScale, 1, 1))

                                ' Statistics are written only when a cool-down end index of 0 or
                                ' more was found.
                                If stats.iSoftCoolDownEnd >= 0 Then
                                    WriteAttributeIfExists(writer, label.MinTemperature, CStr(stats.MinTemperature))
                                    WriteAttributeIfExists(writer, label.MaxTemperature, CStr(stats.MaxTemperature))
                                    WriteAttributeIfExists(writer, label.AvgTemperature, CStr(stats.AvgTemperature))
                                    ' Index 1 is written as the top alert and index 0 as the
                                    ' bottom; the ###0 format rounds to a whole number with no
                                    ' group separators.
                                    WriteAttributeIfExists(writer, label.AlertTopDegreeMinutes, stats.DegreeMinutes(1).ToString("###0"))
                                    WriteAttributeIfExists(writer, label.AlertBottomDegreeMinutes, stats.DegreeMinutes(0).ToString("###0"))
                                    WriteAttributeIfExists(writer, label.StdDev, CStr(stats.StdDev))

                                    ' Added TimeWithinSpec minutes which is the total time minus the maximum excursion time
                                    Dim TotalTimeWithinSpec As Long
                                    ' When both limits are upper limits, or both lower, their
                                    ' out-of-limit times overlap, so only the larger is
                                    ' subtracted; otherwise both are. Example: total 1000, limit 0
                                    ' out 120, limit 1 out 40 gives 880 for two upper limits and
                                    ' 840 for one upper and one lower.
                                    If info.AlertLimits(0).IsDefined() And info.AlertLimits(0).IsOver = True _
                                        And info.AlertLimits(1).IsDefined() And info.AlertLimits(1).IsOver = True Then
                                        TotalTimeWithinSpec = stats.TimeTotal - Max(stats.TotalTimeOutsideLimit(0), stats.TotalTimeOutsideLimit(1))
                                    ElseIf info.AlertLimits(0).IsDefined() And info.AlertLimits(0).IsUnder = True _
                                        And info.AlertLimits(1).IsDefined() And info.AlertLimits(1).IsUnder = True Then
                                        TotalTimeWithinSpec = stats.TimeTotal - Max(stats.TotalTimeOutsideLimit(0), stats.TotalTimeOutsideLimit(1))
                                    Else
                                        TotalTimeWithinSpec = stats.TimeTotal - stats.TotalTimeOutsideLimit(0) - stats.TotalTimeOutsideLimit(1)
                                    End If
                                    WriteAttributeIfExists(writer, label.TimeWithinSpec, CStr(TotalTimeWithinSpec))
                                End If
                                .WriteEndElement()
                            End If ' label tag check

                            If sXML.Events.SingleEvent.Alerts.ElementInformation.IsPresent = True Then
                                .WriteStartElement(sXML.Events.SingleEvent.Alerts.Tag)
                                Dim alert As XMLSchema.CAlert = sXML.Events.SingleEvent.Alerts.Alert
                                If alert.ElementInformation.IsPresent = True Then
                                    ' One element per defined limit: the name is the one-based
                                    ' limit number, the setting is the code built above, the type
                                    ' is M for cumulative and X otherwise, and triggered is Y or
                                    ' N.
                                    For iLimit As Integer = 0 To info.AlertLimits.Count - 1
                                        If info.AlertLimits(iLimit).IsDefined() Then
                                            .WriteStartElement(alert.Tag)
                                            WriteAttributeIfExists(writer, alert.Name, iLimit + 1)
                                            WriteAttributeIfExists(writer, alert.Setting, AlertLimits(iLimit))
                                            WriteAttributeIfExists(writer, alert.Type, IIf(info.AlertLimits(iLimit).IsCumulative, "M", "X"))
                                            WriteAttributeIfExists(writer, alert.Triggered, IIf(info.AlertLimits(iLimit).IsTriggered, "Y", "N"))
                                            WriteAttributeIfExists(writer, alert.TriggerTemp, info.AlertLimits(iLimit).Limit)
                                            WriteAttributeIfExists(writer, alert.TriggerDuration, info.AlertLimits(iLimit).DelayBeforeAlert)
                                            WriteAttributeIfExists(writer, alert.ExcursionMinutes, stats.TotalTimeOutsideLimit(iLimit))
                                            .WriteEndElement()
                                        End If
                                    Next iLimit
                                End If ' alert tag processing
                                .WriteEndElement()
                            End If ' alert tag check

                            ' this is the new AlertEvent tag in schema version 1.2
                            If sXML.Events.SingleEvent.AlertEvents.ElementInformation.IsPresent = True Then
                                .WriteStartElement(sXML.Events.SingleEvent.AlertEvents.Tag)
                                Dim alertEvent As XMLSchema.CAlertEvent = sXML.Events.SingleEvent.AlertEvents.AlertEvent
                                If alertEvent.ElementInformation.IsPresent = True Then
                                    ' Only excursions flagged as alerts are written; the time
                                    ' stamp is the start of the soft data item at the excursion's
                                    ' alert index.
                                    For Each excursion As StatsClass.Excursion In stats.Excursions
                                        If excursion.IsAlert Then
                                            .WriteStartElement(alertEvent.Tag)
                                            WriteAttributeIfExists(writer, alertEvent.Parent, excursion.AlertLimit.Name)
                                            WriteAttributeIfExists(writer, alertEvent.TimeStamp, DirectCast(stats.SoftData.Items(excursion.iSoftAlert), StatsClass.SoftDataItem).StartTime.ToString("s"))
                                            WriteAttributeIfExists(writer, alertEvent.Duration, excursion.Duration)
                                            .WriteEndElement()
                                        End If
                                    Next
                                End If ' Alert Event Tag Processing
                                .WriteEndElement()
                            End If ' Alert Event Tag Check

                            If sXML.Events.SingleEvent.TemperatureLog.ElementInformation.IsPresent Then
                                .WriteStartElement(sXML.Events.SingleEvent.TemperatureLog.Tag)
                                Dim point As XMLSchema.CPoint = sXML.Events.SingleEvent.TemperatureLog.Point
                                If point.ElementInformation.IsPresent = True Then
                                    ' Temperature data is stored in raw 5 minute measurements
                                    ' in the HardData class.
                                    For iSheet As Integer = 0 To hdata.MaxItemIndex
                                        Dim currentDate As DateTime = hdata.Item(iSheet).StartTime
                                        For iTemp As Integer = 0 To hdata.Item(iSheet).Count - 1
                                            .WriteStartElement(point.Tag)
                                            WriteAttributeIfExists(writer, point.Time, currentDate.ToString("s"))
                                            currentDate = currentDate.AddMinutes(TimeCountMinutes)
                                            WriteAttributeIfExists(writer, point.Temp, hdata.Item(iSheet).Temperature)
                                            WriteAttributeIfExists(writer, point.PQIPct, hdata.Item(iSheet).PQIPercent)
                                            .WriteEndElement()
                                        Next iTemp
                                    Next
                                End If ' Temperature Data Processing
                                .WriteEndElement()
                            End If ' Temperature Data Check
                            .WriteEndElement()
                        End If ' Event Tag Check
                        .WriteEndElement()
                    End If ' Events Tag Check
                    .WriteEndElement()
                End If ' body tag check
            End With ' xmlwriterobject
        Finally
            writer.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Writes an empty element with the given name and the text in a value attribute; an empty
    ''' configured name skips the element.
    ''' </summary>
    Public Sub WriteElementIfExists(ByVal writer As XmlWriter, ByVal element As String, ByVal value As String)
        If String.IsNullOrEmpty(element) = False Then
            With writer
                .WriteStartElement(element)
                .WriteStartAttribute("value")
                .WriteString(value)
                .WriteEndAttribute()
                .WriteEndElement()
            End With
        End If
    End Sub

    ''' <summary>
    ''' Skips the attribute when its configured name is empty; non-string values passed in are
    ''' converted to text by the call.
    ''' </summary>
    Public Sub WriteAttributeIfExists(ByVal writer As XmlWriter, ByVal attribute As String, ByVal value As String)
        If String.IsNullOrEmpty(attribute) = False Then
            writer.WriteAttributeString(attribute, value)
        End If
    End Sub

#End Region

    ' get info from controls on form and copy to data structure.
    ' if error, display error message and return nothing.
    Public Function GetRecvInfo() As RecvInfoClass

        ' Date, time and location are each checked first; every failure goes through FieldError,
        ' which sets mCancel and shows a message box, so all bad fields are marked before the
        ' method returns Nothing.
        Dim recvDate As DateTime
        Dim RecvInfo As New RecvInfoClass

        If DateTime.TryParse(txtRecvDate.Text, recvDate) = False Then
            FieldError(txtRecvDate, lblRecvDate, My.Resources.InvalidDate)
        End If

        If DateTime.TryParse(txtRecvTime.Text, recvDate) = False Then
            FieldError(txtRecvTime, lblRecvTime, My.Resources.InvalidTime)
        End If

        ' field not used by sample client
        RecvInfo.RecvDestination = Trim(txtRecvDestination.Text)
        If RecvInfo.RecvDestination.Length = 0 Then
            FieldError(txtRecvDestination, lblrecvdestination, My.Resources.LocationIsRequired)
        End If

        If mCancel Then
            Return Nothing ' error, don't save any info.
        End If

        ' The combined date and time text is what is kept as the receipt time.
        If DateTime.TryParse(txtRecvDate.Text & " " & txtRecvTime.Text, RecvInfo.RecvDateTime) = False Then
            FieldError(txtRecvDate, lblRecvDate, My.Resources.InvalidDatetime)
            FieldError(txtRecvTime, lblRecvTime, "")
            Return Nothing
        End If

        ' Only check for past <--> future date problems if both date and time fields were entered
        ' validly.  Else they will see both error messages, which will confuse the user.
        ' If the entered date is >12 hours in the future, the label health will be wrong.
        ' To be generous, allow them to enter datetimes up to 24 hours in the future.
        ' This accounts for travel across the International Date Line.
        If DateDiff(DateInterval.Hour, Now, RecvInfo.RecvDateTime) > 24 Then
            ' A receipt time more than 24 hours ahead of the computer clock, such as 25 hours
            ' ahead, is rejected.
            FieldError(txtRecvDate, lblRecvDate, My.Resources.FutureDateTime)
            Return Nothing
        End If

        ' The recevied datetime is the local computer time, not UTC.  We want to be able to display
        ' it in the drop-down based on the clock settings.
        RecvInfo.RecvDateTime = DateTime.SpecifyKind(RecvInfo.RecvDateTime, DateTimeKind.Unspecified)

        ' The zone travels with the receipt and drives the UTC time, offset and zone name in the
        ' XML; Nothing when the combo has no selection.
        RecvInfo.RecvTimeZone = CType(cmbRecvTimeZone.SelectedItem, TimeZoneInfo)
        Return RecvInfo

    End Function

    ''' <summary>
    ''' Marks a field and its label red and bold, focuses the field and selects its text, appends
    ''' the message to the status line, sets mCancel and shows a modal box. Because mCancel is left
    ''' set, later IsCancel checks also stop until a button handler clears it.
    ''' </summary>
    Public Sub FieldError(ByVal txtField As Control, ByVal lblField As Control, ByVal msg As String)
        txtField.Focus()
        If TypeOf (txtField) Is TextBox Then ' cast not to downcast type
            CType(txtField, TextBox).SelectAll()
        End If
        txtField.ForeColor = Color.Red
        If txtField.Font.Bold = False Then
            txtField.Font = New Font(txtField.Font, FontStyle.Bold)
        End If
        lblField.ForeColor = Color.Red
        If lblField.Font.Bold = False Then
            lblField.Font = New Font(lblField.Font, FontStyle.Bold)
        End If
        ' Messages accumulate on the status line, each followed by a period and two spaces.
        lblStatus.Text = lblStatus.Text & msg & ".  "
        lblStatus.ForeColor = Color.Red
        If lblStatus.Font.Bold = False Then
            lblStatus.Font = New Font(txtField.Font, FontStyle.Bold)
        End If
        mCancel = True
        MsgBox(My.Resources.ValidReceiptInfoRequired, MsgBoxStyle.OkOnly, My.Resources.InvalidReceivingInformation)
    End Sub

#Region "Set form fields in different states"

    ''' <summary>
    ''' Undoes FieldError's marking on the three receipt fields before a new check.
    ''' </summary>
    Public Sub SetAllFieldsToDefaults()
        SetDefault(txtRecvDate, lblRecvDate)
        SetDefault(txtRecvTime, lblRecvTime)
        SetDefault(txtRecvDestination, lblrecvdestination)
    End Sub

    Public Sub SetDefault(ByVal field1 As Control, ByVal field2 As Control)
        field1.ForeColor = Color.Black
        If field1.Font.Bold = True Then
            field1.Font = New Font(field1.Font, FontStyle.Regular)
        End If
        field2.ForeColor = Color.Black
        If field2.Font.Bold = True Then
            field2.Font = New Font(field2.Font, FontStyle.Regular)
        End If
    End Sub

    ''' <summary>
    ''' Shows a black, regular-weight status message and calls IsCancel so the label repaints and a
    ''' pending Cancel click is handled.
    ''' </summary>
    Sub StatusInfo(ByVal msg As String)
        lblStatus.Text = msg
        lblStatus.ForeColor = Color.Black
        If lblStatus.Font.Bold Then
            lblStatus.Font = New Font(lblStatus.Font, FontStyle.Regular)
        End If
        IsCancel()
    End Sub

    Public Sub ClearStatusLine()
        ClearStatusLineNoEvents()
        IsCancel()
    End Sub

    ''' <summary>
    ''' Same reset without pumping messages, so no other click can run in the middle of the calling
    ''' handler.
    ''' </summary>
    Public Sub ClearStatusLineNoEvents()
        lblStatus.Text = ""
        lblStatus.ForeColor = Color.Black
        If lblStatus.Font.Bold = True Then
            lblStatus.Font = New Font(lblStatus.Font, FontStyle.Regular)
        End If
    End Sub

    ''' <summary>
    ''' Just to prevent wild loop for the end-user, check if they clicked the cancel button
    ''' every time we do status information
    ''' </summary>
    ''' <returns>Cancel button clicked</returns>
    Public Function IsCancel() As Boolean
        ' DoEvents runs any queued clicks, including Cancel, before the flag is read; other
        ' handlers can therefore run re-entrantly at each call, which is why DisableOtherButtons
        ' locks the form during Finish.
        Application.DoEvents()
        Return mCancel
    End Function

#End Region


    ''' <summary>
    ''' Status of one label slot as filled by GetLabelStatus; iLabel is the reader's own index,
    ''' which can differ from the label's position in gLabelStatusArray because unused slots are not
    ''' added.
    ''' </summary>
    Public Class LabelStatus
        Public iLabel As Byte
        Public mLabelIndexInUse As Boolean
        Public mChecksumEnabled As Boolean
        Public mSerialNumber As String
        Public mNumBytes As Integer
        Public mNumBlocks As Byte

        ''' <summary>
        ''' Indices up to &amp;HFE from GetReaderStatus fit the Byte parameter.
        ''' </summary>
        Public Sub New(ByVal i As Byte)
            iLabel = i
            Me.Initialize()
        End Sub

        Public Sub Initialize()
            mLabelIndexInUse = False
            mChecksumEnabled = False
            mSerialNumber = ""
            mNumBytes = 0
            mNumBlocks = 0
        End Sub
    End Class

    Private Enum StateEnum
        Loading
        Finished
        Unknown
        UpgradeAvailable
        TooManyReaders
        Ready
        NotFound
        DownloadComplete
        Downloading
        Empty
        Initializing
        PerformingUpgrade
    End Enum

    ''' <summary>
    ''' Both help buttons open the same PDF.
    ''' </summary>
    Private Sub SetttingsTabHelpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles SetttingsTabHelpButton.Click
        Me.btnHelp_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Erases the reader through the same path as Erase Reader Now.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.eraseReader()
    End Sub

End Class
