Option Strict On
Option Explicit On


Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("PriraTec.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ApplicationVersion() As String
            Get
                Return ResourceManager.GetString("ApplicationVersion", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ApplicationVersionBeta() As String
            Get
                Return ResourceManager.GetString("ApplicationVersionBeta", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property Cancel() As String
            Get
                Return ResourceManager.GetString("Cancel", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property CancellationPending() As String
            Get
                Return ResourceManager.GetString("CancellationPending", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ChartNotesHeader() As String
            Get
                Return ResourceManager.GetString("ChartNotesHeader", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ClearingWeldaRioReaderMemory() As String
            Get
                Return ResourceManager.GetString("ClearingWeldaRioReaderMemory", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ConnectReader() As String
            Get
                Return ResourceManager.GetString("ConnectReader", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property Consecutive() As String
            Get
                Return ResourceManager.GetString("Consecutive", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ContactInfo() As String
            Get
                Return ResourceManager.GetString("ContactInfo", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ContinueCaption() As String
            Get
                Return ResourceManager.GetString("ContinueCaption", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property CoolDownPeriodStillActive() As String
            Get
                Return ResourceManager.GetString("CoolDownPeriodStillActive", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property Copyright() As String
            Get
                Return ResourceManager.GetString("Copyright", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property Cumulative() As String
            Get
                Return ResourceManager.GetString("Cumulative", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property DaylightSavingTimeWarning() As String
            Get
                Return ResourceManager.GetString("DaylightSavingTimeWarning", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property Download() As String
            Get
                Return ResourceManager.GetString("Download", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Download_Bkg_PK() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Download_Bkg_PK", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property DownloadCanceled() As String
            Get
                Return ResourceManager.GetString("DownloadCanceled", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property DownloadComplete() As String
            Get
                Return ResourceManager.GetString("DownloadComplete", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property DownloadComplete1LabelRead() As String
            Get
                Return ResourceManager.GetString("DownloadComplete1LabelRead", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property DownloadCompleteClearContentsConfirmation() As String
            Get
                Return ResourceManager.GetString("DownloadCompleteClearContentsConfirmation", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property DownloadCompleteLabelsRead() As String
            Get
                Return ResourceManager.GetString("DownloadCompleteLabelsRead", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property DownloadCompleteTitle() As String
            Get
                Return ResourceManager.GetString("DownloadCompleteTitle", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property DownloadError() As String
            Get
                Return ResourceManager.GetString("DownloadError", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property DownloadErrorDetails1() As String
            Get
                Return ResourceManager.GetString("DownloadErrorDetails1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property DownloadErrorDetails2() As String
            Get
                Return ResourceManager.GetString("DownloadErrorDetails2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property DownloadErrorInspectTheData() As String
            Get
                Return ResourceManager.GetString("DownloadErrorInspectTheData", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property DownloadErrorShort() As String
            Get
                Return ResourceManager.GetString("DownloadErrorShort", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property DownloadErrorTitle() As String
            Get
                Return ResourceManager.GetString("DownloadErrorTitle", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property Downloading1Label() As String
            Get
                Return ResourceManager.GetString("Downloading1Label", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property DownloadingLabels() As String
            Get
                Return ResourceManager.GetString("DownloadingLabels", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property EndOfCoolDownPeriod() As String
            Get
                Return ResourceManager.GetString("EndOfCoolDownPeriod", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property EraseBtn() As String
            Get
                Return ResourceManager.GetString("EraseBtn", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrCode052200CorruptHeader() As String
            Get
                Return ResourceManager.GetString("ErrCode052200CorruptHeader", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrCode052201CorruptData() As String
            Get
                Return ResourceManager.GetString("ErrCode052201CorruptData", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorGenericMessage() As String
            Get
                Return ResourceManager.GetString("ErrorGenericMessage", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorInvalidDate() As String
            Get
                Return ResourceManager.GetString("ErrorInvalidDate", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorInvalidPathCaption() As String
            Get
                Return ResourceManager.GetString("ErrorInvalidPathCaption", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorInvalidPathMessage() As String
            Get
                Return ResourceManager.GetString("ErrorInvalidPathMessage", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorInvalidSerialNumber() As String
            Get
                Return ResourceManager.GetString("ErrorInvalidSerialNumber", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorLabelChecksum() As String
            Get
                Return ResourceManager.GetString("ErrorLabelChecksum", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorLabelChecksumCaption() As String
            Get
                Return ResourceManager.GetString("ErrorLabelChecksumCaption", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorNoDataCaption() As String
            Get
                Return ResourceManager.GetString("ErrorNoDataCaption", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorNoDataMessage() As String
            Get
                Return ResourceManager.GetString("ErrorNoDataMessage", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorNoNetwork_HM() As String
            Get
                Return ResourceManager.GetString("ErrorNoNetwork_HM", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorNoNetwork_TC() As String
            Get
                Return ResourceManager.GetString("ErrorNoNetwork_TC", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorNoNetworkTitle() As String
            Get
                Return ResourceManager.GetString("ErrorNoNetworkTitle", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorNoSoftData() As String
            Get
                Return ResourceManager.GetString("ErrorNoSoftData", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorNote0502DateCorruption() As String
            Get
                Return ResourceManager.GetString("ErrorNote0502DateCorruption", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorNoteDataCorruption() As String
            Get
                Return ResourceManager.GetString("ErrorNoteDataCorruption", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorOpenFileWithSameName() As String
            Get
                Return ResourceManager.GetString("ErrorOpenFileWithSameName", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorOpenFileWithSameNameMessage() As String
            Get
                Return ResourceManager.GetString("ErrorOpenFileWithSameNameMessage", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorParsingCaption() As String
            Get
                Return ResourceManager.GetString("ErrorParsingCaption", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorProcessingFatalMessage() As String
            Get
                Return ResourceManager.GetString("ErrorProcessingFatalMessage", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorReaderChecksum() As String
            Get
                Return ResourceManager.GetString("ErrorReaderChecksum", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorReaderChecksumCaption() As String
            Get
                Return ResourceManager.GetString("ErrorReaderChecksumCaption", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorUnableToInitializeSaveFolder() As String
            Get
                Return ResourceManager.GetString("ErrorUnableToInitializeSaveFolder", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorUnableToLoadComponent() As String
            Get
                Return ResourceManager.GetString("ErrorUnableToLoadComponent", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorUnableToRecoverCaption() As String
            Get
                Return ResourceManager.GetString("ErrorUnableToRecoverCaption", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorUnableToRecoverMessage() As String
            Get
                Return ResourceManager.GetString("ErrorUnableToRecoverMessage", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ExcelNotFoundCaption() As String
            Get
                Return ResourceManager.GetString("ExcelNotFoundCaption", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ExcelNotFoundMessage() As String
            Get
                Return ResourceManager.GetString("ExcelNotFoundMessage", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ExcelParsedDataTabName() As String
            Get
                Return ResourceManager.GetString("ExcelParsedDataTabName", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ExcelRawDataTabName() As String
            Get
                Return ResourceManager.GetString("ExcelRawDataTabName", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ExcelSummaryTabName() As String
            Get
                Return ResourceManager.GetString("ExcelSummaryTabName", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ExcelWorkbookTitle() As String
            Get
                Return ResourceManager.GetString("ExcelWorkbookTitle", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property FindReader() As String
            Get
                Return ResourceManager.GetString("FindReader", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property FirstLowerAlert() As String
            Get
                Return ResourceManager.GetString("FirstLowerAlert", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property FirstLowerLimitLabel() As String
            Get
                Return ResourceManager.GetString("FirstLowerLimitLabel", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property FirstUpperAlert() As String
            Get
                Return ResourceManager.GetString("FirstUpperAlert", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property FirstUpperLimitLabel() As String
            Get
                Return ResourceManager.GetString("FirstUpperLimitLabel", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property FutureDateTime() As String
            Get
                Return ResourceManager.GetString("FutureDateTime", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property GraphCumulativeOverHeading() As String
            Get
                Return ResourceManager.GetString("GraphCumulativeOverHeading", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property GraphCumulativeUnderHeading() As String
            Get
                Return ResourceManager.GetString("GraphCumulativeUnderHeading", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property GraphTemperatureAxis() As String
            Get
                Return ResourceManager.GetString("GraphTemperatureAxis", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property GraphTimeAxis() As String
            Get
                Return ResourceManager.GetString("GraphTimeAxis", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property GraphTitleLabelID() As String
            Get
                Return ResourceManager.GetString("GraphTitleLabelID", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property GraphTitleTimeString() As String
            Get
                Return ResourceManager.GetString("GraphTitleTimeString", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property IfTheProblemPersists() As String
            Get
                Return ResourceManager.GetString("IfTheProblemPersists", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property Initializing() As String
            Get
                Return ResourceManager.GetString("Initializing", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property InvalidDate() As String
            Get
                Return ResourceManager.GetString("InvalidDate", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property InvalidDatetime() As String
            Get
                Return ResourceManager.GetString("InvalidDatetime", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property InvalidReceivingInformation() As String
            Get
                Return ResourceManager.GetString("InvalidReceivingInformation", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property InvalidTime() As String
            Get
                Return ResourceManager.GetString("InvalidTime", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property LocationIsRequired() As String
            Get
                Return ResourceManager.GetString("LocationIsRequired", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property LogFile() As String
            Get
                Return ResourceManager.GetString("LogFile", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property LowerLimitLabel() As String
            Get
                Return ResourceManager.GetString("LowerLimitLabel", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property Notes() As String
            Get
                Return ResourceManager.GetString("Notes", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property WeldaRioCompanyName() As String
            Get
                Return ResourceManager.GetString("WeldaRioCompanyName", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ParsedDataConsecutiveOverTimerLabel() As String
            Get
                Return ResourceManager.GetString("ParsedDataConsecutiveOverTimerLabel", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ParsedDataConsecutiveUnderTimerLabel() As String
            Get
                Return ResourceManager.GetString("ParsedDataConsecutiveUnderTimerLabel", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ParsedDataCumulativeOverTimerLabel() As String
            Get
                Return ResourceManager.GetString("ParsedDataCumulativeOverTimerLabel", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ParsedDataCumulativeUnderTimerLabel() As String
            Get
                Return ResourceManager.GetString("ParsedDataCumulativeUnderTimerLabel", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ParsedDataPercentFormat() As String
            Get
                Return ResourceManager.GetString("ParsedDataPercentFormat", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ParsedDataShortDateFormat() As String
            Get
                Return ResourceManager.GetString("ParsedDataShortDateFormat", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property Parsing1Label() As String
            Get
                Return ResourceManager.GetString("Parsing1Label", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ParsingLabels() As String
            Get
                Return ResourceManager.GetString("ParsingLabels", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property PatentsPending() As String
            Get
                Return ResourceManager.GetString("PatentsPending", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property PossibleDataCorruption() As String
            Get
                Return ResourceManager.GetString("PossibleDataCorruption", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property PossibleDataCorruptionMessage() As String
            Get
                Return ResourceManager.GetString("PossibleDataCorruptionMessage", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property PQINoValueDefined() As String
            Get
                Return ResourceManager.GetString("PQINoValueDefined", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property PQIRemainingEquals() As String
            Get
                Return ResourceManager.GetString("PQIRemainingEquals", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property PQIRemainingString() As String
            Get
                Return ResourceManager.GetString("PQIRemainingString", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ReaderError() As String
            Get
                Return ResourceManager.GetString("ReaderError", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ReaderErrorTitle() As String
            Get
                Return ResourceManager.GetString("ReaderErrorTitle", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ReaderNotFound() As String
            Get
                Return ResourceManager.GetString("ReaderNotFound", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ReaderNotFoundConnectError() As String
            Get
                Return ResourceManager.GetString("ReaderNotFoundConnectError", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ReaderNotFoundErrorTitle() As String
            Get
                Return ResourceManager.GetString("ReaderNotFoundErrorTitle", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ReaderReady1Label() As String
            Get
                Return ResourceManager.GetString("ReaderReady1Label", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ReaderReadyEmpty() As String
            Get
                Return ResourceManager.GetString("ReaderReadyEmpty", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ReaderReadyLabels() As String
            Get
                Return ResourceManager.GetString("ReaderReadyLabels", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ReaderVersion() As String
            Get
                Return ResourceManager.GetString("ReaderVersion", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ReaderVersionBetaFormat() As String
            Get
                Return ResourceManager.GetString("ReaderVersionBetaFormat", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ReaderVersionFormat() As String
            Get
                Return ResourceManager.GetString("ReaderVersionFormat", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ReaderVersionUnavailable() As String
            Get
                Return ResourceManager.GetString("ReaderVersionUnavailable", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Receive() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Receive", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ReceiveTitle() As String
            Get
                Return ResourceManager.GetString("ReceiveTitle", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SecondLowerAlert() As String
            Get
                Return ResourceManager.GetString("SecondLowerAlert", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SecondLowerLimitLabel() As String
            Get
                Return ResourceManager.GetString("SecondLowerLimitLabel", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SecondUpperAlert() As String
            Get
                Return ResourceManager.GetString("SecondUpperAlert", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SecondUpperLimitLabel() As String
            Get
                Return ResourceManager.GetString("SecondUpperLimitLabel", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SeriesFirstAlertColumn() As String
            Get
                Return ResourceManager.GetString("SeriesFirstAlertColumn", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SeriesFirstAlertName() As String
            Get
                Return ResourceManager.GetString("SeriesFirstAlertName", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SeriesPQIColumn() As String
            Get
                Return ResourceManager.GetString("SeriesPQIColumn", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SeriesPQIName() As String
            Get
                Return ResourceManager.GetString("SeriesPQIName", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SeriesSecondAlertColumn() As String
            Get
                Return ResourceManager.GetString("SeriesSecondAlertColumn", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SeriesSecondAlertName() As String
            Get
                Return ResourceManager.GetString("SeriesSecondAlertName", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SeriesTempColumn() As String
            Get
                Return ResourceManager.GetString("SeriesTempColumn", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SeriesTempName() As String
            Get
                Return ResourceManager.GetString("SeriesTempName", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SeriesTimeColumn() As String
            Get
                Return ResourceManager.GetString("SeriesTimeColumn", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Settings_Bkg_PK() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Settings_Bkg_PK", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SkipLabel() As String
            Get
                Return ResourceManager.GetString("SkipLabel", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property t2ActivationDate() As String
            Get
                Return ResourceManager.GetString("t2ActivationDate", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property t2Alert1() As String
            Get
                Return ResourceManager.GetString("t2Alert1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property t2Alert2() As String
            Get
                Return ResourceManager.GetString("t2Alert2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property t2AverageTemperature() As String
            Get
                Return ResourceManager.GetString("t2AverageTemperature", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property t2CoolDownPeriod() As String
            Get
                Return ResourceManager.GetString("t2CoolDownPeriod", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property t2DegreeMinutes1() As String
            Get
                Return ResourceManager.GetString("t2DegreeMinutes1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property t2DegreeMinutes2() As String
            Get
                Return ResourceManager.GetString("t2DegreeMinutes2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property t2DetailedAlertInformation() As String
            Get
                Return ResourceManager.GetString("t2DetailedAlertInformation", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property T2LabelSerialNumber() As String
            Get
                Return ResourceManager.GetString("T2LabelSerialNumber", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property t2LabelType() As String
            Get
                Return ResourceManager.GetString("t2LabelType", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property t2MaxTemper() As String
            Get
                Return ResourceManager.GetString("t2MaxTemper", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property t2MinTemper() As String
            Get
                Return ResourceManager.GetString("t2MinTemper", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property t2MKT() As String
            Get
                Return ResourceManager.GetString("t2MKT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property t2WeldaRioLabelType() As String
            Get
                Return ResourceManager.GetString("t2WeldaRioLabelType", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property t2RecvDate() As String
            Get
                Return ResourceManager.GetString("t2RecvDate", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property t2RecvLoc() As String
            Get
                Return ResourceManager.GetString("t2RecvLoc", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property t2ReportTitle() As String
            Get
                Return ResourceManager.GetString("t2ReportTitle", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property t2ShippingInformation() As String
            Get
                Return ResourceManager.GetString("t2ShippingInformation", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property t2StdDev() As String
            Get
                Return ResourceManager.GetString("t2StdDev", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property t2TemperatureInformation() As String
            Get
                Return ResourceManager.GetString("t2TemperatureInformation", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property t2TimeOutsideAlert1() As String
            Get
                Return ResourceManager.GetString("t2TimeOutsideAlert1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property t2TimeOutsideAlert2() As String
            Get
                Return ResourceManager.GetString("t2TimeOutsideAlert2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property t2TimeZone() As String
            Get
                Return ResourceManager.GetString("t2TimeZone", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property t2TotalNumberOfAlerts() As String
            Get
                Return ResourceManager.GetString("t2TotalNumberOfAlerts", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property t2TotalTimeWithinLimits() As String
            Get
                Return ResourceManager.GetString("t2TotalTimeWithinLimits", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TempColumnLabel() As String
            Get
                Return ResourceManager.GetString("TempColumnLabel", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TimeColumnLabel() As String
            Get
                Return ResourceManager.GetString("TimeColumnLabel", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TimeOutOfRangeFormatString() As String
            Get
                Return ResourceManager.GetString("TimeOutOfRangeFormatString", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TooManyReadersAttached() As String
            Get
                Return ResourceManager.GetString("TooManyReadersAttached", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TooManyReadersAttachedCaption() As String
            Get
                Return ResourceManager.GetString("TooManyReadersAttachedCaption", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property Trademark() As String
            Get
                Return ResourceManager.GetString("Trademark", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property UnplugAndRetry() As String
            Get
                Return ResourceManager.GetString("UnplugAndRetry", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property UpdateConfirmation() As String
            Get
                Return ResourceManager.GetString("UpdateConfirmation", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property UpdateDetails() As String
            Get
                Return ResourceManager.GetString("UpdateDetails", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property UpdatedLabelFirmwareCaption() As String
            Get
                Return ResourceManager.GetString("UpdatedLabelFirmwareCaption", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property UpdateDriverInstallHelpCaption() As String
            Get
                Return ResourceManager.GetString("UpdateDriverInstallHelpCaption", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property UpdateDriverInstallHelpQuery() As String
            Get
                Return ResourceManager.GetString("UpdateDriverInstallHelpQuery", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property UpdateInProgress() As String
            Get
                Return ResourceManager.GetString("UpdateInProgress", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property UpdateLaunchingUtility() As String
            Get
                Return ResourceManager.GetString("UpdateLaunchingUtility", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property UpdateRecommendation() As String
            Get
                Return ResourceManager.GetString("UpdateRecommendation", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property UpdateResettingReader() As String
            Get
                Return ResourceManager.GetString("UpdateResettingReader", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property UpdateReviewHelp() As String
            Get
                Return ResourceManager.GetString("UpdateReviewHelp", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property UpdateRunning() As String
            Get
                Return ResourceManager.GetString("UpdateRunning", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property UpdateWaitForDriverInstall() As String
            Get
                Return ResourceManager.GetString("UpdateWaitForDriverInstall", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property UpdateWaitForDriverInstallCaption() As String
            Get
                Return ResourceManager.GetString("UpdateWaitForDriverInstallCaption", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property UpperLimitLabel() As String
            Get
                Return ResourceManager.GetString("UpperLimitLabel", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ValidReceiptInfoRequired() As String
            Get
                Return ResourceManager.GetString("ValidReceiptInfoRequired", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property WarningReaderOutOfDataTitle() As String
            Get
                Return ResourceManager.GetString("WarningReaderOutOfDataTitle", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property WarningReaderOutOfDate() As String
            Get
                Return ResourceManager.GetString("WarningReaderOutOfDate", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
