Imports System.Math
Public Class TagData

    ''' <summary>
    ''' Item is sized to the label's data-point count. MaxItemIndex is the next free slot while
    ''' parsing and becomes the last used index when ParseData finishes.
    ''' </summary>
    Public Class HardData
        Public MaxItemIndex As Integer = 0
        Public Item() As HardDataItem

        Public Sub New(ByVal MaxItems As Integer)
            MyBase.New()
            ReDim Item((MaxItems - 1))
        End Sub
    End Class
    ''' <summary>
    ''' One packed reading: Temperature held for Count five-minute intervals, starting at StartTime.
    ''' </summary>
    Public Class HardDataItem
        Public Count As Integer
        Public Temperature As Single
        Public StartTime As DateTime
        Public PQIPercent As Single
    End Class

    'We get the temperateures recorded in the Hard data

    'These will be used to create the hard data 
    Public mCurrentDate As DateTime
    Private mProgramDate As DateTime
    Private mStartDate As DateTime
    Private mTemperatureScale As String

    ''' <summary>
    ''' Supplies the alert limits, TTI coefficients, serial number and the maximum count per write.
    ''' </summary>
    Public mHeader As TagHeader

    'get these from Header
    Private mMaxLifeACC As Single
    ''' <summary>
    ''' Starts at 1 and falls as CalculateTTI subtracts each increment. It is stored as PQIPercent.
    ''' </summary>
    Private mLifeRemainingACC As Single
    Private mCoefA As Single
    Private mCoefB As Single
    Private mCoefC As Single
    Private mHardData As HardData
    Private mDataValid As Boolean

    ''' <summary>
    ''' Reads two bytes per data point, starting at the label's first data index, unpacks them and
    ''' appends the valid points. mCurrentDate gives each point its start time and then moves on by
    ''' count times 5 minutes.
    ''' </summary>
    Public Sub ParseData(ByRef label As ReaderData.LabelInfo, ByVal bIncludePQI As Boolean)
        Dim count As Byte
        Dim tempLowByte As Byte
        Dim tempHighByte As Byte
        Dim index As Integer = label.GetFirstDataPointIndex()
        Dim numberOfDataPoints As Integer = label.GetNumberOfDataPoints()
        Dim temp As Single

        If label.mReaderChecksumInvalid Then
            'if the reader checksum was invalid, the index could be off by 4
            index += 4
        End If

        'Convert 12 bit data to integers
        For i As Integer = 1 To numberOfDataPoints
            tempLowByte = label.GetByte(index) 'The label already checks the checksum when reading the tag info
            tempHighByte = label.GetByte(index + 1)
            index += 2 'moved to next data point
            ' A last point made of two 255 bytes is treated as unwritten and dropped.
            If i = numberOfDataPoints And tempLowByte = 255 And tempHighByte = 255 Then
                msgDebug(mHeader.GetSerialNumber.ToString & " Cannot use last datapoint.  Number of points=" & numberOfDataPoints.ToString)
                Exit For
            End If

            ParseCountAndTemperature(tempLowByte, tempHighByte, count, temp)

            'Check range on byte values
            If count > 0 And count <= mHeader.GetMaxTimeBetweenWrite Then
                temp = temp / 10
                For interval As Integer = 1 To count
                    CalculateTTI(temp)
                Next
                AddHardDataPoint(count, temp, mCurrentDate, bIncludePQI)
            ElseIf count <> 0 AndAlso count > mHeader.GetMaxTimeBetweenWrite Then
                msgLog("TagData::ParseData - Invalid Count:" & count & " maxTime:" & mHeader.GetMaxTimeBetweenWrite)
                mDataValid = False
            End If
            'Look for end of ram fill
            If label.mReaderChecksumInvalid AndAlso index Mod PC_Consts.RawBlockSizeConst = PC_Consts.BlockSizeConst Then
                index += 2
            End If

            ' Advances even for points that were not added, so later timestamps stay aligned with
            ' the recorded intervals.
            mCurrentDate = mCurrentDate.AddMinutes(count * TimeCountMinutes)

        Next
        ' Reads two more slots only to log any data found there. Nothing is added.
        For i As Integer = numberOfDataPoints + 1 To numberOfDataPoints + 2
            'Search for more data
            tempLowByte = label.GetByte(index)  'The label already checks the checksum when reading the tag info
            tempHighByte = label.GetByte(index + 1)
            ParseCountAndTemperature(tempLowByte, tempHighByte, count, temp)
            temp = temp / 10

            If tempLowByte <> 255 Or tempHighByte <> 255 Then msgDebug(String.Format("Found data after last datapoint in Label {4}.  Points={0} i={1} lowByte={2} highByte={3} count={5}, temperature={6} Celsius", numberOfDataPoints, i, tempLowByte, tempHighByte, mHeader.GetSerialNumber, count, temp))

            index += 2
            'Look for end of ram fill
            If label.mReaderChecksumInvalid AndAlso index Mod PC_Consts.RawBlockSizeConst = PC_Consts.BlockSizeConst Then
                index += 2
            End If

        Next
        ' AddHardDataPoint leaves MaxItemIndex one past the last item. This makes it the last
        ' index, or -1 when no point was added.
        mHardData.MaxItemIndex -= 1

        If mDataValid = False Then
            msgError(String.Format(My.Resources.ErrorParsingMessage, mHeader.GetSerialNumber) & Environment.NewLine & Environment.NewLine & My.Resources.IfTheProblemPersists)
        End If

    End Sub

    ''' <summary>
    ''' The start date is the header date stamp, plus 8 minutes per activation stamp, plus the
    ''' seconds interval times 15 (firmware major version 3 or lower) or times 20. Example:
    ''' activation stamp 3 and interval 2 on version 3 add 24 minutes and 30 seconds. Returns the
    ''' validity flag after parsing.
    ''' </summary>
    Public Function Initialize(ByVal checksumEnabled As Boolean, ByVal numBytes As Integer, ByRef label As ReaderData.LabelInfo, ByVal headerParm As TagHeader, ByVal scale As String, ByVal bIncludePQI As Boolean) As Boolean

        mTemperatureScale = scale
        mHeader = headerParm
        mDataValid = True

        mCoefA = mHeader.GetCoefA()
        mCoefB = mHeader.GetCoefB()
        mCoefC = mHeader.GetCoefC()
        mMaxLifeACC = 0.0F
        mLifeRemainingACC = 1.0F

        mHardData = New HardData(label.GetNumberOfDataPoints())
        mCurrentDate = mHeader.GetDateStamp()
        mProgramDate = mCurrentDate

        'do this first because when we initialize the softdata the date interval requires the activation time.
        mCurrentDate = mCurrentDate.AddMinutes(mHeader.GetActivationStamp() * ActivationStampMinutesIntervallength)
        mCurrentDate = mCurrentDate.AddSeconds(mHeader.GetSecondsInterval * If(mHeader.GetLabelFWMajorVersion <= 3, ActivationStampSecondsIntervalLength30AndEarlier, ActivationStampSecondsIntervalLength40AndLater))

        mStartDate = mCurrentDate

        ParseData(label, bIncludePQI)

        Return mDataValid

    End Function

    Public Function IsDataValid() As Boolean
        Return mDataValid
    End Function

    Public Function GetHardData() As HardData
        Return mHardData
    End Function

    Public Function GetStartDate() As DateTime
        Return mStartDate
    End Function

    Public Function GetMaxLifeACC() As Single
        Return mMaxLifeACC
    End Function

    Public Function GetLifeRemainingACC() As Single
        Return mLifeRemainingACC
    End Function

    ''' <summary>
    ''' The low nibble of the first byte is the count. The high nibble plus the second byte form a
    ''' signed 12-bit temperature in tenths.
    ''' </summary>
    Public Sub ParseCountAndTemperature(ByVal firstDataByte As Byte, ByVal secondDataByte As Byte, ByRef count As Byte, ByRef temperature As Single)
        Dim temperatureMSB As Byte  '  Temperature most    significant byte
        Dim temperatureValue As Short

        'Times 5 minutes for each parseCount
        count = firstDataByte And &HF 'First set of 4 bits
        temperatureMSB = firstDataByte >> 4 'Right Shift 4 bits

        'The two bytes produces one value
        'example:    0000 0011  0000 0001
        '           Temp    1          Count    3
        '
        '           0011 0000 0001 0000
        '                 0    015 = F = -1 and convert to decimal
        '                      =                 -1    0F = -16

        temperatureValue = secondDataByte
        ' Moving the byte into the high half of a Short and shifting back by 4 sign-extends it.
        ' Example: bytes F2 and FF give count 2; FF becomes -256, then -16, and OR with F gives
        ' -1, so ParseData stores -0.1.
        temperatureValue = temperatureValue << 8
        temperatureValue = temperatureValue >> 4
        temperatureValue = temperatureValue Or temperatureMSB
        temperature = temperatureValue

    End Sub

    Public Function ttiEnabled() As Boolean
        ' TTI is off only when all three coefficients are zero.
        ttiEnabled = Not Equals(mCoefA, 0.0F) Or Not Equals(mCoefB, 0.0F) Or Not Equals(mCoefC, 0.0F)
    End Function

    Public Sub CalculateTTI(ByVal temperature As Single)
        Dim y As Single

        ' ParseData divided by 10, so this restores the raw tenths that the coefficients apply to.
        temperature = temperature * 10 'change to 10ths - scale
        y = mCoefA * (temperature * temperature) + (mCoefB * temperature) + mCoefC

        If ttiEnabled() Then
            ' Adds y until the total reaches 1; after that each call holds it at 1 and remaining
            ' life at 0. ParseData runs this once per five-minute interval of each packed item.
            If mMaxLifeACC < 1.0F Then
                mMaxLifeACC += y
                mLifeRemainingACC -= y
            Else
                mMaxLifeACC = 1.0F
                mLifeRemainingACC = 0.0F
            End If

        End If 'If ttiEnabled()

    End Sub

    ''' <summary>
    ''' Writes into the next free slot. The array has one slot per label data point, so at most that
    ''' many points fit.
    ''' </summary>
    Public Sub AddHardDataPoint(ByVal count As Integer, ByVal temperature As Single, ByVal StartTime As DateTime, ByVal bIncludePQI As Boolean)

        mHardData.Item(mHardData.MaxItemIndex) = New HardDataItem
        With mHardData.Item(mHardData.MaxItemIndex)
            .Count = count
            .StartTime = StartTime
            .Temperature = temperature
            ' Uses remaining life after CalculateTTI has run for this point, because ParseData
            ' calls it first. Without PQI the field stays 0.
            If bIncludePQI Then .PQIPercent = mLifeRemainingACC
        End With
        mHardData.MaxItemIndex += 1

    End Sub

End Class
