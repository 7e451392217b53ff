' Stand-in for the RenleTro.RFID.EPCglobal.TDS library: EPC and user memory of a tag, and the
' SGTIN-96 scheme decoded and encoded per GS1's EPC Tag Data Standard. Any other EPC is kept as
' its raw hex.
Imports System.Text

Namespace RenleTro.RFID.EPCglobal.TDS

    ''' <summary>
    ''' The EPC bank as read: protocol control bits and the EPC words.
    ''' </summary>
    Public Class EPCMemory
        Public PCBits As UInt16
        Public Words As UInt16()

        Public Sub New(PCBits As UInt16, Words As UInt16())
            Me.PCBits = PCBits
            Me.Words = If(Words, New UInt16() {})
        End Sub

        Public ReadOnly Property BitLength As Integer
            Get
                Return Words.Length * 16
            End Get
        End Property

        ''' <summary>
        ''' Count bits (at most 64) from bit Start, the first bit being the top bit of word 0.
        ''' </summary>
        Public Function GetBits(Start As Integer, Count As Integer) As ULong
            Dim v As ULong = 0
            For i As Integer = Start To Start + Count - 1
                v = (v << 1) Or CULng((Words(i \ 16) >> (15 - (i Mod 16))) And 1US)
            Next
            Return v
        End Function

        Friend Shared Function WordsToHex(Words As UInt16()) As String
            Dim sb As New StringBuilder()
            For Each w In Words
                sb.Append(w.ToString("X4"))
            Next
            Return sb.ToString()
        End Function
    End Class

    ''' <summary>
    ''' An EPC of a scheme this library does not decode: its raw hex and raw tag URI.
    ''' </summary>
    Public Class EPCEncoding
        Inherits EPCMemory

        Public Sub New(PCBits As UInt16, Words As UInt16())
            MyBase.New(PCBits, Words)
        End Sub

        Public Function GetHexStringFull() As String
            Return WordsToHex(Words)
        End Function

        Public Overridable Function GetTagUriString() As String
            Return String.Format("urn:epc:raw:{0}.x{1}", BitLength, GetHexStringFull())
        End Function

        Public Overrides Function ToString() As String
            Return GetTagUriString()
        End Function
    End Class

    ''' <summary>
    ''' Serialised GTIN, 96 bits: header 30 hex, filter (3 bits), partition (3 bits), company
    ''' prefix and item reference (44 bits split by the partition), serial (38 bits).
    ''' </summary>
    Public Class SGTIN96
        Inherits EPCEncoding

        Public Const Header As Byte = &H30
        ' Per partition value: company prefix bits and digits; the item reference takes the rest of 44 bits and 13 digits.
        Private Shared ReadOnly PrefixBits As Integer() = {40, 37, 34, 30, 27, 24, 20}
        Private Shared ReadOnly PrefixDigits As Integer() = {12, 11, 10, 9, 8, 7, 6}

        Public ReadOnly Filter As Integer
        Public ReadOnly Partition As Integer
        Public ReadOnly CompanyPrefix As ULong
        Public ReadOnly ItemReference As ULong
        Public ReadOnly SerialNumber As ULong

        Public Sub New(PCBits As UInt16, Words As UInt16())
            MyBase.New(PCBits, Words)
            If BitLength < 96 OrElse GetBits(0, 8) <> Header Then Throw New FormatException("Not an SGTIN-96 EPC")
            Filter = CInt(GetBits(8, 3))
            Partition = CInt(GetBits(11, 3))
            If Partition > 6 Then Throw New FormatException("SGTIN-96 partition out of range")
            CompanyPrefix = GetBits(14, PrefixBits(Partition))
            ItemReference = GetBits(14 + PrefixBits(Partition), 44 - PrefixBits(Partition))
            SerialNumber = GetBits(58, 38)
            If CompanyPrefix >= Pow10(CompanyPrefixLength) OrElse ItemReference >= Pow10(13 - CompanyPrefixLength) Then
                Throw New FormatException("SGTIN-96 field exceeds its digits")
            End If
        End Sub

        Public ReadOnly Property CompanyPrefixLength As Integer
            Get
                Return PrefixDigits(Partition)
            End Get
        End Property

        Private ReadOnly Property CompanyPrefixString As String
            Get
                Return CompanyPrefix.ToString().PadLeft(CompanyPrefixLength, "0"c)
            End Get
        End Property

        Private ReadOnly Property ItemReferenceString As String
            Get
                Return ItemReference.ToString().PadLeft(13 - CompanyPrefixLength, "0"c)
            End Get
        End Property

        ''' <summary>
        ''' The 14-digit GTIN: indicator digit, company prefix, rest of the item reference, check digit.
        ''' </summary>
        Public Function GetGTINString() As String
            Dim ir As String = ItemReferenceString
            Dim body As String = ir.Substring(0, 1) & CompanyPrefixString & ir.Substring(1)
            Return body & CheckDigit(body)
        End Function

        ''' <summary>
        ''' The pure identity URI, urn:epc:id:sgtin:CompanyPrefix.ItemReference.Serial.
        ''' </summary>
        Public Function GetEncodingString() As String
            Return String.Format("urn:epc:id:sgtin:{0}.{1}.{2}", CompanyPrefixString, ItemReferenceString, SerialNumber)
        End Function

        Public Overrides Function GetTagUriString() As String
            Return String.Format("urn:epc:tag:sgtin-96:{0}.{1}.{2}.{3}", Filter, CompanyPrefixString, ItemReferenceString, SerialNumber)
        End Function

        ''' <summary>
        ''' Encodes the fields; the company prefix's digit count picks the partition.
        ''' </summary>
        Public Shared Function Encode(Filter As Integer, CompanyPrefix As String, ItemReference As String, Serial As ULong) As SGTIN96
            Dim p As Integer = Array.IndexOf(PrefixDigits, CompanyPrefix.Length)
            If p < 0 OrElse ItemReference.Length <> 13 - CompanyPrefix.Length OrElse Filter < 0 OrElse Filter > 7 OrElse Serial >= (1UL << 38) Then
                Throw New FormatException("Fields do not fit SGTIN-96")
            End If
            Dim bits As New StringBuilder()
            bits.Append(Convert.ToString(Header, 2).PadLeft(8, "0"c))
            bits.Append(Convert.ToString(Filter, 2).PadLeft(3, "0"c))
            bits.Append(Convert.ToString(p, 2).PadLeft(3, "0"c))
            bits.Append(Convert.ToString(CLng(ULong.Parse(CompanyPrefix)), 2).PadLeft(PrefixBits(p), "0"c))
            bits.Append(Convert.ToString(CLng(ULong.Parse(ItemReference)), 2).PadLeft(44 - PrefixBits(p), "0"c))
            bits.Append(Convert.ToString(CLng(Serial), 2).PadLeft(38, "0"c))
            Dim words(5) As UInt16
            For i As Integer = 0 To 5
                words(i) = Convert.ToUInt16(bits.ToString(i * 16, 16), 2)
            Next
            Return New SGTIN96(&H3000US, words)
        End Function

        Private Shared Function CheckDigit(Digits As String) As Integer
            Dim sum As Integer = 0
            For i As Integer = 0 To Digits.Length - 1
                ' Weights 3 and 1 alternate from the rightmost digit.
                Dim d As Integer = AscW(Digits(Digits.Length - 1 - i)) - AscW("0"c)
                sum += If(i Mod 2 = 0, 3 * d, d)
            Next
            Return (10 - (sum Mod 10)) Mod 10
        End Function

        Private Shared Function Pow10(n As Integer) As ULong
            Dim v As ULong = 1
            For i As Integer = 1 To n
                v *= 10UL
            Next
            Return v
        End Function
    End Class

    Public NotInheritable Class EPCEncodingFactory

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Decodes the EPC bank's words; Nothing gives Nothing.
        ''' </summary>
        Public Shared Function Create(Memory As EPCMemory) As EPCEncoding
            If Memory Is Nothing Then Return Nothing
            Return Create(Memory.PCBits, Memory.Words)
        End Function

        ''' <summary>
        ''' The PC bits' top five bits give the EPC length in words; 0 takes every word given.
        ''' </summary>
        Public Shared Function Create(PCBits As UInt16, Words As UInt16()) As EPCEncoding
            If Words Is Nothing Then Return Nothing
            Dim len As Integer = PCBits >> 11
            If len > 0 AndAlso len < Words.Length Then
                Dim w(len - 1) As UInt16
                Array.Copy(Words, w, len)
                Words = w
            End If
            If Words.Length = 6 AndAlso (Words(0) >> 8) = SGTIN96.Header Then
                Try
                    Return New SGTIN96(PCBits, Words)
                Catch ex As FormatException
                End Try
            End If
            Return New EPCEncoding(PCBits, Words)
        End Function

        ''' <summary>
        ''' Reads a hex EPC, an SGTIN-96 tag URI or a raw tag URI.
        ''' </summary>
        Public Shared Function TryParse(Text As String, ByRef Result As EPCEncoding) As Boolean
            Result = Nothing
            If Text Is Nothing Then Return False
            Dim t As String = Text.Trim()
            Try
                If t.StartsWith("urn:epc:tag:sgtin-96:", StringComparison.OrdinalIgnoreCase) Then
                    Dim f() As String = t.Substring(21).Split("."c)
                    If f.Length <> 4 Then Return False
                    Result = SGTIN96.Encode(Integer.Parse(f(0)), f(1), f(2), ULong.Parse(f(3)))
                    Return True
                End If
                If t.StartsWith("urn:epc:raw:", StringComparison.OrdinalIgnoreCase) Then
                    Dim x As Integer = t.IndexOf(".x", StringComparison.OrdinalIgnoreCase)
                    If x < 0 Then Return False
                    t = t.Substring(x + 2)
                End If
            Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is OverflowException
                Return False
            End Try
            Return TryParseHex(t, Result)
        End Function

        ''' <summary>
        ''' Reads whole 16-bit words of hex; anything else is refused.
        ''' </summary>
        Public Shared Function TryParseHex(Hex As String, ByRef Result As EPCEncoding) As Boolean
            Result = Nothing
            If Hex Is Nothing Then Return False
            Dim h As String = Hex.Trim()
            If h.StartsWith("0x", StringComparison.OrdinalIgnoreCase) Then h = h.Substring(2)
            If h.Length = 0 OrElse h.Length Mod 4 <> 0 Then Return False
            Dim words(h.Length \ 4 - 1) As UInt16
            For i As Integer = 0 To words.Length - 1
                If Not UInt16.TryParse(h.Substring(i * 4, 4), Globalization.NumberStyles.AllowHexSpecifier, Nothing, words(i)) Then Return False
            Next
            Result = Create(0US, words)
            Return True
        End Function
    End Class

    ''' <summary>
    ''' The user memory bank as read.
    ''' </summary>
    Public Class UserMemory
        Public Words As UInt16()

        Public Sub New(Words As UInt16())
            Me.Words = If(Words, New UInt16() {})
        End Sub
    End Class

    Public Class UserEncoding
        Inherits UserMemory

        Public Sub New(Words As UInt16())
            MyBase.New(Words)
        End Sub

        Public Function GetHexString() As String
            Return EPCMemory.WordsToHex(Words)
        End Function
    End Class

    Public NotInheritable Class UserEncodingFactory

        Private Sub New()
        End Sub

        Public Shared Function Create(Memory As UserMemory) As UserEncoding
            If Memory Is Nothing Then Return Nothing
            Return New UserEncoding(Memory.Words)
        End Function
    End Class

    Public NotInheritable Class Functions

        Private Sub New()
        End Sub

        ''' <summary>
        ''' A serialized TID is taken when it holds at least the class word and its class id (the
        ''' first byte) is E2, the EPCglobal class.
        ''' </summary>
        Public Shared Function VerifySerializedTID(TID As List(Of UInt16)) As Boolean
            Return TID IsNot Nothing AndAlso TID.Count > 0 AndAlso (TID(0) >> 8) = &HE2
        End Function
    End Class

End Namespace
