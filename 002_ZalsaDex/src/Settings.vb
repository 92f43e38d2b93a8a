Imports System.IO

''' <summary>
''' The user's settings: values by category and key, kept in Settings.xml in the user's
''' application data folder. The programs call LoadXML at start and SaveXML at exit.
''' </summary>
Public NotInheritable Class Settings

    Private Shared Store As New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.OrdinalIgnoreCase)

    Public Shared Property FilePath As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Valretro", "Settings.xml")

    Public Shared Sub LoadXML()
        Store = ReadXML(FilePath)
    End Sub

    Public Shared Sub SaveXML()
        Directory.CreateDirectory(Path.GetDirectoryName(FilePath))
        WriteXML(FilePath, Store)
    End Sub

    ''' <summary>
    ''' The stored value, or defaultValue when the key has none.
    ''' </summary>
    Public Shared Property Value(category As String, key As String, Optional defaultValue As String = "") As String
        Get
            Dim values As Dictionary(Of String, String) = Nothing
            Dim result As String = Nothing
            If Store.TryGetValue(category, values) AndAlso values.TryGetValue(key, result) Then Return result
            Return defaultValue
        End Get
        Set(value As String)
            Collection(category)(key) = value
        End Set
    End Property

    ''' <summary>
    ''' All keys and values of a category. Setting it replaces the whole category.
    ''' </summary>
    Public Shared Property Collection(category As String) As Dictionary(Of String, String)
        Get
            If Not Store.ContainsKey(category) Then Store(category) = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            Return Store(category)
        End Get
        Set(value As Dictionary(Of String, String))
            Store(category) = New Dictionary(Of String, String)(value, StringComparer.OrdinalIgnoreCase)
        End Set
    End Property

    ''' <summary>
    ''' Reads &lt;Settings&gt;&lt;Category Name=".."&gt;&lt;Setting Key=".." Value=".."/&gt;; a missing file gives no values.
    ''' </summary>
    Friend Shared Function ReadXML(fileName As String) As Dictionary(Of String, Dictionary(Of String, String))
        Dim result As New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.OrdinalIgnoreCase)
        If Not File.Exists(fileName) Then Return result
        For Each categoryElement In XDocument.Load(fileName).Root.Elements("Category")
            Dim values As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each settingElement In categoryElement.Elements("Setting")
                values(CStr(settingElement.Attribute("Key"))) = CStr(settingElement.Attribute("Value"))
            Next
            result(CStr(categoryElement.Attribute("Name"))) = values
        Next
        Return result
    End Function

    Private Shared Sub WriteXML(fileName As String, values As Dictionary(Of String, Dictionary(Of String, String)))
        Dim root As New XElement("Settings",
            From category In values
            Select New XElement("Category", New XAttribute("Name", category.Key),
                From setting In category.Value
                Select New XElement("Setting", New XAttribute("Key", setting.Key), New XAttribute("Value", If(setting.Value, "")))))
        root.Save(fileName)
    End Sub

End Class

''' <summary>
''' One stored setting with its default.
''' </summary>
<Serializable>
Public Class Setting

    Public ReadOnly Property Category As String
    Public ReadOnly Property Key As String
    Public ReadOnly Property DefaultValue As String

    Public Sub New(category As String, key As String, defaultValue As Object)
        Me.Category = category
        Me.Key = key
        Me.DefaultValue = Convert.ToString(defaultValue, Globalization.CultureInfo.InvariantCulture)
    End Sub

    Public Property Value As String
        Get
            Return Settings.Value(Category, Key, DefaultValue)
        End Get
        Set(value As String)
            Settings.Value(Category, Key) = value
        End Set
    End Property

    ''' <summary>
    ''' True when the store holds a value for this key.
    ''' </summary>
    Public ReadOnly Property Exists As Boolean
        Get
            Return Settings.Value(Category, Key, Nothing) IsNot Nothing
        End Get
    End Property

    Public Shared Widening Operator CType(setting As Setting) As String
        Return setting.Value
    End Operator

    Public Shared Widening Operator CType(setting As Setting) As Double
        Return Val(setting.Value)
    End Operator

End Class

''' <summary>
''' Switches read at start from FeatureFlags.xml in the program folder, in the layout of
''' Settings.xml (sections as categories).
''' </summary>
Public NotInheritable Class FeatureFlags

    Private Shared Flags As New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.OrdinalIgnoreCase)

    Public Shared Property FilePath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "FeatureFlags.xml")

    Public Shared Sub LoadXML()
        Flags = Settings.ReadXML(FilePath)
    End Sub

    Public Shared Function Value(section As String, key As String, defaultValue As String) As String
        Dim values As Dictionary(Of String, String) = Nothing
        Dim result As String = Nothing
        If Flags.TryGetValue(section, values) AndAlso values.TryGetValue(key, result) Then Return result
        Return defaultValue
    End Function

End Class
