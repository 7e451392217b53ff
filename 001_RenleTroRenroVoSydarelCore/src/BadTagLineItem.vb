' Holds one rejected tag id with its error text. When the id parses as EPC hex, the constructor
' stores the EPC form; otherwise it keeps the text as given.
Imports RenleTro.RFID.EPCglobal.TDS

Public Class BadTagLineItem

    Private mTagId As String
    Public Property TagId As String
        Get
            Return mTagId
        End Get
        Set(value As String)
            mTagId = value
        End Set
    End Property

    Private mErrorMessage As String
    Public Property ErrorMessage As String
        Get
            Return mErrorMessage
        End Get
        Set(value As String)
            mErrorMessage = value
        End Set
    End Property

    Public Sub New(ByVal TagId As String, ErrMsg As String)

        mTagId = TagId
        Dim EPCdecode As EPCEncoding = Nothing

        ' The Boolean result is ignored. Success is judged by EPCdecode being set; if it stays
        ' Nothing, the raw TagId stored above is kept.
        EPCEncodingFactory.TryParseHex(TagId, EPCdecode)
        If EPCdecode IsNot Nothing Then
            ' An SGTIN96 id is stored as its encoding string, and any other parsed scheme as its
            ' full hex string.
            If TypeOf EPCdecode Is SGTIN96 Then
                mTagId = TryCast(EPCdecode, SGTIN96).GetEncodingString()
            Else
                mTagId = EPCdecode.GetHexStringFull()
            End If
        End If

        mErrorMessage = ErrMsg

    End Sub

End Class
