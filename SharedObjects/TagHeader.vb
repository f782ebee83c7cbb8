''' <summary>
''' Holds one parsed label header. Initialize copies raw block bytes into mRawHeader and reads the
''' firmware version bytes. It then runs ParseCommonHeaderFields and ParseNewHeaderLayout, which
''' read fields at fixed byte offsets, and finally VerifyHeader, which picks checks by version.
''' Initialize must run before any getter, parse or verify method, because all of them read
''' mRawHeader and the version fields it fills.
''' </summary>
Public Class TagHeader

    ''' <summary>
    ''' Current time of the data logger at time of download
    ''' </summary>
    ''' <remarks></remarks>
    Private mDateStamp As DateTime

    ''' <summary>
    ''' The Activation Stamp as defined for TagHeaderV2.
    ''' To extract the activation stamp in seconds, multiply this number by (1<<5).
    ''' ie Activation Datestamp = mActivationStamp << 5.
    ''' </summary>
    ''' <remarks>Unused on Label FW prior to 1.9</remarks>
    Private mActivationStamp As UInt32

    ''' <summary>
    ''' Number of Seconds between Sensor Reading
    ''' </summary>
    ''' <remarks></remarks>
    Private mSecondsInterval As Byte

    ''' <remarks>Unused on Label FW prior to 1.9</remarks>
    Private mActivationStampExt As Byte

    ''' <remarks>Unused on Label FW prior to 1.9</remarks>
    Private mMaxLifeAcc As Single

    ''' <remarks>Unused on Label FW prior to 1.9</remarks>
    Private mCoefA As Single

    ''' <remarks>Unused on Label FW prior to 1.9</remarks>
    Private mCoefB As Single

    ''' <remarks>Unused on Label FW prior to 1.9</remarks>
    Private mCoefC As Single

    ''' <remarks>Unused on Label FW prior to 1.9</remarks>
    Private mWaitB4Alert As Byte


    ''' <remarks>Unused on Label FW prior to 1.9</remarks>
    Private mWaitB4AlertCountdown As Integer

    ''' <summary>
    ''' Scaled from byte 27 by one tenth, so a stored 25 becomes 2.5.
    ''' </summary>
    Private mVariationLimit As Single
    Private mMaxTimeBetweenWrite As Byte

    ''' <summary>
    ''' XLOG FIX - Obsolete in Quick Start
    ''' </summary>
    ''' <remarks>Unused on Label FW prior to 1.9</remarks>
    Private mNextAddressLocation As Short


    ''' <summary>
    ''' Read as a little-endian Int16 from bytes 39–40. It must equal the tagSize given to
    ''' ParseCommonHeaderFields, and it is the upper bound for the next-address checks.
    ''' </summary>
    Private mSizeOfEEPROM As Short
    ''' <summary>
    ''' Int16 from bytes 48–49. Parsing fails unless it equals the expected header size of 100 or
    ''' 128.
    ''' </summary>
    Private mSizeOfHeader As Short
    ''' <summary>
    ''' Six characters taken from bytes 41–46, one character per byte, with no trimming.
    ''' </summary>
    Private mSerialNumber As String

    ''' <summary>
    ''' Part number from bytes 50–55. Customer number from bytes 56–59. GetLabelProductNumber joins
    ''' the two.
    ''' </summary>
    Private mPartNumber As String
    Private mCustomerNumber As String


    ' XLOG: resetCount  1 byte
    ' Introduced in Quick Start to calculate the number of times the label is opened
    ' This label will be used for the consecutive mode
    Private mLabelResets As Byte


    ''' <remarks>Unused on Label FW prior to 1.9</remarks>
    Private mTemperatureOffset As Single

    ''' <remarks></remarks>
    Private mAlertFlagRegister As Byte

    ''' <summary>
    ''' Number of temperature statistics per measurement
    ''' </summary>
    ''' <remarks></remarks>
    Private mNumberTempSamples As Byte

    ' New Header Layout Fields

    ''' <summary>
    ''' Farenheit Top Alert Limit
    ''' </summary>
    ''' <remarks></remarks>
    Private mTempAlertLimitTop As Single


    ''' <remarks>Unused on Label FW prior to 1.9</remarks>
    Private mAlertRegTop As Byte

    ''' <remarks>Unused on Label FW prior to 1.9</remarks>
    Private mAlertCountLimitTop As Short


    ''' <summary>
    ''' Signed Int16 from bytes 70–71. The bottom count below comes from bytes 72–73.
    ''' </summary>
    Private mTopAlertCount As Short

    ' bottom flash limit
    ''' <summary>
    ''' Fahrenheit Bottom Alert Limit
    ''' </summary>
    ''' <remarks></remarks>
    Private mTempAlertLimitBottom As Single


    ''' <remarks>Unused on Label FW prior to 1.9</remarks>
    Private mAlertRegBottom As Byte

    ''' <remarks>Unused on Label FW prior to 1.9</remarks>
    Private mAlertCountLimitBottom As Short

    Private mBottomAlertCount As Short

    ''' <summary>
    ''' Length of LED flash in seconds
    ''' </summary>
    ''' <remarks></remarks>
    Private mPeriod1FlashInterval As Byte

    ''' <summary>
    ''' Length of LED flash in seconds
    ''' </summary>
    ''' <remarks></remarks>
    Private mPeriod2FlashInterval As Byte

    ''' <summary>
    ''' Length of Period 1 in seconds
    ''' </summary>
    ''' <remarks></remarks>
    Private mPeriod1Count As Short

    ''' <summary>
    ''' Single byte read from offset 76.
    ''' </summary>
    Private mMiddleLEDConf As Byte

    ''' <remarks>Unused on Label FW prior to 1.9</remarks>
    Private mElapsedTime As Short

    Private mRunningChecksum As Byte

    ''' <remarks>Unused on Label FW prior to 1.9</remarks>
    Private mCurrentPacket As Byte

    ''' <remarks>Unused on Label FW prior to 1.9</remarks>
    Private mCurrentChecksumAddress As Short

    Private mTempAlertLimitCelsiusTop As Single
    Private mTempAlertLimitCelsiusBottom As Single

    ''' <summary>
    ''' Equivalent to ReaderData.HARDCODED_LABELFW_MAJOR_VERSION_ADDR
    ''' </summary>
    Private Const cAddressLabelFWMajorVersionAddress As Integer = 63

    ''' <summary>
    ''' Sits one byte below the major version. Initialize shifts both offsets by two when the reader
    ''' checksum is invalid, so it then reads bytes 65 and 64.
    ''' </summary>
    Private Const cAddressLabelFWMinorVersionAddress As Integer = 62

    ''' <summary>
    ''' The complete header (without checksums)
    ''' </summary>
    ''' <remarks></remarks>
    Private mRawHeader() As Byte

    ''' <summary>
    ''' Together with mLabelFWMinorVersion, it decides which fields are parsed, whether byte 9
    ''' extends the activation stamp, and which checks VerifyHeader runs.
    ''' </summary>
    Private mLabelFWMajorVersion As Byte

    Private mLabelFWMinorVersion As Byte

    ''' <summary>
    ''' Upper bound 1 gives two entries. Index 0 is the bottom limit and index 1 the top limit. Both
    ''' stay Nothing until ParseNewHeaderLayout fills them.
    ''' </summary>
    Public AlertLimits(1) As TemperatureAlertLimit

    ''' <summary>
    ''' Set to True at the start of Initialize and then AND-ed with every parse and verify result,
    ''' so a single False stays False until the next Initialize.
    ''' </summary>
    Private mHeaderValid As Boolean


