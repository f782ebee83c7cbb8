''' <summary>
''' Checks how a downloaded label becomes header fields, data points and statistics. Download
''' requests one slot's status for its byte and block counts, fetches each block into a fresh
''' ReaderData and parses the whole once. The header tests read that result, and one of them edits
''' the stored label first. The statistics test keeps the downloaded label but overwrites its alert
''' limits and supplies its own readings. Every test except the data-point one builds a ProgramRun
''' for its scratch readers and settings.
''' </summary>
Public Class LabelRulesTests

    ''' <summary>
    ''' Downloads one slot of the run's reader block by block through THIDReader and parses it into a
    ''' fresh ReaderData, as Finish does.
    ''' </summary>
    Friend Shared Function Download(ByVal run As ProgramRun, ByVal slot As Byte, ByVal checksums As Boolean) As ReaderData
        Dim agent As AxHIDagentXControl1.AxHIDagentX = Nothing
        Dim reader As THIDReader = run.BindReader(agent)
        Dim label As Byte, inUse As Boolean, serial As String = "", bytes As Short, blocks As Byte, withChecksums As Boolean
        reader.SendStatusRequest(True, slot, False, False)
        reader.GetDeviceStatus(label, inUse, serial, bytes, blocks, withChecksums)
        Assert.Equal(checksums, withChecksums)
        Dim result As New ReaderData
        result.InitLabel(slot, bytes, blocks, withChecksums, "Celsius")
        For block As Integer = 0 To blocks - 1
            ' Each block carries 62 data values, so slot 1's 186 bytes in 3 blocks (see
            ' ReaderTests) fit 3 × 62.
            Dim blockId As Byte, labelChecksum As Byte, readerChecksum As Byte, data(61) As Integer
            Assert.True(reader.SendDataRequest(slot, CByte(block)))
            Assert.True(reader.GetData(label, blockId, labelChecksum, readerChecksum, data))
            Assert.True(result.AddBlockToLabel(CByte(block), labelChecksum, readerChecksum, data))
        Next
        agent.Shutdown()
        ' The parse result is ignored here, so a label whose header fails still reaches the
        ' caller, which the invalid-size test relies on.
        result.ParseLabel(False)
        Return result
    End Function

    <Fact>
    Public Sub AHeaderOf128BytesWithChecksumsParses()
        Using run As New ProgramRun
            run.AddReader("0.chk")
            Dim label As ReaderData.LabelInfo = Download(run, 0, True).mLabelInfo
            Dim header As TagHeader = label.mHeader
            Assert.True(header.IsHeaderValid())
            Assert.Equal({"A10001", "3.2", "WRT40-P0012"}, {header.GetSerialNumber(), header.GetLabelFWVersionString(), header.GetLabelProductNumber()})
            Assert.Equal({128, 4096, 30, 15}, {header.GetHeaderSize(), header.GetSizeOfEEProm(), header.GetWaitB4AlertMinutes(), header.GetMaxTimeBetweenWrite()})
            Assert.Equal(New Date(2026, 12, 1, 8, 0, 0, DateTimeKind.Utc), header.GetDateStamp())
            With header.AlertLimits(1)
                Assert.Equal({8.0F, 30.0F}, {.Limit, CSng(.DelayBeforeAlert)})
                Assert.Equal({True, False, False}, {.IsOver, .IsUnder, .IsCumulative})
            End With
            With header.AlertLimits(0)
                Assert.Equal({2.0F, 60.0F}, {.Limit, CSng(.DelayBeforeAlert)})
                Assert.Equal({False, True, True}, {.IsOver, .IsUnder, .IsCumulative})
            End With
            Dim points As TagData.HardData = label.GetHardData()
            Assert.Equal(36, points.MaxItemIndex)
            Assert.Equal({15, 9, 15}, {points.Item(0).Count, points.Item(1).Count, points.Item(2).Count})
            Assert.Equal({5.0F, 5.0F, 4.5F, 1.5F}, {points.Item(0).Temperature, points.Item(1).Temperature, points.Item(2).Temperature, points.Item(32).Temperature})
            ' 09:15 is the 08:00 stamp plus item 0's 15 readings at 5 minutes each, the spacing
            ' the statistics test also uses.
            Assert.Equal(New Date(2026, 12, 1, 9, 15, 0), points.Item(1).StartTime)
        End Using
    End Sub

    <Fact>
    Public Sub AHeaderOf100BytesWithoutChecksumsParses()
        Using run As New ProgramRun
            run.AddReader("1.raw")
            Dim label As ReaderData.LabelInfo = Download(run, 1, False).mLabelInfo
            Dim header As TagHeader = label.mHeader
            Assert.True(header.IsHeaderValid())
            Assert.Equal({"B20002", "3.0"}, {header.GetSerialNumber(), header.GetLabelFWVersionString()})
            Assert.Equal(100, header.GetHeaderSize())
            Assert.False(header.AlertLimits(0).IsDefined())
            Assert.Equal({True, True, 25.0F, 45.0F}, {header.AlertLimits(1).IsOver, header.AlertLimits(1).IsCumulative, header.AlertLimits(1).Limit, CSng(header.AlertLimits(1).DelayBeforeAlert)})
            Assert.Equal(19, label.GetHardData().MaxItemIndex)
            Assert.Equal(New Date(2026, 12, 1, 10, 0, 0), label.mData.GetStartDate())
        End Using
    End Sub

    <Fact>
    Public Sub AHeaderWhoseSizeDoesNotMatchItsLayoutIsInvalid()
        Using run As New ProgramRun
            Dim file As String = Path.Combine(run.AddReader("0.chk"), "0.chk")
            Dim memory() As Byte = IO.File.ReadAllBytes(file)
            ' Edits the reader's scratch copy, not the sample, setting one stored byte to 100
            ' before the download; the assertions below expect the header to be rejected.
            memory(2 + 48) = 100
            IO.File.WriteAllBytes(file, memory)
            Dim parsed As ReaderData = Download(run, 0, True)
            ' Download already parsed once; parsing again must still return False.
            Assert.False(parsed.ParseLabel(False))
            Assert.False(parsed.mLabelInfo.mHeader.IsHeaderValid())
            Assert.Equal("-", parsed.mLabelInfo.mHeader.GetLabelProductNumber())
        End Using
    End Sub

    <Fact>
    Public Sub ADataPointUnpacksItsCountAndSignedTemperature()
        Dim data As New TagData
        Dim count As Byte, temperature As Single
        ' The expected values fit the low nibble of the first byte as count and a signed 12-bit
        ' temperature of the second byte above the first byte's high nibble: &H52 = 82, &HFFF =
        ' -1, &H800 = -2048.
        data.ParseCountAndTemperature(&H23, &H5, count, temperature)
        Assert.Equal({3.0F, 82.0F}, {CSng(count), temperature})
        data.ParseCountAndTemperature(&HF2, &HFF, count, temperature)
        Assert.Equal({2.0F, -1.0F}, {CSng(count), temperature})
        data.ParseCountAndTemperature(&HE, &H80, count, temperature)
        Assert.Equal({14.0F, -2048.0F}, {CSng(count), temperature})
    End Sub

    ''' <summary>
    ''' Readings 5 minutes apart from 08:00, after a cool-down of 30 minutes (the label's wait):
    ''' 5 x7, 9 9, 5, 9 9 9, 1, 5, 1 1, 5, 1, 5, 9 9 9, 5. The top limit is 8 over, consecutive,
    ''' after 15 minutes; the bottom limit 2 under, cumulative, after 10 minutes.
    ''' </summary>
    <Fact>
    Public Sub StatisticsFollowTheCoolDownAndTheAlertRules()
        Using run As New ProgramRun
            run.AddReader("0.chk")
            Dim label As ReaderData.LabelInfo = Download(run, 0, True).mLabelInfo
            label.mHeader.AlertLimits(0).Initialize(0, 2.0F, 8 Or 2, 2, 2, 4)
            label.mHeader.AlertLimits(1).Initialize(1, 8.0F, 4, 3, 3, 5)
            ' Pairs of temperature and reading count; the counts sum to 24.
            Dim items As Single(,) = {{5, 7}, {9, 2}, {5, 1}, {9, 3}, {1, 1}, {5, 1}, {1, 2}, {5, 1}, {1, 1}, {5, 1}, {9, 3}, {5, 1}}
            Dim hard As New TagData.HardData(items.GetLength(0))
            Dim start As New Date(2026, 12, 1, 8, 0, 0)
            For i As Integer = 0 To items.GetLength(0) - 1
                hard.Item(i) = New TagData.HardDataItem With {.Temperature = items(i, 0), .Count = CInt(items(i, 1)), .StartTime = start}
                ' Each start advances by its count of 5-minute readings, e.g. 08:00 + 7 × 5 gives
                ' 08:35 for the second item.
                start = start.AddMinutes(5 * items(i, 1))
            Next
            hard.MaxItemIndex = items.GetLength(0) - 1
            Dim receipt As New RecvInfoClass With {.RecvDateTime = New Date(2026, 12, 1, 9, 0, 0), .RecvTimeZone = TimeZoneInfo.Utc}

            Dim stats As New StatsClass
            ' A 09:00 receipt keeps the readings from 08:00 to 09:00 inclusive, 60 / 5 + 1 = 13.
            stats.MakeSoftData(hard, receipt)
            Assert.Equal(13, stats.SoftData.Items.Count)
            receipt.RecvDateTime = New Date(2026, 12, 2)
            ' A second call rebuilds the list rather than appending: 24, not 13 + 24.
            stats.MakeSoftData(hard, receipt)
            Assert.Equal(24, stats.SoftData.Items.Count)
            stats.Calc(label)

            ' The 30-minute cool-down spans 6 readings, indices 0 to 5.
            Assert.Equal(6, stats.iSoftCoolDownEnd)
            ' 85 = 17 × 5 minutes, and the average below matches 101 / 17.
            Assert.Equal(85, stats.TimeTotal)
            Assert.Equal({1.0F, 9.0F}, {stats.MinTemperature, stats.MaxTemperature})
            Assert.Equal(5.941176, stats.AvgTemperature, 5)
            Assert.Equal(3.325481, stats.StdDev, 5)
            Assert.Equal(6.525415, stats.MKT, 4)
            ' Index 0 is the lower limit and index 1 the upper: 4 readings at 1 (20 minutes) and 8
            ' at 9 (40 minutes), each 1 degree beyond its limit, so degree-minutes equal minutes.
            Assert.Equal({20L, 40L}, stats.TotalTimeOutsideLimit)
            Assert.Equal({20.0F, 40.0F}, stats.DegreeMinutes)
            Dim excursions As String = String.Join(" ", stats.Excursions.Cast(Of StatsClass.Excursion).Select(Function(x) _
                x.AlertLimit.Index & ":" & x.iSoftStart & "-" & x.iSoftEnd & "/" & x.Duration & If(x.IsAlert, "!" & x.iSoftAlert, "")))
            ' Each entry is limit index, first-last soft index, duration and any alert index. The
            ' consecutive upper rule alerts on the third reading of 10-12 but not on 7-8; the
            ' cumulative lower rule alerts at 15, where 5 minutes at 13 plus 5 reach 10.
            Assert.Equal("1:7-8/10 1:10-12/15!12 0:13-13/5 0:15-16/10!15 0:18-18/5 1:20-22/15!22", excursions)
            Assert.Equal(3, stats.NumberOfAlerts)
        End Using
    End Sub

End Class
