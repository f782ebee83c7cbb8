<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the receiving window as the program's start does (the default instance of DraleRio) with
''' its own save folder, settings and readers made of scratch copies of the sample label files, and
''' answers the message boxes it shows, keeping their texts.
''' </summary>
Friend Class ProgramRun
    Implements IDisposable

    Public ReadOnly Scratch As String = Path.Combine(Path.GetTempPath(), "priratec-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly SaveFolder As String = Path.Combine(Scratch, "save")
    Public ReadOnly Readers As New List(Of String)
    Public ReadOnly Boxes As New List(Of String)
    Public Answer As DialogResult = DialogResult.OK
    ''' <summary>
    ''' Clicks Cancel as soon as a Finish run offers it.
    ''' </summary>
    Public CancelDuringRun As Boolean
    ''' <summary>
    ''' Runs before a box is answered, as the user's choice in it.
    ''' </summary>
    Public BeforeAnswer As Action
    Public Form As DraleRio
    Public ReadOnly Uploads As String = Path.Combine(Scratch, "uploads")
    Private mServer As Process
    Private WithEvents mBoxTimer As New Timer With {.Interval = 50}

    Public Sub New()
        Directory.CreateDirectory(Scratch)
        Settings.Default.Reset()
        Settings.Default.sSavePath = SaveFolder
        Settings.Default.sTemperatureScale = "Celsius"
        Settings.Default.sUploadAddress = "http://127.0.0.1:9/"
        Settings.Default.Save()
        Environment.SetEnvironmentVariable("PRIRATEC_OPENED", OpenedLog)
        SharedObjects.Globals.ErrorLog.Clear()
        ' Runs that call the library without the window log to the temp folder, away from the
        ' library log's own file listener; the window points the log at the save folder.
        PriraTec.My.MyProject.Application.Log.DefaultFileLogWriter.Location = Logging.LogFileLocation.TempDirectory
    End Sub

    Public ReadOnly Property OpenedLog As String
        Get
            Return Path.Combine(Scratch, "opened.log")
        End Get
    End Property

    ''' <summary>
    ''' Adds a reader holding copies of the named sample label files; returns its folder.
    ''' </summary>
    Public Function AddReader(ParamArray labelFiles() As String) As String
        Dim folder As String = Path.Combine(Scratch, "reader" & Readers.Count)
        Directory.CreateDirectory(folder)
        For Each f As String In labelFiles
            File.Copy(Path.Combine(SampleLabels, f), Path.Combine(folder, f))
        Next
        Readers.Add(folder)
        Return folder
    End Function

    Public Shared ReadOnly Property SampleLabels As String
        Get
            Return Path.Combine(Path.GetDirectoryName(GetType(ProgramRun).Assembly.Location), "labels")
        End Get
    End Property

    ''' <summary>
    ''' Runs the online database stand-in on a free port and points the upload address at it.
    ''' </summary>
    Public Sub StartServer()
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        Dim exe As String = Path.Combine(Path.GetDirectoryName(GetType(ProgramRun).Assembly.Location), "OnlineDatabaseServer.exe")
        mServer = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" {1} ""{2}""", exe, port, Uploads)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        mServer.StandardOutput.ReadLine()
        Settings.Default.sUploadAddress = "http://127.0.0.1:" & port & "/"
        Settings.Default.Save()
    End Sub

    ''' <summary>
    ''' THIDReader bound to the reader stand-in, as DraleRio binds it when the interface opens.
    ''' </summary>
    Public Function BindReader(ByRef agent As AxHIDagentXControl1.AxHIDagentX) As THIDReader
        Environment.SetEnvironmentVariable("PRIRATEC_READERS", String.Join(Path.PathSeparator, Readers))
        agent = New AxHIDagentXControl1.AxHIDagentX
        agent.Startup()
        agent.OpenAllMatchingIntfs()
        Dim reader As New THIDReader
        Assert.Equal(0, reader.BindVars(agent))
        Return reader
    End Function

    ''' <summary>
    ''' Shows the default instance of the window and waits until it has opened the readers.
    ''' </summary>
    Public Sub Start()
        Environment.SetEnvironmentVariable("PRIRATEC_READERS", String.Join(Path.PathSeparator, Readers))
        Form = PriraTec.My.MyProject.Forms.DraleRio
        mBoxTimer.Start()
        Form.Show()
        Dim waited As Integer = 0
        While Form.HIDagent Is Nothing And waited < 10000 And Not Form.IsDisposed
            Pump(50)
            waited += 50
        End While
        Pump(200)
    End Sub

    ''' <summary>
    ''' Closes the window as the user does, so it saves its settings, and drops the default instance.
    ''' </summary>
    Public Sub Close()
        If Form IsNot Nothing AndAlso Not Form.IsDisposed Then Form.Close()
        Pump(100)
        PriraTec.My.MyProject.Forms.DraleRio = Nothing
        Form = Nothing
    End Sub

    ''' <summary>
    ''' Pumps the window's messages until the condition holds, for 10 seconds at most.
    ''' </summary>
    Public Shared Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim until As Date = Date.Now.AddSeconds(10)
        While Not condition() And Date.Now < until
            Pump(50)
        End While
    End Sub

    Public Shared Sub Pump(ByVal milliseconds As Integer)
        Dim until As Date = Date.Now.AddMilliseconds(milliseconds)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop While Date.Now < until
    End Sub

    ''' <summary>
    ''' Clicks a button as the user does, on its tab.
    ''' </summary>
    Public Sub Click(ByVal button As Button)
        Dim page As Control = button.Parent
        While Not TypeOf page Is TabPage
            page = page.Parent
        End While
        Form.TabControl1.SelectedTab = CType(page, TabPage)
        button.PerformClick()
        Pump(100)
    End Sub

    ''' <summary>
    ''' Serials in the read list and in the received list.
    ''' </summary>
    Public Function ReadList() As String()
        Return Form.lstRead.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).OrderBy(Function(s) s).ToArray()
    End Function

    Public Function ReceivedList() As String()
        Return Form.lstReceived.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).OrderBy(Function(s) s).ToArray()
    End Function

    ''' <summary>
    ''' Checks only the named labels in the read list.
    ''' </summary>
    Public Sub Check(ParamArray serials() As String)
        For Each item As ListViewItem In Form.lstRead.Items
            item.Checked = serials.Contains(item.Text)
        Next
    End Sub

    ''' <summary>
    ''' The report files of the run folders in the save folder, by file name.
    ''' </summary>
    Public Function Reports(Optional ByVal folder As String = Nothing) As Dictionary(Of String, String)
        Dim result As New Dictionary(Of String, String)
        For Each runFolder As String In Directory.GetDirectories(If(folder, SaveFolder))
            For Each f As String In Directory.GetFiles(runFolder, "*.xls")
                result(Path.GetFileName(f)) = File.ReadAllText(f)
            Next
        Next
        Return result
    End Function

    Public Function Opened() As String()
        Return If(File.Exists(OpenedLog), File.ReadAllLines(OpenedLog), New String() {})
    End Function

    ''' <summary>
    ''' Answers every modal box the window shows, keeping its text, and cancels a run when asked.
    ''' </summary>
    Private Sub mBoxTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mBoxTimer.Tick
        If CancelDuringRun AndAlso Form IsNot Nothing AndAlso Form.btnCancel.Enabled Then Form.btnCancel.PerformClick()
        For Each box As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If box IsNot Form AndAlso box.Modal AndAlso box.Visible Then
                Dim text As Reflection.FieldInfo = box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                Boxes.Add(If(text Is Nothing, box.Text, CStr(text.GetValue(box))))
                If BeforeAnswer IsNot Nothing Then BeforeAnswer()
                box.DialogResult = Answer
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Close()
        mBoxTimer.Stop()
        ' Each run has a library log of its own, whose own file listener writes to the default place.
        For Each listener As TraceListener In SharedObjects.My.MyProject.Application.Log.TraceSource.Listeners
            listener.Close()
        Next
        If mServer IsNot Nothing Then mServer.Kill()
        Environment.SetEnvironmentVariable("PRIRATEC_READERS", Nothing)
        Try
            Directory.Delete(Scratch, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
