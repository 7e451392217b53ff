Namespace RenroVo.Sydarel.OrderCheck
Partial Public Class LLRPControl
    Partial Public Class AntennaControl
        ''' <summary>
        ''' The copy that Clone makes: Source's settings with a tag queue of its own.
        ''' </summary>
        Public Sub New(ByVal Source As AntennaControl)
            Me.New(Source.Enabled, Source.Active, Source.TxPower_dBm, Source.RxSensitivity_dBm)
        End Sub
    End Class
End Class
End Namespace
