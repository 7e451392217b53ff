''' <summary>
''' An empty class whose only member is a parameterless constructor that does nothing.
''' </summary>
Friend Class ILLicenseModule

    Public Sub New()

    End Sub

End Class
