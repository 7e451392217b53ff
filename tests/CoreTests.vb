''' <summary>
''' Checks pallet and tag logic that needs no server: PalletGroup counting tags against a one-line
''' order, TagObservation parsing EPC hex, SGTIN-96 decoding, the forms of BadTagLineItem ids, the
''' error classes of CoreResponse, station records compared with Nothing, and the answers of a
''' client that never connected. Each test builds its order fresh through NewOrder, so scan counts
''' start at zero. The single product, ItemA, is encoded with SGTIN96, and its GTIN string is
''' converted to the UPC of the order line, so tags of that product and the line share one GTIN
''' value.
''' </summary>
Public Class CoreTests

    ''' <summary>
    ''' Every tag made here carries station "Station 1" and type Visibility; only the TID and the
    ''' EPC hex vary.
    ''' </summary>
    Private Shared Function Tag(TID As String, Hex As String) As TagObservation
        Return New TagObservation(DateTime.Now, Hex, TID, "Station 1", 1, 1, "", "", TagObservation.ObservationType.Visibility)
    End Function

    ''' <summary>
    ''' Serial 1. Tests needing a second distinct tag of the same product encode it again with
    ''' another serial.
    ''' </summary>
    Private Shared ReadOnly ItemA As SGTIN96 = SGTIN96.Encode(1, "0614141", "012345", 1)

    Private Shared Function NewOrder() As SydarelOrder
        Dim o As New SydarelOrder With {.OrderNumber = "1001"}
        ' PickQty 2 means one scanned tag leaves the pallet short and a second makes it complete.
        o.ItemList.Add(New SydarelItem With {.ItemNumber = "A-1", .ItemUPC = CULng(ItemA.GetGTINString()), .PickQty = 2, .RFIDFlag = "Y"c})
        Return o
    End Function

    <Fact>
    Public Sub AddTag_CountsGoodTagsOnTheirOrderItem()
        Dim order = NewOrder()
        Dim pg As New PalletGroup(order)
        Dim item As String = Nothing
        ' A good tag returns 1, names the matched line in item and raises its QtyScanned to 1 of
        ' the 2 picked.
        Assert.Equal(1, pg.AddTag(Tag("E2000001", ItemA.GetHexStringFull()), item))
        Assert.Equal("A-1", item)
        Assert.Equal(1, order.ItemList(0).QtyScanned)
        Assert.True(pg.IsShort)
        ' Same product with serial 2 and a new TID: the second good tag reaches PickQty, so the
        ' pallet is complete and valid.
        pg.AddTag(Tag("E2000002", SGTIN96.Encode(1, "0614141", "012345", 2).GetHexStringFull()), item)
        Assert.True(pg.IsComplete)
        Assert.True(pg.IsValid)
    End Sub

    <Fact>
    Public Sub AddTag_AddsAnUnknownProductToTheOrder()
        Dim order = NewOrder()
        Dim pg As New PalletGroup(order)
        Dim other = SGTIN96.Encode(1, "0614141", "099999", 7)
        Dim item As String = Nothing
        ' A product missing from the order still counts as good and adds a second line with
        ' QtyScanned 1.
        Assert.Equal(1, pg.AddTag(Tag("E2000003", other.GetHexStringFull()), item))
        Assert.Equal(2, order.ItemList.Count)
        Assert.Equal(1, order.GetItem(CULng(other.GetGTINString())).QtyScanned)
    End Sub

    <Fact>
    Public Sub AddTag_KeepsNonSgtinTagAsBadAndRefusesRepeatedTid()
        Dim pg As New PalletGroup(NewOrder())
        Dim item As String = Nothing
        ' Return values seen: 1 for a good tag, 0 for a bad tag kept in BadTagCount, and -1 for a
        ' TID already seen. The repeated TID is refused even with valid SGTIN hex, so GoodTagCount
        ' stays 0.
        Assert.Equal(0, pg.AddTag(Tag("E2000004", "350000000000000000000001"), item))
        Assert.Equal(1, pg.BadTagCount)
        Assert.False(pg.IsValid)
        Assert.Equal(-1, pg.AddTag(Tag("E2000004", ItemA.GetHexStringFull()), item))
        Assert.Equal(0, pg.GoodTagCount)
    End Sub

    <Fact>
    Public Sub EPCData_ParsesSgtinAndKeepsOtherText()
        ' Lower-case hex goes in and EPCData reads back upper-case. GTINVal and TagAsString come
        ' from the parsed SGTIN, and Clone keeps them.
        Dim obs As New TagObservation With {.EPCData = ItemA.GetHexStringFull().ToLowerInvariant()}
        Assert.NotNull(obs.SGTIN96Tag)
        Assert.Equal(ItemA.GetHexStringFull(), obs.EPCData)
        Assert.Equal(CULng(ItemA.GetGTINString()), obs.GTINVal)
        Assert.Equal("urn:epc:tag:sgtin-96:1.0614141.012345.1", obs.TagAsString)
        Dim copy = obs.Clone()
        Assert.Equal(obs.GTINVal, copy.GTINVal)
        Assert.Equal(obs.TagAsString, copy.TagAsString)
        ' Text that is not EPC hex is kept as given, while TagId becomes Nothing and GTINVal falls
        ' to 0.
        obs.EPCData = "not an epc"
        Assert.Null(obs.TagId)
        Assert.Equal("not an epc", obs.EPCData)
        Assert.Equal(0UL, obs.GTINVal)
    End Sub

    <Fact>
    Public Sub SgtinDecodesPerTagDataStandard()
        ' GS1's worked example: GTIN 80614141123458, serial 6789.
        Dim epc As EPCEncoding = Nothing
        Assert.True(EPCEncodingFactory.TryParseHex("3074257BF7194E4000001A85", epc))
        Dim sg = Assert.IsType(Of SGTIN96)(epc)
        Assert.Equal("80614141123458", sg.GetGTINString())
        Assert.Equal(7, sg.CompanyPrefixLength)
        Assert.Equal("urn:epc:tag:sgtin-96:3.0614141.812345.6789", sg.GetTagUriString())
    End Sub

    <Fact>
    Public Sub BadTagLineItem_NormalisesTagId()
        ' A good SGTIN becomes an identity URI without the filter value; non-SGTIN hex and text
        ' that is not hex are kept unchanged.
        Assert.Equal("urn:epc:id:sgtin:0614141.012345.1", New BadTagLineItem(ItemA.GetHexStringFull(), "x").TagId)
        Assert.Equal("350000000000000000000001", New BadTagLineItem("350000000000000000000001", "x").TagId)
        Assert.Equal("zz", New BadTagLineItem("zz", "x").TagId)
    End Sub

    <Fact>
    Public Sub CoreMessage_ErrorClasses()
        ' A default response is no error. ContainerDoesNotExist is an error but not IsTxError;
        ' ServerFault is both.
        Assert.False(New CoreResponse().IsError)
        Dim answer As New CoreResponse(ErrorCode.ContainerDoesNotExist, "")
        Assert.True(answer.IsError)
        Assert.False(answer.IsTxError)
        Dim fault As New CoreResponse(ErrorCode.ServerFault, "")
        Assert.True(fault.IsError)
        Assert.True(fault.IsTxError)
    End Sub

    <Fact>
    Public Sub StationRecords_AreNotEqualToNothing()
        Assert.False(New StationStatus() = Nothing)
        Assert.True(New StationStatus() <> Nothing)
        Assert.False(New StationMaster("Station 1", "", "127.0.0.1") = Nothing)
        Assert.True(New StationMaster() <> Nothing)
    End Sub

    <Fact>
    Public Sub CoreClientControl_AnswersNotAuthorizedWhileNotConnected()
        ' The client is never started. GetOrderInformation returns False, while Order_Exists and
        ' LogOrderFulfillment return True yet carry NotAuthorized, so callers must check ErrCode
        ' as well as the result.
        Dim c As New CoreClientControl("netTcp_Core", "key", "1.0")
        Dim order As CoreOrderResponse = Nothing
        Assert.False(c.GetOrderInformation("00374470000000000001", order))
        Assert.Equal(ErrorCode.NotAuthorized, order.ErrCode)
        Assert.Equal("Not Connected to Core", order.ErrMsg)
        Dim exists As OrderExistsResponse = Nothing
        Assert.True(c.Order_Exists(1D, exists))
        Assert.Equal(ErrorCode.NotAuthorized, exists.ErrCode)
        Dim logged As CoreResponse = Nothing
        Assert.True(c.LogOrderFulfillment(New GalaxyOrder(), logged))
        Assert.Equal(ErrorCode.NotAuthorized, logged.ErrCode)
    End Sub

End Class
