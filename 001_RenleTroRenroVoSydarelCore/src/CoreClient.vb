''' <summary>
''' WCF client of the Core server, built from a named endpoint in the configuration file. Every
''' service member forwards straight to the channel; a call on a faulted channel throws.
''' </summary>
Public Class CoreClient : Inherits ClientBase(Of ICoreService)
    Implements ICoreService

    Public Sub New(endpointConfigurationName As String)
        MyBase.New(endpointConfigurationName)
    End Sub

    ' Under Mono, ClientBase's Close and Abort first build a channel that was never made, and a
    ' net.tcp channel connects as it is built, so both throw while the Core is down. A client
    ' still in Created has only its factory to let go.
    Public Shadows Sub Close()
        If MyBase.State = CommunicationState.Created Then MyBase.ChannelFactory.Abort() Else MyBase.Close()
    End Sub

    Public Shadows Sub Abort()
        If MyBase.State = CommunicationState.Created Then MyBase.ChannelFactory.Abort() Else MyBase.Abort()
    End Sub

    Public Function AuthenticateStation(AK As ActivationToken) As CoreAuthResponse Implements ICoreService.AuthenticateStation
        Return MyBase.Channel.AuthenticateStation(AK)
    End Function

    Public Sub StationLogOff(Token As String) Implements ICoreService.StationLogOff
        MyBase.Channel.StationLogOff(Token)
    End Sub

    Public Function SetStationStatus(Token As String, StnStatus As StationStatus) As CoreResponse Implements ICoreService.SetStationStatus
        Return MyBase.Channel.SetStationStatus(Token, StnStatus)
    End Function

    Public Function GetOrderInformation(Token As String, OrderNumber As String) As CoreOrderResponse Implements ICoreService.GetOrderInformation
        Return MyBase.Channel.GetOrderInformation(Token, OrderNumber)
    End Function

    Public Function LogOrderFulfillment(Token As String, Order As GalaxyOrder) As CoreResponse Implements ICoreService.LogOrderFulfillment
        Return MyBase.Channel.LogOrderFulfillment(Token, Order)
    End Function

    Public Function GetTagInfo(Token As String, TagTID As String) As TagInfoResponse Implements ICoreService.GetTagInfo
        Return MyBase.Channel.GetTagInfo(Token, TagTID)
    End Function

    Public Function OrderExists(Token As String, ContainerId As Decimal) As OrderExistsResponse Implements ICoreService.OrderExists
        Return MyBase.Channel.OrderExists(Token, ContainerId)
    End Function

    Public Function OrderDeleted(Token As String, ContainerId As Decimal) As OrderDeletedResponse Implements ICoreService.OrderDeleted
        Return MyBase.Channel.OrderDeleted(Token, ContainerId)
    End Function
End Class
