''' <summary>
''' What a station signs in with: Key is the Base64 of the reader's activation key.
''' </summary>
<DataContract()> _
<Serializable()> _
Public Class ActivationToken
    <DataMember(IsRequired:=True, Order:=0)> Public Key As String
    <DataMember(Order:=1)> Public SoftwareVersion As String
End Class
