Public Class StatsClass

    ''' <summary>
    ''' Filled by MakeSoftData. Calc throws if it is still Nothing, so MakeSoftData must run first.
    ''' </summary>
    Public SoftData As SoftDataClass
    ''' <summary>
    ''' Index of the last item inside the wait-before-alert period. Calc sets it to -1 and leaves it
    ''' there if no item passes the wait.
    ''' </summary>
    Public iSoftCoolDownEnd As Integer
    ''' <summary>
    ''' Filled only through CheckEndOfExcursion and not emptied by Calc.
    ''' </summary>
    Public Excursions As New Collection
    ''' <summary>
    ''' Calc starts the minimum at 999 and the maximum at -999, so these values remain when no
    ''' reading is counted.
    ''' </summary>
    Public MinTemperature As Single
    Public MaxTemperature As Single
    Public AvgTemperature As Single
    Public StdDev As Single
    Private mktVal As Single
    Public TimeTotal As Long 'Minutes
    ''' <summary>
    ''' Two slots, indexed like the label's two alert limits. Each adds 5 minutes per reading
    ''' outside that limit.
    ''' </summary>
    Public TotalTimeOutsideLimit(1) As Long
    Public DegreeMinutes(1) As Single

    ''' <summary>
    ''' Counts only excursions whose IsAlert was set, meaning they reached the limit's delay before
    ''' alerting.
    ''' </summary>
    Public ReadOnly Property NumberOfAlerts() As Integer
        Get
            Dim oExcursion As Excursion
            Dim iCount As Integer = 0

            For Each oExcursion In Excursions
                If oExcursion.IsAlert Then iCount += 1
            Next
            Return iCount
        End Get
    End Property
    Public ReadOnly Property MKT() As Single
        Get
            Return mktVal
        End Get
    End Property

    Public Class SoftDataClass
        Public Items As New ArrayList

        ''' <summary>
        ''' Each call appends one reading, and Calc treats every item as 5 minutes.
        ''' </summary>
        Public Sub Add(ByVal Temperature As Single, ByVal StartTime As DateTime, ByVal PQIPercent As Single)
            Dim oNewItem As New SoftDataItem
            oNewItem.Temperature = Temperature
            oNewItem.StartTime = StartTime
            oNewItem.PQIPercent = PQIPercent
            Items.Add(oNewItem)
        End Sub

    End Class

    Public Class SoftDataItem
        Public Temperature As Single
        Public StartTime As DateTime
        Public PQIPercent As Single
    End Class

    Public Class Excursion
        Public iSoftStart As Integer
        Public iSoftAlert As Integer
        Public iSoftEnd As Integer
        Public AlertLimit As TemperatureAlertLimit
        Public Duration As Long
        Public IsAlert As Boolean
    End Class

    ''' <summary>
    ''' Expands each packed item into Count readings 5 minutes apart, all with that item's
    ''' temperature and PQI value. It stops at the first timestamp later than what GetUTC returns
    ''' for the receive time. Example: an item at 10:00 with Count 3 gives 10:00, 10:05 and 10:10.
    ''' </summary>
    Public Sub MakeSoftData(ByVal HardData As TagData.HardData, ByVal RecvInfo As RecvInfoClass)
        Dim i As Integer
        Dim j As Integer
        Dim dtNextStartTime As DateTime
        Dim oHardDataItem As TagData.HardDataItem

        SoftData = New SoftDataClass

        For i = 0 To HardData.MaxItemIndex
            oHardDataItem = HardData.Item(i)
            ' ParseData only moves its date forward, so start times never decrease through the
            ' hard data. Leaving the whole Sub here therefore drops no reading that would fall
            ' before the cutoff.
            If oHardDataItem.StartTime > GetUTC(RecvInfo.RecvDateTime, RecvInfo.RecvTimeZone) Then
                Exit Sub
            Else
                SoftData.Add(oHardDataItem.Temperature, oHardDataItem.StartTime, oHardDataItem.PQIPercent)
                For j = 2 To oHardDataItem.Count
                    dtNextStartTime = oHardDataItem.StartTime.AddMinutes((j - 1) * TimeCountMinutes)
                    If dtNextStartTime > GetUTC(RecvInfo.RecvDateTime, RecvInfo.RecvTimeZone) Then
                        Exit Sub
                    End If
                    SoftData.Add(oHardDataItem.Temperature, dtNextStartTime, oHardDataItem.PQIPercent)
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Multiplies by 1.8 with no 32 offset because a spread is a temperature difference. The same
    ''' holds for degree-minutes.
    ''' </summary>
    Public Function StdDevFahrenheit() As Single
        Return StdDev * 1.8
    End Function
    Public Function DegreeMinutesFahrenheit(ByVal x As Integer) As Single
        Return DegreeMinutes(x) * 1.8
    End Function

    ''' <summary>
    ''' Per-limit state for Calc. A MinutesOut above zero means an excursion is open in
    ''' CurrentExcursion.
    ''' </summary>
    Public Class ExcursionStatusClass
        Friend MinutesOut As Long = 0
        Friend AlertLimit As TemperatureAlertLimit
        Friend CurrentExcursion As Excursion
        Public Sub New(ByVal label As ReaderData.LabelInfo, ByVal iLimit As Integer)
            AlertLimit = label.mHeader.AlertLimits(iLimit)
        End Sub
    End Class

    ''' <summary>
    ''' Item 0 is skipped and each later item adds 5 minutes. Readings count only once the running
    ''' total exceeds the wait-before-alert minutes. Example: with a wait of 30, items 1 to 6 reach
    ''' 5 to 30 minutes and are skipped; item 7 reaches 35, so iSoftCoolDownEnd becomes 6.
    ''' </summary>
    Public Sub Calc(ByVal Label As ReaderData.LabelInfo)
        Dim i As Integer
        Dim x As Integer
        Dim sumOfTempsoverLimit As Single = 0
        Dim StdDevOverLimit As Single = 0
        Dim TotalMinutes As Long = 0
        Dim NumTemps As Long = 0
        Dim oAlertLimit As TemperatureAlertLimit
        ' Declared Object, so Temperature is bound at run time.
        Dim oSoftDataItem As Object
        Dim ExcursionStatus(1) As ExcursionStatusClass

        If SoftData Is Nothing Then Throw New NullReferenceException("calc:  softdata is nothing Cannot display this label '" & Label.mHeader.GetSerialNumber())
        mktVal = 0
        MinTemperature = 999
        MaxTemperature = -999
        TimeTotal = 0
        TotalTimeOutsideLimit(0) = 0
        TotalTimeOutsideLimit(1) = 0
        DegreeMinutes(0) = 0
        DegreeMinutes(1) = 0

        ExcursionStatus(0) = New ExcursionStatusClass(Label, 0)
        ExcursionStatus(1) = New ExcursionStatusClass(Label, 1)
        iSoftCoolDownEnd = -1

        For i = 1 To SoftData.Items.Count - 1
            oSoftDataItem = SoftData.Items(i)
            TotalMinutes += TimeCountMinutes

            If TotalMinutes > Label.mHeader.GetWaitB4AlertMinutes Then
                If iSoftCoolDownEnd = -1 Then iSoftCoolDownEnd = i - 1
                NumTemps += 1
                TimeTotal += TimeCountMinutes
                sumOfTempsoverLimit += oSoftDataItem.Temperature
                StdDevOverLimit += (oSoftDataItem.Temperature * oSoftDataItem.Temperature)
                ' Sums the exponential term for mean kinetic temperature. The same constant must
                ' be used in the inversion after the loop.
                mktVal += Math.Exp(-9982.68 / (oSoftDataItem.Temperature + 273.15))
                If MinTemperature > oSoftDataItem.Temperature Then MinTemperature = oSoftDataItem.Temperature
                If MaxTemperature < oSoftDataItem.Temperature Then MaxTemperature = oSoftDataItem.Temperature
                For x = 0 To 1
                    oAlertLimit = Label.mHeader.AlertLimits(x)
                    ' IsOver and IsUnder choose which side of Limit counts as outside.
                    If (oAlertLimit.IsOver And (oSoftDataItem.Temperature > oAlertLimit.Limit)) Or (oAlertLimit.IsUnder And (oSoftDataItem.Temperature < oAlertLimit.Limit)) Then
                        ' Example: a reading of 9.0 against an over limit of 8.0 adds 5
                        ' degree-minutes.
                        DegreeMinutes(x) += TimeCountMinutes * Math.Abs(oSoftDataItem.Temperature - oAlertLimit.Limit)
                        ' A zero MinutesOut means this reading opens a new excursion.
                        If ExcursionStatus(x).MinutesOut = 0 Then
                            ExcursionStatus(x).CurrentExcursion = New Excursion()
                            With ExcursionStatus(x).CurrentExcursion
                                .iSoftStart = i
                                .AlertLimit = oAlertLimit
                            End With
                        End If
                        ExcursionStatus(x).MinutesOut += TimeCountMinutes
                        TotalTimeOutsideLimit(x) += TimeCountMinutes
                        ' A cumulative limit compares the total time outside across all
                        ' excursions. Otherwise only the current excursion's minutes count.
                        If (oAlertLimit.IsCumulative And (TotalTimeOutsideLimit(x) >= oAlertLimit.DelayBeforeAlert)) Or
                           (Not (oAlertLimit.IsCumulative) And (ExcursionStatus(x).MinutesOut >= oAlertLimit.DelayBeforeAlert)) Then
                            With ExcursionStatus(x).CurrentExcursion
                                If oAlertLimit.IsCumulative Then
                                    ' For a cumulative limit, only the first excursion that
                                    ' reaches the delay is flagged, because IsTriggered stays set
                                    ' on the label's limit object.
                                    If Not oAlertLimit.IsTriggered Then
                                        'continue checking for end of excursion without cumulative measurement
                                        oAlertLimit.IsTriggered = True
                                        .IsAlert = True
                                        .iSoftAlert = i
                                    End If
                                Else
                                    ' A non-cumulative limit can flag every excursion, each of
                                    ' them once.
                                    If Not .IsAlert Then
                                        oAlertLimit.IsTriggered = True
                                        .IsAlert = True
                                        .iSoftAlert = i
                                    End If
                                End If
                            End With
                        End If
                    Else
                        ' A reading back inside the limit closes any open excursion for this
                        ' limit.
                        CheckEndOfExcursion(i, x, ExcursionStatus, Label)
                    End If
                Next
            End If
        Next

        ' Closes excursions still open at the end. Passing Count makes iSoftEnd the last item
        ' index.
        CheckEndOfExcursion(SoftData.Items.Count, 0, ExcursionStatus, Label)
        CheckEndOfExcursion(SoftData.Items.Count, 1, ExcursionStatus, Label)

        If NumTemps > 0 Then
            ' Takes the log of the mean of the exponential terms to get Kelvin; the next line
            ' converts to Celsius.
            mktVal = -9982.68 / Math.Log(mktVal / NumTemps)
            mktVal -= 273.15 'convert to Celsius
            AvgTemperature = sumOfTempsoverLimit / NumTemps
            ' Sample standard deviation from the running sum and sum of squares: (sum of squares -
            ' sum²/n) / (n - 1), and no spread for a single reading.
            StdDev = If(NumTemps > 1, Math.Sqrt((StdDevOverLimit - (sumOfTempsoverLimit * sumOfTempsoverLimit) / NumTemps) / (NumTemps - 1)), 0)
        End If
    End Sub

    ''' <summary>
    ''' i is the first index back inside the limit, so iSoftEnd is i - 1. Example: readings outside
    ''' at items 10 to 12 and back inside at 13 give iSoftStart 10, iSoftEnd 12 and Duration 15.
    ''' </summary>
    Public Sub CheckEndOfExcursion(ByVal i As Integer, ByVal x As Integer, ByVal ExcursionStatus() As ExcursionStatusClass, ByVal Label As ReaderData.LabelInfo)
        With ExcursionStatus(x)
            If .MinutesOut > 0 Then
                .CurrentExcursion.Duration = .MinutesOut
                With .CurrentExcursion
                    .iSoftEnd = i - 1
                End With
                Excursions.Add(.CurrentExcursion)
                ' Resetting to zero lets the next outside reading start a new Excursion object.
                .MinutesOut = 0
            End If
        End With
    End Sub

End Class
