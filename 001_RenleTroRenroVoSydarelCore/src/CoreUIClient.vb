' Typed duplex WCF proxy for ICoreUIService. Each interface method forwards straight to the base
' Channel, which opens the connection on first use. Callbacks arrive on the object in the
' InstanceContext given to the constructor. No method catches, so channel and service faults reach
' the caller as exceptions.
Imports System.ServiceModel
Imports RenleTro.GS1.ONS.GCP
Imports RenleTro.Logger

Public Class CoreUIClient : Inherits DuplexClientBase(Of ICoreUIService)
    Implements ICoreUIService

    ''' <summary>
    ''' The constructors map one-to-one onto DuplexClientBase's; those without a binding take the
    ''' endpoint from application configuration.
    ''' </summary>
    Public Sub New(callbackInstance As InstanceContext)
        MyBase.New(callbackInstance)
    End Sub

    Public Sub New(callbackInstance As InstanceContext, endpointConfigurationName As String)
        MyBase.New(callbackInstance, endpointConfigurationName)
    End Sub

    Public Sub New(callbackInstance As InstanceContext, endpointConfigurationName As String, remoteAddress As String)
        MyBase.New(callbackInstance, endpointConfigurationName, remoteAddress)
    End Sub

    Public Sub New(callbackInstance As InstanceContext, endpointConfigurationName As String, remoteAddress As EndpointAddress)
        MyBase.New(callbackInstance, endpointConfigurationName, remoteAddress)
    End Sub

    Public Sub New(callbackInstance As InstanceContext, binding As System.ServiceModel.Channels.Binding, remoteAddress As EndpointAddress)
        MyBase.New(callbackInstance, binding, remoteAddress)
    End Sub

    ''' <summary>
    ''' Subscribe and Unsubscribe only forward the call.
    ''' </summary>
    Public Sub Subscribe() Implements ICoreUIService.Subscribe
        MyBase.Channel.Subscribe()
    End Sub

    Public Sub Unsubscribe() Implements ICoreUIService.Unsubscribe
        MyBase.Channel.Unsubscribe()
    End Sub

    Public Function GetVersion() As String Implements ICoreUIService.GetVersion
        Return MyBase.Channel.GetVersion()
    End Function

    Public Function GetAllStations() As List(Of StationInfo) Implements ICoreUIService.GetAllStations
        Return MyBase.Channel.GetAllStations()
    End Function

    Public Function UpdateStationList() As Boolean Implements ICoreUIService.UpdateStationList
        Return MyBase.Channel.UpdateStationList()
    End Function

    Public Function GetServiceStatuses() As List(Of ServiceStatus) Implements ICoreUIService.GetServiceStatuses
        Return MyBase.Channel.GetServiceStatuses()
    End Function

    Public Function GetStationList() As List(Of StationMaster) Implements ICoreUIService.GetStationList
        Return MyBase.Channel.GetStationList()
    End Function

    Public Function UpdateStation(StnMaster As StationMaster) As Boolean Implements ICoreUIService.UpdateStation
        Return MyBase.Channel.UpdateStation(StnMaster)
    End Function

    Public Function InsertStation(StnMaster As StationMaster) As Boolean Implements ICoreUIService.InsertStation
        Return MyBase.Channel.InsertStation(StnMaster)
    End Function

    Public Function DeleteStation(LineNumber As String) As Boolean Implements ICoreUIService.DeleteStation
        Return MyBase.Channel.DeleteStation(LineNumber)
    End Function

    Public Function SetLogLevel(Level As LogLevel) As Boolean Implements ICoreUIService.SetLogLevel
        Return MyBase.Channel.SetLogLevel(Level)
    End Function

    ''' <summary>
    ''' Wraps the forwarded call in two DEBUG log lines that leave out the arguments; if the call
    ''' throws, the second line is not written.
    ''' </summary>
    Public Sub UpdateDBConfig(DataSource As String, catalog As String, UID As String, pw As String, IntegratedSec As String) Implements ICoreUIService.UpdateDBConfig
        AppLogger.LogMsgUncond(LogLevel.DEBUG, "UpdateDBConfig() is calling the service", New Object() {})
        MyBase.Channel.UpdateDBConfig(DataSource, catalog, UID, pw, IntegratedSec)
        AppLogger.LogMsgUncond(LogLevel.DEBUG, "UpdateDBConfig() service call complete", New Object() {})
    End Sub
End Class
