' Stand-in for the Westwind.Utilities.Configuration library: a configuration object whose public
' read-write properties live in an XML file, one element per property inside a root element named
' after the section:  <AppConfig><ReaderIPAdrs>127.0.0.1</ReaderIPAdrs>...</AppConfig>
' Values are written and read with the invariant culture. Nothing is encrypted.
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Xml

Namespace Westwind.Utilities.Configuration

    Public Interface IConfigurationProvider
        Sub Read(Config As AppConfiguration)
        Sub Write(Config As AppConfiguration)
    End Interface

    Public MustInherit Class AppConfiguration
        Private mProvider As IConfigurationProvider

        Public ReadOnly Property Provider As IConfigurationProvider
            Get
                Return mProvider
            End Get
        End Property

        ''' <summary>
        ''' Makes the provider for the section named after the class and loads the properties
        ''' through it. Provider is set even when the load throws.
        ''' </summary>
        Public Sub Initialize()
            mProvider = OnCreateDefaultProvider(Me.GetType().Name, Nothing)
            mProvider.Read(Me)
        End Sub

        Public Sub Write()
            mProvider.Write(Me)
        End Sub

        ''' <summary>
        ''' The provider that keeps the section; the configuration class names its file.
        ''' </summary>
        Protected MustOverride Function OnCreateDefaultProvider(sectionName As String, configData As Object) As IConfigurationProvider
    End Class

    Public Class ConfigurationFileConfigurationProvider(Of T As AppConfiguration)
        Implements IConfigurationProvider

        Public Property ConfigurationSection As String
        Public Property ConfigurationFile As String
        ' Kept as given; this stand-in encrypts nothing.
        Public Property EncryptionKey As String
        Public Property PropertiesToEncrypt As String

        ''' <summary>
        ''' A missing file is created with the object's current values. Otherwise each element sets
        ''' its property; properties without an element keep their values. A file that is not XML,
        ''' has another root, or holds a value that does not convert throws.
        ''' </summary>
        Public Sub Read(Config As AppConfiguration) Implements IConfigurationProvider.Read
            If Not File.Exists(ConfigurationFile) Then
                Write(Config)
                Return
            End If
            Dim doc As New XmlDocument()
            doc.Load(ConfigurationFile)
            Dim root = doc.DocumentElement
            If root.Name <> ConfigurationSection Then
                Throw New InvalidDataException(String.Format("{0}: root element is {1}, not {2}.", ConfigurationFile, root.Name, ConfigurationSection))
            End If
            For Each p In SettingProperties(Config)
                Dim node = root(p.Name)
                If node Is Nothing Then Continue For
                p.SetValue(Config, Convert.ChangeType(node.InnerText, p.PropertyType, CultureInfo.InvariantCulture), Nothing)
            Next
        End Sub

        ''' <summary>
        ''' Writes every property that is not Nothing.
        ''' </summary>
        Public Sub Write(Config As AppConfiguration) Implements IConfigurationProvider.Write
            Using w = XmlWriter.Create(ConfigurationFile, New XmlWriterSettings With {.Indent = True})
                w.WriteStartElement(ConfigurationSection)
                For Each p In SettingProperties(Config)
                    Dim value = p.GetValue(Config, Nothing)
                    If value IsNot Nothing Then w.WriteElementString(p.Name, Convert.ToString(value, CultureInfo.InvariantCulture))
                Next
                w.WriteEndElement()
            End Using
        End Sub

        Private Shared Function SettingProperties(Config As AppConfiguration) As IEnumerable(Of PropertyInfo)
            Return Config.GetType().GetProperties(BindingFlags.Public Or BindingFlags.Instance).Where(
                Function(p) p.CanRead AndAlso p.CanWrite AndAlso p.GetIndexParameters().Length = 0)
        End Function
    End Class

End Namespace