#Region "Parsing Sections"

    ''' <summary>
    ''' Loads the header from the first n bytes of the input buffer
    ''' </summary>
    ''' <param name="checksumEnabled"></param>
    ''' <param name="numBytes">Number of bytes available to copy from dataBlocks</param>
    ''' <param name="dataBlocks"></param>
    ''' <returns>False if an error occurred reading data</returns>
    ''' <remarks>
    ''' To account for the shipping config, we need to know the Label FW version number, which is contained in
    ''' the header. So we parse just the first 100 bytes of the EEPROM, and then later parse the rest.
    ''' </remarks>
    Public Function Initialize(ByVal checksumEnabled As Boolean, ByVal numBytes As Integer, _
                               ByVal dataBlocks As ReaderData.RawBlock(), ByVal tempScale As String, _
                               ByVal readerChecksumInvalid As Boolean) As Boolean

        ' Write position in mRawHeader. The loop never changes it itself, so it ends only when
        ' CopyDataWithoutChecksum advances it to the buffer length or when a copy fails.
        Dim byteIndex As Integer = 0

        Dim headerSize As Integer
        Dim rawIndex As Integer = 0
        Dim successfulCopy As Boolean

        Dim versionAddressBytesToSkip As Integer


        ' Headers are only to 100 bytes, except when QuickTemp does a
        ' multiple device header parse, they grow to 128 bytes.
        mHeaderValid = True

        ' A checksummed read yields the 128-byte layout and a plain read the 100-byte layout. This
        ' value is also the header size that ParseCommonHeaderFields expects.
        If checksumEnabled Then
            headerSize = PC_Consts.VersionTwoHeaderSizeConst
        Else
            headerSize = PC_Consts.VersionOneHeaderSizeConst
        End If

        ' ReDim takes an upper bound, so the buffer holds headerSize + 1 bytes, for example 101
        ' for a 100-byte header. The bytes start at zero.
        ReDim mRawHeader(headerSize)

        successfulCopy = True
        ' VB's And evaluates both operands. The loop moves to the next block each pass until the
        ' buffer is full or a copy fails.
        While byteIndex < mRawHeader.Length And successfulCopy
            ' Sometimes BlockIndex+1 doesn't have a block
            ' This is because the label cuts off and only logged the first block
            ' The default action is to just deal with Block 0
            If Not IsNothing(dataBlocks(rawIndex)) Then
                successfulCopy = dataBlocks(rawIndex).CopyDataWithoutChecksum(byteIndex, _
                                                                                 mRawHeader, _
                                                                                 checksumEnabled)
            Else
                ' A missing block only ends the copy. successfulCopy is not part of the return
                ' value, so parsing goes on with the bytes copied so far and zeros after them.
                successfulCopy = False
            End If
            rawIndex += 1
        End While

        versionAddressBytesToSkip = 0

        ' With the shift of two, the major version is read from byte 65 and the minor from byte 64
        ' instead of 63 and 62.
        If readerChecksumInvalid Then
            ' There's possibly garbage at the beginning of mRawHeader, so the data
            ' we need may be offset...
            versionAddressBytesToSkip = 2
        End If

        mLabelFWMajorVersion = mRawHeader(cAddressLabelFWMajorVersionAddress + versionAddressBytesToSkip)
        mLabelFWMinorVersion = mRawHeader(cAddressLabelFWMinorVersionAddress + versionAddressBytesToSkip)

        ' If the version number is unreasonable we need to log/report...
        If Not ((mLabelFWMajorVersion = 1 And mLabelFWMinorVersion >= 8) Or _
                (mLabelFWMajorVersion = 3 And mLabelFWMinorVersion >= 0) Or _
                (mLabelFWMajorVersion = 4 And mLabelFWMinorVersion >= 0) Or _
                (mLabelFWMajorVersion = 5 And mLabelFWMinorVersion >= 0)) Then
            Globals.msgDebug("bad version = " & mLabelFWMajorVersion.ToString() & "." & mLabelFWMinorVersion.ToString())
        End If


        ' VB's And does not short-circuit, so both parse methods always run, even after an earlier
        ' failure.
        mHeaderValid = mHeaderValid And ParseCommonHeaderFields(headerSize, numBytes, tempScale)

        mHeaderValid = mHeaderValid And ParseNewHeaderLayout(headerSize, numBytes, tempScale)

        ' VerifyHeader always runs and folds its own checks into mHeaderValid. The result is
        ' therefore the combined outcome of copying, parsing and verifying.
        Return (mHeaderValid And VerifyHeader(tempScale))
    End Function

    ''' <param name="headerSize">Expected Header size</param>
    ''' <param name="tagSize">Expected Tag Size</param>
    ''' <returns></returns>
    Public Function ParseCommonHeaderFields(ByVal headerSize As Integer, ByVal tagSize As Integer, _
                                            ByVal tempScale As String) As Boolean


        ' Bytes 0–5 hold year offset, month, day, hour, minute and second. An out-of-range value,
        ' such as month 0 or 255, leaves the stamp at Nothing, which IsDateStampCorrupt reports.
        mDateStamp = GetDateFromByteArray(0)


        ' Moves stamps inside the fixed window back one hour. A stamp equal to the lower bound is
        ' not moved, but one equal to the upper bound is.
        If ((mDateStamp > New DateTime(2008, 3, 30, 1, 0, 0)) And (mDateStamp <= New DateTime(2008, 7, 1, 6, 0, 0))) Then
            mDateStamp = mDateStamp.AddHours(-1)
        End If

        ' Unsigned little-endian value from bytes 6–7.
        mActivationStamp = GetUInt16FromByteArray(6)

        ' From firmware 4.16 and on any 5.x, byte 9 supplies bits 16–23. For example, bytes 6–7 =
        ' 0x34, 0x12 and byte 9 = 0x02 give 0x021234 = 135732. Byte 9 is also the first byte of
        ' the Single read into mMaxLifeAcc.
        If ((mLabelFWMajorVersion = 4 And mLabelFWMinorVersion >= 16) Or _
            mLabelFWMajorVersion >= 5) Then 'label fw 4+ only

            mActivationStampExt = GetByteFromByteArray(9)
            mActivationStamp += (CUInt(mActivationStampExt) << 16)
        End If

        mSecondsInterval = GetByteFromByteArray(8)
        ' BitConverter reads four bytes in the machine's byte order, so the Single values occupy
        ' 9–12, 13–16, 17–20 and 21–24.
        mMaxLifeAcc = BitConverter.ToSingle(mRawHeader, 9)
        mCoefA = BitConverter.ToSingle(mRawHeader, 13)
        mCoefB = BitConverter.ToSingle(mRawHeader, 17)
        mCoefC = BitConverter.ToSingle(mRawHeader, 21)

        mWaitB4Alert = GetByteFromByteArray(25)
        ' The countdown starts at the full wait count taken from byte 25.
        mWaitB4AlertCountdown = mWaitB4Alert


        mVariationLimit = CSng(GetByteFromByteArray(27) / 10)
        mMaxTimeBetweenWrite = GetByteFromByteArray(36)

        ' Signed Int16 from bytes 37–38, so stored values of 0x8000 or more read as negative.
        ' IsNextAddressCorrupt compares absolute values.
        mNextAddressLocation = GetInt16FromByteArray(37)

        mSizeOfEEPROM = GetInt16FromByteArray(39)
        ' Returning here leaves the serial, part and customer numbers unset. VerifyHeaderRev15
        ' then swaps in a time-based serial placeholder.
        If GetSizeOfEEProm() <> tagSize Then
            Return False
        End If

        ' Every byte becomes a character, zero bytes included, so the serial is six characters
        ' long once this line runs. The empty-serial check in VerifyHeaderRev15 therefore only
        ' fires when parsing returned before this point.
        mSerialNumber = ChrW(GetByteFromByteArray(41))
        mSerialNumber &= ChrW(GetByteFromByteArray(42))
        mSerialNumber &= ChrW(GetByteFromByteArray(43))
        mSerialNumber &= ChrW(GetByteFromByteArray(44))
        mSerialNumber &= ChrW(GetByteFromByteArray(45))
        mSerialNumber &= ChrW(GetByteFromByteArray(46))

        mSizeOfHeader = GetInt16FromByteArray(48)
        ' A mismatch, for example a stored 100 when a checksummed 128-byte read was done, ends
        ' parsing before the part and customer numbers are read.
        If GetHeaderSize() <> headerSize Then
            Return False
        End If

        mPartNumber = ChrW(GetByteFromByteArray(50))
        mPartNumber &= ChrW(GetByteFromByteArray(51))
        mPartNumber &= ChrW(GetByteFromByteArray(52))
        mPartNumber &= ChrW(GetByteFromByteArray(53))
        mPartNumber &= ChrW(GetByteFromByteArray(54))
        mPartNumber &= ChrW(GetByteFromByteArray(55))


        mCustomerNumber = ChrW(GetByteFromByteArray(56))
        mCustomerNumber &= ChrW(GetByteFromByteArray(57))
        mCustomerNumber &= ChrW(GetByteFromByteArray(58))
        mCustomerNumber &= ChrW(GetByteFromByteArray(59))

        mLabelResets = GetByteFromByteArray(60)

        ' The raw byte is stored unscaled, so the offset is a whole number from 0 to 255.
        mTemperatureOffset = GetByteFromByteArray(61)

        ' Only 1.x firmware with minor version 6 or higher fills these fields. On 3.x, 4.x and 5.x
        ' they keep their earlier values, which are zero on a new object.
        If (mLabelFWMajorVersion = 1 And mLabelFWMinorVersion >= 6) Then
            mAlertFlagRegister = GetByteFromByteArray(64)
            mNumberTempSamples = GetByteFromByteArray(65)
        End If

        Return True
    End Function

    ''' <param name="headerSize">Expected Header size</param>
    ''' <param name="tagSize">Expected Tag Size</param>
    ''' <returns></returns>
    Public Function ParseNewHeaderLayout(ByVal headerSize As Integer, ByVal tagSize As Integer, _
                                         ByVal tempScale As String) As Boolean

        ' This flag is never changed, so the method always returns True.
        Dim isDateStampCorrect As Boolean = True

        ' Signed Int16 values in tenths. Bytes 0x2C, 0x01 give 300, which becomes 30.0. Bytes
        ' 0x9C, 0xFF give -100, which becomes -10.0.
        mTempAlertLimitTop = CSng(GetInt16FromByteArray(28) / 10)
        mTempAlertLimitBottom = CSng(GetInt16FromByteArray(30) / 10)

        mTempAlertLimitCelsiusTop = mTempAlertLimitTop
        mTempAlertLimitCelsiusBottom = mTempAlertLimitBottom


        ' Register bytes whose low four bits TemperatureAlertLimit decodes into flash, cumulative,
        ' over and under flags.
        mAlertRegTop = GetByteFromByteArray(32)
        mAlertRegBottom = GetByteFromByteArray(33)

        mAlertCountLimitTop = GetInt16FromByteArray(34)
        ' The bottom count limit is stored at bytes 68–69, far from the top one at 34–35. Byte 68
        ' is also in the reserved range that VerifyUnusedHeaderRev15 scans.
        mAlertCountLimitBottom = GetInt16FromByteArray(68)

        ' Fresh objects replace any earlier entries. Bottom gets Excel columns 2 and 4, top gets 3
        ' and 5. Each delay becomes its count limit times five.
        AlertLimits(0) = New TemperatureAlertLimit
        AlertLimits(1) = New TemperatureAlertLimit
        AlertLimits(0).Initialize(0, mTempAlertLimitBottom, mAlertRegBottom, mAlertCountLimitBottom, 2, 4)
        AlertLimits(1).Initialize(1, mTempAlertLimitTop, mAlertRegTop, mAlertCountLimitTop, 3, 5)


        ' The period 1 flash value is at byte 47 and the period 2 value at byte 66.
        mPeriod1FlashInterval = GetByteFromByteArray(47)
        mPeriod2FlashInterval = GetByteFromByteArray(66)

        mTopAlertCount = GetInt16FromByteArray(70)
        mBottomAlertCount = GetInt16FromByteArray(72)
        mPeriod1Count = GetInt16FromByteArray(74)
        mMiddleLEDConf = GetByteFromByteArray(76)
        mElapsedTime = GetInt16FromByteArray(77)

        Return isDateStampCorrect

    End Function

#End Region

    ' Bad thing to check against activation stamp... lots of X0's

    Public Function IsHeaderValid() As Boolean
        Return Me.mHeaderValid
    End Function

    ''' <remarks>This method is called before further parsing occurs.</remarks>
    Public Function VerifyHeader(ByVal tempScale As String) As Boolean

        ' Rough checks of NextAddress and Serial Number are done
        GetNextAddress(True)

        ' Rev19 delegates to Rev18, then to Rev16, and finally to Rev15, so every branch runs the
        ' Rev15 checks. Those checks, VerifyUnusedHeaderRev18 and VerifyUnusedHeaderRev40 all
        ' return True. Only VerifyUnusedHeaderRev19, reached for 1.9+ and 3.x, can clear
        ' mHeaderValid here.
        If mLabelFWMajorVersion = 1 And mLabelFWMinorVersion = 8 Then
            mHeaderValid = mHeaderValid And VerifyHeaderRev18(tempScale)
            mHeaderValid = mHeaderValid And VerifyUnusedHeaderRev18()
        ElseIf mLabelFWMajorVersion = 1 And mLabelFWMinorVersion >= 9 Then
            mHeaderValid = mHeaderValid And VerifyHeaderRev19(tempScale)
            mHeaderValid = mHeaderValid And VerifyUnusedHeaderRev19()
        ElseIf mLabelFWMajorVersion = 3 And mLabelFWMinorVersion >= 0 Then
            mHeaderValid = mHeaderValid And VerifyHeaderRev19(tempScale)
            mHeaderValid = mHeaderValid And VerifyUnusedHeaderRev19()
        ElseIf mLabelFWMajorVersion = 4 And mLabelFWMinorVersion >= 0 Then
            mHeaderValid = mHeaderValid And VerifyHeaderRev19(tempScale)
            mHeaderValid = mHeaderValid And VerifyUnusedHeaderRev40()
        ElseIf mLabelFWMajorVersion = 5 And mLabelFWMinorVersion >= 0 Then
            mHeaderValid = mHeaderValid And VerifyHeaderRev19(tempScale)
            mHeaderValid = mHeaderValid And VerifyUnusedHeaderRev40()
        Else

            ' Reached for versions outside the table, such as 1.7 or 2.x. The header is logged and
            ' then checked with the 4.x rules.
            Dim szError As String = "TagHeader::VerifyHeader - Unknown Label Major Version Number - " & _
                                    Me.GetLabelFWVersionString()
            Globals.msgLog(szError)

            ' As a last ditch visual effort to view this data point, try to process for 4.0
            mHeaderValid = mHeaderValid And VerifyHeaderRev19(tempScale)
            mHeaderValid = mHeaderValid And VerifyUnusedHeaderRev40()

            If mHeaderValid = False Then
                szError = "TagHeader::VerifyHeader - Unable to validate header.  Label Ver:" & _
                           Me.GetLabelFWVersionString()
                ' The user-facing message is built from a resource format string that gets the
                ' version text.
                Globals.msgError(String.Format(My.Resources.UpdatedLabelFirmwareMessage, Me.GetLabelFWVersionString()))
            End If
        End If

        If mHeaderValid = False Then
            ' Writes at Verbose level, so whether it shows depends on the application's log
            ' configuration.
            My.Application.Log.WriteEntry("TagHeader::VerifyHeader - Label Ver:" & _
                Me.GetLabelFWVersionString(), TraceEventType.Verbose)
        End If

        Return mHeaderValid
    End Function

    ''' <summary>
    ''' Reuses the Rev15 reserved-byte scan.
    ''' </summary>
    Public Function VerifyUnusedHeaderRev10() As Boolean
        Return VerifyUnusedHeaderRev15()
    End Function

    ''' <summary>
    ''' Checks header size (100 or 128), EEPROM size (4096 or 8192), the date stamp, the next
    ''' address and the serial. Each failure is logged, but the method still returns True.
    ''' </summary>
    Public Function VerifyHeaderRev15(ByVal tempScale As String) As Boolean
        Dim valid As Boolean = True
        Dim i As Integer

        If GetHeaderSize() <> PC_Consts.VersionOneHeaderSizeConst And GetHeaderSize() <> PC_Consts.VersionTwoHeaderSizeConst Then
            My.Application.Log.WriteEntry("VerifyHeaderRev15: Invalid Header Size: " & GetHeaderSize(), TraceEventType.Error)
            valid = False
        End If

        If GetSizeOfEEProm() <> 4096 And GetSizeOfEEProm() <> 8192 Then
            My.Application.Log.WriteEntry("VerifyHeaderRev15: Invalid EEPROM Size: " & GetSizeOfEEProm(), TraceEventType.Error)
            valid = False
        End If

        ' Logs bytes 0–6 joined with no separators, so the values run together in the log.
        If IsDateStampCorrupt() Then
            Dim str As String
            str = " "
            For i = 0 To 6
                str = str & mRawHeader(i)
            Next
            My.Application.Log.WriteEntry("VerifyHeaderRev15: Invalid Data Stamp: " & str, TraceEventType.Error)
            valid = False
        End If

        ' A bad next address only logs and shows an error. It does not affect the result.
        If IsNextAddressCorrupt() Then
            My.Application.Log.WriteEntry("VerifyHeaderRev15: Invalid NextAddr: " & GetNextAddress(), TraceEventType.Error)
            Globals.msgError("There is a problem with the data header, but will attempt to use the data for " & Me.mSerialNumber)
        End If

        If (mSerialNumber = Nothing) Or (String.IsNullOrEmpty(mSerialNumber)) Then
            ' The placeholder serial is built from the current hour, minute and second through a
            ' resource format string.
            mSerialNumber = String.Format(My.Resources.InvalidSerialNumberReplacement, System.DateTime.Now.Hour, System.DateTime.Now.Minute, System.DateTime.Now.Second)
            My.Application.Log.WriteEntry("VerifyHeaderRev15: Invalid SerialNumber", TraceEventType.Error)
            valid = False
        End If

        ' A failed check shows only as a debug message. The method returns True either way.
        If Not valid Then
            Globals.msgDebug("VerifyHeaderRev15 failed for " & Me.mSerialNumber)
            Return True
        End If
        Return valid
    End Function

    ''' <summary>
    ''' Bytes 68–99 are expected to be 0xFF, except 90 and 95. Failures are logged but the result is
    ''' always True.
    ''' </summary>
    Public Function VerifyUnusedHeaderRev15() As Boolean
        Dim i As Integer
        Dim valid As Boolean = True


        For i = 68 To 99

            ' Exclude Alert Count Limits as register read at runtime
            If mRawHeader(i) <> &HFF And Not (i = 90 Or i = 95) Then
                My.Application.Log.WriteEntry("VerifyUnusedHeaderRev15: Reserved(" & i & ") = " & mRawHeader(i), TraceEventType.Error)
                valid = False
            End If

        Next
        If Not valid Then
            Globals.msgDebug("VerifyUnusedHeaderRev15 failed for " & Me.mSerialNumber)
            Return True
        End If
        Return valid
    End Function

    ''' <summary>
    ''' Shares the Rev15 checks.
    ''' </summary>
    Public Function VerifyHeaderRev16(ByVal tempScale As String) As Boolean
        Return VerifyHeaderRev15(tempScale)
    End Function


    ''' <remarks>FICTITIOUS LABEL FW - Does Not Exist</remarks>
    Public Function VerifyUnusedHeaderRev16() As Boolean
        Dim i As Integer
        Dim valid As Boolean = True


        ' Since the Elapsed Time is only a byte, the value could get larger than 255.  This is
        ' "OK" as long as it happens; making elapsed time end out of bounds of the reserved register.
        For i = 69 To 99

            ' Excluding alert limit counts that are read at runtime.
            If mRawHeader(i) <> &HFF And Not (i = 90 Or i = 95) Then
                My.Application.Log.WriteEntry("VerifyUnusedHeaderRev16: Reserved(" & i & ") = " & mRawHeader(i), TraceEventType.Error)
                valid = False
            End If

        Next

        ' Unlike the Rev15 and Rev18 scans, this one returns False when a reserved byte in 69–99
        ' is not 0xFF.
        Return valid
    End Function

    ''' <summary>
    ''' Shares the Rev15 checks through Rev16.
    ''' </summary>
    Public Function VerifyHeaderRev18(ByVal tempScale As String) As Boolean
        Return VerifyHeaderRev16(tempScale)
    End Function

    ''' <summary>
    ''' Scans bytes 79–99, skipping 90 and 95. Mismatches are logged and reported, but it still
    ''' returns True.
    ''' </summary>
    Public Function VerifyUnusedHeaderRev18() As Boolean
        Dim i As Integer
        Dim valid As Boolean = True


        ' Since the Elapsed Time is only a byte, the value could get larger than 255.  This is
        ' "OK" as long as it happens; making elapsed time end out of bounds of the reserved register.
        For i = 79 To 99

            ' Excluding alert limit counts that are read at runtime.
            If mRawHeader(i) <> &HFF And Not (i = 90 Or i = 95) Then
                My.Application.Log.WriteEntry("VerifyUnusedHeaderRev18: Reserved(" & i & ") = " & mRawHeader(i), TraceEventType.Error)
                valid = False
            End If

        Next
        If valid = False Then
            Globals.msgDebug("VerifyUnusedHeaderRev18 failed for " & Me.mSerialNumber & " Version=" & Me.mLabelFWMajorVersion.ToString & "." & Me.mLabelFWMinorVersion.ToString)
            Return True
        End If
        Return valid
    End Function

    ''' <param name="tempScale">Temperature scale to use</param>
    Public Function VerifyHeaderRev19(ByVal tempScale As String) As Boolean
        ' Ends up in VerifyHeaderRev15, which always returns True.
        Return VerifyHeaderRev18(tempScale)
    End Function

    ''' <summary>
    ''' Every byte from 81 to 95 must be 0xFF, with no exceptions. A single mismatch returns False,
    ''' which makes this the check that can mark 1.9+ and 3.x headers invalid.
    ''' </summary>
    Public Function VerifyUnusedHeaderRev19() As Boolean
        Dim i As Integer
        Dim valid As Boolean = True


        ' Since the Elapsed Time is only a byte, the value could get larger than 255.  This is
        ' "OK" as long as it happens; making elapsed time end out of bounds of the reserved register.
        For i = 81 To 95
            If mRawHeader(i) <> &HFF Then
                Globals.msgDebug("VerifyUnusedHeaderRev19: Reserved(" & i & ") = " & mRawHeader(i))
                valid = False
            End If
        Next

        Return valid
    End Function

    ''' <summary>
    ''' Performs no checks, so 4.x and 5.x reserved bytes are never examined.
    ''' </summary>
    Public Function VerifyUnusedHeaderRev40() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Returns the internal array itself, including its extra trailing byte. A caller that writes
    ''' into it changes this header's bytes.
    ''' </summary>
    Public Function GetRawBuffer() As Byte()

        Return Me.mRawHeader

    End Function

