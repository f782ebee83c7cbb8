''' <summary>
''' Tests that drive the whole receive-and-finish flow through ProgramRun: each test puts label
''' files in a reader folder, optionally starts the upload server, starts the program, fills the
''' receipt fields on the form and clicks its buttons. Answer and CancelDuringRun are set before a
''' click to decide how message boxes and the run respond, and the checks read back the message
''' boxes, the read and received lists, the run folders, the report text split into sheets and the
''' stored uploads. The Sheet helper turns one report into the "name = value" lines of a single
''' sheet, so assertions can match whole cell lines.
''' </summary>
Public Class FinishTests

    ''' <summary>
    ''' The lines of one sheet of a report, from its heading to the next sheet.
    ''' </summary>
    Private Shared Function Sheet(ByVal report As String, ByVal name As String) As String()
        ' vbCrLf is listed before vbLf so a CRLF ending is removed whole rather than leaving a
        ' stray CR at the end of each line.
        Dim lines As String() = report.Split({vbCrLf, vbLf}, StringSplitOptions.None)
        ' The closing quote in the heading prefix keeps "A10001" from matching the heading of
        ' "A10001 Summary". Only the two-space-indented lines after the heading are kept, and a
        ' missing sheet gives an empty array.
        Return lines.SkipWhile(Function(l) Not l.StartsWith("Sheet """ & name & """")).Skip(1).TakeWhile(Function(l) l.StartsWith("  ")).Select(Function(l) l.Trim()).ToArray()
    End Function

    <Fact>
    Public Sub FinishWritesOneReportPerReceivedLabelInANewRunFolder()
        Using run As New ProgramRun
            Dim reader As String = run.AddReader("0.chk", "1.raw", "2.chk")
            run.StartServer()
            run.Start()
            run.Form.txtRecvDestination.Text = "Dock 4"
            run.Form.cmbRecvTimeZone.SelectedItem = run.Form.cmbRecvTimeZone.Items.Cast(Of TimeZoneInfo).Single(Function(z) z.Id = "Europe/Berlin")
            ' Receiving, undoing the receipt and receiving again checks that labels go back to the
            ' read list and can then be received a second time.
            run.Check("A10001", "C30003")
            run.Click(run.Form.btnReceive)
            Assert.Equal({"A10001", "C30003"}, run.ReceivedList())
            run.Click(run.Form.btnUnReceive)
            Assert.Empty(run.ReceivedList())
            run.Check("A10001", "C30003")
            run.Click(run.Form.btnReceive)
            ' B20002 is left unreceived, which is what makes Finish ask the confirmation checked
            ' below.
            Assert.Equal({"B20002"}, run.ReadList())
            ' The answer must be set before the click, because the box is shown during it.
            run.Answer = DialogResult.Yes
            run.Click(run.Form.btnFinish)

            Assert.Equal({"Some labels have not been received yet.  Do you want to Finish?"}, run.Boxes)
            Dim runFolder As String = Directory.GetDirectories(run.SaveFolder).Single()
            ' The run folder name is a date followed by four digits for the time, e.g.
            ' 2026-01-12_0930.
            Assert.Matches("^\d{4}-\d\d-\d\d_\d{4}$", Path.GetFileName(runFolder))
            Dim reports As Dictionary(Of String, String) = run.Reports()
            ' Only the received labels get a report; B20002 has none.
            Assert.Equal({"A10001.xls", "C30003.xls"}, reports.Keys.OrderBy(Function(k) k))
            Dim summary As String() = Sheet(reports("A10001.xls"), "A10001 Summary")
            For Each line As String In {"B5 = A10001", "B6 = 12/01/2026 09:00:00", "B7 = Dock 4", "B9 = CET", _
                                        "B17 = Over 8 °C 0:30 Consecutive", "B18 = Under 2 °C 1:00 Cumulative", _
                                        "B22 = 4.8 °C", "B23 = 1.1 °C", "B24 = 9.5 °C", "B25 = 1.0 °C", _
                                        "B27 = 94.7 %  1 Days 17 hours 25 minutes", "B28 = 2.3 %  0 Days 1 hours 0 minutes", _
                                        "B29 = 3.0 %  0 Days 1 hours 20 minutes", "B30 = 90", "B31 = 60", "B35 = 2", _
                                        "A37 = 12/01/2026 21:25", "B37 = 0 Days 1 hours 0 minutes  Over", _
                                        "A38 = 12/02/2026 23:55", "B38 = 0 Days 1 hours 20 minutes  Under"}
                Assert.Contains(line, summary)
            Next
            Dim parsed As String() = Sheet(reports("A10001.xls"), "A10001 Parsed Data")
            ' 532 data cells in column A, not counting the header A1, fill rows 2 to 533, which
            ' matches the R2 to R533 ranges of the chart series below.
            Assert.Equal(532, parsed.Count(Function(l) Text.RegularExpressions.Regex.IsMatch(l, "^A\d+ = ") And Not l.StartsWith("A1 ")))
            Assert.Contains("A2 = 12/01/2026 09:00:00", parsed)
            Assert.Contains("B2 = 5", parsed)
            ' With PQI off, the PQI column G stays hidden; the next test checks the opposite.
            Assert.Contains("Hidden columns: G", parsed)
            Dim chart As String() = Sheet(reports("A10001.xls"), "A10001")
            Assert.Contains("Axis 1,1: Time: CET", chart)
            Assert.Contains("Axis 2,1: Temperature (°C)", chart)
            Assert.Contains("Series 2 ""Lower Limit (Cumulative)"": time ='A10001 Parsed Data'!R2C1:R533C1, values ='A10001 Parsed Data'!R2C3:R533C3", chart)
            Assert.Contains("Series 3 ""Upper Limit (Consecutive)"": time ='A10001 Parsed Data'!R2C1:R533C1, values ='A10001 Parsed Data'!R2C4:R533C4", chart)
            ' Opening the run folder is checked only after polling until it has been recorded.
            ProgramRun.WaitFor(Function() run.Opened().Length > 0)
            Assert.Equal({"explorer " & run.SaveFolder & "\" & Path.GetFileName(runFolder)}, run.Opened())
            ' After Finish, the reader folder is left empty.
            Assert.Empty(Directory.GetFiles(reader))
        End Using
    End Sub

    <Fact>
    Public Sub ScalePqiAndZoomToolShowInTheReport()
        Using run As New ProgramRun
            run.AddReader("0.chk", "1.raw")
            run.StartServer()
            run.Start()
            run.Form.cmbTemperatureScale.SelectedItem = "Fahrenheit"
            run.Form.chkPQI.Checked = True
            run.Form.chkZoomTool.Checked = True
            run.Form.txtRecvDestination.Text = "Dock 4"
            run.Click(run.Form.btnReceive)
            run.Click(run.Form.btnFinish)

            Dim report As String = run.Reports()("A10001.xls")
            Assert.Contains("B22 = 40.7 °F", Sheet(report, "A10001 Summary"))
            Dim parsed As String() = Sheet(report, "A10001 Parsed Data")
            ' 5 °C becomes 41 °F (5 × 9 / 5 + 32), so the parsed data are converted as well as the
            ' summary.
            Assert.Contains("B2 = 41", parsed)
            Assert.Contains("G1 = PQI Remaining", parsed)
            Assert.DoesNotContain("Hidden columns: G", parsed)
            Dim chart As String() = Sheet(report, "A10001")
            Assert.Contains(chart, Function(l) l.StartsWith("Chart title: Label ID: A10001 / PQI remaining = 47.76%"))
            Assert.Contains("Axis 2,1: Temperature (°F)", chart)
            ' A second value axis from 0 to 1 carries the PQI series.
            Assert.Contains("Axis 2,2:  from 0 to 1", chart)
            Assert.Contains(chart, Function(l) l.StartsWith("Group box ""WeldaRio Zoom Tool (1.0.0p)"))
            ' The drop-down lists the times in A2 to A533 and writes the choice to B2; the
            ' DynamicRange names then OFFSET from B2, so the chosen time moves the zoomed window.
            Assert.Contains("Drop-down """" linked to B2, listing 'A10001 Parsed Data'!$A2:$A$533 in 20 lines", chart)
            Assert.Contains("Series 1 ""='A10001'!LabelID"": time ='A10001'!DynamicRange0, values ='A10001'!DynamicRange1", chart)
            Assert.Contains("Series 4 ""PQI Remaining"": time ='A10001'!DynamicRange0, values ='A10001'!DynamicRange6", chart)
            ' B20002 has no lower limit: its upper limit in column D is the chart's second series.
            chart = Sheet(run.Reports()("B20002.xls"), "B20002")
            ' Column offset 3 from A is column D, and 272 rows is B20002's data range.
            Assert.Contains(chart, Function(l) l.StartsWith("Name DynamicRange3 refers to =OFFSET('B20002 Parsed Data'!$A$1:$A$272, 'B20002'!$B$2, 3,"))
            Assert.Contains("Series 2 ""Upper Limit (Cumulative)"": time ='B20002'!DynamicRange0, values ='B20002'!DynamicRange3", chart)
            Assert.Empty(run.Boxes)
        End Using
    End Sub

    ''' <summary>
    ''' Each case breaks one receipt field and expects the same box but its own status text.
    ''' </summary>
    <Theory>
    <InlineData("location", "A location is required.  ")>
    <InlineData("date", "Invalid date.  ")>
    <InlineData("future", "The receipt date and time is more than 24 hours in the future.  ")>
    Public Sub WrongReceiptFieldsTurnRedAndNothingMoves(ByVal wrong As String, ByVal reason As String)
        Using run As New ProgramRun
            run.AddReader("0.chk", "1.raw")
            run.Start()
            ' A location of only a space counts as missing.
            run.Form.txtRecvDestination.Text = If(wrong = "location", " ", "Dock 4")
            Dim field As TextBox = run.Form.txtRecvDestination
            If wrong = "date" Then
                field = run.Form.txtRecvDate
                field.Text = "32 Smarch"
            ElseIf wrong = "future" Then
                field = run.Form.txtRecvDate
                ' 26 hours ahead passes the 24-hour limit; the current culture's short date and
                ' time formats are used so the text itself parses.
                field.Text = Date.Now.AddHours(26).ToString("d")
                run.Form.txtRecvTime.Text = Date.Now.AddHours(26).ToString("t")
            End If
            run.Click(run.Form.btnReceive)
            Assert.Equal({"Valid receipt information is required."}, run.Boxes)
            Assert.Equal(reason, run.Form.lblStatus.Text)
            ' Only the broken field turns red; here it is the date box for the date and future
            ' cases and the location box otherwise.
            Assert.Equal(Drawing.Color.Red, field.ForeColor)
            ' Nothing moves: both labels stay in the read list.
            Assert.Equal({"A10001", "B20002"}, run.ReadList())
            Assert.Empty(run.ReceivedList())
        End Using
    End Sub

    <Fact>
    Public Sub FinishAsksToConfirmAndCancelStopsTheRunKeepingTheLists()
        Using run As New ProgramRun
            Dim reader As String = run.AddReader("0.chk", "1.raw")
            run.StartServer()
            run.Start()
            run.Form.txtRecvDestination.Text = "Dock 4"
            run.Check("A10001")
            run.Click(run.Form.btnReceive)

            run.Answer = DialogResult.No
            run.Click(run.Form.btnFinish)
            ' Answering No leaves no run folder at all.
            Assert.Empty(Directory.GetDirectories(run.SaveFolder))

            run.Answer = DialogResult.Yes
            run.CancelDuringRun = True
            run.Click(run.Form.btnFinish)
            ' The two boxes are the confirmations from the two Finish clicks; cancelling adds none
            ' and writes no report.
            Assert.Equal(2, run.Boxes.Count)
            Assert.Empty(run.Reports())
            Assert.Equal({"A10001"}, run.ReceivedList())
            Assert.Equal({"B20002"}, run.ReadList())
            ' Both label files are still in the reader folder, and Finish can be used again.
            Assert.Equal(2, Directory.GetFiles(reader).Length)
            Assert.True(run.Form.btnFinish.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub AnErasedDateStampIsReportedAsPossibleCorruptionAndTheLabelIsStillProcessed()
        Using run As New ProgramRun
            Dim file As String = Path.Combine(run.AddReader("0.chk"), "0.chk")
            Dim memory() As Byte = IO.File.ReadAllBytes(file)
            ' Setting bytes 2 to 7 to FF erases the date stamp.
            For i As Integer = 2 To 7
                memory(i) = &HFF
            Next
            ' Byte 63 is reset to the low byte of the sum of bytes 0 to 61, so that the date stamp
            ' message is the only one expected.
            memory(63) = CByte(memory.Take(62).Sum(Function(b) CInt(b)) And 255)
            IO.File.WriteAllBytes(file, memory)
            run.StartServer()
            run.Start()
            run.Form.txtRecvDestination.Text = "Dock 4"
            run.Click(run.Form.btnReceive)
            run.Click(run.Form.btnFinish)

            Assert.Single(run.Boxes)
            Assert.Contains("The date stamp of the label is not valid.", run.Boxes(0))
            ' The report is named with "-Data", and each time is worked back from the next row:
            ' 34722 / 10000000 of a day is about 300 seconds.
            Assert.Contains("A2 = =A3 - 34722 / 10000000", Sheet(run.Reports()("A10001-Data.xls"), "A10001 Parsed Data"))
            ' The label is still uploaded exactly once.
            Assert.Single(Directory.GetFiles(run.Uploads))
        End Using
    End Sub

End Class
