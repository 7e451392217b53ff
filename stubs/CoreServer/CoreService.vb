' Stand-in for the Core server: ICoreService answered from a data file of stations and orders
' (see CoreData.xml); sign-ins and logged scans are kept in memory while it runs. Every call and its
' answer is printed on the console.
Imports System.Globalization
Imports System.ServiceModel
Imports System.Xml.Linq
Imports RenleTro.RenroVo.Sydarel.Core

Namespace CoreServer

    <ServiceBehavior(InstanceContextMode:=InstanceContextMode.Single, ConcurrencyMode:=ConcurrencyMode.Multiple)>
    Public Class CoreService
        Implements ICoreService

        ''' <summary>
        ''' One pallet of the data file: its container id, its order and the order's RFID count.
        ''' </summary>
        Private Class Pallet
            Public ContainerId As Decimal
            Public OrderNo As Decimal
            Public RFIDCount As Integer
            Public Order As SydarelOrder
        End Class

        Private ReadOnly mLock As New Object()
        Private ReadOnly mStations As New Dictionary(Of String, XElement)()
        Private ReadOnly mPallets As New Dictionary(Of Decimal, Pallet)()
        Private ReadOnly mOrders As New Dictionary(Of Decimal, Pallet)()
        Private ReadOnly mTokens As New Dictionary(Of String, String)()
        Private ReadOnly mScans As New Dictionary(Of Decimal, List(Of TagObservation))()

        Public Sub New(DataFile As String)
            Dim data As XElement = XElement.Load(DataFile)
            For Each s In data.<Station>
                mStations(s.@Key) = s
            Next
            For Each o In data.<Order>
                Dim p As New Pallet With {.ContainerId = CDec(o.Attribute("ContainerId")), .OrderNo = CDec(o.Attribute("OrderNumber")),
                    .RFIDCount = CInt(o.Attribute("RFIDCount")), .Order = New SydarelOrder With {
                    .OrderNumber = o.@OrderNumber, .PickListNumber = CInt(o.Attribute("PickListNumber")),
                    .PickDate = CDate(o.Attribute("PickDate")), .CustomerNumber = CInt(o.Attribute("CustomerNumber")),
                    .CustomerName = o.@CustomerName}}
                For Each i In o.<Item>
                    p.Order.ItemList.Add(New SydarelItem With {.ItemNumber = i.@Number, .Description = i.@Description,
                        .ItemUPC = CULng(i.Attribute("UPC")), .SequenceNumber = p.Order.ItemList.Count + 1,
                        .PickQty = CDbl(i.Attribute("PickQty")), .RFIDFlag = CChar(i.@RFID)})
                Next
                mPallets(p.ContainerId) = p
                mOrders(p.OrderNo) = p
            Next
            Console.WriteLine("{0}: {1} station(s), {2} order(s)", DataFile, mStations.Count, mPallets.Count)
        End Sub

        ''' <summary>
        ''' A host (not yet opened) for this service on a net.tcp address, binding security None. It
        ''' listens on 127.0.0.1 only: Mono listens on every address for a localhost URI.
        ''' </summary>
        Public Shared Function CreateHost(Service As CoreService, Address As String) As ServiceHost
            Dim host As New ServiceHost(Service)
            host.AddServiceEndpoint(GetType(ICoreService), New NetTcpBinding(SecurityMode.None), Address, New UriBuilder(Address) With {.Host = "127.0.0.1"}.Uri)
            Return host
        End Function

        Private Shared Function Show(Of T)(CallText As String, Reply As T) As T
            Console.WriteLine("{0:HH:mm:ss} {1}{2}  -> {3}", DateTime.Now, CallText, Environment.NewLine, Reply)
            Return Reply
        End Function

        ''' <summary>
        ''' The station name the token was issued to, or Nothing for a token this server did not issue.
        ''' </summary>
        Private Function StationOf(Token As String) As String
            Dim name As String = Nothing
            If Token IsNot Nothing Then mTokens.TryGetValue(Token, name)
            Return name
        End Function

        Private Function PalletScans(ContainerId As Decimal) As List(Of TagObservation)
            Dim p As Pallet = Nothing, scans As List(Of TagObservation) = Nothing
            If mPallets.TryGetValue(ContainerId, p) Then mScans.TryGetValue(p.OrderNo, scans)
            Return scans
        End Function

        Public Function AuthenticateStation(AK As ActivationToken) As CoreAuthResponse Implements ICoreService.AuthenticateStation
            Dim key As String = If(AK Is Nothing, Nothing, AK.Key), decoded As String = Nothing
            Try
                If Not String.IsNullOrEmpty(key) Then decoded = System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(key))
            Catch ex As FormatException
            End Try
            SyncLock mLock
                Dim s As XElement = Nothing
                If decoded Is Nothing Then
                    Return Show(String.Format("AuthenticateStation({0})", key), New CoreAuthResponse(ErrorCode.InvalidActivationKey, "The activation key is empty or not readable."))
                ElseIf Not mStations.TryGetValue(key, s) Then
                    Return Show(String.Format("AuthenticateStation({0} = {1})", key, decoded), New CoreAuthResponse(ErrorCode.InstallationNotActivated,
                        String.Format("The installation {0} is not activated on the Core server.", decoded)))
                End If
                Dim rsp As New CoreAuthResponse(Guid.NewGuid().ToString()) With {.StationName = s.@Name, .StationNumber = If(s.@Number, "")}
                mTokens(rsp.AuthToken) = rsp.StationName
                Return Show(String.Format("AuthenticateStation({0} = {1}, version {2})", key, decoded, AK.SoftwareVersion), rsp)
            End SyncLock
        End Function

        Public Sub StationLogOff(Token As String) Implements ICoreService.StationLogOff
            SyncLock mLock
                Dim name As String = StationOf(Token)
                If name IsNot Nothing Then mTokens.Remove(Token)
                Show(String.Format("StationLogOff({0})", Token), If(name Is Nothing, "unknown token", name & " signed off"))
            End SyncLock
        End Sub

        Public Function SetStationStatus(Token As String, StnStatus As StationStatus) As CoreResponse Implements ICoreService.SetStationStatus
            SyncLock mLock
                Dim name As String = StationOf(Token)
                If name Is Nothing Then Return Show(String.Format("SetStationStatus({0})", Token), New CoreResponse(ErrorCode.NotAuthorized, "Unknown token."))
                Return Show(String.Format("SetStationStatus({0}) {1}: {2} up {3}", Token, name, StnStatus, If(StnStatus Is Nothing, Nothing, StnStatus.UpTime)),
                            New CoreResponse() With {.AuthToken = Token})
            End SyncLock
        End Function

        Public Function GetOrderInformation(Token As String, OrderNumber As String) As CoreOrderResponse Implements ICoreService.GetOrderInformation
            Dim callText As String = String.Format("GetOrderInformation({0}, {1})", Token, OrderNumber)
            SyncLock mLock
                If StationOf(Token) Is Nothing Then Return Show(callText, New CoreOrderResponse(ErrorCode.NotAuthorized, "Unknown token."))
                Dim id As Decimal, p As Pallet = Nothing
                If Not (Decimal.TryParse(OrderNumber, NumberStyles.None, CultureInfo.InvariantCulture, id) AndAlso mPallets.TryGetValue(id, p)) Then
                    Return Show(callText, New CoreOrderResponse(ErrorCode.ContainerDoesNotExist, String.Format("Container {0} does not exist.", OrderNumber)))
                End If
                Return Show(callText & " " & p.Order.ToString(), New CoreOrderResponse(p.Order, p.RFIDCount))
            End SyncLock
        End Function

        Public Function LogOrderFulfillment(Token As String, Order As GalaxyOrder) As CoreResponse Implements ICoreService.LogOrderFulfillment
            Dim callText As String = String.Format("LogOrderFulfillment({0}, {1})", Token, Order)
            SyncLock mLock
                Dim name As String = StationOf(Token)
                If name Is Nothing Then Return Show(callText, New CoreResponse(ErrorCode.NotAuthorized, "Unknown token."))
                If Order Is Nothing OrElse Not mOrders.ContainsKey(Order.CustOrderNumber) Then
                    Return Show(callText, New CoreResponse(ErrorCode.ContainerDoesNotExist, String.Format("Order {0} does not exist.", If(Order Is Nothing, Nothing, Order.CustOrderNumber))))
                End If
                If Not mScans.ContainsKey(Order.CustOrderNumber) Then mScans(Order.CustOrderNumber) = New List(Of TagObservation)()
                For Each obs In If(Order.ItemList, New List(Of TagObservation)())
                    If String.IsNullOrEmpty(obs.StationName) Then obs.StationName = name
                    mScans(Order.CustOrderNumber).Add(obs)
                    callText &= String.Format("{0}    {1}, item {2}", Environment.NewLine, obs, obs.ItemNumber)
                Next
                Return Show(callText, New CoreResponse() With {.AuthToken = Token})
            End SyncLock
        End Function

        Public Function GetTagInfo(Token As String, TagTID As String) As TagInfoResponse Implements ICoreService.GetTagInfo
            Dim callText As String = String.Format("GetTagInfo({0}, {1})", Token, TagTID)
            SyncLock mLock
                If StationOf(Token) Is Nothing Then Return Show(callText, New TagInfoResponse(ErrorCode.NotAuthorized, "Unknown token."))
                Dim reply As New TagInfoResponse() With {.TagList = New List(Of TagInfo)()}
                For Each kv In mScans
                    Dim o As SydarelOrder = mOrders(kv.Key).Order
                    For Each obs In kv.Value.Where(Function(x) String.Equals(x.TagTID, TagTID, StringComparison.OrdinalIgnoreCase))
                        Dim item As SydarelItem = o.GetItem(obs.GTINVal)
                        reply.TagList.Add(New TagInfo With {.TagTID = obs.TagTID, .ScanDate = obs.Timestamp, .CustOrderNumber = kv.Key,
                            .PickListNumber = o.PickListNumber, .ItemNumber = obs.ItemNumber, .ItemDescription = If(item Is Nothing, "", item.Description),
                            .EPCData = obs.EPCData, .StationName = obs.StationName})
                        callText &= String.Format("{0}    order {1}, pick list {2}, item {3}, {4}, {5}, {6}", Environment.NewLine, kv.Key, o.PickListNumber, obs.ItemNumber, obs.EPCData, obs.StationName, obs.Timestamp)
                    Next
                Next
                Return Show(callText, reply)
            End SyncLock
        End Function

        Public Function OrderExists(Token As String, ContainerId As Decimal) As OrderExistsResponse Implements ICoreService.OrderExists
            Dim callText As String = String.Format("OrderExists({0}, {1:00000000000000000000})", Token, ContainerId)
            SyncLock mLock
                If StationOf(Token) Is Nothing Then Return Show(callText, New OrderExistsResponse(ErrorCode.NotAuthorized, "Unknown token."))
                Dim scans As List(Of TagObservation) = PalletScans(ContainerId)
                Return Show(callText, New OrderExistsResponse(scans IsNot Nothing AndAlso scans.Count > 0))
            End SyncLock
        End Function

        Public Function OrderDeleted(Token As String, ContainerId As Decimal) As OrderDeletedResponse Implements ICoreService.OrderDeleted
            Dim callText As String = String.Format("OrderDeleted({0}, {1:00000000000000000000})", Token, ContainerId)
            SyncLock mLock
                If StationOf(Token) Is Nothing Then Return Show(callText, New OrderDeletedResponse(ErrorCode.NotAuthorized, "Unknown token."))
                Dim scans As List(Of TagObservation) = PalletScans(ContainerId)
                If scans Is Nothing Then Return Show(callText, New OrderDeletedResponse(False))
                mScans.Remove(mPallets(ContainerId).OrderNo)
                Return Show(String.Format("{0} removed {1} scan(s)", callText, scans.Count), New OrderDeletedResponse(scans.Count > 0))
            End SyncLock
        End Function

    End Class

End Namespace
