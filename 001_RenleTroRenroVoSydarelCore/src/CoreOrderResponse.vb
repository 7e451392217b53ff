' Carries an order and its RFID count back from the core as a serialized message. Separate
' constructors cover the error case, the count-only case and the order-plus-count case.
Imports System
Imports System.Runtime.Serialization
Imports RenleTro

''' =====================================================================
''' New file for the new format of order
''' ---------------------------------------------------------------------

<Serializable>
<DebuggerDisplay("{ToString(),nq}")>
<DataContract>
Public Class CoreOrderResponse
	Inherits CoreMessage

	<DataMember> Public RFID_Count As Integer
	<DataMember> Public Order As SydarelOrder

	Public Sub New()

	End Sub
	Public Sub New(ByVal ErrCode As ErrorCode, ErrMsg As String)
		MyBase.New(ErrCode, ErrMsg)

	End Sub

	''' <summary>
	''' CInt on the text throws when it isn't numeric, so callers must pass a number string.
	''' </summary>
	Public Sub New(ByVal RFIDCount As String)
		Me.RFID_Count = CInt(RFIDCount)
	End Sub

	Public Sub New(Order As SydarelOrder, Count As Integer)
		Me.Order = Order
		Me.RFID_Count = Count
	End Sub

	Public Overrides Function ToString() As String
		Dim str As String
		str = String.Format("Error Code: {0}, Error Message {1}", ErrCode, ErrMsg)

		' A zero or negative count adds nothing, so the text is just the error line. The Order
		' itself never appears in it.
		If RFID_Count > 0 Then
			str += String.Format(vbCrLf & " - RFID Count {0}", RFID_Count.ToString)
		End If

		Return str
	End Function
End Class
