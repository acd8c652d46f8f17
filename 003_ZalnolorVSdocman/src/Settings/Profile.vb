Imports System.ComponentModel
Imports System.Configuration

Namespace Settings
    ''' <summary>
    ''' Define the group name info for automatically generated front-end.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Class, AllowMultiple:=True)> _
    Public NotInheritable Class SettingsGroupInfoAttribute
        Inherits Attribute
        Private ReadOnly _GroupName As String
        ''' <summary>
        ''' Group name of settings - this name is displayed as category header.
        ''' </summary>
        Public ReadOnly Property GroupName() As String
            Get
                Return _GroupName
            End Get
        End Property

        Private ReadOnly _Description As String
        ''' <summary>
        ''' More detailed description of the group. Optional. If not set, the
        ''' <see cref="GroupName"/> is used instead.
        ''' </summary>
        Public ReadOnly Property Description() As String
            Get
                ' Null and empty descriptions both fall back to GroupName.
                If String.IsNullOrEmpty(_Description) Then
                    Return GroupName
                Else
                    Return _Description
                End If
            End Get
        End Property

        Private ReadOnly _ParentGroupName As String
        ''' <summary>
        ''' Name of the parent group, if groups are in a hierarchy. Optional.
        ''' </summary>
        Public ReadOnly Property ParentGroupName() As String
            Get
                Return _ParentGroupName
            End Get
        End Property

        Private ReadOnly _Priority As Integer = 100
        ''' <summary>
        ''' If grouping is not used, the setting are sorted by Priority, if it is set.
        ''' Default value is 100. Optional.
        ''' </summary>
        Public ReadOnly Property Priority() As Integer
            Get
                Return _Priority
            End Get
        End Property

        Private ReadOnly _HideChildren As Boolean
        ''' <summary>
        ''' if children of the group (direct child settings or direct child subgroups)
        ''' are hidden. Optional. Default = False.
        ''' </summary>
        Public ReadOnly Property HideChildren() As Boolean
            Get
                Return _HideChildren
            End Get
        End Property

        ''' <summary>
        ''' Set contained settings to be in a group
        ''' </summary>
        ''' <param name="groupName">Name of a group containing the settings</param>
        ''' <param name="parentGroupName">Name of the parent group, in case you use subcategories</param>
        ''' <param name="priority">If grouping is not used, the setting are sorted by Priority, if it is set.</param>
        ''' <param name="description">A description for category. Optional.</param>
        ''' <param name="hideChildren">Hide children (direct child property or direct sub category)</param>
        Public Sub New(ByVal groupName As String, ByVal parentGroupName As String, ByVal priority As Integer, _
            ByVal description As String, ByVal hideChildren As Boolean)
            _GroupName = groupName
            _Description = description
            _ParentGroupName = parentGroupName
            _Priority = priority
            _HideChildren = hideChildren
        End Sub

        ''' <summary>
        ''' Set contained settings to be in a group
        ''' </summary>
        ''' <param name="groupName">Name of a group containing the settings</param>
        ''' <param name="parentGroupName">Name of the parent group, in case you use subcategories</param>
        ''' <param name="priority">If grouping is not used, the setting are sorted by Priority, if it is set.</param>
        Public Sub New(ByVal groupName As String, ByVal parentGroupName As String, ByVal priority As Integer)
            Me.New(groupName, parentGroupName, priority, Nothing, False)
        End Sub

    End Class

    ''' <summary>
    ''' Represents a group of settings of one type (Class settings, Xml settings ...)
    ''' </summary>
    Public MustInherit Class Profile
        Inherits GeneralSettingsBase


        Public Const DEFAULT_PROFILE_NAME As String = "default"

        Private FProfileName As String = DEFAULT_PROFILE_NAME
        ''' <summary>
        ''' Name of the profile.
        ''' </summary>
        Public Property ProfileName() As String
            Get
                Return FProfileName
            End Get
            Set(ByVal Value As String)
                FProfileName = Value
                ' The context copy is what a SettingsProvider receives in Save, so both must stay
                ' in step.
                Me.Context("profileName") = Value
            End Set
        End Property

        Public ReadOnly Property IsDirty() As Boolean
            Get
                Dim propValue As SettingsPropertyValue
                For Each propValue In Me.PropertyValues
                    ' Only values already read or written are in PropertyValues, so properties
                    ' never touched count as clean.
                    If propValue.IsDirty Then Return True
                Next
                Return False
            End Get
        End Property

        Sub New()
            Me.New(Nothing)
        End Sub
        Sub New(ByVal props As SettingsPropertyCollection)
            MyBase.New(props)
            Me.Context("profileName") = Me.ProfileName
            ' SetDefaultValues runs inside the base constructor, before a derived class's own
            ' field initializers and constructor body run. Overrides must not depend on them.
            Me.SetDefaultValues()
        End Sub

        Public Function GetAllPropertyNames() As Generic.IEnumerable(Of String)
            Dim lResult As New Generic.List(Of String)
            For Each lProp As SettingsProperty In Me.Properties
                lResult.Add(lProp.Name)
            Next
            Return lResult
        End Function


        Public Sub CopyTo(ByVal profile As Profile)
            ' Me.Properties is a SettingsPropertyCollection, so this binds to the protected
            ' overload and copies every property.
            Me.CopyTo(profile, Me.Properties)
        End Sub

        Public Sub CopyTo(ByVal profile As Profile, ByVal propsToCopy As IEnumerable(Of String))
            Dim lProps As New SettingsPropertyCollection()
            For Each propName As String In propsToCopy
                Dim lProp As SettingsProperty = Me.Properties(propName)
                ' Names that are not properties of this profile are skipped without error.
                If Not lProp Is Nothing Then
                    lProps.Add(lProp)
                End If
            Next
            Me.CopyTo(profile, lProps)
        End Sub

        Protected Overridable Sub CopyTo(ByVal profile As Profile, ByVal propsToCopy As SettingsPropertyCollection)
            ' The profile name is always copied, even when only some properties are.
            profile.ProfileName = Me.ProfileName
            For Each prop As SettingsProperty In propsToCopy
                ' Values go through the target's indexer, and read-only properties are skipped.
                ' An unknown property on the target throws and leaves the copy partly done.
                ' Reading each source value also creates its entry with the default if it was
                ' missing.
                If Not prop.IsReadOnly Then profile.Item(prop.Name) = Me.Item(prop.Name)
            Next
        End Sub


        Public Overridable Function Clone() As Profile
            Clone = Nothing
            Try
                ' Non-public parameterless constructors are allowed. Any failure to create the
                ' instance is swallowed and Clone returns Nothing, so callers must check the
                ' result.
                Clone = TryCast(Activator.CreateInstance(Me.GetType(), True), Profile)
            Catch ex As Exception
            End Try

            If Not Clone Is Nothing Then
                Me.CopyTo(Clone)
            End If
        End Function

        '''<see cref="object.Equals"/>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            ' Only profiles of exactly the same runtime type can be equal; a derived type never
            ' equals its base type.
            If Not obj Is Nothing AndAlso Me.GetType() Is obj.GetType() Then
                Dim lProfile As Profile = DirectCast(obj, Profile)
                If Me.BasicTypesPropertiesEqual(lProfile) Then Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Determines whether all basic types properties have same values.
        ''' </summary>
        Protected Function BasicTypesPropertiesEqual(ByVal profile As Profile) As Boolean
            Dim lProp As SettingsProperty
            ' Only primitive, enum, String and Profile-derived properties are compared. Properties
            ' of any other type are ignored, so profiles differing only in such values still
            ' compare equal.
            For Each lProp In Me.Properties
                'Only property types that HAVE equals() CAN be OK.
                If lProp.PropertyType.IsPrimitive OrElse lProp.PropertyType.IsEnum OrElse lProp.PropertyType Is GetType(String) OrElse lProp.PropertyType.IsSubclassOf(GetType(Profile)) Then
                    Dim lValue As Object = Me.Item(lProp.Name)
                    Dim lOtherValue As Object = profile.Item(lProp.Name)
                    ' Two Nothing values count as equal, while exactly one Nothing makes the
                    ' profiles unequal. Reading through Item creates default entries in both
                    ' profiles as a side effect.
                    If Not lValue Is Nothing OrElse Not lOtherValue Is Nothing Then
                        If lValue Is Nothing OrElse lOtherValue Is Nothing OrElse Not lValue.Equals(lOtherValue) Then Return False
                    End If
                End If
            Next
            Return True
        End Function

        Public MustOverride Sub SetDefaultValues()

    End Class
     
    ''' <summary>
    ''' Discovers its settings by reflection over properties marked with a SettingAttribute and
    ''' keeps their values in memory until Save hands them to a provider. Locking applies only after
    ''' Synchronized has been called.
    ''' </summary>
    Public MustInherit Class GeneralSettingsBase

        Private _settingAttributes() As Object
        Private _needConverter As Boolean = False
        Private _settingsClassInitialized As Boolean = False
        Private _settingsContext As SettingsContext

        ''' <summary>
        ''' Gets the settings context of this object.
        ''' </summary>
        Public Overridable ReadOnly Property Context() As SettingsContext
            Get
                If Me._settingsContext Is Nothing Then
                    ' The second Nothing check inside the lock stops two threads from each
                    ' creating a context.
                    If Not Me.IsSynchronized Then
                        Me._settingsContext = New SettingsContext
                        ' The first access to Context also performs the one-time reflection setup.
                        Me.InitSettingClass()
                    Else
                        SyncLock Me
                            If Me._settingsContext Is Nothing Then
                                Me._settingsContext = New SettingsContext
                                Me.InitSettingClass()
                            End If
                        End SyncLock
                    End If
                End If
                Return Me._settingsContext
            End Get
        End Property


        Private _synchronized As Boolean

        ''' <summary>
        '''Gets a value indicating whether this object has been passed
        '''through the Synchronized method.
        ''' </summary>
        ''' <returns>
        '''true if the object has been passed through the
        '''Synchronized method; otherwise, false.
        ''' </returns>
        <Browsable(False)> _
        Public ReadOnly Property IsSynchronized() As Boolean
            Get
                Return Me._synchronized
            End Get
        End Property

        ''' <summary>
        '''Gets or sets the specified property value.
        '''<param name="propertyName">The name of the property to get or set.</param>
        ''' </summary>
        ''' <returns>
        '''The specified property value.
        ''' </returns>
        Default Public Overridable Property Item(ByVal propertyName As String) As Object
            Get
                If Not Me.IsSynchronized Then
                    Return Me.GetPropertyValueEnsured(propertyName)
                Else
                    SyncLock Me
                        Return Me.GetPropertyValueEnsured(propertyName)
                    End SyncLock
                End If
            End Get

            Set(ByVal value As Object)
                If Not Me.IsSynchronized Then
                    Me.SetPropertyValueEnsured(propertyName, value)
                Else
                    SyncLock Me
                        Me.SetPropertyValueEnsured(propertyName, value)
                    End SyncLock
                End If
            End Set
        End Property

        Private _Properties As SettingsPropertyCollection = Nothing
        ''' <summary>
        '''Gets or sets the collection of SettingsProperty items.
        ''' </summary>
        ''' <returns>
        '''A SettingsPropertyCollection containing SettingsProperty objects.
        ''' </returns>
        <Browsable(False)> _
        Public Overridable ReadOnly Property Properties() As SettingsPropertyCollection
            Get
                If Me._Properties Is Nothing Then
                    If Me.IsSynchronized Then
                        SyncLock Me
                            If Me._Properties Is Nothing Then
                                Me.InitSettingClass()
                            End If
                        End SyncLock
                    Else
                        Me.InitSettingClass()
                    End If
                End If
                Return Me._Properties
            End Get
        End Property

        ''' <summary>
        '''Gets a collection of current setting values.
        ''' </summary>
        ''' <returns>
        '''A SettingsPropertyValueCollection containing current SettingsPropertyValue
        '''objects.
        ''' </returns>
        <Browsable(False)> _
        Public Overridable ReadOnly Property PropertyValues() As SettingsPropertyValueCollection
            Get
                Return Me._PropertyValues
            End Get
        End Property


        Protected Sub New()
            Me.New(Nothing)
        End Sub

        ''' <summary>
        ''' Supplied properties skip the reflection scan, so GroupName then stays the class full
        ''' name.
        ''' </summary>
        Protected Sub New(ByVal props As SettingsPropertyCollection)
            MyBase.New()

            Me._PropertyValues = New SettingsPropertyValueCollection
            Me._Properties = Nothing

            If Not props Is Nothing Then
                Me._Properties = props
            End If

        End Sub

        ''' <summary>
        ''' Replaces the context and property list without resetting the one-time setup. If called
        ''' before first access, the later setup still writes GroupName and SettingsClassType into
        ''' this context but keeps these properties.
        ''' </summary>
        Public Sub Initialize(ByVal context As SettingsContext, ByVal properties As SettingsPropertyCollection)
            Me._settingsContext = context
            Me._Properties = properties
        End Sub


        Private _infoprop As SettingsProperty
        Private ReadOnly Property infoProp() As SettingsProperty
            Get
                ' This template is built once from class-level attributes, and every discovered
                ' property is copied from it. A class-level ReadOnly(True) therefore makes
                ' every property read-only. A class-level SettingsSerializeAs stops properties
                ' from being forced to String.
                If Me._infoprop Is Nothing Then
                    Me._infoprop = New SettingsProperty("")
                    With Me._infoprop
                        .DefaultValue = Nothing
                        .IsReadOnly = False
                        .PropertyType = Nothing
                    End With
                    If Not Me._settingAttributes Is Nothing Then
                        Dim i As Integer
                        For i = 0 To Me._settingAttributes.Length - 1
                            Dim attr As Attribute = TryCast(Me._settingAttributes(i), Attribute)
                            If Not attr Is Nothing Then
                                If TypeOf (attr) Is ReadOnlyAttribute Then
                                    Me._infoprop.IsReadOnly = CType(attr, ReadOnlyAttribute).IsReadOnly
                                ElseIf TypeOf (attr) Is SettingsGroupNameAttribute Then
                                    If Me._settingsContext Is Nothing Then
                                        Me._settingsContext = New SettingsContext
                                    End If
                                    ' This runs after InitSettingClass has set GroupName to the
                                    ' class full name, so a class-level SettingsGroupNameAttribute
                                    ' overrides it.
                                    Me._settingsContext.Item("GroupName") = CType(attr, SettingsGroupNameAttribute).GroupName
                                ElseIf TypeOf (attr) Is SettingsSerializeAsAttribute Then
                                    Me._infoprop.SerializeAs = CType(attr, SettingsSerializeAsAttribute).SerializeAs
                                    Me._needConverter = True
                                Else
                                    ' For a repeated attribute type, the first instance is kept.
                                    If Not Me._infoprop.Attributes.ContainsKey(attr.GetType) Then
                                        Me._infoprop.Attributes.Add(attr.GetType, attr)
                                    End If
                                End If
                            End If
                        Next i
                    End If
                End If
                Return Me._infoprop
            End Get
        End Property

        Private Function GetNewProperty(ByVal propertyInfo As System.Reflection.PropertyInfo) As SettingsProperty
            Dim settingAttributes() As Object = propertyInfo.GetCustomAttributes(False)
            Dim prop As New SettingsProperty(Me.infoProp)
            Dim needConverter As Boolean = Me._needConverter
            prop.Name = propertyInfo.Name
            prop.PropertyType = propertyInfo.PropertyType
            Dim i As Integer
            For i = 0 To settingAttributes.Length - 1
                Dim attr As Attribute = TryCast(settingAttributes(i), Attribute)
                If Not attr Is Nothing Then
                    If TypeOf (attr) Is DefaultSettingValueAttribute Then
                        ' DefaultSettingValueAttribute is ignored, so DefaultValue stays Nothing
                        ' from the template. Unset values read as Nothing until SetDefaultValues
                        ' assigns them.
                        Continue For
                    End If
                    If TypeOf (attr) Is ReadOnlyAttribute Then
                        prop.IsReadOnly = CType(attr, ReadOnlyAttribute).IsReadOnly
                    ElseIf TypeOf (attr) Is SettingsSerializeAsAttribute Then
                        prop.SerializeAs = CType(attr, SettingsSerializeAsAttribute).SerializeAs
                        needConverter = True
                    Else
                        prop.Attributes(attr.GetType) = attr
                    End If
                End If
            Next i
            ' Without a SerializeAs attribute on the property or the class, values are serialised
            ' as strings.
            If Not needConverter Then
                prop.SerializeAs = SettingsSerializeAs.String
            End If
            Return prop
        End Function

        Private Function GetDefaultSerializeAs(ByVal type As Type) As SettingsSerializeAs
            Dim conv As TypeConverter = System.ComponentModel.TypeDescriptor.GetConverter(type)
            If conv.CanConvertTo(GetType(String)) AndAlso conv.CanConvertFrom(GetType(String)) Then
                Return SettingsSerializeAs.String
            End If
            Return SettingsSerializeAs.Xml
        End Function


        Private Sub InitSettingClass()
            If Me._settingsClassInitialized Then
                Return
            End If
            ' The flag is set before the work, so a failure midway is not retried on later calls
            ' and the object stays partly initialised.
            Me._settingsClassInitialized = True

            Dim type As Type = Me.GetType

            If Me._settingsContext Is Nothing Then
                Me._settingsContext = New SettingsContext
            End If
            Me._settingsContext.Item("GroupName") = type.FullName
            Me._settingsContext.Item("SettingsClassType") = type

            If Me._Properties Is Nothing Then
                Me._Properties = New SettingsPropertyCollection

                ' Public and non-public instance properties are both scanned. Only those carrying
                ' a SettingAttribute, such as UserScopedSettingAttribute, are kept.
                Dim propertyInfos As System.Reflection.PropertyInfo() = Me.FindValidPropertyInfos(type.GetProperties(System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Instance))
                ' Class attributes must be stored before the loop, because infoProp reads them the
                ' first time GetNewProperty uses it.
                Me._settingAttributes = type.GetCustomAttributes(False)

                Dim i As Integer
                For i = 0 To propertyInfos.Length - 1
                    Dim prop As SettingsProperty = Me.GetNewProperty(propertyInfos(i))
                    If Not prop Is Nothing Then
                        Me._Properties.Add(prop)
                    End If
                Next i
            End If
        End Sub

        Private Function FindValidPropertyInfos(ByVal propertyInfo() As System.Reflection.PropertyInfo) As System.Reflection.PropertyInfo()
            Dim validPropertyInfos As New ArrayList
            Dim i As Integer
            For i = 0 To propertyInfo.Length - 1
                Dim attrs() As Object = propertyInfo(i).GetCustomAttributes(False)
                Dim j As Integer
                'If attr contains SettingAttribute then attr is valid property info
                For j = 0 To attrs.Length - 1
                    If TypeOf TryCast(attrs(j), Attribute) Is SettingAttribute Then
                        validPropertyInfos.Add(propertyInfo(i))
                        Exit For
                    End If
                Next
            Next
            Return DirectCast(validPropertyInfos.ToArray(GetType(System.Reflection.PropertyInfo)), System.Reflection.PropertyInfo())
        End Function

        Private Function GetPropertyValueEnsured(ByVal propertyName As String) As Object
            ' An object with no properties throws for every name, not only unknown ones.
            If Me.Properties Is Nothing OrElse Me._PropertyValues Is Nothing OrElse Me.Properties.Count = 0 Then
                Throw New SettingsPropertyNotFoundException(String.Format("The settings property '{0}' was not found.", New Object() {propertyName}))
            End If

            Dim prop As SettingsProperty = Me.Properties.Item(propertyName)
            If prop Is Nothing Then
                Throw New SettingsPropertyNotFoundException(String.Format("The settings property '{0}' was not found.", New Object() {propertyName}))
            End If

            Dim propertyValue As SettingsPropertyValue = Me._PropertyValues.Item(propertyName)
            ' The first read creates the value entry from DefaultValue. Reads therefore change
            ' PropertyValues and what Save sends.
            If propertyValue Is Nothing Then
                propertyValue = New SettingsPropertyValue(prop)
                propertyValue.PropertyValue = prop.DefaultValue
                Me._PropertyValues.Add(propertyValue)
            End If

            Return propertyValue.PropertyValue
        End Function

        Private Sub SetPropertyValueEnsured(ByVal propertyName As String, ByVal value As Object)
            If Me.Properties Is Nothing OrElse Me._PropertyValues Is Nothing OrElse Me.Properties.Count = 0 Then
                Throw New SettingsPropertyNotFoundException(String.Format("The settings property '{0}' was not found.", New Object() {propertyName}))
            End If

            Dim prop As SettingsProperty = Me.Properties.Item(propertyName)

            If prop Is Nothing Then
                Throw New SettingsPropertyNotFoundException(String.Format("The settings property '{0}' was not found.", New Object() {propertyName}))
            End If

            If prop.IsReadOnly Then
                Throw New SettingsPropertyIsReadOnlyException(String.Format("The settings property '{0}' is read-only.", New Object() {propertyName}))
            End If

            ' Nothing is accepted for any property type. Other values must already be of the
            ' property type, with no conversion; e.g. a boxed Integer 5 assigned to a Long
            ' property throws.
            If Not value Is Nothing AndAlso Not prop.PropertyType.IsInstanceOfType(value) Then
                Throw New SettingsPropertyWrongTypeException(String.Format("The settings property '{0}' is of a non-compatible type.", New Object() {propertyName}))
            End If

            Dim propertyValue As SettingsPropertyValue = Me._PropertyValues.Item(propertyName)
            ' The entry is created first so the assignment below always has a target. That
            ' assignment marks the value dirty.
            If propertyValue Is Nothing Then
                propertyValue = New SettingsPropertyValue(prop)
                propertyValue.PropertyValue = prop.DefaultValue
                Me._PropertyValues.Add(propertyValue)
            End If

            propertyValue.PropertyValue = value
        End Sub

        Private ReadOnly _PropertyValues As System.Configuration.SettingsPropertyValueCollection

        ''' <summary>
        '''Saves the current settings.
        ''' <param name="provider">The SettingsProvider to use for saving these settings.</param>
        ''' </summary>
        Public Overridable Sub Save(ByVal provider As System.Configuration.SettingsProvider)
            If Not Me.IsSynchronized Then
                Me.SaveCore(provider)
            Else
                SyncLock Me
                    Me.SaveCore(provider)
                End SyncLock
            End If
        End Sub

        Private Sub SaveCore(ByVal settingsProvider As SettingsProvider)
            ' When there are no properties, nothing is saved and no flags change.
            If Me.Properties IsNot Nothing AndAlso Me._PropertyValues IsNot Nothing AndAlso Me.Properties.Count <> 0 Then
                ' The provider receives the context, including profileName and GroupName, with
                ' every materialised value. Dirty flags are cleared only after it returns, so a
                ' throwing provider leaves them set.
                settingsProvider.SetPropertyValues(Me.Context, Me.PropertyValues)
                Dim propVal As SettingsPropertyValue
                For Each propVal In Me.PropertyValues
                    propVal.IsDirty = False
                Next
            End If
        End Sub

        ''' <summary>
        '''Marks the specified object as synchronized (thread-safe) and returns it.
        '''<param name="settingsBase">The object to synchronize.</param>
        ''' </summary>
        ''' <returns>
        '''The same object, now synchronized.
        ''' </returns>
        Public Shared Function Synchronized(ByVal settingsBase As GeneralSettingsBase) As GeneralSettingsBase
            ' Marks this same instance, and the flag cannot be cleared again. All later locking is
            ' on the instance itself.
            settingsBase._synchronized = True
            Return settingsBase
        End Function


    End Class

End Namespace
