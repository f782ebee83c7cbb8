''' <summary>
''' STAND-IN for the HID agent ActiveX control that talks to the WeldaRio USB contact reader. The
''' real control is a device driver and cannot be had here; this control behaves as the attached
''' readers, so the program's own THIDReader and TOneHidVar code runs unchanged against it.
'''
''' Readers: the environment variable PRIRATEC_READERS lists one folder per reader, separated by
''' the path separator (":" on Linux). A folder that exists is a plugged-in reader, a missing one an
''' unplugged reader; with the variable unset or empty there is no reader. While started, the
''' folders are checked twice a second on the window's thread: a folder that disappears closes its
''' interface (OnCloseIntf, OnDisconnect), one that comes back raises OnConnect.
'''
''' Labels: each file in a reader folder is one label slot and holds that label's memory as the
''' reader reads it. The name is the slot number (0 to 254) and the extension the checksum mode:
'''   NN.chk  64-byte blocks: 62 data bytes, the block id, the label checksum
'''   NN.raw  62-byte blocks of data, no checksums (a short last block reads as &amp;HFF)
''' The serial number is the label's own, from header bytes 41 to 46 (the header starts at data
''' byte 2 with checksums and at byte 0 without). Erase deletes every label file of the reader.
'''
''' Reports per interface, as THIDReader's table describes them: input A (status of one slot),
''' input B (one block), output C (block request), output D (status, erase and upgrade requests).
''' Variables are numbered across interfaces (interface * 17 + entry), reports likewise (* 4).
''' </summary>
Public Class AxHIDagentX
    Inherits Control
    Implements System.ComponentModel.ISupportInitialize

    Public Const ReadersVariable As String = "PRIRATEC_READERS"
    Private Const VarsPerIntf As Integer = 17
    Private Const RptsPerIntf As Integer = 4

    ' One row per variable: usage page, usage, report type (0 in, 1 out), report (0 A, 1 B, 2 C,
    ' 3 D), element count, size in bits.
    Private Shared ReadOnly VarTable(,) As Integer = { _
        {&HFF01, &H4, 0, 0, 1, 16}, {&HFF01, &H2, 0, 0, 1, 8}, {&HFF01, &H3, 0, 0, 10, 8}, _
        {&HFF01, &H5, 0, 0, 1, 8}, {&HFF01, &H6, 0, 0, 1, 8}, {&HFF01, &H7, 0, 0, 1, 8}, _
        {&HFF00, &H2, 0, 1, 1, 8}, {&HFF00, &H3, 0, 1, 1, 8}, {&HFF00, &H4, 0, 1, 1, 8}, _
        {&HFF00, &H5, 0, 1, 1, 8}, {&HFF00, &H6, 0, 1, 62, 8}, _
        {&HFF00, &H7, 1, 2, 1, 8}, {&HFF00, &H8, 1, 2, 1, 8}, _
        {&HFF00, &HF, 1, 3, 1, 8}, {&HFF00, &H10, 1, 3, 1, 8}, {&HFF00, &H11, 1, 3, 1, 8}, {&HFF00, &H13, 1, 3, 1, 8}}
    Private Const vNumBytes As Integer = 0, vLabelID As Integer = 1, vSerialNumber As Integer = 2
    Private Const vNumBlocks As Integer = 3, vChecksumStatus As Integer = 4, vLabelIDStatus As Integer = 5
    Private Const vReceivedLabelID As Integer = 6, vReceivedBlockID As Integer = 7
    Private Const vLabelChecksum As Integer = 8, vReaderChecksum As Integer = 9, vReceivedData As Integer = 10
    Private Const vRequestedLabelID As Integer = 11, vRequestedBlockID As Integer = 12
    Private Const vStatusRequest As Integer = 13, vEraseRequest As Integer = 14
    Private Const vStatusRequestLabelID As Integer = 15, vFirmwareUpgradeRequest As Integer = 16

    Private Class Intf
        Public Number As Integer
        Public Folder As String
        Public IsOpen As Boolean
        Public Present As Boolean
        Public Values(VarsPerIntf - 1)() As Integer
        Public ScaleModes(VarsPerIntf - 1) As Integer
        Public Names(VarsPerIntf - 1) As String
        ' Report values sent by the reader and not yet read, per input report.
        Public Staged(1) As Dictionary(Of Integer, Integer())
    End Class

    Private mIntfs As New List(Of Intf)
    Private mOpened As New List(Of Intf)
    Private mCurrentIntf As Intf
    Private mCurrentVar As Integer = -1
    Private mCurrentRpt As Integer = -1
    Private WithEvents mPollTimer As New Timer With {.Interval = 500}

    Public Event OnCloseIntf(ByVal sender As Object, ByVal e As IHIDagentXEvents_OnCloseIntfEvent)
    Public Event OnConnect(ByVal sender As Object, ByVal e As IHIDagentXEvents_OnConnectEvent)
    Public Event OnDisconnect(ByVal sender As Object, ByVal e As IHIDagentXEvents_OnDisconnectEvent)
    Public Event OnDisplay(ByVal sender As Object, ByVal e As IHIDagentXEvents_OnDisplayEvent)
    Public Event OnOpenIntf(ByVal sender As Object, ByVal e As IHIDagentXEvents_OnOpenIntfEvent)
    Public Event OnRptArrival(ByVal sender As Object, ByVal e As IHIDagentXEvents_OnRptArrivalEvent)
    Public Event OnRptSelection(ByVal sender As Object, ByVal e As IHIDagentXEvents_OnRptSelectionEvent)

    Public Property OcxState As AxHost.State
    Public Property ShowOperations As Boolean
    Public Property Verbose As Boolean
    Public Property VID_To_Match As Integer
    Public Property PID_to_Match As Integer
    Public Property SearchOnVID As Boolean
    Public Property SearchOnPID As Boolean

    Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
    End Sub

