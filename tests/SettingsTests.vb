''' <summary>
''' End-to-end tests of the Settings-tab features, each driving a ProgramRun through Start, control
''' edits and Click calls, then checking form fields, saved reports, message boxes, launched
''' programs and the shared default file log. The Log property is the same log writer the program
''' uses, so its FullLogFileName shows where logging currently goes and Flush makes pending entries
''' readable. Several tests Close and Start the same run again to check what persists across
''' restarts.
''' </summary>
Public Class SettingsTests

    Private Shared ReadOnly Property Log As Logging.FileLogTraceListener
        Get
            Return PriraTec.My.MyProject.Application.Log.DefaultFileLogWriter
        End Get
    End Property

    <Fact>
    Public Sub BrowsingMovesTheSaveFolderTheLogAndTheNextRunFolder()
        Using run As New ProgramRun
            run.AddReader("1.raw")
            run.StartServer()
            run.Start()
            Dim chosen As String = Path.Combine(run.Scratch, "chosen")
            Directory.CreateDirectory(chosen)
            ' The hook runs before the folder dialog is answered, so the browse click receives the
            ' scratch folder as its selection.
            run.BeforeAnswer = Sub() run.Form.FolderBrowserDialog1.SelectedPath = chosen
            run.Click(run.Form.btnBrowse)
            Assert.Equal(chosen, run.Form.txtSaveFolder.Text)
            Assert.Equal(chosen, run.Form.gSaveFolder)
            ' The log follows the save folder at once, not only after a restart.
            Assert.Equal(chosen, Path.GetDirectoryName(Log.FullLogFileName))

            run.Form.txtRecvDestination.Text = "Dock 4"
            run.Click(run.Form.btnReceive)
            run.Click(run.Form.btnFinish)
            ' Exactly one report lands in the chosen folder, named after the label; nothing from
            ' this run goes to the old folder.
            Assert.Equal({"B20002.xls"}, run.Reports(chosen).Keys)
            ' Flush pushes buffered entries to disk so that ReadAllText sees the upload line.
            Log.Flush()
            Assert.Contains("Sent 'B20002' to database", File.ReadAllText(Log.FullLogFileName))
        End Using
    End Sub

    <Fact>
    Public Sub AnUploadAndALabelThatFailsToParseAreInTheSaveFoldersLogOnceTheWindowCloses()
        Using run As New ProgramRun
            Dim reader As String = run.AddReader("0.chk")
            ' The whole memory of label B20002, its unused bytes &HFF: read as a label whose reader
            ' checksum is invalid, its header is not valid.
            Dim memory As Byte() = File.ReadAllBytes(Path.Combine(ProgramRun.SampleLabels, "1.raw"))
            ' The written file is always 4096 bytes, because the sample is padded with 4096 minus
            ' its length of &HFF bytes; a sample longer than 4096 would make Repeat throw.
            File.WriteAllBytes(Path.Combine(reader, "1.raw"), memory.Concat(Enumerable.Repeat(CByte(&HFF), 4096 - memory.Length)).ToArray())
            run.StartServer()
            run.Start()
            run.Form.txtRecvDestination.Text = "Dock 4"
            run.Click(run.Form.btnReceive)
            run.Click(run.Form.btnFinish)
            Assert.Contains(run.Boxes, Function(b) b.StartsWith("The data header was not valid for label B20002"))
            ' The path is taken while the window is open, and the file is read only after Close,
            ' so the check covers what the log holds once the window shuts.
            Dim logFile As String = Log.FullLogFileName
            run.Close()

            Dim text As String = File.ReadAllText(logFile)
            Assert.Contains("Sent 'A10001' to database", text)
            Assert.Contains("Error to user: The data header was not valid for label B20002", text)
            Assert.Contains("Error to log: TagHeader::VerifyHeader - Unknown Label Major Version Number - 0.0", text)
        End Using
    End Sub

    <Fact>
    Public Sub ASaveFolderThatCannotBeCreatedFallsBackToWeldaRioDataAtTheNextStart()
        Using run As New ProgramRun
            Dim fallback As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\WeldaRio Data"
            ' Remembering whether the fallback folder already existed lets the Finally block
            ' remove only a folder this test created.
            Dim existed As Boolean = Directory.Exists(fallback)
            run.Start()
            run.Form.TabControl1.SelectedTab = run.Form.TabPage2
            ' Typing the unusable folder on the settings tab is kept at Close; the next Start must
            ' then fall back.
            run.Form.txtSaveFolder.Text = "/proc/priratec"
            run.Close()
            Try
                run.Start()
                Assert.Equal(fallback, run.Form.txtSaveFolder.Text)
                Assert.True(Directory.Exists(fallback))
                ' Falling back raises no message box.
                Assert.Empty(run.Boxes)
            Finally
                If Not existed Then Directory.Delete(fallback, True)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ViewLogOpenLogFolderAndHelpReachTheirPrograms()
        Using run As New ProgramRun
            run.AddReader("1.raw")
            run.StartServer()
            run.Start()
            run.Click(run.Form.btnViewLog)
            Assert.Equal({"The Log is empty"}, run.Boxes)

            run.Form.txtRecvDestination.Text = "Dock 4"
            run.Click(run.Form.btnReceive)
            run.Click(run.Form.btnFinish)
            ' Deleting the opened log file before the second View Log click checks that viewing
            ' still goes through.
            File.Delete(run.OpenedLog)
            run.Click(run.Form.btnViewLog)
            run.Click(run.Form.btnOpenLogFolder)
            run.Click(run.Form.DownloadTabHelpButton)
            run.Click(run.Form.SetttingsTabHelpButton)
            ' Four launches are expected, one per click, so the comparison waits until all four
            ' are recorded.
            ProgramRun.WaitFor(Function() run.Opened().Length = 4)
            Dim help As String = "xdg-open " & Path.Combine(Application.StartupPath, "WeldaRio_Help.pdf") & " view=fitH toolbar=0 statusbar=0"
            ' Ordering by the first two characters gives a fixed order whatever order the launches
            ' came in: "ex" before "no" before the two "xd" help entries.
            Assert.Equal({"explorer " & run.SaveFolder, "notepad " & Log.FullLogFileName, help, help}, run.Opened().OrderBy(Function(l) l.Substring(0, 2)).ToArray())
            Assert.Equal(run.SaveFolder, Path.GetDirectoryName(Log.FullLogFileName))
            ' The single box is still the "The Log is empty" one from the first click.
            Assert.Single(run.Boxes)
        End Using
    End Sub

    <Fact>
    Public Sub ClosingSavesTheSettingsThatTheNextStartRestores()
        Using run As New ProgramRun
            run.Start()
            Dim folder As String = Path.Combine(run.Scratch, "typed")
            run.Form.TabControl1.SelectedTab = run.Form.TabPage2
            run.Form.cmbTemperatureScale.SelectedItem = "Fahrenheit"
            run.Form.chkPQI.Checked = True
            run.Form.chkZoomTool.Checked = True
            run.Form.txtSaveFolder.Text = folder
            run.Form.cmbRecvTimeZone.SelectedItem = run.Form.cmbRecvTimeZone.Items.Cast(Of TimeZoneInfo).Single(Function(z) z.Id = "America/New_York")
            run.Close()
            ' Reload drops in-memory values so the next Start reads what Close actually persisted.
            Settings.Default.Reload()

            run.Start()
            Assert.Equal("Fahrenheit", run.Form.cmbTemperatureScale.Text)
            Assert.True(run.Form.chkPQI.Checked)
            Assert.True(run.Form.chkZoomTool.Checked)
            Assert.Equal(folder, run.Form.txtSaveFolder.Text)
            Assert.True(Directory.Exists(folder))
            ' The restored zone is checked by its standard name, "EST" for America/New_York here.
            Assert.Equal("EST", CType(run.Form.cmbRecvTimeZone.SelectedItem, TimeZoneInfo).StandardName)
        End Using
    End Sub

End Class
