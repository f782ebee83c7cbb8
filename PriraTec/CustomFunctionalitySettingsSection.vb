Imports System.Configuration

''' <summary>
''' Root configuration section. The framework binds its XML attributes and child elements by the
''' names given in the ConfigurationProperty attributes. Each property reads or writes through the
''' base class's name-keyed indexer rather than a backing field. Its xmlSchema child holds the whole
''' export layout: body, stationID and events, with events nesting label, alerts, alertEvents and
''' temperatureLog.
''' </summary>
Friend Class CustomFunctionalitySettingsSection
    Inherits ConfigurationSection

    ''' <summary>
    ''' One constant feeds both the attribute and the indexer key, so a single edit renames both
    ''' consistently. A config file still using the old name then fails to load with an
    ''' unrecognized-attribute error.
    ''' </summary>
    Private Const m_szCustomFunctionalityHandler As String = "customFunctionalityHandler"
    ''' <summary>
    ''' Registering the name here makes customFunctionalityHandler a recognized attribute of the
    ''' section element.
    ''' </summary>
    <ConfigurationProperty(m_szCustomFunctionalityHandler)> _
    Public Property CustomFunctionalityHandler() As String
        Get
            ' The base indexer returns Object, and assigning it to a String is an implicit
            ' narrowing conversion that compiles only while Option Strict is Off.
            Dim retVal As String = Me(m_szCustomFunctionalityHandler)
            Return (retVal)

        End Get
        Set(ByVal value As String)
            ' The base class throws here when the section is read-only, as sections returned by
            ' ConfigurationManager.GetSection are.
            Me(m_szCustomFunctionalityHandler) = value
        End Set
    End Property

    Private Const m_szTransferConfig As String = "transferConfig"
    ''' <summary>
    ''' Key for the child element that carries the entire export layout.
    ''' </summary>
    Private Const m_szXMLSchema As String = "xmlSchema"

    ''' <summary>
    ''' Because the property type is a ConfigurationElement, xmlSchema maps to a nested XML element
    ''' rather than to an attribute.
    ''' </summary>
    <ConfigurationProperty(m_szXMLSchema)> _
    Public Property XMLSchema() As XMLSchema
        Get
            Dim retVal As XMLSchema = Me(m_szXMLSchema)
            Return (retVal)
        End Get
        Set(ByVal value As PriraTec.XMLSchema)
            Me(m_szXMLSchema) = value
        End Set
    End Property
End Class

''' <summary>
''' Describes the export layout as a tree of configuration elements. Each nested class below adds
''' one level, and every level carries its own tag attribute under the shared key.
''' </summary>
Friend Class XMLSchema
    Inherits System.Configuration.ConfigurationElement

    ''' <summary>
    ''' These three keys are private to XMLSchema, yet the nested classes use them as attribute
    ''' names; Visual Basic allows this because a nested type can reach its container's private
    ''' members.
    ''' </summary>
    Private Const m_szTag As String = "tag"
    Private Const m_szName As String = "name"
    Private Const m_szTimeStamp As String = "timeStamp"

    ''' <summary>
    ''' body is a plain string attribute, unlike stationID and events, which are child elements.
    ''' </summary>
    Private Const m_szBody As String = "body"
    <ConfigurationProperty(m_szBody)> _
    Public Property Body() As String
        Get
            Dim retVal As String = Me(m_szBody)
            Return (retVal)
        End Get
        Set(ByVal value As String)
            Me(m_szBody) = value
        End Set
    End Property

    ''' <summary>
    ''' stationID groups the station's identifying strings (producer, facility, line, station, local
    ''' IP and culture) as attributes on one element.
    ''' </summary>
    Private Const m_szStationID As String = "stationID"
    <ConfigurationProperty(m_szStationID)> _
    Public Property StationID() As CStationID
        Get
            Dim retVal As CStationID = Me(m_szStationID)
            Return (retVal)
        End Get
        Set(ByVal value As CStationID)
            Me(m_szStationID) = value
        End Set
    End Property


    ''' <summary>
    ''' events holds exactly one event element, because SingleEvent is a single ConfigurationElement
    ''' and not a collection.
    ''' </summary>
    Private Const m_szEvents As String = "events"
    <ConfigurationProperty(m_szEvents)> _
    Public Property Events() As CEvents
        Get
            Dim retVal As CEvents = Me(m_szEvents)
            Return (retVal)
        End Get
        Set(ByVal value As CEvents)
            Me(m_szEvents) = value
        End Set
    End Property

    ''' <summary>
    ''' All values here are kept as text, and nothing in this class parses or validates them.
    ''' </summary>
    Friend Class CStationID
        Inherits ConfigurationElement
        ''' <summary>
        ''' Tag uses the key declared on the enclosing XMLSchema class, so the same attribute name
        ''' appears on every nested element.
        ''' </summary>
        <ConfigurationProperty(m_szTag)> _
        Public Property Tag() As String
            Get
                Dim retVal As String = Me(m_szTag)
                Return retVal
            End Get
            Set(ByVal value As String)
                Me(m_szTag) = value
            End Set
        End Property

        ''' <summary>
        ''' The config file must spell the attribute as the constant's text, producer in lowercase,
        ''' not as the property name. XML attribute names are case-sensitive.
        ''' </summary>
        Private Const m_szProducer As String = "producer"

        <ConfigurationProperty(m_szProducer)> _
        Public Property Producer() As String
            Get
                Dim retVal As String = Me(m_szProducer)
                Return (retVal)
            End Get
            Set(ByVal value As String)
                Me(m_szProducer) = value
            End Set
        End Property

        Private Const m_szFacility As String = "facility"

        <ConfigurationProperty(m_szFacility)> _
        Public Property Facility() As String
            Get
                Dim retVal As String = Me(m_szFacility)
                Return (retVal)
            End Get
            Set(ByVal value As String)
                Me(m_szFacility) = value
            End Set
        End Property

        Private Const m_szLine As String = "line"

        <ConfigurationProperty(m_szLine)> _
        Public Property Line() As String
            Get
                Dim retVal As String = Me(m_szLine)
                Return (retVal)
            End Get
            Set(ByVal value As String)
                Me(m_szLine) = value
            End Set
        End Property

        Private Const m_szStation As String = "station"
        <ConfigurationProperty(m_szStation)> _
        Public Property Station() As String
            Get
                Dim retVal As String = Me(m_szStation)
                Return (retVal)
            End Get
            Set(ByVal value As String)
                Me(m_szStation) = value
            End Set
        End Property

        ''' <summary>
        ''' Stored only as text; no address format is checked here.
        ''' </summary>
        Private Const m_szLocalIP As String = "localIP"
        <ConfigurationProperty(m_szLocalIP)> _
        Public Property LocalIP() As String
            Get
                Dim retVal As String = Me(m_szLocalIP)
                Return (retVal)
            End Get
            Set(ByVal value As String)
                Me(m_szLocalIP) = value
            End Set
        End Property

        ''' <summary>
        ''' Held as a plain string. Nothing in this class turns it into a culture object or checks
        ''' that it names a real culture.
        ''' </summary>
        Private Const m_szCulture As String = "culture"
        <ConfigurationProperty(m_szCulture)> _
        Public Property Culture() As String
            Get
                Dim retVal As String = Me(m_szCulture)
                Return (retVal)
            End Get
            Set(ByVal value As String)
                Me(m_szCulture) = value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Middle level between the schema and the event. It carries its own tag and wraps the single
    ''' event element.
    ''' </summary>
    Friend Class CEvents
        Inherits ConfigurationElement

        <ConfigurationProperty(m_szTag)> _
        Public Property Tag() As String
            Get
                Dim retVal As String = Me(m_szTag)
                Return retVal
            End Get
            Set(ByVal value As String)
                Me(m_szTag) = value
            End Set
        End Property

        Private Const m_szEvent As String = "event"

        ''' <summary>
        ''' The property is named SingleEvent while its XML element is named event, so code and
        ''' config use different names for the same node.
        ''' </summary>
        <ConfigurationProperty(m_szEvent)> _
        Public Property SingleEvent() As CSingleEvent
            Get
                Dim retVal As CSingleEvent = Me(m_szEvent)
                Return (retVal)
            End Get
            Set(ByVal value As CSingleEvent)
                Me(m_szEvent) = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One event node: name, version and timeStamp attributes, plus four child elements for label
    ''' data, alert settings, alert events and the temperature log.
    ''' </summary>
    Friend Class CSingleEvent
        Inherits ConfigurationElement

        ''' <summary>
        ''' These four keys name child elements, not attributes, because the properties that use
        ''' them have element types.
        ''' </summary>
        Private Const m_szLabel As String = "label"
        Private Const m_szAlerts As String = "alerts"
        Private Const m_szAlertEvents As String = "alertEvents"
        Private Const m_szTemperatureLog As String = "temperatureLog"

        <ConfigurationProperty(m_szTag)> _
        Public Property Tag() As String
            Get
                Dim retVal As String = Me(m_szTag)
                Return retVal
            End Get
            Set(ByVal value As String)
                Me(m_szTag) = value
            End Set
        End Property

        ''' <summary>
        ''' name and timeStamp reuse the outer XMLSchema keys, while version is declared locally
        ''' below.
        ''' </summary>
        <ConfigurationProperty(m_szName)> _
        Public Property Name() As String
            Get
                Dim retVal As String = Me(m_szName)
                Return retVal
            End Get
            Set(ByVal value As String)
                Me(m_szName) = value
            End Set
        End Property

        ''' <summary>
        ''' version is stored as text, and nothing here compares it with the numeric MY_VER
        ''' constant.
        ''' </summary>
        Private Const m_szVersion As String = "version"
        <ConfigurationProperty(m_szVersion)> _
        Public Property Version() As String
            Get
                Dim retVal As String = Me(m_szVersion)
                Return retVal
            End Get
            Set(ByVal value As String)
                Me(m_szVersion) = value
            End Set
        End Property

        ''' <summary>
        ''' TimeStamp is a string attribute with no date format enforced.
        ''' </summary>
        <ConfigurationProperty(m_szTimeStamp)> _
        Public Property TimeStamp() As String
            Get
                Dim retVal As String = Me(m_szTimeStamp)
                Return retVal
            End Get
            Set(ByVal value As String)
                Me(m_szTimeStamp) = value
            End Set
        End Property

        <ConfigurationProperty(m_szLabel)> _
        Public Property Label() As CLabel
            Get
                Dim retVal As CLabel = Me(m_szLabel)
                Return (retVal)
            End Get
            Set(ByVal value As CLabel)
                Me(m_szLabel) = value
            End Set
        End Property

        ''' <summary>
        ''' alerts and alertEvents are sibling subtrees. Nothing here ties an alertEvent back to an
        ''' alert except its free-text parent attribute.
        ''' </summary>
        <ConfigurationProperty(m_szAlerts)> _
        Public Property Alerts() As CAlerts
            Get
                Dim retVal As CAlerts = Me(m_szAlerts)
                Return (retVal)
            End Get
            Set(ByVal value As CAlerts)
                Me(m_szAlerts) = value
            End Set
        End Property

        <ConfigurationProperty(m_szAlertEvents)> _
        Public Property AlertEvents() As CAlertEvents
            Get
                Dim retVal As CAlertEvents = Me(m_szAlertEvents)
                Return (retVal)
            End Get
            Set(ByVal value As CAlertEvents)
                Me(m_szAlertEvents) = value
            End Set
        End Property

        ''' <summary>
        ''' temperatureLog is the last child of event and wraps a single point element.
        ''' </summary>
        <ConfigurationProperty(m_szTemperatureLog)> _
        Public Property TemperatureLog() As CTemperatureLog
            Get
                Dim retVal As CTemperatureLog = Me(m_szTemperatureLog)
                Return (retVal)
            End Get
            Set(ByVal value As CTemperatureLog)
                Me(m_szTemperatureLog) = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Largest element: its properties describe one label's identity, receiving details,
    ''' temperature settings and summary statistics, every one stored as a string.
    ''' </summary>
    Friend Class CLabel
        Inherits ConfigurationElement

        Private Const m_szCompanyName As String = "companyName"
        Private Const m_szEntityName As String = "entityName"
        Private Const m_szUserName As String = "userName"
        Private Const m_szLoadReceivingStatus As String = "loadReceivingStatus"
        Private Const m_szSerialNumber As String = "serialNumber"
        Private Const m_szProductNumber As String = "productNumber"
        Private Const m_szWaitBeforeAlert As String = "waitBeforeAlert"
        Private Const m_szTemperatureRecordInterval As String = "temperatureRecordInterval"
        Private Const m_szLabelActivationDateTime As String = "labelActivationDateTime"
        Private Const m_szRecvDateTime As String = "recvDateTime"
        Private Const m_szRecvDestination As String = "recvDestination"
        Private Const m_szRecvTimeZone As String = "recvTimeZone"
        Private Const m_szRecvTimeZoneString As String = "recvTimeZoneString"
        Private Const m_szDaylightSavingsTime As String = "daylightSavingsTime"
        Private Const m_szTemperatureScale As String = "temperatureScale"
        Private Const m_szMinTemperature As String = "minTemperature"
        Private Const m_szMaxTemperature As String = "maxTemperature"
        Private Const m_szAvgTemperature As String = "avgTemperature"
        Private Const m_szAlertTopDegreeMinutes As String = "alertTopDegreeMinutes"
        Private Const m_szAlertBottomDegreeMinutes As String = "alertBottomDegreeMinutes"
        Private Const m_szStdDev As String = "stdDev"
        Private Const m_szTimeWithinSpec As String = "timeWithinSpec"

        <ConfigurationProperty(m_szTag)> _
        Public Property Tag() As String
            Get
                Dim retVal As String = Me(m_szTag)
                Return retVal
            End Get
            Set(ByVal value As String)
                Me(m_szTag) = value
            End Set
        End Property

        ''' <summary>
        ''' Status is free text, and no list of allowed values is checked by this class.
        ''' </summary>
        <ConfigurationProperty(m_szLoadReceivingStatus)> _
        Public Property LoadReceivingStatus() As String
            Get
                Dim retVal As String = Me(m_szLoadReceivingStatus)
                Return retVal
            End Get
            Set(ByVal value As String)
                Me(m_szLoadReceivingStatus) = value
            End Set
        End Property

        ''' <summary>
        ''' Serial and product numbers are strings, so leading zeros and letters survive exactly as
        ''' written.
        ''' </summary>
        <ConfigurationProperty(m_szSerialNumber)> _
        Public Property SerialNumber() As String
            Get
                Dim retVal As String = Me(m_szSerialNumber)
                Return retVal
            End Get
            Set(ByVal value As String)
                Me(m_szSerialNumber) = value
            End Set
        End Property

        <ConfigurationProperty(m_szProductNumber)> _
        Public Property ProductNumber() As String
            Get
                Dim retVal As String = Me(m_szProductNumber)
                Return retVal
            End Get
            Set(ByVal value As String)
                Me(m_szProductNumber) = value
            End Set
        End Property

        ''' <summary>
        ''' Although these hold durations, they are typed as String. Any text loads without a
        ''' conversion error, and reading code has to parse it to get a number.
        ''' </summary>
        <ConfigurationProperty(m_szWaitBeforeAlert)> _
        Public Property WaitBeforeAlert() As String
            Get
                Dim retVal As String = Me(m_szWaitBeforeAlert)
                Return retVal
            End Get
            Set(ByVal value As String)
                Me(m_szWaitBeforeAlert) = value
            End Set
        End Property

        <ConfigurationProperty(m_szTemperatureRecordInterval)> _
        Public Property TemperatureRecordInterval() As String
            Get
                Dim retVal As String = Me(m_szTemperatureRecordInterval)
                Return retVal
            End Get
            Set(ByVal value As String)
                Me(m_szTemperatureRecordInterval) = value
            End Set
        End Property

        ''' <summary>
        ''' Date-time values are text too; their format depends entirely on whatever writes them.
        ''' </summary>
        <ConfigurationProperty(m_szLabelActivationDateTime)> _
        Public Property LabelActivationDateTime() As String
            Get
                Dim retVal As String = Me(m_szLabelActivationDateTime)
                Return retVal
            End Get
            Set(ByVal value As String)
                Me(m_szLabelActivationDateTime) = value
            End Set
        End Property

        <ConfigurationProperty(m_szRecvDateTime)> _
        Public Property RecvDateTime() As String
            Get
                Dim retVal As String = Me(m_szRecvDateTime)
                Return retVal
            End Get
            Set(ByVal value As String)
                Me(m_szRecvDateTime) = value
            End Set
        End Property

        <ConfigurationProperty(m_szRecvDestination)> _
        Public Property RecvDestination() As String
            Get
                Dim retVal As String = Me(m_szRecvDestination)
                Return retVal
            End Get
            Set(ByVal value As String)
                Me(m_szRecvDestination) = value
            End Set
        End Property

        ''' <summary>
        ''' recvTimeZone and recvTimeZoneString are separate attributes. They can be set
        ''' independently, and nothing here keeps them consistent.
        ''' </summary>
        <ConfigurationProperty(m_szRecvTimeZone)> _
        Public Property RecvTimeZone() As String
            Get
                Dim retVal As String = Me(m_szRecvTimeZone)
                Return retVal
            End Get
            Set(ByVal value As String)
                Me(m_szRecvTimeZone) = value
            End Set
        End Property
        <ConfigurationProperty(m_szRecvTimeZoneString)> _
        Public Property RecvTimeZoneString() As String
            Get
                Dim retVal As String = Me(m_szRecvTimeZoneString)
                Return retVal
            End Get
            Set(ByVal value As String)
                Me(m_szRecvTimeZoneString) = value
            End Set
        End Property

        ''' <summary>
        ''' Stored as text rather than Boolean, so values other than true or false are accepted.
        ''' </summary>
        <ConfigurationProperty(m_szDaylightSavingsTime)> _
        Public Property DaylightSavingsTime() As String
            Get
                Dim retVal As String = Me(m_szDaylightSavingsTime)
                Return retVal
            End Get
            Set(ByVal value As String)
                Me(m_szDaylightSavingsTime) = value
            End Set
        End Property


        ''' <summary>
        ''' The scale is its own string, and the min, max and average values below carry no unit.
        ''' Nothing here converts between scales.
        ''' </summary>
        <ConfigurationProperty(m_szTemperatureScale)> _
        Public Property TemperatureScale() As String
            Get
                Dim retVal As String = Me(m_szTemperatureScale)
                Return retVal
            End Get
            Set(ByVal value As String)
                Me(m_szTemperatureScale) = value
            End Set
        End Property


        ''' <summary>
        ''' Temperature summaries are strings: no numeric range, no min-below-max ordering and no
        ''' decimal format is enforced.
        ''' </summary>
        <ConfigurationProperty(m_szMinTemperature)> _
        Public Property MinTemperature() As String
            Get
                Dim retVal As String = Me(m_szMinTemperature)
                Return (retVal)
            End Get
            Set(ByVal value As String)
                Me(m_szMinTemperature) = value
            End Set
        End Property

        <ConfigurationProperty(m_szMaxTemperature)> _
        Public Property MaxTemperature() As String
            Get
                Dim retVal As String = Me(m_szMaxTemperature)
                Return (retVal)
            End Get
            Set(ByVal value As String)
                Me(m_szMaxTemperature) = value
            End Set
        End Property

        <ConfigurationProperty(m_szAvgTemperature)> _
        Public Property AvgTemperature() As String
            Get
                Dim retVal As String = Me(m_szAvgTemperature)
                Return (retVal)
            End Get
            Set(ByVal value As String)
                Me(m_szAvgTemperature) = value
            End Set
        End Property

        ''' <summary>
        ''' The top and bottom degree-minute totals are independent strings, and no relation between
        ''' them is checked.
        ''' </summary>
        <ConfigurationProperty(m_szAlertTopDegreeMinutes)> _
        Public Property AlertTopDegreeMinutes() As String
            Get
                Dim retVal As String = Me(m_szAlertTopDegreeMinutes)
                Return (retVal)
            End Get
            Set(ByVal value As String)
                Me(m_szAlertTopDegreeMinutes) = value
            End Set
        End Property

        <ConfigurationProperty(m_szAlertBottomDegreeMinutes)> _
        Public Property AlertBottomDegreeMinutes() As String
            Get
                Dim retVal As String = Me(m_szAlertBottomDegreeMinutes)
                Return (retVal)
            End Get
            Set(ByVal value As String)
                Me(m_szAlertBottomDegreeMinutes) = value
            End Set
        End Property

        <ConfigurationProperty(m_szStdDev)> _
        Public Property StdDev() As String
            Get
                Dim retVal As String = Me(m_szStdDev)
                Return (retVal)
            End Get
            Set(ByVal value As String)
                Me(m_szStdDev) = value
            End Set
        End Property

        ''' <summary>
        ''' Like every property in this file, it declares no DefaultValue, IsRequired or validator,
        ''' so an absent attribute does not stop loading.
        ''' </summary>
        <ConfigurationProperty(m_szTimeWithinSpec)> _
        Public Property TimeWithinSpec() As String
            Get
                Dim retVal As String = Me(m_szTimeWithinSpec)
                Return (retVal)
            End Get
            Set(ByVal value As String)
                Me(m_szTimeWithinSpec) = value
            End Set
        End Property

    End Class
    ''' <summary>
    ''' Wrapper with its own tag around one alert element. Despite the plural name, it is not a
    ''' collection.
    ''' </summary>
    Friend Class CAlerts
        Inherits ConfigurationElement

        <ConfigurationProperty(m_szTag)> _
        Public Property Tag() As String
            Get
                Dim retVal As String = Me(m_szTag)
                Return retVal
            End Get
            Set(ByVal value As String)
                Me(m_szTag) = value
            End Set
        End Property

        Private Const m_szAlert As String = "alert"
        <ConfigurationProperty(m_szAlert)> _
        Public Property Alert() As CAlert
            Get
                Dim retVal As CAlert = Me(m_szAlert)
                Return (retVal)
            End Get
            Set(ByVal value As CAlert)
                Me(m_szAlert) = value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' One alert's settings: name, setting, type, whether it triggered, trigger temperature and
    ''' duration, and excursion minutes, all kept as text.
    ''' </summary>
    Friend Class CAlert
        Inherits ConfigurationElement


        <ConfigurationProperty(m_szTag)> _
        Public Property Tag() As String
            Get
                Dim retVal As String = Me(m_szTag)
                Return retVal
            End Get
            Set(ByVal value As String)
                Me(m_szTag) = value
            End Set
        End Property

        <ConfigurationProperty(m_szName)> _
        Public Property Name() As String
            Get
                Dim retVal As String = Me(m_szName)
                Return retVal
            End Get
            Set(ByVal value As String)
                Me(m_szName) = value
            End Set
        End Property

        Private Const m_szSetting As String = "setting"
        <ConfigurationProperty(m_szSetting)> _
        Public Property Setting() As String
            Get
                Dim retVal As String = Me(m_szSetting)
                Return retVal
            End Get
            Set(ByVal value As String)
                Me(m_szSetting) = value
            End Set
        End Property

        Private Const m_szType As String = "type"
        <ConfigurationProperty(m_szType)> _
        Public Property Type() As String
            Get
                Dim retVal As String = Me(m_szType)
                Return retVal
            End Get
            Set(ByVal value As String)
                Me(m_szType) = value
            End Set
        End Property

        ''' <summary>
        ''' triggered is a string, not a Boolean, so any text, including values other than true or
        ''' false, loads unchanged.
        ''' </summary>
        Private Const m_szTriggered As String = "triggered"
        <ConfigurationProperty(m_szTriggered)> _
        Public Property Triggered() As String
            Get
                Dim retVal As String = Me(m_szTriggered)
                Return retVal
            End Get
            Set(ByVal value As String)
                Me(m_szTriggered) = value
            End Set
        End Property

        ''' <summary>
        ''' Trigger temperature and trigger duration are separate strings with no unit attached
        ''' here.
        ''' </summary>
        Private Const m_szTriggerTemp As String = "triggerTemp"
        <ConfigurationProperty(m_szTriggerTemp)> _
        Public Property TriggerTemp() As String
            Get
                Dim retVal As String = Me(m_szTriggerTemp)
                Return retVal
            End Get
            Set(ByVal value As String)
                Me(m_szTriggerTemp) = value
            End Set
        End Property

        Private Const m_szTriggerDuration As String = "triggerDuration"
        <ConfigurationProperty(m_szTriggerDuration)> _
        Public Property TriggerDuration() As String
            Get
                Dim retVal As String = Me(m_szTriggerDuration)
                Return retVal
            End Get
            Set(ByVal value As String)
                Me(m_szTriggerDuration) = value
            End Set
        End Property

        ''' <summary>
        ''' Excursion minutes is the final alert attribute. No link to the label's degree-minute
        ''' totals is enforced by this class.
        ''' </summary>
        Private Const m_szExcursionMinutes As String = "excursionMinutes"
        <ConfigurationProperty(m_szExcursionMinutes)> _
        Public Property ExcursionMinutes() As String
            Get
                Dim retVal As String = Me(m_szExcursionMinutes)
                Return retVal
            End Get
            Set(ByVal value As String)
                Me(m_szExcursionMinutes) = value
            End Set
        End Property

    End Class
    ''' <summary>
    ''' Wrapper mirroring CAlerts: a tag plus one alertEvent element, not a list.
    ''' </summary>
    Friend Class CAlertEvents
        Inherits ConfigurationElement

        <ConfigurationProperty(m_szTag)> _
        Public Property Tag() As String
            Get
                Dim retVal As String = Me(m_szTag)
                Return retVal
            End Get
            Set(ByVal value As String)
                Me(m_szTag) = value
            End Set
        End Property

        Private Const m_szAlertEvent As String = "alertEvent"

        <ConfigurationProperty(m_szAlertEvent)> _
        Public Property AlertEvent() As CAlertEvent
            Get
                Dim retVal As CAlertEvent = Me(m_szAlertEvent)
                Return (retVal)
            End Get
            Set(ByVal value As CAlertEvent)
                Me(m_szAlertEvent) = value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' One alert event: parent, timeStamp and duration attributes besides the shared tag.
    ''' </summary>
    Friend Class CAlertEvent
        Inherits ConfigurationElement

        <ConfigurationProperty(m_szTag)> _
        Public Property Tag() As String
            Get
                Dim retVal As String = Me(m_szTag)
                Return retVal
            End Get
            Set(ByVal value As String)
                Me(m_szTag) = value
            End Set
        End Property

        ''' <summary>
        ''' parent is plain text; nothing here checks that it matches the name of an alert element.
        ''' </summary>
        Private Const m_szParent As String = "parent"
        <ConfigurationProperty(m_szParent)> _
        Public Property Parent() As String
            Get
                Dim retVal As String = Me(m_szParent)
                Return retVal
            End Get
            Set(ByVal value As String)
                Me(m_szParent) = value
            End Set
        End Property

        ''' <summary>
        ''' Redeclares timeStamp locally, shadowing the XMLSchema constant that has the same text.
        ''' Changing only one of them would give event and alertEvent different attribute names.
        ''' </summary>
        Private Const m_szTimeStamp As String = "timeStamp"
        <ConfigurationProperty(m_szTimeStamp)> _
        Public Property TimeStamp() As String
            Get
                Dim retVal As String = Me(m_szTimeStamp)
                Return retVal
            End Get
            Set(ByVal value As String)
                Me(m_szTimeStamp) = value
            End Set
        End Property


        ''' <summary>
        ''' Duration is text, with no unit or numeric check applied.
        ''' </summary>
        Private Const m_szDuration As String = "duration"
        <ConfigurationProperty(m_szDuration)> _
        Public Property Duration() As String
            Get
                Dim retVal As String = Me(m_szDuration)
                Return retVal
            End Get
            Set(ByVal value As String)
                Me(m_szDuration) = value
            End Set
        End Property

    End Class
    ''' <summary>
    ''' Wraps a single point element under its own tag, so in this schema the log is not a
    ''' collection of points.
    ''' </summary>
    Friend Class CTemperatureLog
        Inherits ConfigurationElement

        <ConfigurationProperty(m_szTag)> _
        Public Property Tag() As String
            Get
                Dim retVal As String = Me(m_szTag)
                Return retVal
            End Get
            Set(ByVal value As String)
                Me(m_szTag) = value
            End Set
        End Property

        Private Const m_szPoint As String = "point"

        <ConfigurationProperty(m_szPoint)> _
        Public Property Point() As CPoint
            Get
                Dim retVal As CPoint = Me(m_szPoint)
                Return (retVal)
            End Get
            Set(ByVal value As CPoint)
                Me(m_szPoint) = value
            End Set
        End Property


    End Class
    ''' <summary>
    ''' One logged sample: time, temp and pqiPct, each a string attribute.
    ''' </summary>
    Friend Class CPoint
        Inherits ConfigurationElement


        <ConfigurationProperty(m_szTag)> _
        Public Property Tag() As String
            Get
                Dim retVal As String = Me(m_szTag)
                Return retVal
            End Get
            Set(ByVal value As String)
                Me(m_szTag) = value
            End Set
        End Property

        ''' <summary>
        ''' time is text, and no format or ordering against other points is enforced.
        ''' </summary>
        Private Const m_szTime As String = "time"
        <ConfigurationProperty(m_szTime)> _
        Public Property Time() As String
            Get
                Dim retVal As String = Me(m_szTime)
                Return retVal
            End Get
            Set(ByVal value As String)
                Me(m_szTime) = value
            End Set
        End Property

        Private Const m_szTemp As String = "temp"
        <ConfigurationProperty(m_szTemp)> _
        Public Property Temp() As String
            Get
                Dim retVal As String = Me(m_szTemp)
                Return retVal
            End Get
            Set(ByVal value As String)
                Me(m_szTemp) = value
            End Set
        End Property

        ''' <summary>
        ''' The property name PQIPct differs in case from the key pqiPct. The config file must use
        ''' the key's spelling because XML attribute names are case-sensitive.
        ''' </summary>
        Private Const m_szPQIPct As String = "pqiPct"
        <ConfigurationProperty(m_szPQIPct)> _
        Public Property PQIPct() As String
            Get
                Dim retVal As String = Me(m_szPQIPct)
                Return retVal
            End Get
            Set(ByVal value As String)
                Me(m_szPQIPct) = value
            End Set
        End Property

    End Class
End Class