#Region "Interfaces"
    ''' <summary>
    ''' Enumerates one interface per configured folder and starts watching for plug and unplug.
    ''' </summary>
    Public Sub Startup()
        mIntfs.Clear()
        For Each folder As String In (If(Environment.GetEnvironmentVariable(ReadersVariable), "")).Split(Path.PathSeparator)
            If folder.Length > 0 Then
                mIntfs.Add(New Intf With {.Number = mIntfs.Count, .Folder = folder, .Present = Directory.Exists(folder)})
            End If
        Next
        mPollTimer.Start()
    End Sub

    Public Sub Shutdown()
        mPollTimer.Stop()
        mOpened.Clear()
        For Each i As Intf In mIntfs
            i.IsOpen = False
        Next
    End Sub

    ''' <summary>
    ''' Opens every plugged-in reader that matches the IDs searched on, raising OnOpenIntf after
    ''' each one; True when any interface is open.
    ''' </summary>
    Public Function OpenAllMatchingIntfs() As Boolean
        For Each i As Intf In mIntfs
            If Not i.IsOpen AndAlso Directory.Exists(i.Folder) AndAlso _
               (Not SearchOnVID OrElse VID_To_Match = &H4D8) AndAlso (Not SearchOnPID OrElse PID_to_Match = &HFECC) Then
                i.IsOpen = True
                i.Present = True
                For v As Integer = 0 To VarsPerIntf - 1
                    ReDim i.Values(v)(VarTable(v, 4) - 1)
                Next
                mOpened.Add(i)
                RaiseEvent OnOpenIntf(Me, New IHIDagentXEvents_OnOpenIntfEvent)
            End If
        Next
        Return mOpened.Count > 0
    End Function

    Private Sub mPollTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mPollTimer.Tick
        For Each i As Intf In mIntfs.ToArray()
            Dim exists As Boolean = Directory.Exists(i.Folder)
            If i.Present And Not exists Then
                i.Present = False
                If i.IsOpen Then
                    i.IsOpen = False
                    mOpened.Remove(i)
                    RaiseEvent OnCloseIntf(Me, New IHIDagentXEvents_OnCloseIntfEvent(mOpened.Count, i.Folder, IntfHandle(i)))
                End If
                RaiseEvent OnDisconnect(Me, New IHIDagentXEvents_OnDisconnectEvent)
            ElseIf exists And Not i.Present Then
                i.Present = True
                RaiseEvent OnConnect(Me, New IHIDagentXEvents_OnConnectEvent)
            End If
        Next
    End Sub

    Public Function OpenedIntfCount() As Integer
        Return mOpened.Count
    End Function

    ''' <summary>
    ''' Makes opened interface n current and returns its interface number.
    ''' </summary>
    Public Function SelectOpenedIntf(ByVal n As Integer) As Integer
        mCurrentIntf = mOpened(n)
        Return mCurrentIntf.Number
    End Function

    Public Sub SetCurrentIntfNum(ByVal n As Integer)
        mCurrentIntf = mIntfs(n)
    End Sub

    Private Shared Function IntfHandle(ByVal i As Intf) As Integer
        Return &H100 + i.Number
    End Function

    Public Function CurrentIntf_Handle() As Integer
        Return IntfHandle(mCurrentIntf)
    End Function

    Public Function CurrentIntf_VID() As Integer
        Return &H4D8
    End Function

    Public Function CurrentIntf_PID() As Integer
        Return &HFECC
    End Function

    ''' <summary>
    ''' Reader firmware 2.0.4.0, one numeral per nibble.
    ''' </summary>
    Public Function CurrentIntf_Version() As Integer
        Return &H2040
    End Function

    Public Function CurrentIntf_Mfr() As String
        Return "WeldaRio, Inc."
    End Function

    Public Function CurrentIntf_Prod() As String
        Return "WeldaRio Contact USB Reader"
    End Function

    Public Function CurrentIntf_Serial() As String
        Return ""
    End Function
#End Region

#Region "Variables"
    ''' <summary>
    ''' Finds a variable of the current interface, or of any opened one when anyInterface is True,
    ''' by usage page, usage and report type; -1 when there is none.
    ''' </summary>
    Public Function FindAVar(ByVal usagePage As Integer, ByVal usage As Integer, ByVal rptType As Integer, ByVal anyInterface As Boolean) As Integer
        For Each i As Intf In If(anyInterface, mOpened.ToArray(), {mCurrentIntf})
            For v As Integer = 0 To VarsPerIntf - 1
                If VarTable(v, 0) = usagePage And VarTable(v, 1) = usage And VarTable(v, 2) = rptType Then
                    Return i.Number * VarsPerIntf + v
                End If
            Next
        Next
        Return -1
    End Function

    Public Function FindRptIndex(ByVal varIndex As Integer) As Integer
        Return (varIndex \ VarsPerIntf) * RptsPerIntf + VarTable(varIndex Mod VarsPerIntf, 3)
    End Function

    Public Sub SetCurrentVarNum(ByVal varIndex As Integer)
        mCurrentVar = varIndex
    End Sub

    Public Sub SetCurrentRptNum(ByVal rptIndex As Integer)
        mCurrentRpt = rptIndex
    End Sub

    Public Sub SetVarName(ByVal varIndex As Integer, ByVal name As String)
        mIntfs(varIndex \ VarsPerIntf).Names(varIndex Mod VarsPerIntf) = name
    End Sub

    Public ReadOnly Property CurrentVar_SizeInBits As Integer
        Get
            Return VarTable(mCurrentVar Mod VarsPerIntf, 5)
        End Get
    End Property

    Public ReadOnly Property CurrentVar_LogMax As Integer
        Get
            Return (1 << CurrentVar_SizeInBits) - 1
        End Get
    End Property

    Public ReadOnly Property CurrentVar_PhysMax As Integer
        Get
            Return CurrentVar_LogMax
        End Get
    End Property

    Public ReadOnly Property CurrentVar_LogMin As Integer = 0
    Public ReadOnly Property CurrentVar_PhysMin As Integer = 0
    Public ReadOnly Property CurrentVar_AbsNotRel As Boolean = True
    Public ReadOnly Property CurrentVar_ArrayNotVar As Boolean = False
    Public ReadOnly Property CurrentVar_BitsNotBuf As Boolean = True
    Public ReadOnly Property CurrentVar_HasNullState As Boolean = False
    Public ReadOnly Property CurrentVar_Linear As Boolean = True
    Public ReadOnly Property CurrentVar_NoPrefState As Boolean = False
    Public ReadOnly Property CurrentVar_NoWrap As Boolean = True
    Public ReadOnly Property CurrentVar_Volatile As Boolean = False
    Public ReadOnly Property CurrentVar_StrDescr As String = ""

    Public Function IsButton(ByVal varIndex As Integer) As Boolean
        Return False
    End Function

    Public Function GetCurrentVar_ScaleMode() As Integer
        Return mIntfs(mCurrentVar \ VarsPerIntf).ScaleModes(mCurrentVar Mod VarsPerIntf)
    End Function

    Public Sub SetCurrentVar_ScaleMode(ByVal mode As Integer)
        mIntfs(mCurrentVar \ VarsPerIntf).ScaleModes(mCurrentVar Mod VarsPerIntf) = mode
    End Sub

    Private Function Values(ByVal varIndex As Integer) As Integer()
        Return mIntfs(varIndex \ VarsPerIntf).Values(varIndex Mod VarsPerIntf)
    End Function

    Public Function GetCurrentVar_ValArray(ByVal element As Integer) As Integer
        Return Values(mCurrentVar)(element)
    End Function

    Public Function GetUnscaledValue(ByVal varIndex As Integer) As Integer
        Return Values(varIndex)(0)
    End Function

    Public Sub SetUnscaledValue(ByVal varIndex As Integer, ByVal value As Integer)
        Values(varIndex)(0) = value And ((1 << VarTable(varIndex Mod VarsPerIntf, 5)) - 1)
    End Sub

    ''' <summary>
    ''' Physical ranges equal logical ones, so scaled values are the unscaled ones.
    ''' </summary>
    Public Function GetScaledValue(ByVal varIndex As Integer) As Integer
        Return GetUnscaledValue(varIndex)
    End Function

    Public Sub SetScaledValue(ByVal varIndex As Integer, ByVal value As Integer)
        SetUnscaledValue(varIndex, value)
    End Sub
