' Holds one CommentSettings2 object for each code element kind (method, constructor, property,
' event, class, interface, structure, field, parameter) and moves the whole set to and from one
' XML string. LoadSettings reads the matching comment_setting section into each object, and ToXml
' writes them back under the same id values in a fixed order. After loading or copying, the
' method, constructor, property and event objects have their InheritedSettings pointed at the
' parameter object of the same instance. Clone and CopyTo give another instance its own objects
' from each CommentSettings2.Clone call.
Imports System
Imports System.Xml
Imports System.Text
Imports System.IO
Imports System.Windows.Forms

Friend Class CommentSettings
    ''' <summary>
    ''' One settings object per element kind; the nine fields are read only through the properties
    ''' below, and CopyTo, LoadSettings and ToXml each touch all nine.
    ''' </summary>
    Private m_methodSettings As CommentSettings2
    Private m_constructorSettings As CommentSettings2
    Private m_propertySettings As CommentSettings2
    Private m_eventSettings As CommentSettings2
    Private m_classSettings As CommentSettings2
    Private m_interfaceSettings As CommentSettings2
    Private m_structureSettings As CommentSettings2
    Private m_fieldSettings As CommentSettings2
    Private m_parameterSettings As CommentSettings2
    Public Property MethodSettings As CommentSettings2
        Get
            Return m_methodSettings
        End Get
        Set(value As CommentSettings2)
            m_methodSettings = value
        End Set
    End Property
    Public Property ConstructorSettings As CommentSettings2
        Get
            Return m_constructorSettings
        End Get
        Set(value As CommentSettings2)
            m_constructorSettings = value
        End Set
    End Property
    Public Property PropertySettings As CommentSettings2
        Get
            Return m_propertySettings
        End Get
        Set(value As CommentSettings2)
            m_propertySettings = value
        End Set
    End Property
    Public Property EventSettings As CommentSettings2
        Get
            Return m_eventSettings
        End Get
        Set(value As CommentSettings2)
            m_eventSettings = value
        End Set
    End Property
    Public Property ClassSettings As CommentSettings2
        Get
            Return m_classSettings
        End Get
        Set(value As CommentSettings2)
            m_classSettings = value
        End Set
    End Property
    Public Property InterfaceSettings As CommentSettings2
        Get
            Return m_interfaceSettings
        End Get
        Set(value As CommentSettings2)
            m_interfaceSettings = value
        End Set
    End Property
    Public Property StructureSettings As CommentSettings2
        Get
            Return m_structureSettings
        End Get
        Set(value As CommentSettings2)
            m_structureSettings = value
        End Set
    End Property
    Public Property FieldSettings As CommentSettings2
        Get
            Return m_fieldSettings
        End Get
        Set(value As CommentSettings2)
            m_fieldSettings = value
        End Set
    End Property
    Public Property ParameterSettings As CommentSettings2
        Get
            Return m_parameterSettings
        End Get
        Set(value As CommentSettings2)
            m_parameterSettings = value
        End Set
    End Property

    ''' <summary>
    ''' Every property gets an object up front, because CopyTo, LoadSettings and ToXml call members
    ''' on all nine without checking for Nothing. The InheritedSettings links are not made here,
    ''' only in CopyTo and LoadSettings.
    ''' </summary>
    Public Sub New()
        Me.MethodSettings = New CommentSettings2()
        Me.PropertySettings = New CommentSettings2()
        Me.EventSettings = New CommentSettings2()
        Me.ConstructorSettings = New CommentSettings2()
        Me.ClassSettings = New CommentSettings2()
        Me.InterfaceSettings = New CommentSettings2()
        Me.StructureSettings = New CommentSettings2()
        Me.FieldSettings = New CommentSettings2()
        Me.ParameterSettings = New CommentSettings2()
    End Sub

    ''' <summary>
    ''' A Nothing target is ignored. Each target property is replaced with the result of Clone
    ''' rather than written into, so objects the target held before are dropped.
    ''' </summary>
    Public Sub CopyTo(ByVal target As CommentSettings)
        If target Is Nothing Then
            Return
        End If
        target.MethodSettings = Me.MethodSettings.Clone()
        target.ConstructorSettings = Me.ConstructorSettings.Clone()
        target.PropertySettings = Me.PropertySettings.Clone()
        target.EventSettings = Me.EventSettings.Clone()
        target.ClassSettings = Me.ClassSettings.Clone()
        target.InterfaceSettings = Me.InterfaceSettings.Clone()
        target.StructureSettings = Me.StructureSettings.Clone()
        target.FieldSettings = Me.FieldSettings.Clone()
        target.ParameterSettings = Me.ParameterSettings.Clone()
        ' These links must come after the target's ParameterSettings is assigned, so they point at
        ' the target's own parameter object and not at this instance's one or the target's
        ' replaced one.
        target.MethodSettings.InheritedSettings = target.ParameterSettings
        target.ConstructorSettings.InheritedSettings = target.ParameterSettings
        target.PropertySettings.InheritedSettings = target.ParameterSettings
        target.EventSettings.InheritedSettings = target.ParameterSettings
    End Sub

    Public Function Clone() As CommentSettings
        Dim settings As New CommentSettings()
        Me.CopyTo(settings)
        Return settings
    End Function

    ''' <summary>
    ''' LoadXml throws XmlException on malformed text. Each XPath picks the comment_setting child of
    ''' the comment_settings root whose id attribute matches, for example &lt;comment_setting
    ''' id="event"&gt; goes to EventSettings; SelectSingleNode returns Nothing when no such element
    ''' exists. Values are read into the existing objects instead of new ones.
    ''' </summary>
    Friend Sub LoadSettings(ByVal xml As String)
        Dim xmlDocument As New XmlDocument()
        xmlDocument.LoadXml(xml)
        Me.MethodSettings.ReadXml(xmlDocument.SelectSingleNode("/comment_settings/comment_setting[@id=""method""]"))
        Me.ConstructorSettings.ReadXml(xmlDocument.SelectSingleNode("/comment_settings/comment_setting[@id=""constructor""]"))
        Me.PropertySettings.ReadXml(xmlDocument.SelectSingleNode("/comment_settings/comment_setting[@id=""property""]"))
        Me.EventSettings.ReadXml(xmlDocument.SelectSingleNode("/comment_settings/comment_setting[@id=""event""]"))
        Me.ClassSettings.ReadXml(xmlDocument.SelectSingleNode("/comment_settings/comment_setting[@id=""class""]"))
        Me.InterfaceSettings.ReadXml(xmlDocument.SelectSingleNode("/comment_settings/comment_setting[@id=""interface""]"))
        Me.StructureSettings.ReadXml(xmlDocument.SelectSingleNode("/comment_settings/comment_setting[@id=""structure""]"))
        Me.FieldSettings.ReadXml(xmlDocument.SelectSingleNode("/comment_settings/comment_setting[@id=""field""]"))
        Me.ParameterSettings.ReadXml(xmlDocument.SelectSingleNode("/comment_settings/comment_setting[@id=""parameter""]"))
        ' Re-links the four member kinds to this instance's parameter object once it has been
        ' read.
        Me.MethodSettings.InheritedSettings = Me.ParameterSettings
        Me.ConstructorSettings.InheritedSettings = Me.ParameterSettings
        Me.PropertySettings.InheritedSettings = Me.ParameterSettings
        Me.EventSettings.InheritedSettings = Me.ParameterSettings
    End Sub

    ''' <summary>
    ''' The result is an indented document: XML declaration, a comment, then the comment_settings
    ''' root holding one section per kind, using the same id values that LoadSettings searches for.
    ''' </summary>
    Friend Function ToXml() As String
        Dim stringBuilder As New StringBuilder()
        ' A plain StringWriter reports UTF-16, which XmlTextWriter would write into the
        ' declaration; this writer reports UTF-8, so the declaration says encoding="utf-8" even
        ' though the text stays in a .NET string.
        Dim textWriter As New EncodingStringWriter(stringBuilder, Encoding.UTF8)
        Dim xmlTextWriter As New XmlTextWriter(textWriter)
        xmlTextWriter.Formatting = Formatting.Indented
        xmlTextWriter.WriteStartDocument()
        xmlTextWriter.WriteComment("Auto-commenting settings")
        xmlTextWriter.WriteStartElement("comment_settings")
        Me.MethodSettings.WriteXml(xmlTextWriter, "method")
        Me.ConstructorSettings.WriteXml(xmlTextWriter, "constructor")
        Me.PropertySettings.WriteXml(xmlTextWriter, "property")
        Me.EventSettings.WriteXml(xmlTextWriter, "event")
        Me.ClassSettings.WriteXml(xmlTextWriter, "class")
        Me.InterfaceSettings.WriteXml(xmlTextWriter, "interface")
        Me.StructureSettings.WriteXml(xmlTextWriter, "structure")
        Me.FieldSettings.WriteXml(xmlTextWriter, "field")
        Me.ParameterSettings.WriteXml(xmlTextWriter, "parameter")
        ' Closes the comment_settings root opened above, after the nine sections.
        xmlTextWriter.WriteEndElement()
        ' Flushing and closing push any buffered output into the StringBuilder; reading the
        ' builder before this could return a truncated document.
        xmlTextWriter.Flush()
        xmlTextWriter.Close()
        Return stringBuilder.ToString()
    End Function
    'used to unify XML produced on various platforms
    Private Class EncodingStringWriter
        Inherits StringWriter
        Private m_encoding As Encoding

        Public Sub New(ByVal sb As StringBuilder, ByVal encoding As Encoding)
            MyBase.New(sb)
            Me.m_encoding = encoding
        End Sub

        ''' <summary>
        ''' XmlTextWriter takes the encoding name for the declaration from this property, so
        ''' overriding it is all the class needs to do.
        ''' </summary>
        Public Overrides ReadOnly Property Encoding As Encoding
            Get
                Return Me.m_encoding
            End Get
        End Property
    End Class
End Class
