''' <summary>
''' Checks what the window and THIDReader make of the readers ProgramRun builds from folders: status
''' and lists after start, unplugging and replugging, erasing, clearing on Finish, and checksum
''' handling. Moving, emptying or editing a reader folder acts as the hardware change. The
''' lower-level tests bind a THIDReader themselves with BindReader and must shut the agent down when
''' done.
''' </summary>
Public Class ReaderTests

    ''' <summary>
    ''' Readers are separated by "|"; "-" is a reader without labels.
    ''' </summary>
    <Theory>
    <InlineData("", "Reader not found. Please connect the reader.", "", "unavailable")>
    <InlineData("-", "Reader ready: no labels", "", "2.0.4")>
    <InlineData("1.raw", "Reader ready: 1 label", "B20002", "2.0.4")>
    <InlineData("0.chk 1.raw 2.chk", "Reader ready: 3 labels", "A10001 B20002 C30003", "2.0.4")>
    <InlineData("0.chk|2.chk", "Too many readers attached. Please attach only one reader.", "", "unavailable")>
    Public Sub StartSaysWhatTheReaderHolds(ByVal readers As String, ByVal status As String, ByVal listed As String, ByVal version As String)
        Using run As New ProgramRun
            ' Empty parts are skipped, so "" starts with no reader at all.
            For Each reader As String In readers.Split("|"c).Where(Function(r) r <> "")
                run.AddReader(reader.Split(" "c).Where(Function(f) f <> "-").ToArray())
            Next
            run.Start()
            Assert.Equal(status, run.Form.lblStatus.Text)
            Assert.Equal(listed, String.Join(" ", run.ReadList()))
            Assert.EndsWith("Reader version " & version, run.Form.ReaderAndSoftwareVersionLabel.Text)
            ' A box appears only when two readers are attached; every other case must show none.
            Assert.Equal(If(readers.Contains("|"), {"2 readers are attached. Please attach only one reader."}, {}), run.Boxes)
        End Using
    End Sub

    <Fact>
    Public Sub UnpluggingEmptiesTheListsAndPluggingInRefillsThem()
        Using run As New ProgramRun
            Dim reader As String = run.AddReader("0.chk", "1.raw")
            run.Start()
            run.Check("A10001")
            run.Form.txtRecvDestination.Text = "Dock 4"
            run.Click(run.Form.btnReceive)
            Assert.Equal({"A10001"}, run.ReceivedList())

            ' Moving the folder away acts as unplugging; WaitFor pumps messages until the window
            ' notices, for up to 10 seconds.
            Directory.Move(reader, reader & ".away")
            ProgramRun.WaitFor(Function() run.ReadList().Length = 0)
            Assert.Equal("Reader not found. Please connect the reader.", run.Form.lblStatus.Text)
            Assert.Empty(run.ReadList())
            ' Having been received earlier does not keep A10001 listed.
            Assert.Empty(run.ReceivedList())

            Directory.Move(reader & ".away", reader)
            ProgramRun.WaitFor(Function() run.ReadList().Length = 2)
            Assert.Equal("Reader ready: 2 labels", run.Form.lblStatus.Text)
            Assert.Equal({"A10001", "B20002"}, run.ReadList())
            ' Neither unplugging nor plugging in shows a box.
            Assert.Empty(run.Boxes)
        End Using
    End Sub

    <Fact>
    Public Sub EraseReaderNowEmptiesTheReader()
        Using run As New ProgramRun
            Dim reader As String = run.AddReader("0.chk", "1.raw", "2.chk")
            run.Start()
            run.Click(run.Form.btnClearReaderNow)
            Assert.Empty(Directory.GetFiles(reader))
            Assert.Equal("Reader ready: no labels", run.Form.lblStatus.Text)
            Assert.Empty(run.ReadList())
        End Using
    End Sub

    <Fact>
    Public Sub FinishWithNothingReceivedClearsTheReaderWhenClearReaderIsChecked()
        Using run As New ProgramRun
            Dim reader As String = run.AddReader("0.chk", "1.raw")
            ' Set before Start so the confirmation box gets a Yes.
            run.Answer = DialogResult.Yes
            run.Start()
            run.Form.chkClearReader.Checked = True
            run.Click(run.Form.btnFinish)
            Assert.Equal({"Do you want to clear the reader without processing any labels?"}, run.Boxes)
            Assert.Empty(Directory.GetFiles(reader))
            Assert.Empty(run.ReadList())
            ' No run folder is made when nothing is processed.
            Assert.Empty(Directory.GetDirectories(run.SaveFolder))
        End Using
    End Sub

    <Fact>
    Public Sub ALabelWhoseStoredChecksumIsWrongShowsTheLabelChecksumError()
        Using run As New ProgramRun
            Dim reader As String = run.AddReader("0.chk")
            ' With a server answering, no upload error is added, so the checksum box is the only
            ' one.
            run.StartServer()
            Dim memory() As Byte = File.ReadAllBytes(Path.Combine(reader, "0.chk"))
            ' Raises byte 127, the last of the second 64-byte stretch, by one; And 255 wraps 256
            ' to 0 so CByte cannot overflow. The error log then names block(1).
            memory(64 + 63) = CByte((memory(64 + 63) + 1) And 255)
            File.WriteAllBytes(Path.Combine(reader, "0.chk"), memory)
            run.Start()
            run.Form.txtRecvDestination.Text = "Dock 4"
            run.Click(run.Form.btnReceive)
            run.Click(run.Form.btnFinish)
            Assert.Equal({"Label Checksum Error: The data of label A10001 failed the label checksum test and may have been changed."}, run.Boxes)
            Assert.Contains("Label Checksum Error: block(1)", SharedObjects.Globals.ErrorLog.Cast(Of String))
            ' The report is still written, here named with -Data, unlike B20002.xls in the
            ' server-stopped test.
            Assert.Equal({"A10001-Data.xls"}, run.Reports().Keys)
        End Using
    End Sub

    <Fact>
    Public Sub DeviceStatusDescribesAUsedSlotAndClearsAnUnusedOne()
        Using run As New ProgramRun
            run.AddReader("0.chk", "1.raw")
            Dim agent As AxHIDagentXControl1.AxHIDagentX = Nothing
            Dim reader As THIDReader = run.BindReader(agent)
            ' serial starts as "old" so the empty slot's "" shows that GetDeviceStatus overwrites
            ' it.
            Dim label As Byte, inUse As Boolean, serial As String = "old", bytes As Short, blocks As Byte, checksums As Boolean

            Assert.True(reader.SendStatusRequest(True, 1, False, False))
            Assert.True(reader.GetDeviceStatus(label, inUse, serial, bytes, blocks, checksums))
            ' CInt(True) is -1 in VB, hence the * -1; 186 bytes in 3 blocks is 62 values per
            ' block.
            Assert.Equal({1, 1, 186, 3, 0}, {CInt(label), CInt(inUse) * -1, bytes, blocks, CInt(checksums)})
            Assert.Equal("B20002", serial)

            Assert.True(reader.SendStatusRequest(True, 7, False, False))
            Assert.True(reader.GetDeviceStatus(label, inUse, serial, bytes, blocks, checksums))
            Assert.Equal({7, 0, 0, 0, 0}, {CInt(label), CInt(inUse), bytes, blocks, CInt(checksums)})
            Assert.Equal("", serial)
            agent.Shutdown()
        End Using
    End Sub

    <Fact>
    Public Sub RequestsFailWhileTheReaderIsUnboundOrClosed()
        Using run As New ProgramRun
            run.AddReader("0.chk")
            Dim unbound As New THIDReader
            ' Without BindVars every request returns False, whichever the first argument.
            Assert.False(unbound.SendStatusRequest(True, 0, False, False))
            Assert.False(unbound.SendStatusRequest(False, 0, False, False))
            Assert.False(unbound.SendDataRequest(0, 0))

            Dim agent As AxHIDagentXControl1.AxHIDagentX = Nothing
            Dim reader As THIDReader = run.BindReader(agent)
            Assert.Equal(0, reader.UnboundVarCount)
            Dim handle As Integer = agent.CurrentIntf_Handle()
            Assert.True(reader.HasHandle(handle))
            ' Reports the bound handle as closed; afterwards 17 variables are unbound and requests
            ' fail again.
            reader.HidClosed(Nothing, 0, "reader", handle)
            Assert.Equal(17, reader.UnboundVarCount)
            Assert.True(reader.IsAllUnbound)
            Assert.False(reader.SendStatusRequest(True, 0, False, False))
            agent.Shutdown()
        End Using
    End Sub

    <Fact>
    Public Sub ABlockPassesOnlyWithBothChecksumsRight()
        ' Used only for its reset settings and scratch folder.
        Using New ProgramRun
        ' Block 1 whose data sum to 300: the label checksum is the low byte of 301 (45) and the
        ' reader checksum makes 301 a multiple of 256 (211).
        Dim data(61) As Integer
        data(0) = 200
        data(1) = 100
        Assert.True(New ReaderData.RawBlock(1, 45, 211, data).ValidateLabelChecksum())
        Assert.True(New ReaderData.RawBlock(1, 45, 211, data).ValidateReaderChecksum())
        Assert.False(New ReaderData.RawBlock(1, 46, 211, data).ValidateLabelChecksum())
        Assert.False(New ReaderData.RawBlock(1, 45, 210, data).ValidateReaderChecksum())

        Dim label As New ReaderData
        ' Two blocks of 62 values make the 124 bytes.
        label.InitLabel(0, 124, 2, True, "Celsius")
        ' For block 0 the same data sum to 300 + 0, so the label checksum is 44 and the reader
        ' checksum 212, since 300 + 212 = 512.
        Assert.True(label.AddBlockToLabel(0, 45 - 1, 211 + 1, data))
        ' The wrong reader checksum makes AddBlockToLabel return False, yet ValidateChecksums
        ' still counts that block as one reader error.
        Assert.False(label.AddBlockToLabel(1, 45, 210, data))
        Dim labelErrors, readerErrors As Integer
        label.mLabelInfo.ValidateChecksums(labelErrors, readerErrors)
        Assert.Equal({0, 1}, {labelErrors, readerErrors})
        End Using
    End Sub

End Class
