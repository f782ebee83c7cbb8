' Checks the upload side of the receiving window: the settings tab's address box, the XML each
' received label is sent as on Finish, and the behaviour when no server answers. The window tests
' drive the default instance through ProgramRun, with StartServer supplying a local server that
' stores each upload as a file in the run's uploads folder. WriteXml instead downloads one label
' directly, computes its statistics and calls a fresh form's WriteXml into an XDocument,
' optionally after loading a layout from a scratch config file.
Imports System.Xml.Linq

Public Class OnlineDatabaseTests

    Private Shared Function AddressBox(ByVal run As ProgramRun) As TextBox
        ' Single throws unless exactly one UserControl sits on the tab and one TextBox in its
        ' first child.
        Dim control As UserControl = run.Form.TabPage2.Controls.OfType(Of UserControl).Single()
        Return control.Controls(0).Controls.OfType(Of TextBox).Single()
    End Function

    <Fact>
    Public Sub TheSettingsTabShowsTheUploadAddressAndClosingSavesItsEdit()
        Using run As New ProgramRun
            Settings.Default.sUploadAddress = "http://127.0.0.1:9/saved"
            ' Saved before Start so the window reads it on load, replacing the address
            ' ProgramRun's constructor saved.
            Settings.Default.Save()
            run.Start()
            Assert.Equal("http://127.0.0.1:9/saved", AddressBox(run).Text)
            Assert.False(run.Form.ReaderGroupBox.Visible)
            Assert.Equal("Download Labels to http://127.0.0.1:9/saved", run.Form.DownloadLabelsLabel.Text)

            AddressBox(run).Text = "http://127.0.0.1:9/edited"
            ' The label follows the box as it is edited, before anything is saved.
            Assert.Equal("Download Labels to http://127.0.0.1:9/edited", run.Form.DownloadLabelsLabel.Text)
            run.Close()
            ' Reload drops the in-memory value, so the assertion sees what Close stored.
            Settings.Default.Reload()
            Assert.Equal("http://127.0.0.1:9/edited", Settings.Default.sUploadAddress)
            run.Start()
            Assert.Equal("http://127.0.0.1:9/edited", AddressBox(run).Text)
        End Using
    End Sub

    <Fact>
    Public Sub FinishSendsEachLabelsXmlToTheServer()
        Using run As New ProgramRun
            run.AddReader("0.chk", "1.raw", "2.chk")
            run.StartServer()
            run.Start()
            run.Form.txtRecvDestination.Text = "Dock 4"
            run.Form.txtRecvDate.Text = "12/03/2026"
            run.Form.txtRecvTime.Text = "10:30"
            ' Berlin is UTC+1 in December, so 10:30 here becomes the 09:30 received time and the
            ' timeZoneOffset of 1 below.
            run.Form.cmbRecvTimeZone.SelectedItem = run.Form.cmbRecvTimeZone.Items.Cast(Of TimeZoneInfo).Single(Function(z) z.Id = "Europe/Berlin")
            ' B20002 stays unchecked, so Finish warns that labels are not received yet and Answer
            ' Yes lets it continue.
            run.Check("A10001", "C30003")
            run.Click(run.Form.btnReceive)
            run.Answer = DialogResult.Yes
            run.Click(run.Form.btnFinish)

            ' Sorted by file name so the first upload is A10001's.
            Dim uploads As String() = Directory.GetFiles(run.Uploads).OrderBy(Function(f) f).ToArray()
            Assert.Equal(2, uploads.Length)
            Dim doc As XDocument = XDocument.Load(uploads(0))
            Assert.Equal("WeldaRio", doc.Root.Element("station").Element("producer").Attribute("value").Value)
            Dim e As XElement = doc.Root.Element("events").Element("event")
            Assert.Equal("WeldaRioRead", e.Attribute("name").Value)
            Dim label As XElement = e.Element("label")
            ' productNumber drops the dash of the header's WRT40-P0012; activated is the header's
            ' 08:00 date stamp.
            For Each pair As String() In {({"serialNumber", "A10001"}), ({"productNumber", "WRT40P0012"}), ({"activated", "2026-12-01T08:00:00"}), _
                                         ({"received", "2026-12-03T09:30:00"}), ({"location", "Dock 4"}), ({"timeZoneOffset", "1"}), ({"timeZone", "CET"}), _
                                         ({"scale", "C"}), ({"minTemperature", "1"}), ({"maxTemperature", "9.5"}), ({"avgTemperature", "4.817143"}), _
                                         ({"topDegreeMinutes", "90"}), ({"bottomDegreeMinutes", "60"}), ({"timeWithinSpec", "2485"})}
                Assert.Equal(pair(1), label.Attribute(pair(0)).Value)
            Next
            ' Attribute values in document order; alert 1 has setting B and limit 2, alert 2
            ' setting A and limit 8.
            Assert.Equal({"1 B M Y 2 60 80", "2 A X Y 8 30 60"}, e.Element("alerts").Elements("alert").Select(Function(a) String.Join(" ", a.Attributes().Select(Function(x) x.Value))))
            Assert.Equal({"2 2026-12-01T20:25:00 60", "1 2026-12-02T22:55:00 40"}, e.Element("alertEvents").Elements("alertEvent").Select(Function(a) String.Join(" ", a.Attributes().Select(Function(x) x.Value))))
            Dim points As XElement() = e.Element("temperatureLog").Elements("point").ToArray()
            Assert.Equal(532, points.Length)
            ' Point 1 lies 5 minutes after activation, the reading spacing.
            Assert.Equal("2026-12-01T08:05:00 5", points(1).Attribute("time").Value & " " & points(1).Attribute("temp").Value)
            Assert.Equal(Settings.Default.sUploadAddress, doc.Root.Element("uploadSettings").Attribute("address").Value)
            Assert.Equal("C30003", XDocument.Load(uploads(1)).Root.Element("events").Element("event").Element("label").Attribute("serialNumber").Value)
            Assert.Equal({"Some labels have not been received yet.  Do you want to Finish?"}, run.Boxes)
        End Using
    End Sub

    <Fact>
    Public Sub WithTheServerStoppedAWarningNamesTheLabelAndTheReportIsStillWritten()
        Using run As New ProgramRun
            run.AddReader("1.raw")
            run.Start()
            run.Form.txtRecvDestination.Text = "Dock 4"
            run.Click(run.Form.btnReceive)
            run.Click(run.Form.btnFinish)
            ' With no server started the address still has ProgramRun's port 9, so the single box
            ' is the send error, answered with the default OK.
            Assert.Single(run.Boxes)
            Assert.StartsWith("Error sending 'B20002' to the on-line database." & Environment.NewLine, run.Boxes(0))
            ' Longer than the first line alone, so further error text follows the newline.
            Assert.True(run.Boxes(0).Length > 60)
            Assert.Equal({"B20002.xls"}, run.Reports().Keys)
        End Using
    End Sub

    ''' <summary>
    ''' The receipt XML of one downloaded label, written by WriteXml in the given layout or in the
    ''' program's own.
    ''' </summary>
    Private Shared Function WriteXml(ByVal run As ProgramRun, ByVal slot As Byte, ByVal checksums As Boolean, Optional ByVal layout As String = Nothing) As XDocument
        ' Kept in the shared global; the statistics below are built from that same object.
        SharedObjects.Globals.gReaderData = LabelRulesTests.Download(run, slot, checksums)
        ' Dated later than any reading the tests assert, so the receipt does not cut the log as it
        ' does in the statistics test.
        Dim receipt As New RecvInfoClass With {.RecvDestination = "Dock 4", .RecvDateTime = New Date(2026, 12, 10), .RecvTimeZone = TimeZoneInfo.Utc}
        Dim stats As New StatsClass
        stats.MakeSoftData(SharedObjects.Globals.gReaderData.mLabelInfo.GetHardData(), receipt)
        stats.Calc(SharedObjects.Globals.gReaderData.mLabelInfo)
        Dim form As New DraleRio
        If layout IsNot Nothing Then
            Dim config As String = Path.Combine(run.Scratch, "layout.config")
            ' The section type names a class in the PriraTec assembly for the configuration system
            ' to build; the layout text is inserted raw as the section's body.
            File.WriteAllText(config, "<configuration><configSections><section name=""customFunctionalitySettings"" type=""PriraTec.CustomFunctionalitySettingsSection, PriraTec"" /></configSections>" & _
                              "<customFunctionalitySettings customFunctionalityHandler=""PriraTec"">" & layout & "</customFunctionalitySettings></configuration>")
            Dim section As Object = Configuration.ConfigurationManager.OpenMappedExeConfiguration(New Configuration.ExeConfigurationFileMap With {.ExeConfigFilename = config}, Configuration.ConfigurationUserLevel.None).GetSection("customFunctionalitySettings")
            ' The fresh DraleRio gets the parsed section in its private field through reflection;
            ' without a layout the field is left as the form set it.
            GetType(DraleRio).GetField("m_CustomFunctionalitySettings", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(form, section)
        End If
        Dim doc As New XDocument
        form.WriteXml(receipt, stats, doc.CreateWriter())
        form.Dispose()
        Return doc
    End Function

    <Fact>
    Public Sub AlertSettingsAreAForOverAndBForUnderAndAnUndefinedLimitIsLeftOut()
        Using run As New ProgramRun
            run.AddReader("0.chk", "1.raw")
            Dim settings As Func(Of XDocument, String) = Function(doc) String.Join(" ", doc.Descendants("alert").Select(Function(a) a.Attribute("name").Value & a.Attribute("setting").Value))
            ' Slot 0 defines both limits; slot 1 leaves limit 0 undefined, so only alert 2
            ' appears.
            Assert.Equal("1B 2A", settings(WriteXml(run, 0, True)))
            Assert.Equal("2A", settings(WriteXml(run, 1, False)))
        End Using
    End Sub

    <Fact>
    Public Sub TimeWithinSpecSubtractsTheLargerOfTwoUpperLimitsAndBothOfAnUpperAndALower()
        Using run As New ProgramRun
            run.AddReader("0.chk", "2.chk")
            Dim layout As String = "<xmlSchema body=""receipts""><events tag=""events""><event tag=""event"" name=""name""><label tag=""label"" serialNumber=""sn"" timeWithinSpec=""within"" /></event></events></xmlSchema>"
            ' Only mapped names appear: the layout renames the root and the label attributes, and
            ' every unmapped attribute is left out.
            Assert.Equal("<receipts><events><event name=""WeldaRioRead""><label sn=""C30003"" within=""705"" /></event></events></receipts>", WriteXml(run, 2, True, layout).ToString(SaveOptions.DisableFormatting))
            Assert.Equal("<receipts><events><event name=""WeldaRioRead""><label sn=""A10001"" within=""2485"" /></event></events></receipts>", WriteXml(run, 0, True, layout).ToString(SaveOptions.DisableFormatting))
        End Using
    End Sub

End Class
