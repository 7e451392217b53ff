' Holds one serialized order line and compares the scanned count against the pick quantity to
' report complete, short or over, plus how many units are still missing.
Imports System
Imports System.Runtime.Serialization

''' =====================================================================
''' Invoice Detail line
''' -----------------
''' <SydarelOrder>
'''     <ITMNUM>LX lg SoftBandage w/ Trauma</ITMNUM>
'''     <ITDSCR1>172349</ITDSCR1>
'''     <CASCBR1></CASCBR1>
'''     <CDSUPC>AMP89</CDSUPC>
'''     <RFITMSEQ>1</RFITMSEQ>
'''     <RFPCKQTY>3</RFPCKQTY>
'''     <RFUSERID></RFUSERID>
'''     <RFIDFLAG>Y</RFIDFLAG>
'''     <RFSTATUS>N</RFSTATUS>
'''     <RFUPC>AMP891111 </RFUPC>
''' </SydarelOrder>

<Serializable>
<DataContract>
Public Class SydarelItem
	<DataMember()> Public Property ItemNumber As String
	<DataMember> Public Property Description As String
	<DataMember()> Public Property ItemUPC As ULong
	<DataMember()> Public Property SequenceNumber As Integer
	<DataMember()> Public Property PickQty As Double
	<DataMember()> Public Property UserID As String
	<DataMember()> Public Property RFIDFlag As Char
	<DataMember()> Public Property RFStatus As Char


	''' <summary>
	''' Not a DataMember, so a data contract serializer leaves it out and it arrives as zero on a
	''' deserialized item.
	''' </summary>
	Public Property QtyScanned As Integer


	Public ReadOnly Property IsPickedComplete() As Boolean
		Get
			' Exact equality against a Double, so a fractional PickQty such as 2.5 is never
			' complete.
			Return (QtyScanned = PickQty)
		End Get
	End Property

	Public ReadOnly Property IsShort As Boolean
		Get
			Return (PickQty > QtyScanned)
		End Get
	End Property

	Public ReadOnly Property IsOver As Boolean
		Get
			Return (QtyScanned > PickQty)
		End Get
	End Property
	Public ReadOnly Property ShortCount As Integer
		Get
			' PickQty 3 with 1 scanned gives 2, and with 5 scanned the negative result is clamped
			' to 0. PickQty 2.5 with none scanned gives 2, because CInt rounds halves to even.
			Return CInt(Math.Max(PickQty - QtyScanned, 0))
		End Get
	End Property
	Public Function IsRFID() As Boolean
		Return (RFIDFlag = "Y"c)
	End Function


	Public Overrides Function ToString() As String
		Return String.Format("{0} {1}, Item UPC {2}, Sequence Number {3}, PickQuantity {4}, UserID {5}, RFID Flg {6}, RFID Status {7}", ItemNumber, Description, ItemUPC, SequenceNumber, PickQty, UserID, RFIDFlag, RFStatus)
	End Function
End Class
