<Collection("Stand-ins")>
Public Class CoreServerTests
    Private ReadOnly Fx As StandIns

    Public Sub New(Fx As StandIns)
        Me.Fx = Fx
    End Sub

    <Fact>
    Public Sub Station_SignsIn_AndAnUnknownKeyIsRefused()
        Assert.True(Fx.Station.IsConnected)
        ' The key is unknown to the Core, so LastErrorCode moves off Success to
        ' InstallationNotActivated while IsConnected stays False; WaitFor holds the assertion
        ' until the first error is reported.
        Dim stranger As New CoreClientControl("netTcp_Core", "no such reader", "1.0")
        stranger.Start()
        Try
            StandIns.WaitFor(Function() stranger.LastErrorCode <> ErrorCode.Success)
            Assert.Equal(ErrorCode.InstallationNotActivated, stranger.LastErrorCode)
            Assert.False(stranger.IsConnected)
        Finally
            ' Shut down in Finally so that a failed assertion does not leave the extra client
            ' running.
            stranger.Shutdown()
        End Try
    End Sub

    ''' <summary>
    ''' A station made empty and pointed at the Core by Restart.
    ''' </summary>
    <Fact>
    Public Sub Station_RestartedFromEmpty_SignsIn()
        Dim c As New CoreClientControl()
        ' Restart comes before Start, so the endpoint and key are already in place when the client
        ' first runs.
        c.Restart("netTcp_Core", StandIns.ActivationKey)
        c.Start()
        Try
            Assert.True(StandIns.WaitFor(Function() c.IsConnected))
        Finally
            c.Shutdown()
        End Try
    End Sub

    ''' <summary>
    ''' A query that fails with the Core away drops the client, and the station signs in again once
    ''' the Core is back.
    ''' </summary>
    <Fact>
    Public Sub FailedQuery_WhileTheCoreIsAway_SignsInAgainWhenItIsBack()
        Assert.True(Fx.Station.IsConnected)
        Fx.StopCore()
        Dim exists As OrderExistsResponse = Nothing
        Try
            ' With the Core stopped, Order_Exists returns False with ServerFault. A client that is
            ' merely not connected gives True with NotAuthorized instead, as CoreTests shows.
            Assert.False(Fx.Station.Order_Exists(1D, exists))
            Assert.Equal(ErrorCode.ServerFault, exists.ErrCode)
        Finally
            ' StartCore is in Finally because the other tests in the collection need the shared
            ' Core back even if these asserts fail.
            Fx.StartCore()
        End Try
        Assert.True(StandIns.WaitFor(Function() Fx.Station.IsConnected), "did not sign in again")
        ' The query now succeeds on the same station object without a new Start, which shows that
        ' it signed in again by itself.
        Assert.True(Fx.Station.Order_Exists(1D, exists))
        Assert.False(exists.IsError)
    End Sub

    <Fact>
    Public Sub Pallet_LookedUp_Logged_Queried_AndDeleted()
        Const Pallet As String = "00374470000000000002"
        Dim exists As OrderExistsResponse = Nothing
        Assert.True(Fx.Station.Order_Exists(CDec(Pallet), exists))
        Assert.False(exists.OrderExists)

        Dim order As CoreOrderResponse = Nothing
        ' The Core reports three RFID tags for this pallet. AddTag of one tag returns 1 and puts
        ' the number of the order line it matched into item.
        Assert.True(Fx.Station.GetOrderInformation(Pallet, order))
        Assert.Equal(3, order.RFID_Count)
        Dim pg As New PalletGroup(order.Order)
        Dim item As String = Nothing
        Assert.Equal(1, pg.AddTag(New TagObservation(DateTime.Now, "303400C0E461A8C000000001", "E233449BC0ABF2B65FDC0FBC", "", 1, 1, "", "", TagObservation.ObservationType.Visibility), item))

        Dim galaxy As New GalaxyOrder With {.CustOrderNumber = CDec(order.Order.OrderNumber), .PickListNumber = order.Order.PickListNumber}
        galaxy.ItemList.AddRange(pg.PalletLineItems.Values)
        Dim logged As CoreResponse = Nothing
        ' Logging the fulfillment is what turns Order_Exists from False to True for this pallet.
        Assert.True(Fx.Station.LogOrderFulfillment(galaxy, logged))
        Assert.False(logged.IsError)
        Assert.True(Fx.Station.Order_Exists(CDec(Pallet), exists))
        Assert.True(exists.OrderExists)

        Dim info As TagInfoResponse = Nothing
        Assert.True(Fx.Station.GetTagInfoByTID("E233449BC0ABF2B65FDC0FBC", info))
        Dim row = Assert.Single(info.TagList)
        Assert.Equal(item, row.ItemNumber)
        ' The observation was built with an empty station name, so "Station 1" in the row does not
        ' come from the tag.
        Assert.Equal("Station 1", row.StationName)

        Dim deleted As OrderDeletedResponse = Nothing
        Assert.True(Fx.Station.Order_Deleted(CDec(Pallet), deleted))
        Assert.True(deleted.OrderDeleted)
        ' The return value is ignored; only the OrderExists flag is checked after the delete.
        Fx.Station.Order_Exists(CDec(Pallet), exists)
        Assert.False(exists.OrderExists)
    End Sub

    <Fact>
    Public Sub UnknownPallet_AnswersContainerDoesNotExist()
        Dim order As CoreOrderResponse = Nothing
        ' For an unknown pallet the call returns False and sets ContainerDoesNotExist with a
        ' non-empty message.
        Assert.False(Fx.Station.GetOrderInformation("00374479999999999999", order))
        Assert.Equal(ErrorCode.ContainerDoesNotExist, order.ErrCode)
        Assert.NotEmpty(order.ErrMsg)
    End Sub

End Class
