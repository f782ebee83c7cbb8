Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports SharedObjects
Imports Microsoft.VisualBasic.Compatibility
Imports System.Globalization
Imports System.Runtime.InteropServices

''' <summary>
''' Wraps one hidden Excel instance that is reused for every label. After New, call Setup once with
''' the output folder, then SetupTag, GraphTag and SaveExcelFile in that order for each label, and
''' Dispose at the end to quit Excel. Each public method switches the thread culture to Excel's
''' culture around its Excel calls and restores the application culture afterwards.
''' </summary>
Public Class ExcelData
    Implements IDisposable

	''' <summary>
	''' Output folder set by Setup; SaveExcelFile builds every file name under it.
	''' </summary>
	Private mSaveFolder As String
	''' <summary>
	''' Full scale name passed to SetupTag; SetupAxes matches it against "Fahrenheit" and "Celsius"
	''' for the value axis caption.
	''' </summary>
	Private mTemperatureScale As String
	''' <summary>
	''' Serial number of the current label. It names the chart sheet, which SaveExcelFile later
	''' selects by this name, and it is part of the other tab names and the file name.
	''' </summary>
	Private mSerialNumber As String
	''' <summary>
	''' Series source ranges in R1C1 form. CopyAryData enqueues them in chart series order and
	''' GraphTag dequeues them, so this queue, mDataSeriesNames and mDataSeriesColumns must stay in
	''' step.
	''' </summary>
	Private mDataSeriesRange As Queue
	''' <summary>
	''' Series names, enqueued one for one alongside mDataSeriesRange.
	''' </summary>
	Private mDataSeriesNames As Queue
	''' <summary>
	''' R1C1 range of the time column, shared as X values by every series.
	''' </summary>
	Private mTimeSeriesRange As String
	''' <summary>
	''' Parsed data column of each series as its offset from column A, added one for one alongside
	''' mDataSeriesRange; AddZoomTool binds each series to the dynamic range of its column.
	''' </summary>
	Private mDataSeriesColumns As List(Of Integer)
    ''' <summary>
    ''' Set by CopyAryData from the label header and read later by SetupGraphTitle, so CopyAryData
    ''' must run first.
    ''' </summary>
    Private mdatecorruption As Boolean

    ''' <summary>
    ''' Declared As Object, so every Excel member used below is resolved at run time through late
    ''' binding.
    ''' </summary>
    Private mExcelApp As Object
	''' <summary>
	''' Version text as reported by Excel; SetupGraphTitle parses its major number and SetupAxes
	''' compares it to "11.0".
	''' </summary>
	Private mExcelVersion As String
	Private mWorkbook As Object
	''' <summary>
	''' Sheets of the template in fixed positions, assigned by SetupTag: chart 1, summary 2, parsed
	''' data 3, raw data 4.
	''' </summary>
	Private shtRawData As Object
	Private shtParsedData As Object
	Private shtChart As Object
    Private chEmbeddedChart As Object
    Private shtSummary As Object
    Private mLogEntries(256) As String
    Private mLogEntryIndex As Byte = 254
    ''' <summary>
    ''' Culture built from the language ID that Excel reports; it is put on the thread around every
    ''' Excel call.
    ''' </summary>
    Private m_ExcelCulture As CultureInfo
    ''' <summary>
    ''' Culture of the thread that constructs the object; every method restores it, so the methods
    ''' expect to be called on that thread.
    ''' </summary>
    Private m_AppCulture As CultureInfo = Thread.CurrentThread.CurrentCulture
    Public Sub TurnOffScreenUpdating()
        Thread.CurrentThread.CurrentCulture = m_ExcelCulture
        mExcelApp.ScreenUpdating = False
        Thread.CurrentThread.CurrentCulture = m_AppCulture
    End Sub

    Public Sub TurnOnScreenUpdating()
        Thread.CurrentThread.CurrentCulture = m_ExcelCulture
        mExcelApp.ScreenUpdating = True
        Thread.CurrentThread.CurrentCulture = m_AppCulture
    End Sub

    ''' <summary>
    ''' Each call generates a new random 32-hex-digit password that this class does not keep, so the
    ''' protected sheets cannot be unprotected with a known password later. The chart sheet is not
    ''' protected, which leaves the zoom tool's linked cells B2 and C2 on it writable.
    ''' </summary>
    Public Sub ProtectWorkbook()
        Thread.CurrentThread.CurrentCulture = m_ExcelCulture
        Dim Password As String = Guid.NewGuid.ToString("N")

        shtParsedData.Protect(Password)
        shtRawData.Protect(Password)
        shtSummary.Protect(Password)
        Thread.CurrentThread.CurrentCulture = m_AppCulture
    End Sub

    ''' <summary>
    ''' CreateObject runs before any Excel culture is known, so it runs under the application
    ''' culture.
    ''' </summary>
    Public Sub New()
        mExcelApp = CreateObject("Excel.Application")
        Try
            ' All later Excel calls run under the culture from this LCID.
            m_ExcelCulture = New CultureInfo(CInt(mExcelApp.LanguageSettings.LanguageID(3)))
            Thread.CurrentThread.CurrentCulture = m_ExcelCulture

            mExcelApp.Visible = False
            ' Only adjusts a window that already exists; a fresh automation instance may have
            ' none.
            If mExcelApp.Windows.Count > 0 Then mExcelApp.Windows(1).WindowState = -4140
            mExcelVersion = CStr(mExcelApp.Version)

            ' A non-US culture is only logged; it is still used.
            If System.Threading.Thread.CurrentThread.CurrentCulture.LCID <> (New System.Globalization.CultureInfo("en-US").LCID) Then
                SharedObjects.Globals.msgLog("ExcelData:New Non-English Culture originalCulture=" & _
                System.Threading.Thread.CurrentThread.CurrentCulture.Name)
            End If
        Catch
            ' Logs both cultures and rethrows; the Finally still restores the application culture.
            msgLog("Error occurred while starting Excel.  Excel Culture = " & m_ExcelCulture?.Name & " Application culture = " & m_AppCulture.Name)
            Throw
        Finally
            Thread.CurrentThread.CurrentCulture = m_AppCulture
        End Try

    End Sub

	''' <summary>
	''' Remembers the output folder and creates it, including missing parents, if it is absent. Each
	''' failure is logged with a message chosen by exception type and then rethrown; IOException and
	''' UnauthorizedAccessException are caught before the general Exception so they get their own
	''' messages.
	''' </summary>
	Public Sub Setup(ByVal savePath As String)

		Try
			mSaveFolder = savePath
			If Not My.Computer.FileSystem.DirectoryExists(mSaveFolder) Then
				My.Computer.FileSystem.CreateDirectory(mSaveFolder)
			End If
		Catch ex As IO.IOException
			msgException(ex, "ExcelData:Setup - Directory is read only")
			Throw ex
		Catch ex As UnauthorizedAccessException
			msgException(ex, "ExcelData:Setup - Not enough permissions")
			Throw ex
		Catch ex As Exception
			msgException(ex, "ExcelData:Setup - invalid path")
			Throw ex
		End Try

	End Sub

	''' <summary>
	''' Starts a new workbook for one label. The queues are recreated so that series from a previous
	''' label cannot carry over. The template is loaded from the folder of the executing assembly.
	''' If Excel rejects the Add with a COMException, the instance is quit, a new one is created and
	''' the Add is retried once; a second failure propagates. The application culture is restored
	''' either way.
	''' </summary>
	Public Sub SetupTag(ByRef serialNumber As String, ByRef temperatureScale As String)

		mTemperatureScale = temperatureScale
		mSerialNumber = serialNumber

		mDataSeriesRange = New Queue(4)
		mDataSeriesNames = New Queue(4)
		mDataSeriesColumns = New List(Of Integer)

		Dim dir As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)

		Try
		Thread.CurrentThread.CurrentCulture = m_ExcelCulture
		Try
            mWorkbook = mExcelApp.Workbooks.Add(dir & "\DraleRio.xlt")
        Catch e As COMException
            msgLog("could not find DraleRio.xlt at " & dir)
            mExcelApp.Quit()
            mExcelApp = CreateObject("Excel.Application")
            mExcelApp.Visible = False
            mWorkbook = mExcelApp.Workbooks.Add(dir & "\DraleRio.xlt")
        End Try

        mWorkbook.BuiltInDocumentProperties.Item("Author").Value = My.Resources.WeldaRioCompanyName
        mWorkbook.BuiltInDocumentProperties.Item("Title").Value = My.Resources.ExcelWorkbookTitle

		' The template must hold the chart, with its embedded chart object, on sheet 1, followed
		' by the summary, parsed data and raw data sheets; every other method relies on these
		' positions.
		shtChart = mWorkbook.Sheets(1)
        chEmbeddedChart = shtChart.ChartObjects(1).Chart
        shtSummary = mWorkbook.Sheets(2)
		shtParsedData = mWorkbook.Sheets(3)
		shtRawData = mWorkbook.Sheets(4)

		' These names are later quoted inside formulas as 'name'!ref, so the formula text depends
		' on them.
		shtChart.Name = mSerialNumber
        shtSummary.Name = String.Format(My.Resources.ExcelSummaryTabName, mSerialNumber)
        shtParsedData.Name = String.Format(My.Resources.ExcelParsedDataTabName, mSerialNumber)
        shtRawData.Name = String.Format(My.Resources.ExcelRawDataTabName, mSerialNumber)
        Finally
            Thread.CurrentThread.CurrentCulture = m_AppCulture
        End Try
    End Sub

    ''' <summary>
    ''' Writes bytes startIndex through endIndex inclusive into column A of the raw data sheet, one
    ''' byte per row from A1. Example: startIndex 0 and endIndex 99 copy 100 bytes into A1:A100.
    ''' </summary>
    Public Sub CopyRawData(ByRef rawBuffer() As Byte, ByVal startIndex As Integer, ByVal endIndex As Integer)
        Try
            System.Threading.Thread.CurrentThread.CurrentCulture = m_ExcelCulture
            ' VB array bounds are inclusive, so this array holds endIndex - startIndex + 1 bytes,
            ' matching the copy length.
            Dim rawdatacopy(endIndex - startIndex) As Byte
            Array.ConstrainedCopy(rawBuffer, startIndex, rawdatacopy, 0, (endIndex - startIndex + 1))
            ' Str puts a leading space before a non-negative number, which Remove(0, 1) strips,
            ' giving for example "A1:A100".
            Dim range As String = "A1:A" & Str(endIndex - startIndex + 1).Remove(0, 1)
            ' Transpose turns the one-dimensional array into a column, so each byte lands in its
            ' own row.
            shtRawData.Range(range).Value = mExcelApp.WorksheetFunction.Transpose(rawdatacopy)
        Finally
            Thread.CurrentThread.CurrentCulture = m_AppCulture
        End Try
    End Sub

    ''' <summary>
    ''' Writes the build version to F1, the reader version to F2 and the global error log from F3
    ''' down on the raw data sheet. A failure while writing the log is logged and swallowed.
    ''' </summary>
    Public Sub WriteLogToRawData(ByVal BuildVersion As String, ByVal ReaderVersion As String)
        Thread.CurrentThread.CurrentCulture = m_ExcelCulture

        shtRawData.Range(String.Format("F1")) = BuildVersion
        shtRawData.Range(String.Format("F2")) = ReaderVersion
        ' Declared with upper bound Count, so the array holds Count + 1 elements and the last one
        ' stays empty. The target range F3:F(Length + 2) has exactly that many rows; for example,
        ' 5 log entries fill F3:F8.
        Dim strErrors(Globals.ErrorLog.Count) As String
        Try
            Globals.ErrorLog.CopyTo(strErrors, 0)
            shtRawData.Range(String.Format("F3:F{0}", strErrors.Length + 2)).Value = mExcelApp.WorksheetFunction.Transpose(strErrors)
        Catch ex As Exception
            Globals.msgException(ex, "Error saving log messages in raw data sheet in Excel")
        End Try

        Thread.CurrentThread.CurrentCulture = m_AppCulture
    End Sub
	''' <summary>
	''' Builds all sheets for one label: raw bytes, parsed readings, summary, then the chart wiring.
	''' CopyAryData must run before the series loop because it fills the series queues, the time
	''' range and mdatecorruption, which the loop and SetupGraphTitle consume.
	''' </summary>
	Public Sub GraphTag(ByVal Label As ReaderData.LabelInfo, ByVal RecvInfo As RecvInfoClass, ByVal Stats As StatsClass _
	                                                         , ByVal bIncludeMKT As Boolean)

		' Rows 0 to Count and columns 0 to 7 give one row per reading across columns A to H. The
		' extra last row is left out, because CopyAryData's target range has only Count rows.
		Dim AryData(Stats.SoftData.Items.Count, 7) As Object
		Try
			System.Threading.Thread.CurrentThread.CurrentCulture = m_ExcelCulture

			Dim shtName As String

			Dim rawdatalog() As Byte = Nothing
			Label.GetRawData(rawdatalog)
			' Passes the last valid index so the whole buffer is copied.
			CopyRawData(rawdatalog, 0, rawdatalog.Length - 1)

			GetAryData(Label, Stats.SoftData, Stats, RecvInfo, AryData)
			CopyAryData(Label, AryData, Label.mData.ttiEnabled, Stats)
			CopySummaryData(Label, RecvInfo, Stats, bIncludeMKT)

			' The upper bound is read once before the first pass, so dequeuing inside the loop
			' does not shorten it. Series i gets the i-th enqueued range and name.
			For Index As Integer = 1 To mDataSeriesRange.Count
				With chEmbeddedChart.SeriesCollection(Index)

					.XValues = String.Format("='{0}'!{1}", shtParsedData.Name _
											 , mTimeSeriesRange)
					.Values = String.Format("='{0}'!{1}", shtParsedData.Name _
											, mDataSeriesRange.Dequeue())

					.Name = mDataSeriesNames.Dequeue().ToString
				End With
			Next

			' Defines the sheet-level name LabelID pointing at B1 of the parsed sheet, which holds
			' the serial number header. Series 1 then takes its name from LabelID, replacing the
			' name set in the loop.
			shtName = "='" & shtParsedData.Name & "'!$B$1"
			shtChart.Names.Add("LabelID", shtName)
			chEmbeddedChart.SeriesCollection(1).Name = String.Format("='{0}'!LabelID", shtChart.Name)

			SetupGraphTitle(Label, RecvInfo, Stats)
			SetupAxes(Label, RecvInfo, Stats, Label.mData.ttiEnabled)
            ColorAlertLines(Label)
            ' Count + 1 is the sheet row of the last reading, since readings start in row 2.
            AddZoomTool(Stats.SoftData.Items.Count + 1)
        Finally
            Thread.CurrentThread.CurrentCulture = m_AppCulture
        End Try
    End Sub
    ''' <summary>
    ''' Fills the in-memory grid for the parsed data sheet. For each reading it stores the local
    ''' time, the temperature and both alert limits converted to the label's scale, and the PQI
    ''' percent; it then adds elapsed-time text to every row inside an excursion. Column positions
    ''' come from settings and from each alert limit.
    ''' </summary>
    Public Sub GetAryData(ByVal Label As ReaderData.LabelInfo, ByVal SoftData As StatsClass.SoftDataClass, ByVal Stats As StatsClass, ByVal RecvInfo As RecvInfoClass, ByVal AryData As Object(,))

        ' Only the first letter of the scale name is used, so "Celsius" gives 'C'; ScaleTemper
        ' throws for any letter other than C or F.
        Dim tempScale As Char = Mid(Label.GetTemperatureScale, 1, 1)
        Dim excursionCellIndex As Long

        For Index As Integer = 0 To SoftData.Items.Count - 1
            AryData(Index, My.Settings.sTimeColumn) = GetLocalTime(CType(SoftData.Items(Index), StatsClass.SoftDataItem).StartTime, RecvInfo)
            AryData(Index, My.Settings.sTempColumn) = ScaleTemper(CType(SoftData.Items(Index), StatsClass.SoftDataItem).Temperature, tempScale)
            ' The limit is repeated on every row so the chart draws it as a flat line.
            AryData(Index, Label.mHeader.AlertLimits(0).ExcelColumnLimit) = ScaleTemper(Label.mHeader.AlertLimits(0).Limit, tempScale)
            AryData(Index, Label.mHeader.AlertLimits(1).ExcelColumnLimit) = ScaleTemper(Label.mHeader.AlertLimits(1).Limit, tempScale)
            AryData(Index, My.Settings.sPQIColumn) = CType(SoftData.Items(Index), StatsClass.SoftDataItem).PQIPercent
        Next

        ' Holds, for each timer column, the elapsed minutes at which the next cumulative excursion
        ' continues; all entries start at 0, meaning none has been seen yet.
        Dim cellIndexAry(255) As Integer

        For Each Excursion As StatsClass.Excursion In Stats.Excursions

            ' A cumulative limit carries its elapsed time across excursions on the same timer
            ' column. A consecutive limit, or the first cumulative excursion, restarts at 5
            ' minutes.
            If Excursion.AlertLimit.IsCumulative And cellIndexAry(Excursion.AlertLimit.ExcelColumnTimer) > 0 Then
                excursionCellIndex = cellIndexAry(Excursion.AlertLimit.ExcelColumnTimer)
            Else
                excursionCellIndex = TimeCountMinutes
            End If

            ' Each row inside the excursion adds 5 minutes. Example: a cumulative excursion over
            ' three rows shows 0:05, 0:10 and 0:15 and stores 20, so the next excursion on that
            ' column starts at 0:20.
            For Index As Integer = Excursion.iSoftStart To Excursion.iSoftEnd
                AryData(Index, Excursion.AlertLimit.ExcelColumnTimer) = " " & HoursMinutes(excursionCellIndex)
                excursionCellIndex += TimeCountMinutes
                cellIndexAry(Excursion.AlertLimit.ExcelColumnTimer) = excursionCellIndex
            Next
        Next
    End Sub
    ''' <summary>
    ''' Writes the header row and the grid built by GetAryData to the parsed data sheet, colors the
    ''' excursion rows, records the chart series to plot in the queues, and hides columns that have
    ''' nothing to show. Excursion font colors are set on the sheet before the values are written;
    ''' assigning Value afterwards keeps that formatting.
    ''' </summary>
    Public Sub CopyAryData(ByVal Label As ReaderData.LabelInfo, ByRef AryData As Object(,), ByVal ttiEnabledOnLabel As Boolean, ByVal Stats As StatsClass)
        Try
            Thread.CurrentThread.CurrentCulture = m_ExcelCulture

            Dim alert1 As TemperatureAlertLimit = Label.mHeader.AlertLimits(0)
            Dim alert2 As TemperatureAlertLimit = Label.mHeader.AlertLimits(1)

            Dim tempScale As Char = Mid(Label.GetTemperatureScale, 1, 1)
            Dim aryCol(8) As String

            aryCol(My.Settings.sTimeColumn) = My.Resources.TimeColumnLabel
            aryCol(My.Settings.sTempColumn) = Label.mHeader.GetSerialNumber

            With alert1
                If .IsDefined Then
                    aryCol(.ExcelColumnLimit) = String.Format(IIf(.IsUnder(), My.Resources.LowerLimitLabel, My.Resources.UpperLimitLabel), IIf(.IsCumulative(), My.Resources.Cumulative, My.Resources.Consecutive))
                    ' The timer header goes two columns to the right of the limit column, matching
                    ' the C/D limit and E/F timer layout that the coloring and hiding code below
                    ' uses.
                    aryCol(.ExcelColumnLimit + 2) = GetOrderedAlertTimerLabel(alert1, tempScale)
                End If
            End With

            With alert2
                If .IsDefined Then
                    aryCol(.ExcelColumnLimit) = String.Format(IIf(.IsUnder(), My.Resources.LowerLimitLabel, My.Resources.UpperLimitLabel), IIf(.IsCumulative(), My.Resources.Cumulative, My.Resources.Consecutive))
                    aryCol(.ExcelColumnLimit + 2) = GetOrderedAlertTimerLabel(alert2, tempScale)
                End If
            End With

            ' The PQI header is written only when the PQI box on the form is checked and the label
            ' has TTI enabled. The same test decides the PQI series here and in SetupAxes, and
            ' whether column G stays visible.
            If DraleRio.chkPQI.Checked And ttiEnabledOnLabel Then
                aryCol(My.Settings.sPQIColumn) = My.Resources.PQIRemainingString
            End If


            For Each Excursion As StatsClass.Excursion In Stats.Excursions
                ColorExcursionData(Excursion, AryData)
            Next

            ' A negative index means the cool-down period has not ended; otherwise the row where
            ' it ends gets a text marker.
            If Stats.iSoftCoolDownEnd >= 0 Then
                AryData(Stats.iSoftCoolDownEnd, My.Settings.sAlertLabelColumn) = My.Resources.EndOfCoolDownPeriod
            End If

            shtParsedData.Range("A1:H1").Value = aryCol
            ' An empty reading list is treated as a caller error.
            If Stats.SoftData.Items.Count <= 0 Then
                Throw New InvalidOperationException("ReceiveLabels does not call GraphTag if there is no data")
            Else
                shtParsedData.Range(String.Format("A2:H{0}", Stats.SoftData.Items.Count + 1)).Value = AryData
            End If
            Dim ErrorTitle As String
            Dim ErrorMessage As String
            mdatecorruption = Label.mHeader.IsDateStampCorrupt()
            ' When the label's date stamp is flagged as corrupt, the time column is rebuilt. A2
            ' gets a formula that subtracts a fixed offset from the row below, FillDown copies it
            ' with relative references through row Count, and the last reading's row gets the
            ' current time, so all times count backward from now.
            If mdatecorruption = True Then
                ErrorTitle = My.Resources.PossibleDataCorruption
                ErrorMessage = String.Format(My.Resources.PossibleDataCorruptionMessage, Environment.NewLine, My.Resources.ErrorInvalidDate) & Environment.NewLine & Environment.NewLine & My.Resources.IfTheProblemPersists
                msgError(ErrorMessage)
                shtParsedData.Cells(2, 1) = "=A3 - 34722 / 10000000"
                ' Example with 3 readings: A2 holds =A3 minus the offset, A3 holds =A4 minus the
                ' offset, and A4 holds the current time.
                shtParsedData.Range(String.Format("A2:A{0}", Stats.SoftData.Items.Count)).FillDown()
                shtParsedData.Cells(Stats.SoftData.Items.Count + 1, 1) = Date.Now
            End If

            ' Ranges cover rows 2 to Count + 1; for example, 100 readings give R2C1:R101C1.
            mTimeSeriesRange = String.Format("R2C1:R{0}C1", Stats.SoftData.Items.Count + 1)

            ' Enqueue order sets the chart series order: temperature (column 2), then alert 1
            ' (column 3) and alert 2 (column 4) when defined, then PQI (column 7). ColorAlertLines
            ' counts series in the same order. Names come from the header cells of those columns.
            mDataSeriesRange.Enqueue(String.Format("R2C2:R{0}C2", Stats.SoftData.Items.Count + 1))
            mDataSeriesNames.Enqueue(aryCol(1))
            mDataSeriesColumns.Add(1)

            If alert1.IsDefined Then
                mDataSeriesRange.Enqueue(String.Format("R2C3:R{0}C3", Stats.SoftData.Items.Count + 1))
                mDataSeriesNames.Enqueue(aryCol(2))
                mDataSeriesColumns.Add(2)
            End If

            If alert2.IsDefined Then
                mDataSeriesRange.Enqueue(String.Format("R2C4:R{0}C4", Stats.SoftData.Items.Count + 1))
                mDataSeriesNames.Enqueue(aryCol(3))
                mDataSeriesColumns.Add(3)
            End If

            If DraleRio.chkPQI.Checked And ttiEnabledOnLabel Then
                mDataSeriesRange.Enqueue(String.Format("R2C7:R{0}C7", Stats.SoftData.Items.Count + 1))
                mDataSeriesNames.Enqueue(aryCol(6))
                mDataSeriesColumns.Add(6)
            End If

            ' Timer columns E and F take the font color for their alert's direction, using the
            ' same two color indexes that ColorExcursionData uses for over and under rows.
            If My.Settings.sColorCodeTimerColumns Then
                If alert1.IsDefined Then
                    If alert1.IsOver Then
                        shtParsedData.Range("E:E").Font.ColorIndex = 3
                    Else
                        shtParsedData.Range("E:E").Font.ColorIndex = 41
                    End If
                End If
                If alert2.IsDefined Then
                    If alert2.IsOver Then
                        shtParsedData.Range("F:F").Font.ColorIndex = 3
                    Else
                        shtParsedData.Range("F:F").Font.ColorIndex = 41
                    End If
                End If
            End If
            ' The limit and timer columns of an undefined alert are hidden. When
            ' sTimeOutOfSpecVisibleOnGraph is not 1, both timer columns are hidden whatever the
            ' alerts are.
            If Not alert1.IsDefined Then shtParsedData.Columns("C:C").EntireColumn.Hidden = True
            If Not alert2.IsDefined Then shtParsedData.Columns("D:D").EntireColumn.Hidden = True

            If My.Settings.sTimeOutOfSpecVisibleOnGraph = 1 Then
                If Not alert1.IsDefined Then shtParsedData.Columns("E:E").EntireColumn.Hidden = True
                If Not alert2.IsDefined Then shtParsedData.Columns("F:F").EntireColumn.Hidden = True
            Else
                shtParsedData.Columns("E:F").EntireColumn.Hidden = True
            End If
            If Not ttiEnabledOnLabel Or Not DraleRio.chkPQI.Checked Then shtParsedData.Columns("G:G").EntireColumn.Hidden = True

        Finally
            Thread.CurrentThread.CurrentCulture = m_AppCulture
        End Try
    End Sub

    ''' <summary>
    ''' Picks one of four resource templates by cumulative versus consecutive and over versus under,
    ''' and fills it with the limit rounded to one decimal in the label's scale. For example, 8 °C
    ''' on a Fahrenheit label becomes 46.4 °F.
    ''' </summary>
    Public Function GetOrderedAlertTimerLabel(ByVal Alert As TemperatureAlertLimit, ByVal scale As Char) As String
        Dim TimePrefix As String = ""
        Dim LimitString As String = FormatTemper(CSng(Math.Round(Alert.Limit, 1)), scale)

        If Alert.IsCumulative Then
            If Alert.IsOver Then
                TimePrefix = String.Format(My.Resources.ParsedDataCumulativeOverTimerLabel, LimitString)
            Else
                TimePrefix = String.Format(My.Resources.ParsedDataCumulativeUnderTimerLabel, LimitString)
            End If
        Else
            If Alert.IsOver Then
                TimePrefix = String.Format(My.Resources.ParsedDataConsecutiveOverTimerLabel, LimitString)
            Else
                TimePrefix = String.Format(My.Resources.ParsedDataConsecutiveUnderTimerLabel, LimitString)
            End If
        End If

        Return TimePrefix

    End Function


    ''' <summary>
    ''' Fills a two-column grid for the summary sheet, with captions in column 0 and values in
    ''' column 1, and writes it in one assignment at the end. Font colors and hyperlinks are set on
    ''' the sheet directly while the grid is built. Grid indexes are zero-based, so the sheet row is
    ''' the index + 1.
    ''' </summary>
    Public Sub CopySummaryData(ByVal Label As ReaderData.LabelInfo, ByVal RecvInfo As RecvInfoClass, ByVal pStats As StatsClass, ByVal bIncludeMKT As Boolean)
        ' Sheet row of the alert 1 line (grid index 17); alert 2 is on the row above it.
        Const kAlertCell As Integer = 18

        Dim iRowMaxTemper, iRowMinTemper, iRowTotalWithinLimits As Integer
        Dim iRowOutsideLimit1, iRowOutsideLimit2, iRowDegreeMinutes1, iRowDegreeMinutes2 As Integer
        Dim iRowDetailedAlertInfo, iRowTotalNumberOfAlerts, iRowFirstAlert As Integer
        Dim dateLabelEnabled As Date

        ' Including MKT inserts a row at index 23, so every row from the maximum temperature down
        ' moves one row lower.
        iRowMaxTemper = IIf(bIncludeMKT, 24, 23)
        iRowMinTemper = IIf(bIncludeMKT, 25, 24)
        iRowTotalWithinLimits = IIf(bIncludeMKT, 27, 26)
        iRowOutsideLimit2 = IIf(bIncludeMKT, 28, 27)
        iRowOutsideLimit1 = IIf(bIncludeMKT, 29, 28)
        iRowDegreeMinutes2 = IIf(bIncludeMKT, 30, 29)
        iRowDegreeMinutes1 = IIf(bIncludeMKT, 31, 30)
        iRowDetailedAlertInfo = IIf(bIncludeMKT, 34, 33)
        iRowTotalNumberOfAlerts = IIf(bIncludeMKT, 35, 34)
        iRowFirstAlert = IIf(bIncludeMKT, 37, 36)

        ' Has room for the fixed rows plus one row per excursion. Only excursions that raised an
        ' alert use a row, so some rows may stay unused.
        Dim AryData(iRowFirstAlert + pStats.Excursions.Count, 1) As Object
        Dim tempScale As Char = Mid(Label.GetTemperatureScale, 1, 1)

        Dim alert1 As TemperatureAlertLimit = Label.mHeader.AlertLimits(0)
        Dim alert2 As TemperatureAlertLimit = Label.mHeader.AlertLimits(1)

        Thread.CurrentThread.CurrentCulture = m_ExcelCulture

        AryData(0, 0) = My.Resources.WeldaRioCompanyName
        AryData(1, 0) = My.Resources.t2ReportTitle
        AryData(3, 0) = My.Resources.t2ShippingInformation

        AryData(4, 0) = My.Resources.T2LabelSerialNumber
        AryData(5, 0) = My.Resources.t2ActivationDate
        AryData(6, 0) = My.Resources.t2RecvLoc
        AryData(7, 0) = My.Resources.t2RecvDate
        AryData(8, 0) = My.Resources.t2TimeZone
        AryData(9, 0) = My.Resources.Notes

        AryData(13, 0) = My.Resources.t2WeldaRioLabelType
        AryData(14, 0) = My.Resources.t2LabelType
        AryData(15, 0) = My.Resources.t2CoolDownPeriod

        AryData(17, 0) = My.Resources.t2Alert1
        AryData(16, 0) = My.Resources.t2Alert2
        AryData(20, 0) = My.Resources.t2TemperatureInformation
        AryData(21, 0) = My.Resources.t2AverageTemperature
        AryData(22, 0) = My.Resources.t2StdDev
        If bIncludeMKT Then
            AryData(23, 0) = My.Resources.t2MKT
        End If
        AryData(iRowMaxTemper, 0) = My.Resources.t2MaxTemper
        AryData(iRowMinTemper, 0) = My.Resources.t2MinTemper
        AryData(iRowTotalWithinLimits, 0) = My.Resources.t2TotalTimeWithinLimits
        AryData(iRowOutsideLimit1, 0) = My.Resources.t2TimeOutsideAlert1
        AryData(iRowOutsideLimit2, 0) = My.Resources.t2TimeOutsideAlert2
        AryData(iRowDegreeMinutes1, 0) = My.Resources.t2DegreeMinutes1
        AryData(iRowDegreeMinutes2, 0) = My.Resources.t2DegreeMinutes2
        AryData(iRowDetailedAlertInfo, 0) = My.Resources.t2DetailedAlertInformation
        AryData(iRowTotalNumberOfAlerts, 0) = My.Resources.t2TotalNumberOfAlerts

        AryData(4, 1) = Label.mHeader.GetSerialNumber
        AryData(5, 1) = GetLocalTime(Label.mData.GetStartDate, RecvInfo)
        AryData(6, 1) = RecvInfo.RecvDestination
        AryData(7, 1) = RecvInfo.RecvDateTime.ToString("g")
        ' The time zone name is taken at the last reading's time when the label is full and has
        ' readings, and otherwise at the receive time, so the name matches the daylight saving
        ' status at that moment. SetupGraphTitle and SetupAxes use the same rule.
        dateLabelEnabled = IIf(Label.mHeader.IsFull And pStats.SoftData.Items.Count > 0, CType(pStats.SoftData.Items.Item(pStats.SoftData.Items.Count - 1), StatsClass.SoftDataItem).StartTime, RecvInfo.RecvDateTime)
        AryData(8, 1) = IIf(RecvInfo.RecvTimeZone.IsDaylightSavingTime(dateLabelEnabled), _
                            RecvInfo.RecvTimeZone.DaylightName, RecvInfo.RecvTimeZone.StandardName)

        AryData(14, 1) = Label.mHeader.GetLabelProductNumber()
        AryData(15, 1) = HoursMinutes(Label.mHeader.GetWaitB4AlertMinutes)
        If alert1.IsDefined Then
            AryData(17, 1) = IIf(alert1.IsUnder(), _
                                 "Under", "Over") & " " & FormatTemper0(alert1.Limit, tempScale) & " " & HoursMinutes(alert1.DelayBeforeAlert) & " " & _
                             IIf(alert1.IsCumulative, My.Resources.Cumulative, My.Resources.Consecutive)
            shtSummary.Range(String.Format("A{0}:B{0}", kAlertCell)).Font.ColorIndex = IIf(alert1.IsUnder(), 41, 3)
        Else
            AryData(17, 1) = "NA"
        End If
        If alert2.IsDefined Then
            AryData(16, 1) = IIf(alert2.IsUnder(), _
                                 "Under", "Over") _
                             & " " & FormatTemper0(alert2.Limit, tempScale) & " " & HoursMinutes(alert2.DelayBeforeAlert) & " " & _
                             IIf(alert2.IsCumulative, My.Resources.Cumulative, My.Resources.Consecutive)
            shtSummary.Range(String.Format("A{0}:B{0}", kAlertCell - 1)).Font.ColorIndex = IIf(alert2.IsUnder(), 41, 3)
        Else
            AryData(16, 1) = "NA"
        End If

        ' While cool-down is still active (negative index), the statistics rows show the cool-down
        ' text instead of values.
        If pStats.iSoftCoolDownEnd >= 0 Then
            AryData(21, 1) = FormatTemper(pStats.AvgTemperature, tempScale)
            ' Standard deviation is a spread, not a temperature, so the Fahrenheit figure comes
            ' from its own property and is formatted without conversion.
            AryData(22, 1) = FormatTemperString(IIf(CStr(tempScale) = "C", pStats.StdDev, pStats.StdDevFahrenheit), tempScale)
            If bIncludeMKT Then
                AryData(23, 1) = FormatTemper(pStats.MKT, tempScale)
            End If
            AryData(iRowMaxTemper, 1) = FormatTemper(pStats.MaxTemperature, tempScale)
            AryData(iRowMinTemper, 1) = FormatTemper(pStats.MinTemperature, tempScale)
        Else
            AryData(21, 1) = My.Resources.CoolDownPeriodStillActive
            AryData(22, 1) = My.Resources.CoolDownPeriodStillActive
            If bIncludeMKT Then
                AryData(23, 1) = My.Resources.CoolDownPeriodStillActive
            End If
            AryData(iRowMaxTemper, 1) = My.Resources.CoolDownPeriodStillActive
            AryData(iRowMinTemper, 1) = My.Resources.CoolDownPeriodStillActive
        End If

        ' Warns when an over limit lies below an under limit, since no temperature can then be
        ' within both limits; the report is still built.
        If alert1.IsDefined And alert2.IsDefined _
        And ((alert1.IsOver And alert2.IsUnder And alert1.Limit < alert2.Limit) _
        Or (alert2.IsOver And alert1.IsUnder And alert2.Limit < alert1.Limit)) Then
            msgWarning(String.Format("Warning:  Alert limits for label {0} are inconsistent.", Label.mHeader.GetSerialNumber))
        End If

        ' When both limits point the same way, their outside regions nest, so only the larger
        ' outside time is subtracted; otherwise the regions are disjoint and both times are
        ' subtracted. Example: a 1000-minute total with 100 and 40 minutes outside gives 900 for
        ' two over limits and 860 for one over and one under.
        Dim TotalWithinLimitTime As Long
        If alert1.IsDefined And alert1.IsOver And alert2.IsDefined And alert2.IsOver Then
            TotalWithinLimitTime = pStats.TimeTotal - Utility.Max(pStats.TotalTimeOutsideLimit(0), pStats.TotalTimeOutsideLimit(1))
        ElseIf alert1.IsDefined And alert1.IsUnder And alert2.IsDefined And alert2.IsUnder Then
            TotalWithinLimitTime = pStats.TimeTotal - Utility.Max(pStats.TotalTimeOutsideLimit(0), pStats.TotalTimeOutsideLimit(1))
        Else
            TotalWithinLimitTime = pStats.TimeTotal - pStats.TotalTimeOutsideLimit(0) - pStats.TotalTimeOutsideLimit(1)
        End If
        ' IIf evaluates both branches, so the percentage text is built even when the cool-down
        ' text is chosen.
        AryData(iRowTotalWithinLimits, 1) = IIf(pStats.iSoftCoolDownEnd >= 0, _
                                       Percentage(TotalWithinLimitTime / pStats.TimeTotal) & DaysHoursMinutes(TotalWithinLimitTime), _
                                       My.Resources.CoolDownPeriodStillActive)

        If alert1.IsDefined Then
            If pStats.iSoftCoolDownEnd >= 0 Then
                AryData(iRowOutsideLimit1, 1) = Percentage(pStats.TotalTimeOutsideLimit(0) / pStats.TimeTotal) & DaysHoursMinutes(pStats.TotalTimeOutsideLimit(0))
                AryData(iRowDegreeMinutes1, 1) = IIf(CStr(tempScale) = "C", pStats.DegreeMinutes(0).ToString("#,##0"), pStats.DegreeMinutesFahrenheit(0).ToString("#,##0"))
            Else
                AryData(iRowOutsideLimit1, 1) = My.Resources.CoolDownPeriodStillActive
                AryData(iRowDegreeMinutes1, 1) = My.Resources.CoolDownPeriodStillActive
            End If
            ' Adds 1 to the grid index to get the sheet row before coloring.
            shtSummary.Range(String.Format("A{0}:B{0}", (iRowOutsideLimit1 + 1))).Font.ColorIndex = IIf(alert1.IsUnder(), 41, 3)
            shtSummary.Range(String.Format("A{0}:B{0}", (iRowDegreeMinutes1 + 1))).Font.ColorIndex = IIf(alert1.IsUnder(), 41, 3)
        Else
            AryData(iRowOutsideLimit1, 1) = "NA"
            AryData(iRowDegreeMinutes1, 1) = "NA"
        End If

        If alert2.IsDefined Then
            If pStats.iSoftCoolDownEnd >= 0 Then
                AryData(iRowOutsideLimit2, 1) = Percentage(pStats.TotalTimeOutsideLimit(1) / pStats.TimeTotal) & DaysHoursMinutes(pStats.TotalTimeOutsideLimit(1))
                AryData(iRowDegreeMinutes2, 1) = IIf(CStr(tempScale) = "C", pStats.DegreeMinutes(1).ToString("#,##0"), pStats.DegreeMinutesFahrenheit(1).ToString("#,##0"))
            Else
                AryData(iRowOutsideLimit2, 1) = My.Resources.CoolDownPeriodStillActive
                AryData(iRowDegreeMinutes2, 1) = My.Resources.CoolDownPeriodStillActive
            End If
            shtSummary.Range(String.Format("A{0}:B{0}", (iRowOutsideLimit2 + 1))).Font.ColorIndex = IIf(alert2.IsUnder(), 41, 3)
            shtSummary.Range(String.Format("A{0}:B{0}", (iRowDegreeMinutes2 + 1))).Font.ColorIndex = IIf(alert2.IsUnder(), 41, 3)
        Else
            AryData(iRowOutsideLimit2, 1) = "NA"
            AryData(iRowDegreeMinutes2, 1) = "NA"
        End If
        AryData(iRowTotalNumberOfAlerts, 1) = pStats.NumberOfAlerts

        ' Alert rows start at iRowFirstAlert and advance only for excursions that raised an alert.
        Dim iRow As Integer = iRowFirstAlert
        For Each Excursion As StatsClass.Excursion In pStats.Excursions
            If Excursion.IsAlert Then
                AryData(iRow, 0) = GetLocalTime(CType(pStats.SoftData.Items.Item(Excursion.iSoftAlert), StatsClass.SoftDataItem).StartTime, RecvInfo).ToString("g")
                ' A cumulative alert shows the total time outside its limit rather than this
                ' excursion's own duration.
                AryData(iRow, 1) = DaysHoursMinutes(IIf(Excursion.AlertLimit.IsCumulative(), pStats.TotalTimeOutsideLimit(Excursion.AlertLimit.Index), Excursion.Duration)) & IIf(Excursion.AlertLimit.IsUnder, "  Under", "  Over")
                shtSummary.Range(String.Format("A{0}:B{0}", (iRow + 1))).Font.ColorIndex = IIf(Excursion.AlertLimit.IsUnder, 41, 3)
                ' The link jumps to column H of the alert's reading on the parsed data sheet;
                ' adding 2 skips the header row and converts the zero-based reading index to a
                ' sheet row.
                shtSummary.Hyperlinks.Add(Anchor:=shtSummary.Range(String.Format("A{0}:A{0}", (iRow + 1))), Address:="", _
                                          SubAddress:="'" & shtParsedData.Name & "'!H" & (Excursion.iSoftAlert + 2).ToString)
                iRow += 1
            End If
        Next
        ' Only rows 1 to iRow are written, which covers grid indexes up to the last alert row; the
        ' unused rows of the grid are left out.
        shtSummary.Range(String.Format("A{0}:B{1}", 1, iRow)).Value = AryData

        Thread.CurrentThread.CurrentCulture = m_AppCulture
    End Sub
    ''' <summary>
    ''' Treats InDate as UTC and converts it to the receiving time zone.
    ''' </summary>
    Public Function GetLocalTime(ByVal InDate As Date, ByVal RecvInfo As RecvInfoClass) As Date
        Return System.TimeZoneInfo.ConvertTimeFromUtc(InDate, RecvInfo.RecvTimeZone)
    End Function

    ''' <summary>
    ''' Converts a Celsius value to the given scale letter; for example, 5 with 'F' gives 41. Any
    ''' letter other than C or F throws.
    ''' </summary>
    Public Function ScaleTemper(ByVal TemperCelsius As Single, ByVal TemperScale As Char) As Single
        If TemperScale = "C" Then
            ScaleTemper = TemperCelsius
        ElseIf TemperScale = "F" Then
            ScaleTemper = (9 / 5 * TemperCelsius) + 32
        Else
            Throw New ArgumentOutOfRangeException("ScaleTemper:  Invalid TemperScale = " & TemperScale)
        End If
    End Function
    ''' <summary>
    ''' Converts and then formats with one decimal; FormatTemper0 below rounds to whole degrees
    ''' instead.
    ''' </summary>
    Public Function FormatTemper(ByVal TemperCelsius As Single, ByVal TemperScale As Char) As String
        Dim Temper As Single = ScaleTemper(TemperCelsius, TemperScale)
        Return (FormatTemperString(Temper, TemperScale))
    End Function
    Public Function FormatTemper0(ByVal TemperCelsius As Single, ByVal TemperScale As Char) As String
        Dim Temper As Single = ScaleTemper(TemperCelsius, TemperScale)
        Return (FormatTemperString0(Temper, TemperScale))
    End Function
    ''' <summary>
    ''' ToString uses the current thread culture, so inside the Excel-culture sections the decimal
    ''' separator follows Excel's culture. For example, 41 with 'F' gives "41.0 °F" when the
    ''' separator is a period.
    ''' </summary>
    Public Function FormatTemperString(ByVal Temper As Single, ByVal TemperScale As Char) As String
        Dim degreeSymbol As Char = Chr(176)
        Return (Temper.ToString("0.0") & " " & degreeSymbol & TemperScale)
    End Function
    Public Function FormatTemperString0(ByVal Temper As Single, ByVal TemperScale As Char) As String
        Dim degreeSymbol As Char = Chr(176)
        Return (Temper.ToString("0") & " " & degreeSymbol & TemperScale)
    End Function
    ''' <summary>
    ''' Hours are not wrapped at 24; for example, 1565 minutes gives "26:05".
    ''' </summary>
    Public Function HoursMinutes(ByVal minutes As Long) As String
        Return (CStr(minutes \ 60) & ":" & (minutes Mod 60).ToString("00"))
    End Function

    ''' <summary>
    ''' Example: 1565 minutes gives 1 day, (1565 mod 1440) \ 60 = 2 hours and 1565 mod 60 = 5
    ''' minutes, which is "1 Days 2 hours 5 minutes". The unit words are fixed and do not change
    ''' with the count.
    ''' </summary>
    Public Function DaysHoursMinutes(ByVal minutes As Long) As String
        Dim Days, Hours, Mins As Long
        Dim Result(5) As String
        Days = minutes \ 1440
        Hours = (minutes Mod 1440) \ 60
        Mins = minutes Mod 60
        Result(0) = Days.ToString
        Result(1) = " Days "
        Result(2) = Hours.ToString
        Result(3) = " hours "
        Result(4) = Mins.ToString("0")
        Result(5) = " minutes"
        Return String.Concat(Result)
    End Function

    ''' <summary>
    ''' P1 scales by 100 and keeps one decimal using the current culture's percent pattern, so 0.875
    ''' gives 87.5 with a percent sign. The two trailing spaces separate it from the duration text
    ''' that callers append.
    ''' </summary>
    Public Function Percentage(ByVal number As Single) As String
        Return String.Format("{0:P1}  ", number)
    End Function

    ''' <summary>
    ''' Writes over or under text into the label column of the alert's row in the grid, then colors
    ''' the excursion's sheet rows from A to H. Adding 2 maps zero-based reading indexes to sheet
    ''' rows below the header, so readings 10 to 14 color A12:H16. A limit that is neither over nor
    ''' under throws.
    ''' </summary>
    Public Sub ColorExcursionData(ByVal Excursion As StatsClass.Excursion, ByVal AryData As Object(,))
        Dim range As String
        Try
            Thread.CurrentThread.CurrentCulture = m_ExcelCulture

            If Excursion.IsAlert Then
                AryData(Excursion.iSoftAlert, My.Settings.sAlertLabelColumn) = IIf(Excursion.AlertLimit.IsOver, "Over", "Under") & " Temperature"
            End If

            range = String.Format("A{0}:H{1}", Excursion.iSoftStart + 2, Excursion.iSoftEnd + 2)
            If Excursion.AlertLimit.IsOver Then
                shtParsedData.Range(range).Font.ColorIndex = 3
            ElseIf Excursion.AlertLimit.IsUnder Then
                shtParsedData.Range(range).Font.ColorIndex = 41
            Else
                Throw New InvalidOperationException("TTI not implemented")
            End If
        Finally
            Thread.CurrentThread.CurrentCulture = m_AppCulture
        End Try
    End Sub
    ''' <summary>
    ''' Builds the chart title line by line: the label ID, the optional PQI remaining, a blank
    ''' separator, then notes for a corrupt date stamp and for a daylight saving change during the
    ''' recording.
    ''' </summary>
    Public Sub SetupGraphTitle(ByVal Label As ReaderData.LabelInfo, ByVal RecvInfo As RecvInfoClass, ByVal Stats As StatsClass)
        Dim ErrorCellStart As Integer = 0
        Thread.CurrentThread.CurrentCulture = m_ExcelCulture

        Dim graphTitle As String = String.Format(My.Resources.GraphTitleLabelID, mSerialNumber)

        Dim dateLabelEnabled As Date = IIf(Label.mHeader.IsFull And Stats.SoftData.Items.Count > 0, CType(Stats.SoftData.Items.Item(Stats.SoftData.Items.Count - 1), StatsClass.SoftDataItem).StartTime, RecvInfo.RecvDateTime)
        ' A transition is reported when the daylight saving status differs between the recording
        ' start and the end time chosen above.
        Dim daylightTransition As Boolean = (RecvInfo.RecvTimeZone.IsDaylightSavingTime(Label.mData.GetStartDate) <> RecvInfo.RecvTimeZone.IsDaylightSavingTime(dateLabelEnabled))

        If DraleRio.chkPQI.Checked And Label.mData.ttiEnabled Then
            graphTitle += vbLf & My.Resources.PQIRemainingEquals & Format(Label.mData.GetLifeRemainingACC(), "0.00%")
            ' The extra line feed is skipped only when PQI is shown and both the corruption note
            ' and the daylight note follow.
            If Not (mdatecorruption And daylightTransition) Then
                graphTitle = (graphTitle) & vbLf
            End If
        Else
            graphTitle = (graphTitle) & vbLf
        End If

        If mdatecorruption = True Then
            If ErrorCellStart = 0 Then ErrorCellStart = graphTitle.Length
            graphTitle += vbLf & My.Resources.ErrorNote0502DateCorruption
        End If

        If daylightTransition Then
            graphTitle += vbLf & My.Resources.DaylightSavingTimeWarning
        End If

        chEmbeddedChart.ChartTitle.Characters.Text = graphTitle
        Dim excelVer As Integer
        Try
            ' Only the major version before the first dot is compared. A parse failure is logged,
            ' and the title keeps the template's position.
            excelVer = Int32.Parse(mExcelVersion.Split(New Char() {"."c})(0))
            If excelVer >= 12 Then
                chEmbeddedChart.ChartTitle.Position = -4105
            End If
        Catch
            msgLog("Unable to parse Excel version.")
        End Try

        Dim chtShape As Object
        ' The notes text box is anchored at the plot area's left edge and the title's top, 150 by
        ' 30 points.
        chtShape = chEmbeddedChart.Shapes.AddTextBox(1, chEmbeddedChart.PlotArea.Left, chEmbeddedChart.ChartTitle.Top, 150, 30)
        With chtShape
            .TextFrame.Characters.Text = My.Resources.ChartNotesHeader
        End With
        Thread.CurrentThread.CurrentCulture = m_AppCulture
    End Sub
    ''' <summary>
    ''' Sets the caption and tick spacing on the category axis, the caption and automatic scaling on
    ''' the primary value axis, and either a fixed scale or removal for the secondary value axis.
    ''' </summary>
    Public Sub SetupAxes(ByVal Label As ReaderData.LabelInfo, ByVal RecvInfo As RecvInfoClass, ByVal Stats As StatsClass, ByVal ttiEnabledOnLabel As Boolean)

        Dim data As TagData = Label.mData
        Dim caption As String
        Thread.CurrentThread.CurrentCulture = m_ExcelCulture

        With chEmbeddedChart.Axes(1, 1)
            .HasTitle = True
            With .AxisTitle
                .Font.Name = "Arial"
                .Font.Size = 10
                .Font.Bold = True
                Dim dateLabelEnabled As Date = IIf(Label.mHeader.IsFull And Stats.SoftData.Items.Count > 0, CType(Stats.SoftData.Items.Item(Stats.SoftData.Items.Count - 1), StatsClass.SoftDataItem).StartTime, RecvInfo.RecvDateTime)
                caption = "Time: " + IIf(RecvInfo.RecvTimeZone.IsDaylightSavingTime(dateLabelEnabled), _
                                         RecvInfo.RecvTimeZone.DaylightName, RecvInfo.RecvTimeZone.StandardName)
                .Caption = caption
            End With

            ' Aims for about ten labels and twenty tick marks; for example, 200 readings give a
            ' label every 20 readings and a mark every 10.
            If Stats.SoftData.Items.Count < 10 Then
                .TickLabelSpacing = 1
            Else
                .TickLabelSpacing = Stats.SoftData.Items.Count / 10
            End If
            If Stats.SoftData.Items.Count < 20 Then
                .TickMarkSpacing = 1
            Else
                .TickMarkSpacing = Stats.SoftData.Items.Count / 20
            End If
        End With

        With chEmbeddedChart.Axes(2, 1)
            .HasTitle = True
            With .AxisTitle
                .Font.Name = "Arial"
                .Font.Size = 10
                .Font.Bold = True

                ' Any other scale text leaves the template's caption unchanged.
                Select Case mTemperatureScale
                    Case "Fahrenheit"
                        .Caption = String.Format(My.Resources.GraphTemperatureAxis, "F")
                    Case "Celsius"
                        .Caption = String.Format(My.Resources.GraphTemperatureAxis, "C")
                End Select

            End With
            .MinimumScaleIsAuto = True
            .MaximumScaleIsAuto = True
            .MajorUnitIsAuto = True
            .MinorUnitIsAuto = True
            ' The category axis crosses at the bottom of the automatic value range.
            .CrossesAt = .MinimumScale
        End With

        Dim AxisY2 = chEmbeddedChart.Axes(2, 2)
        ' The secondary axis is fixed to 0 to 1 for the PQI series. Without PQI it is deleted,
        ' except when Excel reports version "11.0".
        If DraleRio.chkPQI.Checked And ttiEnabledOnLabel Then
            AxisY2.MaximumScale = 1
            AxisY2.MinimumScale = 0
        ElseIf Not mExcelVersion.Equals("11.0") Then
            AxisY2.Delete()
        End If
        Thread.CurrentThread.CurrentCulture = m_AppCulture
    End Sub

    ''' <summary>
    ''' Styles the alert limit series. Series 1 is the temperature, and each defined limit, in
    ''' order, takes the next series index, matching the order in which CopyAryData enqueues them.
    ''' Over and under limits get different border colors, and both get the same line weight and no
    ''' markers.
    ''' </summary>
    Public Sub ColorAlertLines(ByVal Label As ReaderData.LabelInfo)
        Thread.CurrentThread.CurrentCulture = m_ExcelCulture

        Dim serIndex As Integer = 1
        For Level As Integer = 0 To 1
            If Label.mHeader.AlertLimits(Level).IsDefined Then
                serIndex = serIndex + 1
                If Label.mHeader.AlertLimits(Level).IsOver Then
                    With chEmbeddedChart.SeriesCollection(serIndex)
                        With .border
                            .ColorIndex = 3
                            .Weight = -4138
                        End With
                        .MarkerStyle = -4142
                    End With
                ElseIf Label.mHeader.AlertLimits(Level).IsUnder Then
                    With chEmbeddedChart.SeriesCollection(serIndex)
                        With .border
                            .ColorIndex = 5
                            .Weight = -4138
                        End With
                        .MarkerStyle = -4142
                    End With
                End If
            End If
        Next
        Thread.CurrentThread.CurrentCulture = m_AppCulture
    End Sub
    ''' <summary>
    ''' When the zoom option is checked, adds two drop-downs on the chart sheet that pick a start
    ''' and an end reading, and rebinds every series to named OFFSET ranges driven by those picks.
    ''' LastDataRowIndex is the sheet row of the last reading.
    ''' </summary>
    Public Sub AddZoomTool(ByVal LastDataRowIndex As Integer)
        Thread.CurrentThread.CurrentCulture = m_ExcelCulture

        If DraleRio.chkZoomTool.Checked Then
            Dim countRows As Integer = LastDataRowIndex
            Dim dynamicRange As String
            Dim formula As String

            With shtChart
                .Range("D33:O37").Interior.ColorIndex = 17 'Change background to dark blue
                With .GroupBoxes.Add(192, 420, 480, 38) 'Set location and size of group box
                    .Characters.Text = "WeldaRio Zoom Tool (" & Globals.BuildVersionString & ")"
                End With

                With .Labels.Add(210, 434, 85, 20) 'Set location of start date text
                    .Characters.Text = "Start Date and Time:"
                End With
                ' Both drop-downs list the time cells from row 2 to the last reading. The selected
                ' list position, starting at 1, goes into B2 or C2 of the chart sheet.
                dynamicRange = String.Format("'{0}'!$A2:$A${1}", shtParsedData.Name, countRows)

                With .DropDowns.Add(298, 434, 120, 14) 'Set location and size of dropdown
                    .ListFillRange = dynamicRange 'what is the source of the dropdown
                    .LinkedCell = "B2" 'What cell will the selection be entered into
                    .DropDownLines = 20
                End With

                With .Labels.Add(438, 434, 85, 20) 'Set location of end date text
                    .Characters.Text = "End Date and Time:"
                End With

                With .DropDowns.Add(518, 434, 120, 14) 'Set location and size of dropdown
                    .ListFillRange = dynamicRange 'From what range will ListFilRange Get The Data Listing
                    .LinkedCell = "C2" 'What cell will the selection be entered into
                    .DropDownLines = 20
                End With
                ' The initial selection covers all readings: position 1 and the last position,
                ' which is countRows - 1 because readings start in row 2.
                .Range("B2").Value = 1
                .Range("C2").Value = countRows - 1
                ' Creates one name per column offset, DynamicRange0 for time column A and one for
                ' each series' column, so the PQI values in column G get DynamicRange6. Example
                ' with 100 readings and both default picks: OFFSET shifts A1:A101 down by 1 row and
                ' takes 100 - 1 + 1 = 100 rows, which are rows 2 to 101.
                For Each ChartDataIndex As Integer In {0}.Concat(mDataSeriesColumns)

                    'Create dynamic range Formula
                    'the OFFSET function parameters are:  Base Range, # of row shift, # of column shift, +/- count rows, +/- count columns
                    formula = "=OFFSET('" & shtParsedData.Name & "'!$A$1:$A$" + LastDataRowIndex.ToString() & ", '" & _
                        shtChart.Name & "'!$B$2, " & ChartDataIndex.ToString & ", '" & shtChart.Name & "'!$C$2 - '" & _
                        shtChart.Name & "'!$B$2 + 1, 1)"
                    .Names.Add("DynamicRange" + ChartDataIndex.ToString, formula)
                Next
            End With

            With chEmbeddedChart
                ' Each series takes its values from the dynamic range of its own column, and all
                ' series share DynamicRange0 for their times.
                For ChartDataIndex As Integer = 1 To mDataSeriesColumns.Count
                    With .SeriesCollection(ChartDataIndex)

                        .XValues = String.Format("='{0}'!DynamicRange0", shtChart.Name) 'Time dynamic range
                        .Values = String.Format("='{0}'!DynamicRange" + mDataSeriesColumns(ChartDataIndex - 1).ToString(), shtChart.Name) 'Data dynamic range
                    End With
                Next
            End With
        End If

        Thread.CurrentThread.CurrentCulture = m_AppCulture
    End Sub


    ''' <summary>
    ''' Makes the hidden instance visible; the workbook stays open.
    ''' </summary>
    Public Sub ShowExcel()
        Thread.CurrentThread.CurrentCulture = m_ExcelCulture
        mExcelApp.Visible = True
        Thread.CurrentThread.CurrentCulture = m_AppCulture
    End Sub
    Public Sub CleanupExcel()
        CloseExcelFileWithoutSaving()
        Thread.CurrentThread.CurrentCulture = m_ExcelCulture
        mExcelApp.Quit()
        Thread.CurrentThread.CurrentCulture = m_AppCulture
    End Sub

	''' <summary>
	''' Finishes and saves the current workbook: picks an unused file name, writes the version and
	''' log lines, hides the raw sheet, selects the sheet the file opens on, protects the sheets,
	''' saves, and closes. Clearing mWorkbook afterwards makes CloseExcelFileWithoutSaving skip it.
	''' </summary>
	Public Sub SaveExcelFile(ByVal HasData As Boolean, ByVal BuildVersion As String, ByVal ReaderVersion As String)
		Try

            Thread.CurrentThread.CurrentCulture = m_ExcelCulture

			Dim FileName As String
			Dim FileNamePrefix As String
			Dim i As Integer

            ' When the global data problem flag is set, "-Data" is added to the file name.
            If gDataProblem Then
                FileNamePrefix = mSaveFolder & "\" & mSerialNumber & "-Data"
            Else
                FileNamePrefix = mSaveFolder & "\" & mSerialNumber
            End If
			FileName = FileNamePrefix & ".xls"

            i = 1
            ' Str puts a leading space before the number, so duplicates are named, for example,
            ' "ABC - 1.xls", then "ABC - 2.xls", until a free name is found.
            While (My.Computer.FileSystem.FileExists(FileName))
                FileName = FileNamePrefix & " -" & Str(i) & ".xls"
                i += 1
            End While

			WriteLogToRawData(BuildVersion, ReaderVersion)
			' The raw data sheet is hidden in every saved file.
			shtRawData.Visible = 0

			' With readings, the file opens on the chart sheet, which is found by its serial
			' number name. Without readings, the raw data, parsed data and chart sheets are hidden
			' and the summary is shown.
			If HasData Then
                mWorkbook.Sheets(mSerialNumber).Select() 'NOTE:  If you ever change the workbook code then you have to test this code
                mWorkbook.ActiveSheet.ChartObjects(1).Activate()
            Else
                mWorkbook.Sheets(4).Visible = 2
                mWorkbook.Sheets(3).Visible = 2
                mWorkbook.Sheets(1).Visible = 2
                mWorkbook.Sheets(2).Select() 'NOTE:  If you ever change the workbook code then you have to test this code
                mWorkbook.ActiveSheet.Activate()
            End If

            ' Protection is applied after every write to the sheets, since Excel rejects writes to
            ' protected cells.
            ProtectWorkbook()
			Try
                ' The first attempt passes an explicit file format. If it fails, a save in Excel's
                ' default format is tried; if that also fails, the first exception is logged and
                ' the workbook is still closed.
                mWorkbook.SaveAs(FileName, fileformat:=56)
            Catch SavingException As Exception
                Try
                    mWorkbook.SaveAs(FileName)
                Catch ex As Exception
                    Dim ShortFileName As String = FileName.Substring((mSaveFolder & "\").Length)
                    msgException(SavingException, "SaveAs Failed: SerialNumber length=" & mSerialNumber.Length.ToString & " SerialNumber='" & mSerialNumber & "' file='" & FileName & "' " & SavingException.Message & Environment.NewLine & ShortFileName & Environment.NewLine & My.Resources.IfTheProblemPersists)

                End Try
            End Try
            mWorkbook.Close()
            mWorkbook = Nothing

		Finally
			Thread.CurrentThread.CurrentCulture = m_AppCulture
		End Try
	End Sub

	''' <summary>
	''' Does nothing when no workbook is open, so it can follow SaveExcelFile.
	''' </summary>
	Public Sub CloseExcelFileWithoutSaving()
		Thread.CurrentThread.CurrentCulture = m_ExcelCulture
		If Not mWorkbook Is Nothing Then
            mWorkbook.Close(SaveChanges:=False)
            mWorkbook = Nothing
        End If
		Thread.CurrentThread.CurrentCulture = m_AppCulture
	End Sub

#Region "IDisposable Support"
	Private disposedValue As Boolean = False		' To detect redundant calls

	' IDisposable
	Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' Disposing quits Excel once, and disposedValue prevents a second Quit. No finalizer is
        ' declared, so Excel is quit only through Dispose.
        If Not Me.disposedValue Then
            If disposing Then
                CleanupExcel()
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
#End Region

End Class
