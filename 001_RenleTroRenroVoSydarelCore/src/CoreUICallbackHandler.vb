' Receives service callbacks through ICoreUIServiceEvents and re-raises them as Shared events, so
' subscribers attach to the class once and hear callbacks from every instance.
Imports RenleTro.GS1.ONS.GCP

Public Class CoreUICallbackHandler
    Implements ICoreUIServiceEvents

    Public Shared Event ServiceStateStateChanged As ServiceStateChangedDelegate
    Public Shared Event StationEvent As StationChangedDelegate

    Public Sub ServiceStateChanged(DBStatus As ServiceStatus) Implements ICoreUIServiceEvents.ServiceStateChanged
        RaiseEvent ServiceStateStateChanged(DBStatus)
    End Sub

    Public Sub StationChanged(EventType As StationEventType, StnInfo As StationInfo) Implements ICoreUIServiceEvents.StationChanged
        RaiseEvent StationEvent(EventType, StnInfo)
    End Sub
End Class
