''' <summary>
''' One alert limit, decoded from its register byte: bit 0 is flash LED, bit 1 cumulative, bit 2
''' over and bit 3 under. TagHeader builds two of these, bottom at index 0 and top at index 1, and
''' only IsTriggered changes after Initialize.
''' </summary>
Public Class TemperatureAlertLimit

    Private mIndex As Integer
    Private mName As String
    Private mLimit As Single
    Private mByte As Byte
    Private mFlashLed As Boolean
    Private mCumulativeAlert As Boolean
    Private mOverAlert As Boolean
    Private mUnderAlert As Boolean
    Private mTriggered As Boolean
    Private mDelayBeforeAlert As Integer

    Private mExcelColumnLimit As Integer
    Private mExcelColumnTimer As Integer

    Public Sub Initialize(ByVal Index As Integer, ByVal limit As Single, _
                                    ByVal register As Byte, ByVal AlertCountLimit As Integer, _
                                                     ByVal ExcelColumnLimit As Integer, _
                                                     ByVal ExcelColumnTimer As Integer)
        ' The delay is the count limit times five, so a count of 12 gives 60. The triggered flag
        ' starts False on every Initialize.
        mIndex = Index
        ' The stored name is the text "1" or "2".
        mName = (Index + 1).ToString 'Need to increment index for name output, otherwise starts at 0.
        mByte = register
        mLimit = limit
        mFlashLed = GetBitFlag(0, mByte)
        mCumulativeAlert = GetBitFlag(1, mByte)
        mOverAlert = GetBitFlag(2, mByte)
        mUnderAlert = GetBitFlag(3, mByte)
        mTriggered = False

        ' XLOG Set delay before alert
        mDelayBeforeAlert = AlertCountLimit * TimeCountMinutes


        mExcelColumnLimit = ExcelColumnLimit
        mExcelColumnTimer = ExcelColumnTimer

    End Sub

    Public ReadOnly Property Index() As Integer
        Get
            Return mIndex
        End Get
    End Property

    ''' <summary>
    ''' The property is typed Single, so the stored text "1" or "2" comes back as the number 1 or 2.
    ''' </summary>
    Public ReadOnly Property Name() As Single
        Get
            Return mName
        End Get
    End Property

    Public ReadOnly Property Limit() As Single
        Get
            Return mLimit
        End Get
    End Property

    Public ReadOnly Property DelayBeforeAlert() As Integer
        Get
            Return mDelayBeforeAlert
        End Get
    End Property

    Public Property ExcelColumnLimit() As Integer
        Get
            Return mExcelColumnLimit
        End Get
        Set(ByVal value As Integer)
            mExcelColumnLimit = value
        End Set
    End Property

    Public Property ExcelColumnTimer() As Integer
        Get
            Return mExcelColumnTimer
        End Get
        Set(ByVal value As Integer)
            mExcelColumnTimer = value
        End Set
    End Property


    Public Property IsTriggered() As Boolean
        Get
            Return mTriggered
        End Get
        Set(ByVal value As Boolean)
            mTriggered = value
        End Set
    End Property

    ''' <summary>
    ''' The position is masked to 0–7. For register 0x05, position 2 gives 0x05 &gt;&gt; 2 = 1, so
    ''' True, and position 1 gives 2 And 1 = 0, so False.
    ''' </summary>
    Public Shared Function GetBitFlag(ByVal position As Byte, ByVal register As Byte) As Boolean
        register = register >> (position And &H7)
        Dim testBit As Byte = register And 1

        If testBit = 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function IsOver() As Boolean
        Return mOverAlert
    End Function

    Public Function IsUnder() As Boolean
        Return mUnderAlert
    End Function

    ''' <summary>
    ''' A limit counts as defined only when the over or under bit is set. A register of 0x03 has
    ''' neither, so it is undefined.
    ''' </summary>
    Public Function IsDefined() As Boolean
        Return IsOver() Or IsUnder()
    End Function

    Public Function IsCumulative() As Boolean
        Return mCumulativeAlert
    End Function

End Class