#Region "Getters"

    ''' <summary>
    ''' True only while mDateStamp still holds the default DateTime value, which is the state before
    ''' parsing has set it.
    ''' </summary>
    Public Function IsDateStampCorrupt() As Boolean

        If (Me.mDateStamp = Nothing) Then
            Return True
        End If

        Return False

    End Function
    ''' <summary>
    ''' Returns the parsed stamp, or a fixed UTC fallback date while the stamp is still the default
    ''' value.
    ''' </summary>
    Public Function GetDateStamp() As System.DateTime
        ' usually, data stamp is not corrupted
        ' 1st time a label is used the data stamp is corrupted
        ' Nothing indicates a value that's not been assigned
        If System.DateTime.Compare(mDateStamp, Nothing) <> 0 Then
            Return mDateStamp
        End If

        ' We need to set data stamp to something, if this is invalid.
        ' So make up that date here (origianlly) LONG JOHN SILVERS DAY
        Dim longJohnSilversDay As New DateTime(1955, 7, 4, 12, 1, 0, DateTimeKind.Utc)
        Return longJohnSilversDay

    End Function

    Public Function GetActivationStamp() As System.UInt32
        Return mActivationStamp
    End Function

    Public Function GetSecondsInterval() As Byte
        Return Me.mSecondsInterval
    End Function

    Public Function GetMaxLife() As Single
        Return mMaxLifeAcc
    End Function

    Public Function GetCoefA() As Single
        Return mCoefA
    End Function

    Public Function GetCoefB() As Single
        Return mCoefB
    End Function

    Public Function GetCoefC() As Single
        Return mCoefC
    End Function

    ''' <remarks>The number number of Temperature samples to skip before alert feature is turned on. Default=60</remarks>
    Public Function GetWaitB4Alert() As Byte
        Return mWaitB4Alert
    End Function

    ''' <summary>
    ''' Each wait step counts as five minutes, so a stored 60 gives 300.
    ''' </summary>
    Public Function GetWaitB4AlertMinutes() As Integer
        ' When setting up the wait before alert time - minimum interval becomes 5.
        Return mWaitB4Alert * TimeCountMinutes
    End Function

    Public Function GetConsecutiveEvents() As Byte
        ' Always throws, so callers must not use it.
        Throw New System.Exception("TagHeader:GetConsecutiveEvents is Obsolete")
    End Function

    Public Function GetVariationLimit() As Single
        Return Me.mVariationLimit
    End Function

    Public Function GetMaxTimeBetweenWrite() As Integer
        Return mMaxTimeBetweenWrite
    End Function

    ''' <summary>
    ''' The address counts as corrupt when it lies past the EEPROM size or before the header end.
    ''' With header 100 and size 8192, an address of 50 is corrupt and 8192 is not. The values are
    ''' widened first, so a stored -32768 gives 32768.
    ''' </summary>
    Public Function IsNextAddressCorrupt() As Boolean
        Dim nextAddressBounded As Integer
        Dim sizeOfEEPROMBounded As Integer
        Dim headerBounded As Integer

        nextAddressBounded = Math.Abs(CInt(mNextAddressLocation))
        sizeOfEEPROMBounded = Math.Abs(CInt(mSizeOfEEPROM))
        headerBounded = Math.Abs(CInt(mSizeOfHeader))

        If ((nextAddressBounded > sizeOfEEPROMBounded) Or (nextAddressBounded < headerBounded)) Then
            Return True
        End If
        Return False

    End Function

    Public Function GetNextAddress() As Integer
        Return GetNextAddress(False)
    End Function

    ''' <summary>
    ''' For a corrupt address, returns the EEPROM size and logs only when shouldLog is True. The 1.6
    ''' adjustment applies to firmware 1.6 and later: 1.8 and 3.2 with 4096/4096 both return 4094.
    ''' </summary>
    Public Function GetNextAddress(ByVal shouldLog As Boolean) As Integer
        Dim address As Integer = mNextAddressLocation
        Dim eepromSize As Integer = mSizeOfEEPROM

        If IsNextAddressCorrupt() Then
            ' Help our Support/Dev engineers with a small log they can read if bench log is off.
            If (shouldLog) Then
                My.Application.Log.WriteEntry("TagHeader::GetNextAddress - Invalid NextAddr:" & address)
            End If

            ' XLOG This is a temp fix for getNextPtr not fixed
            ' Not sure - should we check on first data too
            Return eepromSize
        End If

        ' XLOG Assume that the begining of EEPROM is not corrupted
        If ((GetLabelFWMajorVersion() > 1 Or (GetLabelFWMajorVersion() = 1 And GetLabelFWMinorVersion() >= 6)) And (address = eepromSize)) Then
            ' XLOG 15023 - Log Temperatures - label FW 1.6+ data logger stops recording 2 bytes earlier than previous version
            My.Application.Log.WriteEntry("TagHeader::GetNextAddress - full label, subtracting two from nextAddress per label fw 1.6 workaround", TraceEventType.Verbose)
            address = address - 2
        End If

        Return address
    End Function

    Public Function GetSizeOfEEProm() As Integer
        Return Me.mSizeOfEEPROM
    End Function

    Public Function GetSerialNumber() As String
        Return Me.mSerialNumber
    End Function

    Public Function GetHeaderSize() As Integer
        Return mSizeOfHeader
    End Function

    Public Function GetPartNumber() As String
        Return mPartNumber
    End Function

    ''' <summary>
    ''' Joins part and customer numbers and puts a dash after the fifth character. Part "ABCDEF"
    ''' with customer "1234" gives "ABCDE-F1234".
    ''' </summary>
    Public Function GetLabelProductNumber() As String
        Dim NewProductNumber As String
        NewProductNumber = mPartNumber & mCustomerNumber

        NewProductNumber = Mid(NewProductNumber, 1, 5) & "-" & Mid(NewProductNumber, 6, 99)
        Return NewProductNumber
    End Function

    Public Function GetCustomerNumber() As String
        Return mCustomerNumber
    End Function

    Public Function GetLabelFWMajorVersion() As Integer
        Return mLabelFWMajorVersion
    End Function

    Public Function GetLabelFWMinorVersion() As Integer
        Return mLabelFWMinorVersion
    End Function


    ''' <summary>
    ''' Joins the two bytes with a dot, for example "1.9".
    ''' </summary>
    Public Function GetLabelFWVersionString() As String
        Return mLabelFWMajorVersion & "." & mLabelFWMinorVersion
    End Function


    Public Function GetAlertFlagRegister() As Byte
        Return Me.mAlertFlagRegister
    End Function

    Public Function GetNumberTempSamples() As Byte
        Return Me.mNumberTempSamples
    End Function

