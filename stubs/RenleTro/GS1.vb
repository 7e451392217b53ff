' Stand-in for the RenleTro.GS1 library: a GTIN held as its numeric value.
Namespace RenleTro.GS1

    Public Class GTIN
        Public ReadOnly Data As ULong

        ''' <summary>
        ''' Text is the GTIN's digits (check digit included); the company prefix length and the
        ''' flag are kept by the caller's contract but do not change the number.
        ''' </summary>
        Public Sub New(Text As String, CompanyPrefixLength As Integer, Validate As Boolean)
            If Not ULong.TryParse(Text, Data) Then Throw New FormatException("Not a GTIN: " & Text)
        End Sub
    End Class

End Namespace
