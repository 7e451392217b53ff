Namespace RenroVo.Sydarel.OrderCheck
Public Class frmEnterPassword

    ''' <summary>
    ''' The text typed in the password box; the caller compares its hash.
    ''' </summary>
    Public ReadOnly Property Password As String
        Get
            Return txtPassword.Text
        End Get
    End Property

End Class
End Namespace
