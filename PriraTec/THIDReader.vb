Option Strict Off
Option Explicit On

''' <summary>
''' Wraps the HID agent control for one reader interface. It keeps seventeen TOneHidVar field
''' descriptors in Variable and binds them to the fields of the opened interface. It then records
''' which two input reports (A, B) and which two output reports (C, D) they belong to. Status and
''' data are read by unpacking an input report and then reading the bound vars. Requests are sent by
''' setting output vars and then packing and sending the report that holds them.
''' </summary>
Friend Class THIDReader
	
	''' <summary>
	''' Loops run from 0 to NUM_OF_VARS - 1, which is 0 to 16. The Variable array declared with this
	''' bound has 18 slots (0 to 17), and only 0 to 16 are filled.
	''' </summary>
	Const NUM_OF_VARS As Short = 17
	
	''' <summary>
	''' Each group below describes one report field by name, usage page, usage, report type and
	''' identity. Report type 0 is handled as input (reports A and B) and type 1 as output (reports
	''' C and D) in UnBindRpt. Class_Initialize_Renamed creates each var from its group.
	''' </summary>
	Const NUMBYTES_NAME As String = "NumBytes"
	Const NUMBYTES_USG_PG As Integer = &HFF01
	Const NUMBYTES_USG As Integer = &H4
	Const NUMBYTES_RPT_TYPE As Short = 0
	Const NUMBYTES_IDENTITY As Short = 1
	
	Const RECEIVEDBLOCKID_NAME As String = "ReceivedBlockID"
	Const RECEIVEDBLOCKID_USG_PG As Integer = &HFF00
	Const RECEIVEDBLOCKID_USG As Integer = &H3
	Const RECEIVEDBLOCKID_RPT_TYPE As Short = 0
	Const RECEIVEDBLOCKID_IDENTITY As Short = 1
	
	Const RECEIVEDLABELID_NAME As String = "ReceivedLabelID"
	Const RECEIVEDLABELID_USG_PG As Integer = &HFF00
	Const RECEIVEDLABELID_USG As Integer = &H2
	Const RECEIVEDLABELID_RPT_TYPE As Short = 0
	Const RECEIVEDLABELID_IDENTITY As Short = 1
	
	Const LABELCHECKSUM_NAME As String = "LabelChecksum"
	Const LABELCHECKSUM_USG_PG As Integer = &HFF00
	Const LABELCHECKSUM_USG As Integer = &H4
	Const LABELCHECKSUM_RPT_TYPE As Short = 0
	Const LABELCHECKSUM_IDENTITY As Short = 1
	
	Const READERCHECKSUM_NAME As String = "ReaderChecksum"
	Const READERCHECKSUM_USG_PG As Integer = &HFF00
	Const READERCHECKSUM_USG As Integer = &H5
	Const READERCHECKSUM_RPT_TYPE As Short = 0
	Const READERCHECKSUM_IDENTITY As Short = 1
	
	Const REQUESTEDLABELID_NAME As String = "RequestedLabelID"
	Const REQUESTEDLABELID_USG_PG As Integer = &HFF00
	Const REQUESTEDLABELID_USG As Integer = &H7
	Const REQUESTEDLABELID_RPT_TYPE As Short = 1
	Const REQUESTEDLABELID_IDENTITY As Short = 1
	
	Const REQUESTEDBLOCKID_NAME As String = "RequestedBlockID"
	Const REQUESTEDBLOCKID_USG_PG As Integer = &HFF00
	Const REQUESTEDBLOCKID_USG As Integer = &H8
	Const REQUESTEDBLOCKID_RPT_TYPE As Short = 1
	Const REQUESTEDBLOCKID_IDENTITY As Short = 1
	
	Const LABELID_NAME As String = "LabelID"
	Const LABELID_USG_PG As Integer = &HFF01
	Const LABELID_USG As Integer = &H2
	Const LABELID_RPT_TYPE As Short = 0
	Const LABELID_IDENTITY As Short = 1
	
	Const NUMBLOCKS_NAME As String = "NumBlocks"
	Const NUMBLOCKS_USG_PG As Integer = &HFF01
	Const NUMBLOCKS_USG As Integer = &H5
	Const NUMBLOCKS_RPT_TYPE As Short = 0
	Const NUMBLOCKS_IDENTITY As Short = 1
	
	Const STATUSREQUESTLABELID_NAME As String = "StatusRequestLabelID"
	Const STATUSREQUESTLABELID_USG_PG As Integer = &HFF00
	Const STATUSREQUESTLABELID_USG As Integer = &H11
	Const STATUSREQUESTLABELID_RPT_TYPE As Short = 1
	Const STATUSREQUESTLABELID_IDENTITY As Short = 1
	
	Const CHECKSUMSTATUS_NAME As String = "ChecksumStatus"
	Const CHECKSUMSTATUS_USG_PG As Integer = &HFF01
	Const CHECKSUMSTATUS_USG As Integer = &H6
	Const CHECKSUMSTATUS_RPT_TYPE As Short = 0
	Const CHECKSUMSTATUS_IDENTITY As Short = 1
	
	Const LABELIDSTATUS_NAME As String = "LabelIDStatus"
	Const LABELIDSTATUS_USG_PG As Integer = &HFF01
	Const LABELIDSTATUS_USG As Integer = &H7
	Const LABELIDSTATUS_RPT_TYPE As Short = 0
	Const LABELIDSTATUS_IDENTITY As Short = 1
	
	Const STATUSREQUEST_NAME As String = "StatusRequest"
	Const STATUSREQUEST_USG_PG As Integer = &HFF00
	Const STATUSREQUEST_USG As Integer = &HF
	Const STATUSREQUEST_RPT_TYPE As Short = 1
	Const STATUSREQUEST_IDENTITY As Short = 1
	
	Const ERASEREQUEST_NAME As String = "EraseRequest"
	Const ERASEREQUEST_USG_PG As Integer = &HFF00
	Const ERASEREQUEST_USG As Integer = &H10
	Const ERASEREQUEST_RPT_TYPE As Short = 1
	Const ERASEREQUEST_IDENTITY As Short = 1
	
	Const FIRMWAREUPGRADEREQUEST_NAME As String = "FirmwareUpgradeRequest"
	Const FIRMWAREUPGRADEREQUEST_USG_PG As Integer = &HFF00
	Const FIRMWAREUPGRADEREQUEST_USG As Integer = &H13
	Const FIRMWAREUPGRADEREQUEST_RPT_TYPE As Short = 1
	Const FIRMWAREUPGRADEREQUEST_IDENTITY As Short = 1
	
	''' <summary>
	''' Matches the 62 slots of ReceivedData_Array (0 to 61) and is the copy count used by
	''' ReadInputRptB.
	''' </summary>
	Const RECEIVEDDATA_REPORT_COUNT As Short = 62
	Const RECEIVEDDATA_NAME As String = "ReceivedData'"
	Const RECEIVEDDATA_USG_PG As Integer = &HFF00
	Const RECEIVEDDATA_USG As Integer = &H6
	Const RECEIVEDDATA_RPT_TYPE As Short = 0
	Const RECEIVEDDATA_IDENTITY As Short = 1
	
	''' <summary>
	''' Matches the 10 slots of SerialNumber_Array (0 to 9) and is the copy count used by
	''' ReadInputRptA.
	''' </summary>
	Const SERIALNUMBER_REPORT_COUNT As Short = 10
	Const SERIALNUMBER_NAME As String = "SerialNumber'"
	Const SERIALNUMBER_USG_PG As Integer = &HFF01
	Const SERIALNUMBER_USG As Integer = &H3
	Const SERIALNUMBER_RPT_TYPE As Short = 0
	Const SERIALNUMBER_IDENTITY As Short = 1
	
	Private mlClassDebugID As Integer
	
	Public Event OnReportArrival(ByRef Sender As Object, ByRef RptIndexInIntf As Integer, ByRef AllRptIndex As Integer)
	Public Event OnCloseHidInterface(ByRef Sender As Object, ByRef NumStillOpen As Integer, ByRef IntfName As String, ByRef AHidHandle As Integer)
	
	''' <summary>
	''' Set to True by BindVars and back to False by Shutdown.
	''' </summary>
	Private FIsStarted As Boolean
	''' <summary>
	''' Assigned only in BindVars. ReBind and every read or write go through this field, so BindVars
	''' has to run before any of them.
	''' </summary>
	Private HIDagent As AxHIDagentXControl1.AxHIDagentX
	''' <summary>
	''' Stays 0 until BindAllVars binds a var whose VarIdentity is not 3, and then takes that var's
	''' identity. UnboundVarCount and VariableCount treat identity 3 as belonging to every device.
	''' </summary>
	Private FDeviceIdentity As Integer
	'Revision number of reader firmware, stored as one numeral per nibble.
	Private m_nReaderVersion As Integer
	''' <summary>
	''' Holds the same objects as the F fields below, in the slot order set by
	''' Class_Initialize_Renamed. The bind, unbind and count loops all walk this table rather than
	''' the fields.
	''' </summary>
	Private Variable(NUM_OF_VARS) As TOneHidVar
	Private FNumBytes As New TOneHidVar
	Private FReceivedBlockID As New TOneHidVar
	Private FReceivedLabelID As New TOneHidVar
	Private FLabelChecksum As New TOneHidVar
	Private FReaderChecksum As New TOneHidVar
	Private FReceivedData As New TOneHidVar
	Private FRequestedLabelID As New TOneHidVar
	Private FRequestedBlockID As New TOneHidVar
	Private FLabelID As New TOneHidVar
	Private FSerialNumber As New TOneHidVar
	Private FNumBlocks As New TOneHidVar
	Private FStatusRequestLabelID As New TOneHidVar
    Private FChecksumStatus As New TOneHidVar
    Private FLabelIDStatus As New TOneHidVar
    Private FStatusRequest As New TOneHidVar
    Private FEraseRequest As New TOneHidVar
    Private FFirmwareUpgradeRequest As New TOneHidVar

    ''' <summary>
    ''' VarIndex values of the two array-valued fields, recorded by BindAllVars. They are passed to
    ''' SetCurrentVarNum before the array elements are copied out. They stay 0 if the field never
    ''' binds.
    ''' </summary>
    Private FReceivedData_Index As Integer
	Private FSerialNumber_Index As Integer
	''' <summary>
	''' Report indices on the agent, where -1 means not bound. They are set by BindAllReports and
	''' reset by UnBindRpt. While an index is -1, the matching read or write method does nothing and
	''' returns False.
	''' </summary>
	Private FInputRptA_Index As Integer
	Private FInputRptB_Index As Integer
	Private FOutputRptC_Index As Integer
	Private FOutputRptD_Index As Integer
	
	''' <summary>
	''' Filled in place by ReadInputRptA and ReadInputRptB. GetData hands out this same array
	''' object, so each new read overwrites what earlier callers hold.
	''' </summary>
	Public ReceivedData_Array(61) As Integer
	Public SerialNumber_Array(9) As Integer
	
	''' <summary>
	''' Creates each descriptor with report type, usage page, usage, identity 1 and name, then
	''' stores it in Variable. Every var therefore starts with identity 1, and FDeviceIdentity
	''' becomes 1 as soon as any of them binds.
	''' </summary>
	Private Sub Class_Initialize_Renamed()
		FIsStarted = False
		FDeviceIdentity = 0
		' All four report slots start unbound, so reads and writes return False until BindVars
		' finds a matching device.
		FInputRptA_Index = -1
		FInputRptB_Index = -1
		FOutputRptC_Index = -1
		FOutputRptD_Index = -1
		FNumBytes.DoCreate(NUMBYTES_RPT_TYPE, NUMBYTES_USG_PG, NUMBYTES_USG, NUMBYTES_IDENTITY, NUMBYTES_NAME)
		Variable(0) = FNumBytes
		FReceivedBlockID.DoCreate(RECEIVEDBLOCKID_RPT_TYPE, RECEIVEDBLOCKID_USG_PG, RECEIVEDBLOCKID_USG, RECEIVEDBLOCKID_IDENTITY, RECEIVEDBLOCKID_NAME)
		Variable(1) = FReceivedBlockID
		FReceivedLabelID.DoCreate(RECEIVEDLABELID_RPT_TYPE, RECEIVEDLABELID_USG_PG, RECEIVEDLABELID_USG, RECEIVEDLABELID_IDENTITY, RECEIVEDLABELID_NAME)
		Variable(2) = FReceivedLabelID
		FLabelChecksum.DoCreate(LABELCHECKSUM_RPT_TYPE, LABELCHECKSUM_USG_PG, LABELCHECKSUM_USG, LABELCHECKSUM_IDENTITY, LABELCHECKSUM_NAME)
		Variable(3) = FLabelChecksum
		FReaderChecksum.DoCreate(READERCHECKSUM_RPT_TYPE, READERCHECKSUM_USG_PG, READERCHECKSUM_USG, READERCHECKSUM_IDENTITY, READERCHECKSUM_NAME)
		Variable(4) = FReaderChecksum
		FReceivedData.DoCreate(RECEIVEDDATA_RPT_TYPE, RECEIVEDDATA_USG_PG, RECEIVEDDATA_USG, RECEIVEDDATA_IDENTITY, RECEIVEDDATA_NAME)
		Variable(5) = FReceivedData
		FRequestedLabelID.DoCreate(REQUESTEDLABELID_RPT_TYPE, REQUESTEDLABELID_USG_PG, REQUESTEDLABELID_USG, REQUESTEDLABELID_IDENTITY, REQUESTEDLABELID_NAME)
		Variable(6) = FRequestedLabelID
		FRequestedBlockID.DoCreate(REQUESTEDBLOCKID_RPT_TYPE, REQUESTEDBLOCKID_USG_PG, REQUESTEDBLOCKID_USG, REQUESTEDBLOCKID_IDENTITY, REQUESTEDBLOCKID_NAME)
		Variable(7) = FRequestedBlockID
		FLabelID.DoCreate(LABELID_RPT_TYPE, LABELID_USG_PG, LABELID_USG, LABELID_IDENTITY, LABELID_NAME)
		Variable(8) = FLabelID
		FSerialNumber.DoCreate(SERIALNUMBER_RPT_TYPE, SERIALNUMBER_USG_PG, SERIALNUMBER_USG, SERIALNUMBER_IDENTITY, SERIALNUMBER_NAME)
		Variable(9) = FSerialNumber
		FNumBlocks.DoCreate(NUMBLOCKS_RPT_TYPE, NUMBLOCKS_USG_PG, NUMBLOCKS_USG, NUMBLOCKS_IDENTITY, NUMBLOCKS_NAME)
		Variable(10) = FNumBlocks
		FStatusRequestLabelID.DoCreate(STATUSREQUESTLABELID_RPT_TYPE, STATUSREQUESTLABELID_USG_PG, STATUSREQUESTLABELID_USG, STATUSREQUESTLABELID_IDENTITY, STATUSREQUESTLABELID_NAME)
		Variable(11) = FStatusRequestLabelID
		FChecksumStatus.DoCreate(CHECKSUMSTATUS_RPT_TYPE, CHECKSUMSTATUS_USG_PG, CHECKSUMSTATUS_USG, CHECKSUMSTATUS_IDENTITY, CHECKSUMSTATUS_NAME)
		Variable(12) = FChecksumStatus
		FLabelIDStatus.DoCreate(LABELIDSTATUS_RPT_TYPE, LABELIDSTATUS_USG_PG, LABELIDSTATUS_USG, LABELIDSTATUS_IDENTITY, LABELIDSTATUS_NAME)
		Variable(13) = FLabelIDStatus
		FStatusRequest.DoCreate(STATUSREQUEST_RPT_TYPE, STATUSREQUEST_USG_PG, STATUSREQUEST_USG, STATUSREQUEST_IDENTITY, STATUSREQUEST_NAME)
		Variable(14) = FStatusRequest
		FEraseRequest.DoCreate(ERASEREQUEST_RPT_TYPE, ERASEREQUEST_USG_PG, ERASEREQUEST_USG, ERASEREQUEST_IDENTITY, ERASEREQUEST_NAME)
		Variable(15) = FEraseRequest
		FFirmwareUpgradeRequest.DoCreate(FIRMWAREUPGRADEREQUEST_RPT_TYPE, FIRMWAREUPGRADEREQUEST_USG_PG, FIRMWAREUPGRADEREQUEST_USG, FIRMWAREUPGRADEREQUEST_IDENTITY, FIRMWAREUPGRADEREQUEST_NAME)
		Variable(16) = FFirmwareUpgradeRequest
		' Gives each instance its own id, exposed read-only through ClassDebugID.
		mlClassDebugID = GetNextClassDebugID()
	End Sub
	
	Public Sub New()
		
		MyBase.New()
		Class_Initialize_Renamed()
	End Sub
	Private Sub Class_Terminate_Renamed()
		
	End Sub
	
	Public ReadOnly Property ClassDebugID() As Object
		Get
			ClassDebugID = mlClassDebugID
		End Get
	End Property
	
	
	''' <summary>
	''' Called when an interface closes. Only the vars whose HidHandle equals the closed handle are
	''' released. UnBindRpt runs before UnBind so that it still sees the report index and type the
	''' var was bound to.
	''' </summary>
	Public Sub HidClosed(ByRef Sender As Object, ByRef NumStillOpen As Integer, ByRef AName As String, ByRef AHidHandle As Integer)
		Dim i As Short
		Dim Var1 As TOneHidVar
		
		For i = 0 To NUM_OF_VARS - 1
			Var1 = Variable(i)
			If Var1.HidHandle = AHidHandle Then
				UnBindRpt(Var1)
				Var1.UnBind()
			End If
		Next 
	End Sub
	
	Public Sub HidRptArrived(ByRef Sender As Object, ByRef RptIndexInIntf As Integer, ByRef AllRptIndex As Integer)
		
	End Sub

	Private Sub TriggerReportArrivalEvent(ByRef RptIndexInIntf As Integer, ByRef AllRptIndex As Integer)
		RaiseEvent OnReportArrival(Me, RptIndexInIntf, AllRptIndex)
	End Sub
	
	Private Sub TriggerCloseHidInterfaceEvent(ByRef NumStillOpen As Integer, ByRef AName As String, ByRef HidHandle As Integer)
	End Sub
	
	''' <summary>
	''' Returns -1 when the selected interface is not the expected reader. Otherwise it returns the
	''' count of table entries left unbound by BindAllVars, so 0 means everything bound. Option
	''' Strict Off lets the Object argument be assigned to the typed control field without a cast.
	''' </summary>
	Public Function BindVars(ByRef AHIDagent As Object) As Integer
		FIsStarted = True
		HIDagent = AHIDagent
		' Always works on the most recently opened interface (count minus one). DeviceIsMatched
		' and all later binding read from that selection.
		HIDagent.SelectOpenedIntf(HIDagent.OpenedIntfCount() - 1)
		BindVars = -1
		If DeviceIsMatched Then
			BindVars = BindAllVars()
			BindAllReports()
            ' The firmware version is captured only when no var relevant to this device is left
            ' unbound. Otherwise m_nReaderVersion keeps its previous value, which is 0 on a fresh
            ' instance.
            If UnboundVarCount() = 0 Then
                m_nReaderVersion = HIDagent.CurrentIntf_Version
            End If
		End If
	End Function
	
	''' <summary>
	''' Releases every var and report slot, then binds again through the HIDagent field stored by
	''' BindVars. It does not repeat DeviceIsMatched, reset FDeviceIdentity or refresh the firmware
	''' version. It returns the unbound count in the same form as BindAllVars.
	''' </summary>
	Public Function ReBind(ByRef AHIDagent As Object) As Integer
		Dim i As Integer
		Dim Var1 As TOneHidVar
		
		For i = 0 To NUM_OF_VARS - 1
			Var1 = Variable(i)
			UnBindRpt(Var1)
			Var1.UnBind()
		Next 
		
		ReBind = BindAllVars()
		BindAllReports()
		BindEvents()
	End Function
	
	Public Sub BindEvents()
	End Sub
	
	Public Sub Shutdown()
		If FIsStarted Then
			FIsStarted = False
		End If
	End Sub

	''' <summary>
	''' Splits the stored version into four nibbles, most significant first. For example, &amp;H1203
	''' gives major 1, minor 2, build 0 and betaBuild 3. major is not masked, so it fits a Byte only
	''' while m_nReaderVersion is below &amp;H100000. Before a full bind all four outputs are 0.
	''' </summary>
	Public Sub GetDeviceVersion(ByRef major As Byte, ByRef minor As Byte, ByRef build As Byte, ByRef betaBuild As Byte)
		major = m_nReaderVersion >> 12
        minor = (m_nReaderVersion >> 8) And &HF
        build = (m_nReaderVersion >> 4) And &HF
        betaBuild = m_nReaderVersion And &HF
	End Sub

    Public Function GetDeviceStatus(ByRef labelID As Byte, ByRef inUse As Boolean, ByRef serialNumber As String, ByRef numBytes As Short, ByRef numBlocks As Byte, ByRef checkSumStatus As Boolean) As Boolean
        'This method gets the contact reader status information. For detailed information on each
        'parameter, refer to the Contact Reader Firmware Specification document.

        Dim readingSerialNumber As Boolean = Me.ReadInputRptA
        ' When reading report A fails, no ByRef argument is touched, so callers keep whatever
        ' values they passed in.
        If readingSerialNumber Then
            labelID = Me.LabelID.UnScaledValue
            ' Converted to Boolean implicitly under Option Strict Off, so a numeric zero gives
            ' False and anything else True.
            inUse = (LabelIDStatus.UnScaledValue)
            If inUse Then
                ' Only elements 3 to 8 of the ten serial-number values are used, each taken as one
                ' character code. For example, values 65, 66, 67, 49, 50, 51 give "ABC123".
                ' Elements 0 to 2 and 9 are ignored.
                serialNumber = ChrW(Me.SerialNumber_Array(3)) & _
                                ChrW(Me.SerialNumber_Array(4)) & _
                                ChrW(Me.SerialNumber_Array(5)) & _
                                ChrW(Me.SerialNumber_Array(6)) & _
                                ChrW(Me.SerialNumber_Array(7)) & _
                                ChrW(Me.SerialNumber_Array(8))

                numBytes = Me.NumBytes.UnScaledValue
                numBlocks = Me.NumBlocks.UnScaledValue
                checkSumStatus = Me.ChecksumStatus.UnScaledValue
            Else
                ' For a label that is not in use, the outputs are cleared rather than left as they
                ' were, so values from an earlier label never appear.
                serialNumber = ""
                numBytes = 0
                numBlocks = 0
                checkSumStatus = False
            End If
        End If
        Return readingSerialNumber
    End Function

    ''' <summary>
    ''' Selects report A, reads and unpacks it, then selects the serial-number var and copies its
    ''' ten values. The copy runs even when ReadAndUnpackRpt returns False, so SerialNumber_Array
    ''' should be trusted only when the result is True.
    ''' </summary>
    Public Function ReadInputRptA() As Boolean
        Dim Index As Integer
        Dim success As Boolean = False
        If Me.FInputRptA_Index >= 0 Then
            Me.HIDagent.SetCurrentRptNum(Me.FInputRptA_Index)
            success = Me.HIDagent.ReadAndUnpackRpt()
            Me.HIDagent.SetCurrentVarNum(Me.FSerialNumber_Index)
            For Index = 0 To SERIALNUMBER_REPORT_COUNT - 1
                Me.SerialNumber_Array(Index) = Me.HIDagent.GetCurrentVar_ValArray(Index)
            Next
        End If
        Return success
    End Function

	''' <summary>
	''' Reads report B and, on success, returns the label and block IDs, both checksums and the
	''' received data block. On failure the ByRef arguments are left unchanged.
	''' </summary>
	Public Function GetData(ByRef labelID As Byte, ByRef blockID As Byte, ByRef labelChecksum As Byte, ByRef readerchecksum As Byte, ByRef data() As Integer) As Boolean
		Dim readingData As Boolean = ReadInputRptB
		If readingData Then
			labelID = ReceivedLabelID.UnScaledValue
			blockID = ReceivedBlockID.UnScaledValue
			labelChecksum = Me.LabelChecksum.UnScaledValue
            readerchecksum = Me.ReaderChecksum.UnScaledValue
            ' Hands out a reference to the shared array, not a copy. The next ReadInputRptB
            ' changes the contents the caller holds.
            data = Me.ReceivedData_Array
		End If
		GetData = readingData
	End Function
	
    ''' <summary>
    ''' Same steps as ReadInputRptA but for report B, copying RECEIVEDDATA_REPORT_COUNT (62) values
    ''' from the received-data var. The copy also runs when the read fails.
    ''' </summary>
    Public Function ReadInputRptB() As Boolean
        Dim Index As Integer
        Dim success As Boolean = False
        If (FInputRptB_Index >= 0) Then
            Me.HIDagent.SetCurrentRptNum(Me.FInputRptB_Index)
            success = Me.HIDagent.ReadAndUnpackRpt
            Me.HIDagent.SetCurrentVarNum(Me.FReceivedData_Index)
            For Index = 0 To RECEIVEDDATA_REPORT_COUNT - 1
                Me.ReceivedData_Array(Index) = Me.HIDagent.GetCurrentVar_ValArray(Index)
            Next
        End If
        Return success
    End Function
	
	''' <summary>
	''' The two request vars are set before the send, so the pack step in WriteOutputRptC uses the
	''' new label and block. The result is False whenever report C is unbound.
	''' </summary>
	Public Function SendDataRequest(ByVal labelID As Byte, ByVal blockID As Byte) As Boolean
		RequestedLabelID.UnScaledValue = labelID
		RequestedBlockID.UnScaledValue = blockID
		SendDataRequest = WriteOutputRptC
	End Function
	
	''' <summary>
	''' Packs the current values of the output vars in report C and sends it. It returns False
	''' without touching the agent while FOutputRptC_Index is -1.
	''' </summary>
	Public Function WriteOutputRptC() As Boolean
		WriteOutputRptC = False
		If (FOutputRptC_Index >= 0) Then
			HIDagent.SetCurrentRptNum(FOutputRptC_Index)
			WriteOutputRptC = HIDagent.PackAndSendRpt()
		End If
	End Function

    ''' <summary>
    ''' Each Boolean becomes 0 or 1. The four report-D vars are then written in a fixed order
    ''' (erase, status, label ID, firmware upgrade) and read back. Only when all four hold their
    ''' values is report D sent. If any one fails, the method returns False without sending, and
    ''' fields written before it keep their new values.
    ''' </summary>
    Public Function SendStatusRequest(ByVal statusRequestValue As Boolean, ByVal labelId As Byte, ByVal eraseRequestValue As Boolean, ByVal fwUpgradeRequestValue As Boolean) As Boolean
        Dim eraseValue As Integer
        If (eraseRequestValue) Then
            eraseValue = 1
        Else
            eraseValue = 0
        End If

        Dim statusValue As Integer
        If statusRequestValue Then
            statusValue = 1
        Else
            statusValue = 0
        End If

        Dim fwUpgradeValue As Integer
        If (fwUpgradeRequestValue) Then
            fwUpgradeValue = 1
        Else
            fwUpgradeValue = 0
        End If

        Dim retryCounter As Integer = 0
        ' If the var already holds the value, the loop body never runs. Otherwise the counter
        ' reaches 5 after the fifth write and the method returns before that write is checked, so
        ' at most four writes are confirmed. The other three loops below behave the same way.
        Do Until Me.EraseRequest.UnScaledValue = eraseValue
            Me.EraseRequest.UnScaledValue = eraseValue
            retryCounter += 1
            If (retryCounter > 4) Then
                retryCounter = retryCounter
                Return False
            End If
        Loop

        retryCounter = 0
        Do Until Me.StatusRequest.UnScaledValue = statusValue
            Me.StatusRequest.UnScaledValue = statusValue
            retryCounter += 1
            If (retryCounter > 4) Then
                retryCounter = retryCounter
                Return False
            End If
        Loop

        retryCounter = 0
        Do Until Me.StatusRequestLabelID.UnScaledValue = labelId
            Me.StatusRequestLabelID.UnScaledValue = labelId
            retryCounter += 1
            If (retryCounter > 4) Then
                retryCounter = retryCounter
                Return False
            End If
        Loop

        retryCounter = 0
        Do Until Me.FirmwareUpgradeRequest.UnScaledValue = fwUpgradeValue
            Me.FirmwareUpgradeRequest.UnScaledValue = fwUpgradeValue
            retryCounter += 1
            If (retryCounter > 4) Then
                retryCounter = retryCounter
                Return False
            End If
        Loop

        Return Me.WriteOutputRptD
    End Function
	
	''' <summary>
	''' Same as WriteOutputRptC but for report D, which carries the status, erase, label and
	''' firmware-upgrade fields.
	''' </summary>
	Public Function WriteOutputRptD() As Boolean
		WriteOutputRptD = False
		If (FOutputRptD_Index >= 0) Then
			HIDagent.SetCurrentRptNum(FOutputRptD_Index)
			WriteOutputRptD = HIDagent.PackAndSendRpt
		End If
	End Function

    ''' <summary>
    ''' And does not short-circuit, so report B is read even when report A fails. The result is True
    ''' only when both reads succeed.
    ''' </summary>
    Public Function ReadAllReports() As Boolean
        Dim success As Boolean = True
        success = success And ReadInputRptA()
        success = success And ReadInputRptB()
        ReadAllReports = success
    End Function

    ''' <summary>
    ''' Both reports are always sent, because And evaluates both calls. The result is True only when
    ''' both sends succeed.
    ''' </summary>
    Public Function WriteAllReports() As Boolean
        Dim success As Boolean = True
        success = success And WriteOutputRptC()
        success = success And WriteOutputRptD()
        WriteAllReports = success
    End Function

    ''' <summary>
    ''' Starts from NUM_OF_VARS, which is 17, the table size. It subtracts
    ''' one for each var that is bound or belongs to another identity. With FDeviceIdentity 1 and 15
    ''' of 17 bound, the result is 2. While FDeviceIdentity is still 0, every identity-1 var counts
    ''' as foreign, so the result is 0 even with nothing bound.
    ''' </summary>
    Public Function UnboundVarCount() As Integer
        Dim i As Short
        UnboundVarCount = NUM_OF_VARS
        For i = 0 To NUM_OF_VARS - 1
            If Variable(i).IsBound Or ((Variable(i).VarIdentity <> FDeviceIdentity) And (Variable(i).VarIdentity <> 3)) Then UnboundVarCount = UnboundVarCount - 1
        Next
    End Function

	
	''' <summary>
	''' Counts the vars that apply to this device: 17 minus those whose identity is neither
	''' FDeviceIdentity nor 3. With all identities 1 and FDeviceIdentity 1, this gives 17.
	''' </summary>
	Public Function VariableCount() As Integer
		Dim i As Short
		VariableCount = NUM_OF_VARS
		For i = 0 To NUM_OF_VARS - 1
            If Variable(i).VarIdentity <> DeviceIdentity And Variable(i).VarIdentity <> 3 Then VariableCount = VariableCount - 1
		Next 
	End Function
	
	Private Function FindVar(ByRef AVarIndex As Integer) As TOneHidVar
		Dim i As Short
		Dim Var1 As TOneHidVar
		Dim Found As Boolean
		
		FindVar = Nothing
		i = 0
		Found = False
		Do 
			Var1 = Variable(i)
			If AVarIndex = Var1.VarIndex Then
				Found = True
				FindVar = Var1
			End If
			i = i + 1
		Loop Until (Found Or (i >= NUM_OF_VARS))
	End Function

    ''' <summary>
    ''' Each identity check runs only while its MATCH_ flag in PC_Consts is True, so only the vendor
    ''' and product IDs are checked. Any error from the agent calls jumps to JUMP. The function result then holds whatever
    ''' it had at that point, which is True if the vendor ID call itself failed.
    ''' </summary>
    Private Function DeviceIsMatched() As Boolean
        On Error GoTo JUMP
        DeviceIsMatched = True
        If DeviceIsMatched And MATCH_MY_VID Then DeviceIsMatched = (MY_VID = HIDagent.CurrentIntf_VID())
        If DeviceIsMatched And MATCH_MY_PID Then DeviceIsMatched = (MY_PID = HIDagent.CurrentIntf_PID())
        If DeviceIsMatched And MATCH_MY_MFR Then DeviceIsMatched = (MY_MFR = HIDagent.CurrentIntf_Mfr())
        If DeviceIsMatched And MATCH_MY_PROD Then DeviceIsMatched = (MY_PROD = HIDagent.CurrentIntf_Prod())
        If DeviceIsMatched And MATCH_MY_VER Then DeviceIsMatched = (MY_VER = HIDagent.CurrentIntf_Version())
        If DeviceIsMatched And MATCH_MY_SER Then DeviceIsMatched = (MY_SER = HIDagent.CurrentIntf_Serial())
        Exit Function

JUMP:
        Dim errorNumber As Integer = MyUnhandledError
        Dim errorDesc As String = "THIDReader:DeviceIsMatched Method"
        ' Error MyUnhandledError with the method name is passed on through modErrorHandling.RaiseError, like
        ' every property handler in this class.
        modErrorHandling.RaiseError((errorNumber), (errorDesc))
    End Function
	
	''' <summary>
	''' True when every var that applies to this device is unbound. For example, VariableCount 17
	''' and UnboundVarCount 17 give True, while one bound var makes it 17 against 16 and gives
	''' False.
	''' </summary>
	Public Function IsAllUnbound() As Boolean
		IsAllUnbound = VariableCount() = UnboundVarCount()
	End Function
	
	''' <summary>
	''' Scans the table from slot 0 and stops at the first var whose HidHandle equals the argument,
	''' or after all 17 (NUM_OF_VARS).
	''' </summary>
	Public Function HasHandle(ByRef AHidHandle As Integer) As Boolean
		Dim i As Short
		Dim Var1 As TOneHidVar
		
		HasHandle = False
		i = 0
		Do 
			Var1 = Variable(i)
			HasHandle = (Var1.HidHandle = AHidHandle)
			i = i + 1
		Loop Until (HasHandle Or (i >= NUM_OF_VARS))
	End Function
	
	''' <summary>
	''' Counts down from 17 (NUM_OF_VARS). An already-bound var counts as done without binding
	''' again, so repeated calls return the same count. The loop covers slots 0 to 16, the whole
	''' table.
	''' </summary>
	Private Function BindAllVars() As Integer
        Dim var1 As TOneHidVar
		Dim j As Short
        BindAllVars = NUM_OF_VARS
        For j = 0 To NUM_OF_VARS - 1
            var1 = Variable(j)
            If var1.IsBound Then
                BindAllVars = BindAllVars - 1
            Else
                If var1.Bind(HIDagent) Then
                    BindAllVars = BindAllVars - 1
                    ' The first successfully bound var that is not identity 3 fixes the device
                    ' identity. Later vars never change it, because the test requires
                    ' FDeviceIdentity to still be 0.
                    If ((FDeviceIdentity = 0) And (var1.VarIdentity <> 3)) Then FDeviceIdentity = var1.VarIdentity
                End If
            End If

            ' Page FF00 usage 6 input matches only ReceivedData in the table, and page FF01 usage
            ' 3 input below matches only SerialNumber. Each array index is therefore recorded from
            ' exactly one var, and only once that var is bound.
            If ((var1.UsagePage = RECEIVEDDATA_USG_PG) And (var1.IsBound) And (var1.Usage = RECEIVEDDATA_USG) And (var1.RptType = RECEIVEDDATA_RPT_TYPE)) Then
                Me.FReceivedData_Index = var1.VarIndex()
                If ((FDeviceIdentity = 0) And (var1.VarIdentity <> 3)) Then FDeviceIdentity = var1.VarIdentity
            End If

            If ((var1.UsagePage = SERIALNUMBER_USG_PG) And (var1.IsBound) And (var1.Usage = SERIALNUMBER_USG) And (var1.RptType = SERIALNUMBER_RPT_TYPE)) Then
                Me.FSerialNumber_Index = var1.VarIndex()
                If ((FDeviceIdentity = 0) And (var1.VarIdentity <> 3)) Then FDeviceIdentity = var1.VarIdentity
            End If
        Next
    End Function
	
	''' <summary>
	''' Takes one representative var per report and uses its report index: NumBytes for A,
	''' ReaderChecksum for B, RequestedBlockID for C and StatusRequestLabelID for D. GetDeviceStatus
	''' and GetData read the other fields after reading A or B, so those fields are expected to
	''' share these reports. A negative RptIndex leaves the stored slot unchanged.
	''' </summary>
	Private Sub BindAllReports()
		Dim RptIndex As Integer
		
		RptIndex = NumBytes.RptIndex
        If RptIndex >= 0 Then FInputRptA_Index = RptIndex
		
		RptIndex = ReaderChecksum.RptIndex
		If RptIndex >= 0 Then FInputRptB_Index = RptIndex
		
		RptIndex = RequestedBlockID.RptIndex
		If RptIndex >= 0 Then FOutputRptC_Index = RptIndex
		
        RptIndex = StatusRequestLabelID.RptIndex
        If RptIndex >= 0 Then FOutputRptD_Index = RptIndex
	End Sub
	
	''' <summary>
	''' Clears every report slot whose index equals the var's report index, so if A and B share an
	''' index, both are cleared. Report type 2 has no slot here, so nothing changes for it.
	''' </summary>
	Public Sub UnBindRpt(ByRef AVar As TOneHidVar)
		Dim RptIndex As Integer
		
		RptIndex = AVar.RptIndex
		
		Select Case AVar.RptType
			Case 0
				If FInputRptA_Index = RptIndex Then FInputRptA_Index = -1
				If FInputRptB_Index = RptIndex Then FInputRptB_Index = -1
			Case 1
				If FOutputRptC_Index = RptIndex Then FOutputRptC_Index = -1
				If FOutputRptD_Index = RptIndex Then FOutputRptD_Index = -1
			Case 2
		End Select
	End Sub
	
	Public ReadOnly Property DeviceIdentity() As Integer
		Get
			DeviceIdentity = FDeviceIdentity
		End Get
	End Property
	
	''' <summary>
	''' Every property below follows this pattern. Get returns the field and Set replaces it, and
	''' any error is passed on as MyUnhandledError through modErrorHandling.RaiseError. Set replaces
	''' only the F field and not its Variable slot. The binding loops keep using the old object, while
	''' methods that read through the property see the new one.
	''' </summary>
	Public Property NumBytes() As TOneHidVar
		Get
			On Error GoTo JUMP
			NumBytes = FNumBytes
			Exit Property
			
JUMP: 
			Dim errorNumber As Integer = MyUnhandledError
			Dim errorDesc As String = "THIDReader:NumBytes Property Get"
			modErrorHandling.RaiseError((errorNumber), (errorDesc))
		End Get
		Set(ByVal Value As TOneHidVar)
			On Error GoTo JUMP
			FNumBytes = Value
			Exit Property
			
JUMP: 
			Dim errorNumber As Integer = MyUnhandledError
			Dim errorDesc As String = "THIDReader:NumBytes Property Set"
			modErrorHandling.RaiseError((errorNumber), (errorDesc))
		End Set
	End Property
	
	Public Property ReceivedBlockID() As TOneHidVar
		Get
			On Error GoTo JUMP
			ReceivedBlockID = FReceivedBlockID
			Exit Property
			
JUMP: 
			Dim errorNumber As Integer = MyUnhandledError
			Dim errorDesc As String = "THIDReader:ReceivedBlockID Property Get"
			modErrorHandling.RaiseError((errorNumber), (errorDesc))
		End Get
		Set(ByVal Value As TOneHidVar)
			On Error GoTo JUMP
			FReceivedBlockID = Value
			Exit Property
			
JUMP: 
			Dim errorNumber As Integer = MyUnhandledError
			Dim errorDesc As String = "THIDReader:ReceivedBlockID Property Set"
			modErrorHandling.RaiseError((errorNumber), (errorDesc))
		End Set
	End Property
	
	Public Property ReceivedLabelID() As TOneHidVar
		Get
			On Error GoTo JUMP
			ReceivedLabelID = FReceivedLabelID
			Exit Property
			
JUMP: 
			Dim errorNumber As Integer = MyUnhandledError
			Dim errorDesc As String = "THIDReader:ReceivedLabelID Property Get"
			modErrorHandling.RaiseError((errorNumber), (errorDesc))
		End Get
		Set(ByVal Value As TOneHidVar)
			On Error GoTo JUMP
			FReceivedLabelID = Value
			Exit Property
			
JUMP: 
			Dim errorNumber As Integer = MyUnhandledError
			Dim errorDesc As String = "THIDReader:ReceivedLabelID Property Set"
			modErrorHandling.RaiseError((errorNumber), (errorDesc))
		End Set
	End Property
	
	Public Property LabelChecksum() As TOneHidVar
		Get
			On Error GoTo JUMP
			LabelChecksum = FLabelChecksum
			Exit Property
			
JUMP: 
			Dim errorNumber As Integer = MyUnhandledError
			Dim errorDesc As String = "THIDReader:LabelChecksum Property Get"
			modErrorHandling.RaiseError((errorNumber), (errorDesc))
		End Get
		Set(ByVal Value As TOneHidVar)
			On Error GoTo JUMP
			FLabelChecksum = Value
			Exit Property
			
JUMP: 
			Dim errorNumber As Integer = MyUnhandledError
			Dim errorDesc As String = "THIDReader:LabelChecksum Property Set"
			modErrorHandling.RaiseError((errorNumber), (errorDesc))
		End Set
	End Property
	
	Public Property ReaderChecksum() As TOneHidVar
		Get
			On Error GoTo JUMP
			ReaderChecksum = FReaderChecksum
			Exit Property
			
JUMP: 
			Dim errorNumber As Integer = MyUnhandledError
			Dim errorDesc As String = "THIDReader:ReaderChecksum Property Get"
			modErrorHandling.RaiseError((errorNumber), (errorDesc))
		End Get
		Set(ByVal Value As TOneHidVar)
			On Error GoTo JUMP
			FReaderChecksum = Value
			Exit Property
			
JUMP: 
			Dim errorNumber As Integer = MyUnhandledError
			Dim errorDesc As String = "THIDReader:ReaderChecksum Property Set"
			modErrorHandling.RaiseError((errorNumber), (errorDesc))
		End Set
	End Property
	
	Public Property RequestedLabelID() As TOneHidVar
		Get
			On Error GoTo JUMP
			RequestedLabelID = FRequestedLabelID
			Exit Property
			
JUMP: 
			Dim errorNumber As Integer = MyUnhandledError
			Dim errorDesc As String = "THIDReader:RequestedLabelID Property Get"
			modErrorHandling.RaiseError((errorNumber), (errorDesc))
		End Get
		Set(ByVal Value As TOneHidVar)
			On Error GoTo JUMP
			FRequestedLabelID = Value
			Exit Property
			
JUMP: 
			Dim errorNumber As Integer = MyUnhandledError
			Dim errorDesc As String = "THIDReader:RequestedLabelID Property Set"
			modErrorHandling.RaiseError((errorNumber), (errorDesc))
		End Set
	End Property
	
	Public Property RequestedBlockID() As TOneHidVar
		Get
			On Error GoTo JUMP
			RequestedBlockID = FRequestedBlockID
			Exit Property
			
JUMP: 
			Dim errorNumber As Integer = MyUnhandledError
			Dim errorDesc As String = "THIDReader:RequestedBlockID Property Get"
			modErrorHandling.RaiseError((errorNumber), (errorDesc))
		End Get
		Set(ByVal Value As TOneHidVar)
			On Error GoTo JUMP
			FRequestedBlockID = Value
			Exit Property
			
JUMP: 
			Dim errorNumber As Integer = MyUnhandledError
			Dim errorDesc As String = "THIDReader:RequestedBlockID Property Set"
			modErrorHandling.RaiseError((errorNumber), (errorDesc))
		End Set
	End Property
	
	''' <summary>
	''' Read by GetDeviceStatus after report A and returned as the label number.
	''' </summary>
	Public Property LabelID() As TOneHidVar
		Get
			On Error GoTo JUMP
			LabelID = FLabelID
			Exit Property
			
JUMP: 
			Dim errorNumber As Integer = MyUnhandledError
			Dim errorDesc As String = "THIDReader:LabelID Property Get"
			modErrorHandling.RaiseError((errorNumber), (errorDesc))
		End Get
		Set(ByVal Value As TOneHidVar)
			On Error GoTo JUMP
			FLabelID = Value
			Exit Property
			
JUMP: 
			Dim errorNumber As Integer = MyUnhandledError
			Dim errorDesc As String = "THIDReader:LabelID Property Set"
			modErrorHandling.RaiseError((errorNumber), (errorDesc))
		End Set
	End Property
	
	Public Property NumBlocks() As TOneHidVar
		Get
			On Error GoTo JUMP
			NumBlocks = FNumBlocks
			Exit Property
			
JUMP: 
			Dim errorNumber As Integer = MyUnhandledError
			Dim errorDesc As String = "THIDReader:NumBlocks Property Get"
			modErrorHandling.RaiseError((errorNumber), (errorDesc))
		End Get
		Set(ByVal Value As TOneHidVar)
			On Error GoTo JUMP
			FNumBlocks = Value
			Exit Property
			
JUMP: 
			Dim errorNumber As Integer = MyUnhandledError
			Dim errorDesc As String = "THIDReader:NumBlocks Property Set"
			modErrorHandling.RaiseError((errorNumber), (errorDesc))
		End Set
	End Property
	
	''' <summary>
	''' Its report index decides which report is D, and SendStatusRequest writes the label number
	''' here.
	''' </summary>
	Public Property StatusRequestLabelID() As TOneHidVar
		Get
			On Error GoTo JUMP
			StatusRequestLabelID = FStatusRequestLabelID
			Exit Property
			
JUMP: 
			Dim errorNumber As Integer = MyUnhandledError
			Dim errorDesc As String = "THIDReader:StatusRequestLabelID Property Get"
			modErrorHandling.RaiseError((errorNumber), (errorDesc))
		End Get
		Set(ByVal Value As TOneHidVar)
			On Error GoTo JUMP
			FStatusRequestLabelID = Value
			Exit Property
			
JUMP: 
			Dim errorNumber As Integer = MyUnhandledError
			Dim errorDesc As String = "THIDReader:StatusRequestLabelID Property Set"
			modErrorHandling.RaiseError((errorNumber), (errorDesc))
		End Set
	End Property
	
	Public Property ChecksumStatus() As TOneHidVar
		Get
			On Error GoTo JUMP
            ChecksumStatus = FChecksumStatus
			Exit Property
			
JUMP: 
			Dim errorNumber As Integer = MyUnhandledError
			Dim errorDesc As String = "THIDReader:ChecksumStatus Property Get"
			modErrorHandling.RaiseError((errorNumber), (errorDesc))
		End Get
		Set(ByVal Value As TOneHidVar)
			On Error GoTo JUMP
            FChecksumStatus = Value
			Exit Property
			
JUMP: 
			Dim errorNumber As Integer = MyUnhandledError
			Dim errorDesc As String = "THIDReader:ChecksumStatus Property Set"
			modErrorHandling.RaiseError((errorNumber), (errorDesc))
		End Set
    End Property

    ''' <summary>
    ''' Read by GetDeviceStatus to decide whether the serial number, counts and checksum status are
    ''' filled in or cleared.
    ''' </summary>
    Public Property LabelIDStatus() As TOneHidVar
        Get
            On Error GoTo JUMP
            LabelIDStatus = Me.FLabelIDStatus
            Exit Property

JUMP:
            Dim errorNumber As Integer = MyUnhandledError
            Dim errorDesc As String = "THIDReader:LabelIDStatus Property Get"
            modErrorHandling.RaiseError((errorNumber), (errorDesc))
        End Get
        Set(ByVal Value As TOneHidVar)
            On Error GoTo JUMP
            Me.FLabelIDStatus = Value
            Exit Property

JUMP:
            Dim errorNumber As Integer = MyUnhandledError
            Dim errorDesc As String = "THIDReader:LabelIDStatus Property Set"
            modErrorHandling.RaiseError((errorNumber), (errorDesc))
        End Set
    End Property

    Public Property StatusRequest() As TOneHidVar
        Get
            On Error GoTo JUMP
            StatusRequest = FStatusRequest
            Exit Property

JUMP:
            Dim errorNumber As Integer = MyUnhandledError
            Dim errorDesc As String = "THIDReader:StatusRequest Property Get"
            modErrorHandling.RaiseError((errorNumber), (errorDesc))
        End Get
        Set(ByVal Value As TOneHidVar)
            On Error GoTo JUMP
            FStatusRequest = Value
            Exit Property

JUMP:
            Dim errorNumber As Integer = MyUnhandledError
            Dim errorDesc As String = "THIDReader:StatusRequest Property Set"
            modErrorHandling.RaiseError((errorNumber), (errorDesc))
        End Set
    End Property

    ''' <summary>
    ''' Written and read back as 0 or 1 by SendStatusRequest before report D is sent.
    ''' </summary>
    Public Property EraseRequest() As TOneHidVar
        Get
            On Error GoTo JUMP
            EraseRequest = Me.FEraseRequest
            Exit Property

JUMP:
            Dim errorNumber As Integer = MyUnhandledError
            Dim errorDesc As String = "THIDReader:EraseRequest Property Get"
            modErrorHandling.RaiseError((errorNumber), (errorDesc))
        End Get
        Set(ByVal Value As TOneHidVar)
            On Error GoTo JUMP
            FEraseRequest = Value
            Exit Property

JUMP:
            Dim errorNumber As Integer = MyUnhandledError
            Dim errorDesc As String = "THIDReader:EraseRequest Property Set"
            modErrorHandling.RaiseError((errorNumber), (errorDesc))
        End Set
    End Property

    Public Property FirmwareUpgradeRequest() As TOneHidVar
        Get
            On Error GoTo JUMP
            FirmwareUpgradeRequest = Me.FFirmwareUpgradeRequest
            Exit Property

JUMP:
            Dim errorNumber As Integer = MyUnhandledError
            Dim errorDesc As String = "THIDReader:FirmwareUpgradeRequest Property Get"
            modErrorHandling.RaiseError((errorNumber), (errorDesc))
        End Get
        Set(ByVal Value As TOneHidVar)
            On Error GoTo JUMP
            Me.FFirmwareUpgradeRequest = Value
            Exit Property

JUMP:
            Dim errorNumber As Integer = MyUnhandledError
            Dim errorDesc As String = "THIDReader:FirmwareUpgradeRequest Property Set"
            modErrorHandling.RaiseError((errorNumber), (errorDesc))
        End Set
    End Property

    ''' <summary>
    ''' Index must be 0 to 61. Any other value throws an IndexOutOfRangeException, and the value
    ''' returned is whatever the last ReadInputRptB copied.
    ''' </summary>
    Public Function Get_ReceivedData(ByRef Index As Integer) As Integer
        Return ReceivedData_Array(Index)
    End Function

    ''' <summary>
    ''' Writes into the shared array. The next ReadInputRptB overwrites all 62 slots, including this
    ''' one.
    ''' </summary>
    Public Sub Set_ReceivedData(ByRef Index As Integer, ByRef NewValue As Integer)
        ReceivedData_Array(Index) = NewValue
    End Sub

    ''' <summary>
    ''' Index must be 0 to 9. GetDeviceStatus builds the serial string only from slots 3 to 8.
    ''' </summary>
    Public Function Get_SerialNumber(ByRef Index As Integer) As Integer
        Return SerialNumber_Array(Index)
    End Function

    ''' <summary>
    ''' The value lasts only until the next ReadInputRptA, which recopies all ten slots.
    ''' </summary>
    Public Sub Set_SerialNumber(ByRef Index As Integer, ByRef NewValue As Integer)
        SerialNumber_Array(Index) = NewValue
    End Sub
End Class
