' Holds the launcher's settings and stores them with the Westwind configuration classes.
' AppConfig's constructor fills every property with defaults, and OnCreateDefaultProvider points
' storage at AppSettings.xml in the common application data folder. App builds one shared
' AppConfig in its shared constructor the first time App is used and calls Initialize, which reads
' values through that provider. If Initialize throws, the bad file is renamed aside, a fresh
' AppConfig is initialized and the error is logged.
Imports Westwind.Utilities.Configuration
Imports RenleTro

Namespace RenroVo.Sydarel.OrderCheck

Public Class AppConfig
    Inherits AppConfiguration

    Friend Const AppNamespace As String = "RenroVo.Sydarel.OrderCheck"

    ''' <summary>
    ''' When True, SetDefaults returns at once and every property keeps its type default (Nothing,
    ''' False or 0).
    ''' </summary>
    Private Const UseDevDbAlways As Boolean = False
    Private Const UseDevDbIfAvailable As Boolean = False
    Private Const DbUser As String = "DB_USER_PLACEHOLDER"
    Private Const DbPass As String = "DB_PASSWORD_PLACEHOLDER"
    Private Const DbServer As String = "DB_SERVER_PLACEHOLDER"
    Private Const CoreEndPointNameDefVal As String = "netTcp_Core"
    Private Const ReaderIPAdrsDefVal As String = "172.16.0.5"
    Private Const BarcodeRepeaterComPortDefVal As String = "COM1"
    Private Const BarcodeRepeaterEnabledDefVal As Boolean = False
    Private Const Antenna1TxPowerDefVal As Double = 22
    Private Const Antenna1RxSensDefVal As Integer = 0

    Public Property EuropeanMode As Boolean
    Public Property VerboseLoggingEnabled As Boolean
    Public Property InstalledResourceCode As String
    Public Property InstalledResourceCode2 As String
    Public Property InstalledResourceCode3 As String
    Public Property CoreEndPointName As String
    Public Property ReaderIPAdrs As String
    Public Property BarcodeRepeaterComPort As String
    Public Property BarcodeRepeaterEnabled As Boolean
    Public Property Antenna1Enabled As Boolean
    Public Property Antenna1TxPower As Double
    Public Property Antenna1RxSens As Integer
    Public Property Antenna2Enabled As Boolean
    Public Property Antenna2TxPower As Double
    Public Property Antenna2RxSens As Integer
    Public Property Antenna3Enabled As Boolean
    Public Property Antenna3TxPower As Double
    Public Property Antenna3RxSens As Integer
    Public Property Antenna4Enabled As Boolean
    Public Property Antenna4TxPower As Double
    Public Property Antenna4RxSens As Integer

    ''' <summary>
    ''' Antenna 1 is the only antenna enabled by default.
    ''' </summary>
    Public Sub SetDefaults()
        If UseDevDbAlways = True Then Exit Sub
        InstalledResourceCode = "OrdersComputer"
        InstalledResourceCode2 = "OrdersTablet"
        InstalledResourceCode3 = "OrderReceipt"
        CoreEndPointName = CoreEndPointNameDefVal
        ReaderIPAdrs = ReaderIPAdrsDefVal
        Antenna1Enabled = True
        Antenna1TxPower = Antenna1TxPowerDefVal
        Antenna1RxSens = Antenna1RxSensDefVal
        Antenna2Enabled = False
        ' Antennas 2 to 4 reuse the antenna 1 constants, so all four start at power 22 and
        ' sensitivity 0.
        Antenna2TxPower = Antenna1TxPowerDefVal
        Antenna2RxSens = Antenna1RxSensDefVal
        Antenna3Enabled = False
        Antenna3TxPower = Antenna1TxPowerDefVal
        Antenna3RxSens = Antenna1RxSensDefVal
        Antenna4Enabled = False
        Antenna4TxPower = Antenna1TxPowerDefVal
        Antenna4RxSens = Antenna1RxSensDefVal
        BarcodeRepeaterComPort = BarcodeRepeaterComPortDefVal
        BarcodeRepeaterEnabled = BarcodeRepeaterEnabledDefVal
        VerboseLoggingEnabled = False
        EuropeanMode = False

    End Sub

    Public Sub New()
        ' Defaults are assigned here, before App calls Initialize on the new instance.
        SetDefaults()
    End Sub

    ''' <summary>
    ''' Called by the base class when it needs a provider; it creates the data folder first so the
    ''' settings file has a directory to live in, then returns a file provider for this section.
    ''' </summary>
    Protected Overrides Function OnCreateDefaultProvider(sectionName As String, configData As Object) As IConfigurationProvider
        If Not IO.Directory.Exists(Support.AppEnvironment.GetAppDataPath()) Then
            IO.Directory.CreateDirectory(Support.AppEnvironment.GetAppDataPath())
        End If
        Dim defaultProvider = New ConfigurationFileConfigurationProvider(Of AppConfig) With {
                                                                                                        .ConfigurationSection = sectionName,
                                                                                                        .ConfigurationFile = IO.Path.Combine(Support.AppEnvironment.GetAppDataPath(), "AppSettings.xml"),
                                                                                                        .EncryptionKey = "Cesc Fabregas - da bomb.com",
                                                                                                        .PropertiesToEncrypt = ""
                                                                                                        }
        Return defaultProvider
    End Function

End Class

Public Class App

    ''' <summary>
    ''' Shared by the whole process and assigned only in the shared constructor; it stays Nothing
    ''' when My.Settings has no property values.
    ''' </summary>
    Public Shared Property Configuration As AppConfig

    Public Shared ReadOnly Property CommonAppDataPath As String
        Get
            Return Support.AppEnvironment.GetAppDataPath()
        End Get
    End Property

    Shared Sub New()
        If My.Settings.PropertyValues IsNot Nothing Then
            Configuration = New AppConfig
            Try
                Configuration.Initialize()
            Catch ex As Exception
                'Configuration initialization failed.  Rename old config file and try again to establish new base idb config file.
                Dim oldFileName As String = CType(Configuration.Provider, ConfigurationFileConfigurationProvider(Of AppConfig)).ConfigurationFile
                ' The new name follows AppSettings.Bad.MM.dd.yyyy.HH-mm-ss.xml with the current
                ' time filled in, so failures in different seconds keep separate copies.
                Dim newFileName As String = IO.Path.Combine(IO.Path.GetDirectoryName(oldFileName), String.Format("{0}.Bad.{1}.xml", "AppSettings", Now.ToString("MM.dd.yyyy.HH-mm-ss")))
                ' Moving the file away lets the second Initialize start without it.
                IO.File.Move(oldFileName, newFileName)
                Configuration = New AppConfig
                Configuration.Initialize()
                ' The first exception is logged only after the retry succeeds; if the retry throws
                ' too, nothing is logged here.
                Logger.AppLogger.LogMsgUncond(Logger.LogLevel.Error, "Error while initializing config file.", ex)
            End Try
        End If
    End Sub

End Class

End Namespace
