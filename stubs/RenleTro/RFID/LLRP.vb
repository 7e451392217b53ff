' Stand-in for the message and parameter classes of the RenleTro.RFID.EPCglobal.LLRP library: what
' the station builds for an LLRP reader and reads from its answers and tag reports. LLRPComm
' (LLRPComm.vb) carries them to and from the reader stand-in (stubs/Reader).

Namespace RenleTro.RFID.EPCglobal.LLRP

    ''' <summary>
    ''' LLRP parameter types, named C and the type number, then the parameter's name.
    ''' </summary>
    Public Enum ParameterType As UInt16
        C001_AntennaID = 1
        C006_PeakRSSI = 6
        C012_C1G2PC = 12
        C013_EPC96 = 13
        C016_AccessSpecID = 16
        C137_GeneralDeviceCapabilities = 137
        C139_ReceiveSensitivityTableEntry = 139
        C142_LLRPCapabilities = 142
        C143_RegulatoryCapabilities = 143
        C144_UHFBandCapabilities = 144
        C145_TransmitPowerLevelTableEntry = 145
        C177_ROSpec = 177
        C178_ROBoundarySpec = 178
        C179_ROSpecStartTrigger = 179
        C182_ROSpecStopTrigger = 182
        C183_AISpec = 183
        C184_AISpecStopTrigger = 184
        C186_InventoryParameterSpec = 186
        C218_Identification = 218
        C219_GPOWriteData = 219
        C222_AntennaConfiguration = 222
        C223_RFReceiver = 223
        C224_RFTransmitter = 224
        C225_GPIPortCurrentState = 225
        C237_ROReportSpec = 237
        C238_TagReportContentSelector = 238
        C240_TagReportData = 240
        C241_EPCData = 241
        C244_ReaderEventNotificationSpec = 244
        C245_EventNotificationState = 245
        C246_ReaderEventNotificationData = 246
        C327_C1G2LLRPCapabilities = 327
        C330_C1G2InventoryCommand = 330
        C335_C1G2RFControl = 335
        C336_C1G2SingulationControl = 336
        C348_C1G2EPCMemorySelector = 348
        C1023_Custom = 1023
    End Enum

    ''' <summary>
    ''' Status codes of this stand-in's answers.
    ''' </summary>
    Public Enum StatusCode As UInt16
        ''' <summary>
        ''' Only three status codes are named here, while LLRP defines many more parameter, field
        ''' and device errors, so this stub has no named member for any other status an answer might
        ''' carry.
        ''' </summary>
        M_Success = 0
        M_FieldError = 101
        M_UnsupportedMessage = 108
    End Enum

    Public Enum IdentificationType
        MAC_EUI48 = 0
        EPC = 1
    End Enum

    Public Enum GetReaderCapabilitiesRequestedData
        ''' <summary>
        ''' Only All is named here, while LLRP also lets a capabilities request ask for one group
        ''' alone, such as general device, LLRP, regulatory or air protocol capabilities.
        ''' </summary>
        All = 0
    End Enum

    Public Enum GetReaderConfigRequestedData
        ''' <summary>
        ''' Only All and Identification are named here, while LLRP also lets a config request ask
        ''' for other parts, such as antenna properties, antenna configuration or the report and
        ''' event specs.
        ''' </summary>
        All = 0
        Identification = 1
    End Enum

    Public Enum NotificationEventType
        ROSpec_Event
        Report_Buffer_Fill_Warning
        Reader_Exception_Event
        AISpec_Event
        Antenna_Event
    End Enum

    Public Enum GPIPortState
        Low = 0
        High = 1
    End Enum

    Public Enum ROSpecState
        Disabled = 0
        Inactive = 1
        Active = 2
    End Enum

    Public Enum ROSpecStartTriggerType
        ''' <summary>
        ''' Only Null and Immediate are named here, while LLRP also defines Periodic and GPI start
        ''' triggers.
        ''' </summary>
        Null = 0
        Immediate = 1
    End Enum

    Public Enum ROSpecStopTriggerType
        ''' <summary>
        ''' Only Null is named here, while LLRP also defines Duration and GPI-with-timeout stop
        ''' triggers, so this stub names no timed stop even though ROSpecStopTrigger carries a
        ''' DurationTriggerValue.
        ''' </summary>
        Null = 0
    End Enum

    Public Enum AISpecStopTriggerType
        ''' <summary>
        ''' Only Null is named here, while LLRP also defines Duration, GPI-with-timeout and
        ''' tag-observation stop triggers, so this stub names no timed stop even though
        ''' AISpecStopTrigger carries a DurationTrigger.
        ''' </summary>
        Null = 0
    End Enum

    Public Enum AirProtocols
        ''' <summary>
        ''' Only Gen2 is named here, while LLRP also defines Unspecified as 0.
        ''' </summary>
        EPCGlobalClass1Gen2 = 1
    End Enum

    Public Enum ROReportTriggerType
        Upon_N_Tags_Or_End_Of_ROSpec = 1
    End Enum

    ''' <summary>
    ''' The outcome an answer carries.
    ''' </summary>
    Public Class LLRPStatus
        Public StatusCode As StatusCode
        Public ErrorDescription As String = ""

        Public Sub New(StatusCode As StatusCode, ErrorDescription As String)
            Me.StatusCode = StatusCode
            Me.ErrorDescription = If(ErrorDescription, "")
        End Sub

        Public Overrides Function ToString() As String
            Return String.Format("{0}-{1}, {2}", CUShort(StatusCode), StatusCode, ErrorDescription)
        End Function
    End Class

    ''' <summary>
    ''' A message to or from the reader. Answers carry LLRPStatus; an answer whose name no factory
    ''' knows arrives as a plain Message of that name.
    ''' </summary>
    Public Class Message
        Public MessageID As UInteger
        Public ReadOnly Name As String
        Public ReadOnly SubParameters As New List(Of Parameter)
        Public LLRPStatus As LLRPStatus

        Private Shared ReadOnly Factories As New Dictionary(Of String, Func(Of Message)) From {
            {"SET_READER_CONFIG_RESPONSE", Function() New SET_READER_CONFIG_RESPONSE()},
            {"ERROR_MESSAGE", Function() New ERROR_MESSAGE()}}

        Public Sub New(Name As String, MessageID As UInteger)
            Me.Name = Name
            Me.MessageID = MessageID
        End Sub

        ''' <summary>
        ''' The request's fields on the wire: the names of its parameters.
        ''' </summary>
        Public Overridable Function Arguments() As String
            If SubParameters.Count = 0 Then Return ""
            Return "params=" & String.Join(",", SubParameters.Select(Function(p) p.GetType().Name))
        End Function

        ''' <summary>
        ''' Makes answers of this name typed (Create(Name) then gives that class).
        ''' </summary>
        Public Shared Sub Register(Name As String, Create As Func(Of Message))
            SyncLock Factories
                Factories(Name) = Create
            End SyncLock
        End Sub

        Friend Shared Function Create(Name As String) As Message
            SyncLock Factories
                If Factories.ContainsKey(Name) Then Return Factories(Name)()
            End SyncLock
            Return New Message(Name, 0)
        End Function

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    Public Class SET_READER_CONFIG
        Inherits Message
        Public ResetToFactoryDefault As Boolean

        Public Sub New(MessageID As UInteger, ResetToFactoryDefault As Boolean)
            MyBase.New("SET_READER_CONFIG", MessageID)
            Me.ResetToFactoryDefault = ResetToFactoryDefault
        End Sub

        Public Overrides Function Arguments() As String
            Return ("reset=" & If(ResetToFactoryDefault, "1", "0") & " " & MyBase.Arguments()).Trim()
        End Function
    End Class

    Public Class SET_READER_CONFIG_RESPONSE
        Inherits Message
        Public Sub New()
            MyBase.New("SET_READER_CONFIG_RESPONSE", 0)
        End Sub
    End Class

    ''' <summary>
    ''' The reader's answer to a message it does not take.
    ''' </summary>
    Public Class ERROR_MESSAGE
        Inherits Message
        Public Sub New()
            MyBase.New("ERROR_MESSAGE", 0)
        End Sub
    End Class

    Public Class RO_ACCESS_REPORT
        Inherits Message
        Public ReadOnly TagReportData As New List(Of TagReportData)
        Public Sub New()
            MyBase.New("RO_ACCESS_REPORT", 0)
        End Sub
    End Class

    Public Class Parameter
        Public ReadOnly Type As ParameterType
        Public ReadOnly SubParameters As New List(Of Parameter)

        Public Sub New(Type As ParameterType)
            Me.Type = Type
        End Sub

        Public Overrides Function ToString() As String
            Return Me.GetType().Name
        End Function
    End Class

    ''' <summary>
    ''' A vendor's parameter. One whose vendor and subtype a factory was registered for is made by
    ''' that factory from the wire data; any other keeps the data as it came.
    ''' </summary>
    Public Class CustomParameter
        Inherits Parameter
        Public VendorIdentifier As UInteger
        Public ParameterSubtype As UInteger
        Public Data As String

        Private Shared ReadOnly Factories As New Dictionary(Of String, Func(Of String, CustomParameter))

        Public Sub New(VendorIdentifier As UInteger, ParameterSubtype As UInteger)
            MyBase.New(ParameterType.C1023_Custom)
            Me.VendorIdentifier = VendorIdentifier
            Me.ParameterSubtype = ParameterSubtype
        End Sub

        Public Shared Sub Register(VendorIdentifier As UInteger, ParameterSubtype As UInteger, Create As Func(Of String, CustomParameter))
            SyncLock Factories
                Factories(VendorIdentifier & "." & ParameterSubtype) = Create
            End SyncLock
        End Sub

        Friend Shared Function Create(VendorIdentifier As UInteger, ParameterSubtype As UInteger, Data As String) As CustomParameter
            Dim make As Func(Of String, CustomParameter) = Nothing
            SyncLock Factories
                Factories.TryGetValue(VendorIdentifier & "." & ParameterSubtype, make)
            End SyncLock
            Dim p As CustomParameter = If(make IsNot Nothing, make(Data), New CustomParameter(VendorIdentifier, ParameterSubtype))
            p.Data = Data
            Return p
        End Function
    End Class

    ' --- What the reader answers ---

    Public Class Identification
        Inherits Parameter
        Public IDType As IdentificationType
        Public ReaderID As New List(Of Byte)

        Public Sub New(IDType As IdentificationType, ReaderID As IEnumerable(Of Byte))
            MyBase.New(ParameterType.C218_Identification)
            Me.IDType = IDType
            Me.ReaderID.AddRange(ReaderID)
        End Sub
    End Class

    Public Class GeneralDeviceCapabilities
        Inherits Parameter
        Public DeviceManufacturerName As UInteger
        Public ModelName As UInteger
        Public ReaderFirmwareVersion As String
        Public MaxNumberOfAntennaSupported As UInt16

        Public Sub New(DeviceManufacturerName As UInteger, ModelName As UInteger, ReaderFirmwareVersion As String, MaxNumberOfAntennaSupported As UInt16)
            MyBase.New(ParameterType.C137_GeneralDeviceCapabilities)
            Me.DeviceManufacturerName = DeviceManufacturerName
            Me.ModelName = ModelName
            Me.ReaderFirmwareVersion = ReaderFirmwareVersion
            Me.MaxNumberOfAntennaSupported = MaxNumberOfAntennaSupported
        End Sub
    End Class

    ''' <summary>
    ''' One receive sensitivity the reader offers, in dBm.
    ''' </summary>
    Public Class ReceiveSensitivityTableEntry
        Inherits Parameter
        Public Index As UInt16
        Public ReceiveSensitivityValue As Int16

        Public Sub New(Index As UInt16, ReceiveSensitivityValue As Int16)
            MyBase.New(ParameterType.C139_ReceiveSensitivityTableEntry)
            Me.Index = Index
            Me.ReceiveSensitivityValue = ReceiveSensitivityValue
        End Sub
    End Class

    Public Class RegulatoryCapabilities
        Inherits Parameter
        Public Sub New()
            MyBase.New(ParameterType.C143_RegulatoryCapabilities)
        End Sub
    End Class

    Public Class UHFBandCapabilities
        Inherits Parameter
        Public Sub New()
            MyBase.New(ParameterType.C144_UHFBandCapabilities)
        End Sub
    End Class

    ''' <summary>
    ''' One transmit power the reader offers, in hundredths of a dBm.
    ''' </summary>
    Public Class TransmitPowerLevelTableEntry
        Inherits Parameter
        Public Index As UInt16
        Public TransmitPowerValue As Int16

        Public Sub New(Index As UInt16, TransmitPowerValue As Int16)
            MyBase.New(ParameterType.C145_TransmitPowerLevelTableEntry)
            Me.Index = Index
            Me.TransmitPowerValue = TransmitPowerValue
        End Sub
    End Class

    Public Class C1G2LLRPCapabilities
        Inherits Parameter
        Public Sub New()
            MyBase.New(ParameterType.C327_C1G2LLRPCapabilities)
        End Sub
    End Class

    ''' <summary>
    ''' What the reader notified, as its name and value pairs (for example ConnectionAttempt=Success).
    ''' </summary>
    Public Class ReaderEventNotificationData
        Inherits Parameter
        Public ReadOnly Events As New Dictionary(Of String, String)
        Public Sub New()
            MyBase.New(ParameterType.C246_ReaderEventNotificationData)
        End Sub
    End Class

    ''' <summary>
    ''' One tag of a report; its SubParameters hold what the reader saw of it.
    ''' </summary>
    Public Class TagReportData
        Inherits Parameter
        Public Sub New()
            MyBase.New(ParameterType.C240_TagReportData)
        End Sub
    End Class

    Public Class AntennaID
        Inherits Parameter
        Public AntennaID As UInt16
        Public Sub New(AntennaID As UInt16)
            MyBase.New(ParameterType.C001_AntennaID)
            Me.AntennaID = AntennaID
        End Sub
    End Class

    Public Class PeakRSSI
        Inherits Parameter
        Public PeakRSSI As SByte
        Public Sub New(PeakRSSI As SByte)
            MyBase.New(ParameterType.C006_PeakRSSI)
            Me.PeakRSSI = PeakRSSI
        End Sub
    End Class

    Public Class C1G2PC
        Inherits Parameter
        Public PCBits As UInt16
        Public Sub New(PCBits As UInt16)
            MyBase.New(ParameterType.C012_C1G2PC)
            Me.PCBits = PCBits
        End Sub
    End Class

    Public Class AccessSpecID
        Inherits Parameter
        Public AccessSpecID As UInteger
        Public Sub New(AccessSpecID As UInteger)
            MyBase.New(ParameterType.C016_AccessSpecID)
            Me.AccessSpecID = AccessSpecID
        End Sub
    End Class

    ''' <summary>
    ''' A 96-bit EPC.
    ''' </summary>
    Public Class EPC96
        Inherits Parameter
        Public EPCAsWords As UInt16()
        Public Sub New(EPCAsWords As UInt16())
            MyBase.New(ParameterType.C013_EPC96)
            Me.EPCAsWords = EPCAsWords
        End Sub
    End Class

    ''' <summary>
    ''' An EPC of any other length.
    ''' </summary>
    Public Class EPCData
        Inherits Parameter
        Public EPCAsWords As UInt16()
        Public Sub New(EPCAsWords As UInt16())
            MyBase.New(ParameterType.C241_EPCData)
            Me.EPCAsWords = EPCAsWords
        End Sub
    End Class

    ' --- What the station sends ---

    Public Class ReaderEventNotificationSpec
        Inherits Parameter
        Public ReadOnly EventNotificationState As New List(Of EventNotificationState)
        Public Sub New()
            MyBase.New(ParameterType.C244_ReaderEventNotificationSpec)
        End Sub
    End Class

    Public Class EventNotificationState
        Inherits Parameter
        Public EventType As NotificationEventType
        Public NotificationState As Boolean
        Public Sub New(EventType As NotificationEventType, NotificationState As Boolean)
            MyBase.New(ParameterType.C245_EventNotificationState)
            Me.EventType = EventType
            Me.NotificationState = NotificationState
        End Sub
    End Class

    Public Class AntennaConfiguration
        Inherits Parameter
        Public AntennaID As UInt16
        Public ReadOnly RFReceiver As New List(Of RFReceiver)
        Public ReadOnly RFTransmitter As New List(Of RFTransmitter)
        Public ReadOnly AirProtocolInventoryCommandSettings As New List(Of Parameter)
        Public Sub New(AntennaID As UInt16)
            MyBase.New(ParameterType.C222_AntennaConfiguration)
            Me.AntennaID = AntennaID
        End Sub
    End Class

    Public Class RFReceiver
        Inherits Parameter
        Public ReceiverSensitivity As UInt16
        Public Sub New(ReceiverSensitivity As UInt16)
            MyBase.New(ParameterType.C223_RFReceiver)
            Me.ReceiverSensitivity = ReceiverSensitivity
        End Sub
    End Class

    Public Class RFTransmitter
        Inherits Parameter
        Public HopTableID As UInt16
        Public ChannelIndex As UInt16
        Public TransmitPower As UInt16
        Public Sub New(HopTableID As UInt16, ChannelIndex As UInt16, TransmitPower As UInt16)
            MyBase.New(ParameterType.C224_RFTransmitter)
            Me.HopTableID = HopTableID
            Me.ChannelIndex = ChannelIndex
            Me.TransmitPower = TransmitPower
        End Sub
    End Class

    Public Class C1G2InventoryCommand
        Inherits Parameter
        Public TagInventoryStateAware As Boolean
        Public Sub New(TagInventoryStateAware As Boolean)
            MyBase.New(ParameterType.C330_C1G2InventoryCommand)
            Me.TagInventoryStateAware = TagInventoryStateAware
        End Sub
    End Class

    Public Class C1G2RFControl
        Inherits Parameter
        Public ModeIndex As UInt16
        Public Tari As UInt16
        Public Sub New(ModeIndex As UInt16, Tari As UInt16)
            MyBase.New(ParameterType.C335_C1G2RFControl)
            Me.ModeIndex = ModeIndex
            Me.Tari = Tari
        End Sub
    End Class

    Public Class C1G2SingulationControl
        Inherits Parameter
        Public Session As Byte
        Public TagPopulation As UInt16
        Public TagTransitTime As UInteger
        Public Sub New(Session As Byte, TagPopulation As UInt16, TagTransitTime As UInteger)
            MyBase.New(ParameterType.C336_C1G2SingulationControl)
            Me.Session = Session
            Me.TagPopulation = TagPopulation
            Me.TagTransitTime = TagTransitTime
        End Sub
    End Class

    Public Class GPIPortCurrentState
        Inherits Parameter
        Public GPIPortNum As UInt16
        Public Config As Boolean
        Public State As GPIPortState
        Public Sub New(GPIPortNum As UInt16, Config As Boolean, State As GPIPortState)
            MyBase.New(ParameterType.C225_GPIPortCurrentState)
            Me.GPIPortNum = GPIPortNum
            Me.Config = Config
            Me.State = State
        End Sub
    End Class

    Public Class GPOWriteData
        Inherits Parameter
        Public GPOPortNumber As UInt16
        Public GPOData As Boolean
        Public Sub New(GPOPortNumber As UInt16, GPOData As Boolean)
            MyBase.New(ParameterType.C219_GPOWriteData)
            Me.GPOPortNumber = GPOPortNumber
            Me.GPOData = GPOData
        End Sub
    End Class

    ''' <summary>
    ''' A reader operation: its boundary spec, AISpecs and report spec are its SubParameters.
    ''' </summary>
    Public Class ROSpec
        Inherits Parameter
        Public ROSpecID As UInteger
        Public Priority As Byte
        Public CurrentState As ROSpecState
        Public Sub New(ROSpecID As UInteger, Priority As Byte, CurrentState As ROSpecState)
            MyBase.New(ParameterType.C177_ROSpec)
            Me.ROSpecID = ROSpecID
            Me.Priority = Priority
            Me.CurrentState = CurrentState
        End Sub
    End Class

    Public Class ROBoundarySpec
        Inherits Parameter
        Public ROSpecStartTrigger As ROSpecStartTrigger
        Public ROSpecStopTrigger As ROSpecStopTrigger
        Public Sub New()
            MyBase.New(ParameterType.C178_ROBoundarySpec)
        End Sub
    End Class

    Public Class ROSpecStartTrigger
        Inherits Parameter
        Public ROSpecStartTriggerType As ROSpecStartTriggerType
        Public Sub New(ROSpecStartTriggerType As ROSpecStartTriggerType)
            MyBase.New(ParameterType.C179_ROSpecStartTrigger)
            Me.ROSpecStartTriggerType = ROSpecStartTriggerType
        End Sub
    End Class

    Public Class ROSpecStopTrigger
        Inherits Parameter
        Public ROSpecStopTriggerType As ROSpecStopTriggerType
        Public DurationTriggerValue As UInteger
        Public Sub New(ROSpecStopTriggerType As ROSpecStopTriggerType, DurationTriggerValue As UInteger)
            MyBase.New(ParameterType.C182_ROSpecStopTrigger)
            Me.ROSpecStopTriggerType = ROSpecStopTriggerType
            Me.DurationTriggerValue = DurationTriggerValue
        End Sub
    End Class

    ''' <summary>
    ''' An antenna inventory: the antennas it runs on.
    ''' </summary>
    Public Class AISpec
        Inherits Parameter
        Public ReadOnly AntennaIDs As New List(Of UInt16)
        Public Sub New()
            MyBase.New(ParameterType.C183_AISpec)
        End Sub
    End Class

    Public Class AISpecStopTrigger
        Inherits Parameter
        Public AISpecStopTriggerType As AISpecStopTriggerType
        Public DurationTrigger As UInteger
        Public Sub New(AISpecStopTriggerType As AISpecStopTriggerType, DurationTrigger As UInteger)
            MyBase.New(ParameterType.C184_AISpecStopTrigger)
            Me.AISpecStopTriggerType = AISpecStopTriggerType
            Me.DurationTrigger = DurationTrigger
        End Sub
    End Class

    Public Class InventoryParameterSpec
        Inherits Parameter
        Public InventoryParameterSpecID As UInt16
        Public ProtocolID As AirProtocols
        Public Sub New(InventoryParameterSpecID As UInt16, ProtocolID As AirProtocols)
            MyBase.New(ParameterType.C186_InventoryParameterSpec)
            Me.InventoryParameterSpecID = InventoryParameterSpecID
            Me.ProtocolID = ProtocolID
        End Sub
    End Class

    Public Class ROReportSpec
        Inherits Parameter
        Public ROReportTrigger As ROReportTriggerType
        Public N As UInt16
        Public Sub New(ROReportTrigger As ROReportTriggerType, N As UInt16)
            MyBase.New(ParameterType.C237_ROReportSpec)
            Me.ROReportTrigger = ROReportTrigger
            Me.N = N
        End Sub
    End Class

    Public Class TagReportContentSelector
        Inherits Parameter
        Public EnableROSpecID As Boolean
        Public EnableSpecIndex As Boolean
        Public EnableInventoryParameterSpecID As Boolean
        Public EnableAntennaID As Boolean
        Public EnableChannelIndex As Boolean
        Public EnablePeakRSSI As Boolean
        Public EnableFirstSeenTimestamp As Boolean
        Public EnableLastSeenTimestamp As Boolean
        Public EnableTagSeenCount As Boolean
        Public EnableAccessSpecID As Boolean
        Public Sub New()
            MyBase.New(ParameterType.C238_TagReportContentSelector)
        End Sub
    End Class

    Public Class C1G2EPCMemorySelector
        Inherits Parameter
        Public EnableCRC As Boolean
        Public EnablePCBits As Boolean
        Public Sub New(EnableCRC As Boolean, EnablePCBits As Boolean)
            MyBase.New(ParameterType.C348_C1G2EPCMemorySelector)
            Me.EnableCRC = EnableCRC
            Me.EnablePCBits = EnablePCBits
        End Sub
    End Class

    ' --- Tables built from the reader's capabilities ---

    ''' <summary>
    ''' The reader's transmit powers by table index. Add takes the LLRP value (hundredths of a dBm);
    ''' the other members work in dBm.
    ''' </summary>
    Public Class TransmitPowerTable
        Private ReadOnly mTable As New SortedList(Of UInt16, Double)

        Public Sub Add(Index As UInt16, TransmitPowerValue As Int16)
            mTable(Index) = TransmitPowerValue / 100.0
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return mTable.Count
            End Get
        End Property

        Public Sub Clear()
            mTable.Clear()
        End Sub

        ''' <summary>
        ''' The index of the entry with this power; 0 when no entry has it.
        ''' </summary>
        Public Function GetTxPowerIndex(TxPower_dBm As Double) As UInt16
            For Each kv In mTable
                If Math.Abs(kv.Value - TxPower_dBm) < 0.001 Then Return kv.Key
            Next
            Return 0
        End Function

        ''' <summary>
        ''' The table's power nearest to TxPower_dBm (the lower one on a tie); the value itself when
        ''' the table is empty.
        ''' </summary>
        Public Function FindClosestTxPower(TxPower_dBm As Double) As Double
            If mTable.Count = 0 Then Return TxPower_dBm
            Return mTable.Values.OrderBy(Function(v) Math.Abs(v - TxPower_dBm)).ThenBy(Function(v) v).First()
        End Function
    End Class

    ''' <summary>
    ''' The reader's receive sensitivities (dBm) by table index.
    ''' </summary>
    Public Class ReceiveSensitivityTable
        Private ReadOnly mTable As New SortedList(Of UInt16, Integer)

        Public Sub Add(Index As UInt16, ReceiveSensitivityValue As Int16)
            mTable(Index) = ReceiveSensitivityValue
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return mTable.Count
            End Get
        End Property

        Public Sub Clear()
            mTable.Clear()
        End Sub

        ''' <summary>
        ''' The index of the entry with this sensitivity; 0 when no entry has it.
        ''' </summary>
        Public Function GetRxSensitivityIndex(RxSensitivity_dBm As Integer) As UInt16
            For Each kv In mTable
                If kv.Value = RxSensitivity_dBm Then Return kv.Key
            Next
            Return 0
        End Function

        ''' <summary>
        ''' The table's sensitivity nearest to RxSensitivity_dBm (the lower one on a tie); the value
        ''' itself when the table is empty.
        ''' </summary>
        Public Function FindClosestRxSensitivity(RxSensitivity_dBm As Integer) As Integer
            If mTable.Count = 0 Then Return RxSensitivity_dBm
            Return mTable.Values.OrderBy(Function(v) Math.Abs(v - RxSensitivity_dBm)).ThenBy(Function(v) v).First()
        End Function
    End Class

End Namespace