#End Region

    ''' <returns>Date formed from six bytes starting at index. If
    ''' any bytes have the whacky hex value 0xAA Then the function returns
    ''' Nothing unintialized datetime. The bytes are assumed to be time
    ''' measurements since mardi gras 2000.</returns>
    Private Function GetDateFromByteArray(ByVal index As Integer) As System.DateTime

        ' Str puts a space before a non-negative number, for example " 8", so the joined text
        ' starts with a space. Split then yields an empty first element, and the first MoveNext
        ' lands on it, which is why two calls are needed to reach the year.
        Dim strDate As String

        strDate = Str(GetByteFromByteArray(index))
        strDate += Str(GetByteFromByteArray(index + 1))
        strDate += Str(GetByteFromByteArray(index + 2))
        strDate += Str(GetByteFromByteArray(index + 3))
        strDate += Str(GetByteFromByteArray(index + 4))
        strDate += Str(GetByteFromByteArray(index + 5))
        Dim strDateArray() As String = strDate.Split(" ")
        Dim dateParts As System.Collections.IEnumerator = strDateArray.GetEnumerator
        dateParts.MoveNext()
        dateParts.MoveNext()
        Dim iYear As Integer = CInt(Val(dateParts.Current))
        ' The stored year is an offset added to 2000.
        iYear += 2000
        ' We read month next because it lets the convert
        ' from day of the year to (month, day of month)
        ' be more efficient
        dateParts.MoveNext()
        Dim iMonth As Integer = CInt(Val(dateParts.Current))
        ' Read day of month
        dateParts.MoveNext()
        Dim iDay As Integer = CInt(Val(dateParts.Current))
        ' Read Hour
        dateParts.MoveNext()
        Dim iHour As Integer = CInt(Val(dateParts.Current))
        ' Read Minute
        dateParts.MoveNext()
        Dim iMinute As Integer = CInt(Val(dateParts.Current))
        ' Read Second
        dateParts.MoveNext()
        Dim iSecond As Integer = CInt(Val(dateParts.Current))
        Try
            Return New System.DateTime(iYear, iMonth, iDay, iHour, iMinute, iSecond, System.DateTimeKind.Utc)
        Catch ex As ArgumentOutOfRangeException
            ' An erased or out-of-range stamp, as on a label's first use, is left uninitialized.
            Return Nothing
        End Try

    End Function


    ''' <summary>
    ''' Return the byte at the at position index. Then increment index for
    ''' the next call.
    ''' </summary>
    Private Function GetByteFromByteArray(ByVal Index As Integer) As Byte
        ' Index is passed ByVal, so the increment below has no effect on the caller. Each caller
        ' passes an absolute offset, and an out-of-range offset throws IndexOutOfRangeException.
        Dim MyByte As Byte

        MyByte = mRawHeader(Index)
        Index += 1

        ' No need to check bounds - we'll just throw an error if index is out of bounds...

        Return MyByte
    End Function

    ''' <summary>
    ''' Little-endian: the byte at Index + 1 is the high byte. A high byte of 0x80 or more gives a
    ''' negative result, so 0x9C, 0xFF becomes -100.
    ''' </summary>
    Private Function GetInt16FromByteArray(ByVal Index As Integer) As Short
        Dim Int16Value As Int16

        Int16Value = mRawHeader(Index + 1)
        Int16Value = Int16Value << 8

        Int16Value = Int16Value Or mRawHeader(Index)

        Index += 2
        Return Int16Value

    End Function

    ''' <summary>
    ''' Same byte order, but unsigned, so 0x9C, 0xFF becomes 65436.
    ''' </summary>
    Private Function GetUInt16FromByteArray(ByVal Index As Integer) As UInt16
        Dim UInt16Value As UInt16

        UInt16Value = mRawHeader(Index + 1)
        UInt16Value = UInt16Value << 8
        UInt16Value = UInt16Value Or mRawHeader(Index)

        Index += 2
        Return UInt16Value

    End Function


    ''' <remarks>Consolidated from Tag1x and Tag3x classes. 1.4 uses this function.</remarks>
    Private Function GetFloat32FromByteArray(ByVal Index As Integer) As Single
        Dim exponent As Integer
        Dim mantissaBits As Int32
        Dim mantissa As Single
        Dim sign As Byte
        Dim temp As Single

        exponent = mRawHeader(Index) - 127

        sign = mRawHeader(Index + 1) And &H80
        mantissaBits = mRawHeader(Index + 1) And &H7F

        mantissaBits <<= 8
        mantissaBits = mantissaBits Or mRawHeader(Index + 2)

        mantissaBits <<= 8
        mantissaBits = mantissaBits Or mRawHeader(Index + 3)

        mantissa = mantissaBits / 8388608.0

        mantissa += 1
        temp = mantissa * Math.Pow(2, exponent)

        If sign <> 0 Then
            temp = temp * -1
        End If

        GetFloat32FromByteArray = temp
        Index += 4
    End Function

    ''' <summary>
    ''' Compares the raw fields directly, without the corrupt-address fallback or the 1.6 adjustment
    ''' done in GetNextAddress.
    ''' </summary>
    Public Function IsFull() As Boolean
        Dim Value As Boolean

        Value = (mNextAddressLocation = mSizeOfEEPROM)

        Return Value

    End Function

End Class
