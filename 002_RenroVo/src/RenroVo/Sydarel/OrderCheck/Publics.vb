Namespace RenroVo.Sydarel.OrderCheck

''' <summary>
''' Program-wide values. The label texts are kept out of the program; a label is shown by its
''' number alone.
''' </summary>
Public Module Publics

    Public gLanguage As Integer

    Public NotInheritable Class Text_Journal

        Private Sub New()
        End Sub

        ''' <summary>
        ''' A neutral placeholder built from the label number, with a slot for the detail.
        ''' </summary>
        Public Shared Function GetLabelText(ByVal LabelId As Integer, ByVal Language As Integer) As String
            Return String.Format("#{0}: {{0}}", LabelId)
        End Function

    End Class

End Module

End Namespace