#End Region

#Region "Reports"
    ''' <summary>
    ''' Unpacks the input report the reader last sent into its variables; False when the reader is
    ''' gone or has sent nothing for that report.
    ''' </summary>
    Public Function ReadAndUnpackRpt() As Boolean
        Dim i As Intf = mIntfs(mCurrentRpt \ RptsPerIntf)
        Dim rpt As Integer = mCurrentRpt Mod RptsPerIntf
        If Not i.IsOpen OrElse Not Directory.Exists(i.Folder) OrElse rpt > 1 OrElse i.Staged(rpt) Is Nothing Then
            Return False
        End If
        For Each kv As KeyValuePair(Of Integer, Integer()) In i.Staged(rpt)
            i.Values(kv.Key) = kv.Value
        Next
        Return True
    End Function

    ''' <summary>
    ''' Sends an output report. C asks for one block of a label (answered in B); D asks for the
    ''' status of a slot (answered in A), erases the reader (slot &amp;HFF with the erase flag) or
    ''' starts a firmware upgrade (slot &amp;H55), which is accepted and does nothing here.
    ''' </summary>
    Public Function PackAndSendRpt() As Boolean
        Dim i As Intf = mIntfs(mCurrentRpt \ RptsPerIntf)
        Dim rpt As Integer = mCurrentRpt Mod RptsPerIntf
        If Not i.IsOpen OrElse Not Directory.Exists(i.Folder) OrElse rpt < 2 Then
            Return False
        End If
        If rpt = 2 Then
            Stage(i, 1, BlockReport(i, i.Values(vRequestedLabelID)(0), i.Values(vRequestedBlockID)(0)))
        Else
            Dim slot As Integer = i.Values(vStatusRequestLabelID)(0)
            If i.Values(vEraseRequest)(0) = 1 And slot = &HFF Then
                For Each f As String In Directory.GetFiles(i.Folder)
                    If f.EndsWith(".chk") Or f.EndsWith(".raw") Then File.Delete(f)
                Next
                i.Staged(0) = Nothing
                i.Staged(1) = Nothing
            End If
            If i.Values(vStatusRequest)(0) = 1 Then Stage(i, 0, StatusReport(i, slot))
        End If
        Return True
    End Function

    Private Sub Stage(ByVal i As Intf, ByVal rpt As Integer, ByVal report As Dictionary(Of Integer, Integer()))
        i.Staged(rpt) = report
        If report IsNot Nothing Then
            RaiseEvent OnRptArrival(Me, New IHIDagentXEvents_OnRptArrivalEvent(rpt, i.Number * RptsPerIntf + rpt))
        End If
    End Sub

    Private Shared Function LabelFile(ByVal i As Intf, ByVal slot As Integer, ByRef checksums As Boolean) As String
        Dim f As String = Path.Combine(i.Folder, slot & ".chk")
        checksums = File.Exists(f)
        If checksums Then Return f
        f = Path.Combine(i.Folder, slot & ".raw")
        Return If(File.Exists(f), f, Nothing)
    End Function

    ''' <summary>
    ''' Report A for one slot: its number, whether a label is there and, if so, its serial
    ''' (elements 3 to 8), byte count, block count and checksum mode.
    ''' </summary>
    Private Shared Function StatusReport(ByVal i As Intf, ByVal slot As Integer) As Dictionary(Of Integer, Integer())
        Dim report As New Dictionary(Of Integer, Integer())
        Dim checksums As Boolean
        Dim f As String = LabelFile(i, slot, checksums)
        Dim memory() As Byte = If(f Is Nothing, New Byte() {}, File.ReadAllBytes(f))
        Dim blockSize As Integer = If(checksums, 64, 62)
        Dim serial(9) As Integer
        Dim serialStart As Integer = If(checksums, 43, 41)
        For c As Integer = 0 To 5
            If serialStart + c < memory.Length Then serial(3 + c) = memory(serialStart + c)
        Next
        report(vLabelID) = {slot}
        report(vLabelIDStatus) = {If(f Is Nothing, 0, 1)}
        report(vSerialNumber) = serial
        report(vNumBytes) = {memory.Length}
        report(vNumBlocks) = {(memory.Length + blockSize - 1) \ blockSize}
        report(vChecksumStatus) = {If(checksums, 1, 0)}
        Return report
    End Function

    ''' <summary>
    ''' Report B for one block: the 62 data bytes, the label checksum stored with the block (0
    ''' without checksums) and a reader checksum that makes checksum + block id + data a multiple of
    ''' 256. Nothing when the slot is empty or the block lies past the label's memory.
    ''' </summary>
    Private Shared Function BlockReport(ByVal i As Intf, ByVal slot As Integer, ByVal block As Integer) As Dictionary(Of Integer, Integer())
        Dim checksums As Boolean
        Dim f As String = LabelFile(i, slot, checksums)
        If f Is Nothing Then Return Nothing
        Dim memory() As Byte = File.ReadAllBytes(f)
        Dim blockStart As Integer = block * If(checksums, 64, 62)
        If blockStart >= memory.Length Then Return Nothing
        Dim data(61) As Integer
        Dim sum As Integer = block
        For b As Integer = 0 To 61
            data(b) = If(blockStart + b < memory.Length, memory(blockStart + b), &HFF)
            sum += data(b)
        Next
        Dim report As New Dictionary(Of Integer, Integer())
        report(vReceivedLabelID) = {slot}
        report(vReceivedBlockID) = {block}
        report(vReceivedData) = data
        report(vLabelChecksum) = {If(checksums AndAlso blockStart + 63 < memory.Length, memory(blockStart + 63), 0)}
        report(vReaderChecksum) = {(256 - (sum And 255)) And 255}
        Return report
    End Function
#End Region

End Class

Public Class IHIDagentXEvents_OnCloseIntfEvent
    Public numStillOpen As Integer
    Public intfName As String
    Public intfHandle As Integer

    Public Sub New(ByVal numStillOpen As Integer, ByVal intfName As String, ByVal intfHandle As Integer)
        Me.numStillOpen = numStillOpen
        Me.intfName = intfName
        Me.intfHandle = intfHandle
    End Sub
End Class

Public Class IHIDagentXEvents_OnRptArrivalEvent
    Public rptIndexInIntf As Integer
    Public allRptIndex As Integer

    Public Sub New(ByVal rptIndexInIntf As Integer, ByVal allRptIndex As Integer)
        Me.rptIndexInIntf = rptIndexInIntf
        Me.allRptIndex = allRptIndex
    End Sub
End Class

Public Class IHIDagentXEvents_OnConnectEvent
End Class

Public Class IHIDagentXEvents_OnDisconnectEvent
End Class

Public Class IHIDagentXEvents_OnDisplayEvent
End Class

Public Class IHIDagentXEvents_OnOpenIntfEvent
End Class

Public Class IHIDagentXEvents_OnRptSelectionEvent
End Class
