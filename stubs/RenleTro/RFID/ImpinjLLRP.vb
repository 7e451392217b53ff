' Stand-in for the RenleTro.RFID.Impinj.LLRP library: the reader vendor's extension parameters and
' messages on top of RenleTro.RFID.EPCglobal.LLRP, and the factories that make the reader's vendor
' parameters and answers arrive typed.
Imports RenleTro.RFID.EPCglobal.LLRP

Namespace RenleTro.RFID.Impinj.LLRP

    ''' <summary>
    ''' The vendor's identifier and the subtypes of its parameters (numbers of this stand-in).
    ''' </summary>
    Public NotInheritable Class ImpinjLLRPConstants
        Public Const VendorID As UInteger = 25882
        Public Const ImpinjInventorySearchMode As UInteger = 1
        Public Const ImpinjTagReportContentSelector As UInteger = 2
        Public Const ImpinjEnableSerializedTID As UInteger = 3
        Public Const ImpinjSerializedTID As UInteger = 4
        Public Const ImpinjDetailedVersion As UInteger = 5
        Public Const ImpinjAdvancedGPOConfiguration As UInteger = 6

        Private Sub New()
        End Sub
    End Class

    Public Enum ImpinjInventorySearchType
        A_to_B_reader_select = 0
        single_target = 1
        dual_target = 2
        single_target_with_suppression = 3
    End Enum

    Public Enum ImpinjGPOMode
        LLRPConnectionStatus = 1
        ReaderInventoryStatus = 2
    End Enum

    Public Enum ImpinjSerializedTIDMode
        Disabled = 0
        Enabled = 1
    End Enum

    Public Class ImpinjInventorySearchMode
        Inherits CustomParameter
        Public InventorySearchMode As ImpinjInventorySearchType
        Public Sub New(InventorySearchMode As ImpinjInventorySearchType)
            MyBase.New(ImpinjLLRPConstants.VendorID, ImpinjLLRPConstants.ImpinjInventorySearchMode)
            Me.InventorySearchMode = InventorySearchMode
        End Sub
    End Class

    Public Class ImpinjAdvancedGPOConfiguration
        Inherits CustomParameter
        Public GPOPortNum As UInt16
        Public GPOMode As ImpinjGPOMode
        Public Sub New(GPOPortNum As UInt16, GPOMode As ImpinjGPOMode)
            MyBase.New(ImpinjLLRPConstants.VendorID, ImpinjLLRPConstants.ImpinjAdvancedGPOConfiguration)
            Me.GPOPortNum = GPOPortNum
            Me.GPOMode = GPOMode
        End Sub
    End Class

    Public Class ImpinjTagReportContentSelector
        Inherits CustomParameter
        Public Sub New()
            MyBase.New(ImpinjLLRPConstants.VendorID, ImpinjLLRPConstants.ImpinjTagReportContentSelector)
        End Sub
    End Class

    Public Class ImpinjEnableSerializedTID
        Inherits CustomParameter
        Public SerializedTIDMode As ImpinjSerializedTIDMode
        Public Sub New(SerializedTIDMode As ImpinjSerializedTIDMode)
            MyBase.New(ImpinjLLRPConstants.VendorID, ImpinjLLRPConstants.ImpinjEnableSerializedTID)
            Me.SerializedTIDMode = SerializedTIDMode
        End Sub
    End Class

    ''' <summary>
    ''' A tag's TID memory as words, made from the wire data (its hex).
    ''' </summary>
    Public Class ImpinjSerializedTID
        Inherits CustomParameter
        Public ReadOnly TID As New List(Of UInt16)
        Public Sub New(Data As String)
            MyBase.New(ImpinjLLRPConstants.VendorID, ImpinjLLRPConstants.ImpinjSerializedTID)
            For i As Integer = 0 To Data.Length - 4 Step 4
                TID.Add(Convert.ToUInt16(Data.Substring(i, 4), 16))
            Next
        End Sub
    End Class

    ''' <summary>
    ''' The reader's version details, made from the wire data (its serial number).
    ''' </summary>
    Public Class ImpinjDetailedVersion
        Inherits CustomParameter
        Public SerialNumber As String
        Public Sub New(Data As String)
            MyBase.New(ImpinjLLRPConstants.VendorID, ImpinjLLRPConstants.ImpinjDetailedVersion)
            SerialNumber = Data
        End Sub
    End Class

    ''' <summary>
    ''' Turns on the vendor's extensions on the reader.
    ''' </summary>
    Public Class IMPINJ_ENABLE_EXTENSIONS
        Inherits Message
        Public Sub New(MessageID As UInteger)
            MyBase.New("IMPINJ_ENABLE_EXTENSIONS", MessageID)
        End Sub
    End Class

    Public Class IMPINJ_ENABLE_EXTENSIONS_RESPONSE
        Inherits Message
        Public Sub New()
            MyBase.New("IMPINJ_ENABLE_EXTENSIONS_RESPONSE", 0)
        End Sub
    End Class

    Public NotInheritable Class ParameterFactory
        Private Sub New()
        End Sub

        ''' <summary>
        ''' From now on the reader's serialized TID and detailed version arrive as
        ''' ImpinjSerializedTID and ImpinjDetailedVersion.
        ''' </summary>
        Public Shared Sub Register()
            CustomParameter.Register(ImpinjLLRPConstants.VendorID, ImpinjLLRPConstants.ImpinjSerializedTID, Function(d) New ImpinjSerializedTID(d))
            CustomParameter.Register(ImpinjLLRPConstants.VendorID, ImpinjLLRPConstants.ImpinjDetailedVersion, Function(d) New ImpinjDetailedVersion(d))
        End Sub
    End Class

    Public NotInheritable Class MessageFactory
        Private Sub New()
        End Sub

        ''' <summary>
        ''' From now on the reader's answer to IMPINJ_ENABLE_EXTENSIONS arrives typed.
        ''' </summary>
        Public Shared Sub Register()
            Message.Register("IMPINJ_ENABLE_EXTENSIONS_RESPONSE", Function() New IMPINJ_ENABLE_EXTENSIONS_RESPONSE())
        End Sub
    End Class

End Namespace
