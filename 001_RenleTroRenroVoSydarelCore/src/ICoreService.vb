''' <summary>
''' The Core server's service contract. Every call but AuthenticateStation carries the token that
''' AuthenticateStation handed out.
''' </summary>
<ServiceContract()> _
Public Interface ICoreService

    ''' <summary>
    ''' CoreClient forwards this and every other member straight to its channel; the AuthToken of
    ''' the CoreAuthResponse returned here is the Token argument of the later calls.
    ''' </summary>
    <OperationContract()> Function AuthenticateStation(AK As ActivationToken) As CoreAuthResponse
    ''' <summary>
    ''' This is not marked IsOneWay, so WCF still sends a reply and the caller waits for it even
    ''' though nothing is returned.
    ''' </summary>
    <OperationContract()> Sub StationLogOff(Token As String)
    <OperationContract()> Function SetStationStatus(Token As String, StnStatus As StationStatus) As CoreResponse
    <OperationContract()> Function GetOrderInformation(Token As String, OrderNumber As String) As CoreOrderResponse
    <OperationContract()> Function LogOrderFulfillment(Token As String, Order As GalaxyOrder) As CoreResponse
    <OperationContract()> Function GetTagInfo(Token As String, TagTID As String) As TagInfoResponse
    <OperationContract()> Function OrderExists(Token As String, ContainerId As Decimal) As OrderExistsResponse
    <OperationContract()> Function OrderDeleted(Token As String, ContainerId As Decimal) As OrderDeletedResponse

End Interface
