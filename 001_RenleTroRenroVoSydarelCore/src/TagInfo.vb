' Defines the serialized record for one scanned tag and a reply that carries a list of them.
' TagInfoResponse.ToString writes the error line and then each tag's ToString on its own line.
Imports System
Imports System.Collections.Generic
Imports System.Runtime.Serialization

''' =====================================================================
''' TagData class this holds info in the dictionary to send back to
''' UI.
''' ---------------------------------------------------------------------
<Serializable>
<DataContract>
Public Class TagInfo
	<DataMember()> Public Property TagTID As String
	<DataMember()> Public Property ScanDate As DateTime
	<DataMember()> Public Property CustOrderNumber As Decimal
	<DataMember()> Public Property PickListNumber As Long
	<DataMember()> Public Property ItemNumber As String
	<DataMember> Public Property ItemDescription As String
	<DataMember> Public Property EPCData As String
	<DataMember()> Public Property StationName As String
	''' <summary>
	''' These types differ from SydarelItem: the sequence is Double and the pick quantity a String,
	''' so copying between them needs conversion.
	''' </summary>
	<DataMember()> Public Property RFITMSEQ As Double
	<DataMember()> Public Property RFPCKLST As String
	<DataMember()> Public Property RFPCKDTE As DateTime
	<DataMember()> Public Property RFPCKQTY As String
	<DataMember()> Public Property RFCUSNO As Integer
	<DataMember()> Public Property RFCUSNM As String
	<DataMember()> Public Property RFUSERID As String
	<DataMember()> Public Property RFIDFLAG() As Char
	<DataMember()> Public Property RFSTATUS() As Char
	<DataMember()> Public Property RFUPC As String

	''' <summary>
	''' Only the tag, scan date, order, pick list, item number, EPC data and station appear here.
	''' The description and all RF fields are left out.
	''' </summary>
	Public Overrides Function ToString() As String
		Return String.Format("{0}, {1}, {2}, {3}, {4}, {5}, {6}", TagTID, ScanDate, CustOrderNumber, PickListNumber, ItemNumber, EPCData, StationName)
	End Function

End Class

<Serializable>
<DebuggerDisplay("{ToString(),nq}")>
<DataContract>
Public Class TagInfoResponse
	Inherits CoreMessage
	''' <summary>
	''' No constructor here sets it, so it can be Nothing, and ToString checks for that before
	''' looping.
	''' </summary>
	<DataMember> Public TagList As List(Of TagInfo)

	Public Sub New()

	End Sub

	Public Sub New(ByVal ErrCode As ErrorCode, ErrMsg As String)
		MyBase.New(ErrCode, ErrMsg)

	End Sub
	Public Overrides Function ToString() As String
		Dim o As String = String.Format("Error Code: {0}, Error Message {1}", ErrCode, ErrMsg)

		' With two tags the text is the error line followed by two CRLF-separated lines. A Nothing
		' or empty list yields only the error line.
		If TagList IsNot Nothing Then

			For Each ti As TagInfo In TagList
				o += String.Format(vbCrLf & "{0}", ti.ToString)
			Next

		End If

		Return o
	End Function
End Class
