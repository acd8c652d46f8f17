Imports System.Collections.ObjectModel
Imports System.Configuration

Namespace Settings
''' <summary>
''' Represents custom grouping attribute.
''' </summary>
<AttributeUsage(AttributeTargets.Property)> _
Public NotInheritable Class SettingsGroupAttribute
    Inherits Attribute

    Private ReadOnly _GroupName As String
    ''' <summary>
    ''' Name of the group this property belongs to.
    ''' </summary>
    Public ReadOnly Property GroupName() As String
        Get
            Return _GroupName
        End Get
    End Property

    Private ReadOnly _Priority As Integer = 100
    ''' <summary>
    ''' Order in which the property will be sorted in the group.
    ''' </summary>
    Public ReadOnly Property Priority() As Integer
        Get
            Return _Priority
        End Get
    End Property

    ''' <summary>
    ''' Creates a new instance of SettingsGroupAttribute class.
    ''' </summary>
    ''' <param name="groupName">Name of the group this property belongs to.</param>
    ''' <param name="priority">Order in which the property will be sorted in the 
    ''' group.</param>
    Public Sub New(ByVal groupName As String, ByVal priority As Integer)
        _GroupName = groupName
        _Priority = priority
    End Sub

End Class
End Namespace

Namespace Settings.Gui
''' <summary>
''' The control to select the most visible properties for the Basic mode of the 
''' settings editor.
''' </summary>
Partial Public Class ProfilePropertiesSelector
    Inherits UserControl

    ''' <summary>
    ''' Encapsulates a property or a group of properties in the tree.
    ''' </summary>
    Private Class PropertyNode
        Implements IComparable(Of PropertyNode)

        ''' <summary>
        ''' The name of the property or group.
        ''' </summary>
        Public ReadOnly Property Name() As String
            Get
                Return _Name
            End Get
        End Property
        Private _Name As String

        ''' <summary>
        ''' The dispay name of the property or group.
        ''' </summary>
        Public ReadOnly Property DisplayName() As String
            Get
                ' Falls back to Name when no description was given, e.g. a property without
                ' SettingsDescriptionAttribute.
                If String.IsNullOrEmpty(_DisplayName) Then
                    Return (Me.Name)
                End If
                Return _DisplayName
            End Get
        End Property
        Private _DisplayName As String

        ''' <summary>
        ''' The priority of the group.
        ''' </summary>
        Public ReadOnly Property Priority() As Integer
            Get
                Return _Priority
            End Get
        End Property
        Private ReadOnly _Priority As Integer

        ''' <summary>
        ''' Determines whether the element is a property or group.
        ''' </summary>
        Public Property IsProperty() As Boolean
            Get
                Return _IsProperty
            End Get
            Set(ByVal value As Boolean)
                _IsProperty = value
            End Set
        End Property
        Private _IsProperty As Boolean = False

        ''' <summary>
        ''' The parent group or null if the group doesn't have any parent.
        ''' </summary>
        Public ReadOnly Property Parent() As PropertyNode
            Get
                Return _Parent
            End Get
        End Property
        Private _Parent As PropertyNode = Nothing

        ''' <summary>
        ''' Child groups (should be empty for a property).
        ''' </summary>
        Public ReadOnly Property Children() As ReadOnlyCollection(Of PropertyNode)
            Get
                ' The wrapper is created once over the live list, so it also shows children added
                ' later through AddChild.
                If _SubGroupsProtected Is Nothing Then
                    _SubGroupsProtected = New ReadOnlyCollection(Of PropertyNode) _
                     (_SubGroups)
                End If
                Return _SubGroupsProtected
            End Get
        End Property
        Private _SubGroups As New List(Of PropertyNode)
        Private _SubGroupsProtected As ReadOnlyCollection(Of PropertyNode) = _
         Nothing

        ''' <summary>
        ''' Determines the child properties and groups shouldn't be visible, 
        ''' i.e. the group is shown as a single node.
        ''' </summary>
        Public ReadOnly Property HideChildren() As Boolean
            Get
                Return _HideChildren
            End Get
        End Property
        Private ReadOnly _HideChildren As Boolean

        ''' <summary>
        ''' Creates a new instance of PropertyNode class.
        ''' </summary>
        ''' <param name="name">The name of the property or group.</param>
        ''' <param name="displayName">The dispay name of the property or group.</param>
        ''' <param name="priority">The priority of the group.</param>
        ''' <param name="hideChildren">Determines the child properties and 
        ''' groups shouldn't be visible, i.e. the group is shown as a single 
        ''' node.</param>
        ''' <param name="parent">The parent group or null if the group doesn't 
        ''' have any parent.</param>
        Public Sub New(ByVal name As String, _
         ByVal displayName As String, _
         ByVal priority As Integer, _
         ByVal hideChildren As Boolean, _
         ByVal parent As PropertyNode)
            _Name = name
            _DisplayName = displayName
            _Priority = priority
            _HideChildren = hideChildren
            If parent IsNot Nothing Then
                parent.AddChild(Me)
            End If
        End Sub

        ''' <summary>
        ''' Adds the child group and also initializes it's parent.
        ''' </summary>
        ''' <param name="childGroup">The new child group.</param>
        Public Sub AddChild(ByVal childGroup As PropertyNode)
            Me._SubGroups.Add(childGroup)
            ' Re-sorting after every add keeps Children ordered by Priority at all times.
            ' List.Sort is not stable, so siblings with equal priority have no guaranteed order.
            Me._SubGroups.Sort()
            ' Only the new parent list is changed here. A node added again elsewhere stays listed
            ' in its previous parent's children, and its Parent then points to the last group that
            ' took it.
            childGroup._Parent = Me
        End Sub

        Public Function CompareTo(ByVal other As PropertyNode) As Integer _
         Implements IComparable(Of PropertyNode).CompareTo
            ' Orders by Priority only, ascending, so lower numbers are shown first. Name and
            ' display name play no part in the order.
            Return Me.Priority.CompareTo(other.Priority)
        End Function
    End Class

#Region " Inner Data "
    Private _Profile As Profile
    Private _DisabledPropertiesProtected As IEnumerable(Of String)
    Private _HiddenProperties As IEnumerable(Of String)
    Private _SelectedProperties As IList(Of String)

    'cached fonts
    Private _FontBoldProtected As Font = Nothing
    Private _FontNormalProtected As Font = Nothing
#End Region

#Region " Public Properties "
    '''<summary>
    '''Gets the Profile instance which is just being edited. 
    '''</summary>
    Public ReadOnly Property Profile() As Profile
        Get
            Return _Profile
        End Get
    End Property

    '''<summary>
    '''Specifies which of the user selected properties shouldn't be editable. 
    '''</summary>
    '''<remarks>Properties, which shouldn't be shown at all, should be 
    '''specified by HiddenProperties property.</remarks>
    Public ReadOnly Property DisabledProperties() As IEnumerable(Of String)
        Get
            Return _DisabledPropertiesProtected
        End Get
    End Property

    ''' <summary>
    ''' Specifies which profile properties shouldn't be visible.
    ''' </summary>
    ''' <remarks>Use DisabledProperties property to specify the properties, 
    ''' which shouldn't be editable.</remarks>
    Public ReadOnly Property HiddenProperties() As IEnumerable(Of String)
        Get
            Return _HiddenProperties
        End Get
    End Property

    ''' <summary>
    ''' Gets the names of the most visible properties selected by user.
    ''' </summary>
    Public ReadOnly Property SelectedProperties() As IEnumerable(Of String)
        Get
            Return _SelectedProperties
        End Get
    End Property
#End Region

#Region " Public Methods "
    ''' <summary>
    ''' Initializes the control.
    ''' </summary>
    ''' <param name="profile">The profile to be edited. It is used also to build 
    ''' the list of all properties (and their grouping), which can be selected 
    ''' as the must visible properties for the basic mode of the settings editor.</param>
    ''' <param name="disabledProps">Specifies which of the user selected properties
    ''' shouldn't be editable.</param>
    ''' <param name="hiddenProps">The list of profile properties, which shouldn't 
    ''' be visible.</param>
    ''' <param name="selectedProps">The most visible properties, which should 
    ''' be selected after the control is initialized.</param>
    Public Sub Initialize(ByVal profile As Profile, _
     ByVal disabledProps As IEnumerable(Of String), _
     ByVal hiddenProps As IEnumerable(Of String), _
     ByVal selectedProps As IEnumerable(Of String))

        If profile Is Nothing Then
            Throw New ArgumentNullException("profile")
        End If

        Me._Profile = profile
        ' Hidden and disabled lists are kept as the passed objects, so later changes the caller
        ' makes to them show up in later checks.
        If hiddenProps Is Nothing Then
            hiddenProps = New List(Of String)
        End If
        Me._HiddenProperties = hiddenProps
        If disabledProps Is Nothing Then
            disabledProps = New List(Of String)
        End If
        Me._DisabledPropertiesProtected = disabledProps
        If selectedProps Is Nothing Then
            Dim newSelectedProps As New List(Of String)

            ' Without a selection list, every profile property starts selected, including hidden
            ' ones.
            For Each prop As SettingsProperty In profile.Properties
                newSelectedProps.Add(prop.Name)
            Next prop

            selectedProps = newSelectedProps
        End If
        ' The selection is copied into a private list, so checking and unchecking never change the
        ' caller's sequence. Duplicates in the input are kept.
        Dim listSelectedProps As New List(Of String)

        For Each name As String In selectedProps
            listSelectedProps.Add(name)
        Next name

        Me._SelectedProperties = listSelectedProps

        Me.BuildPropertiesTree()
    End Sub
#End Region

    ''' <summary>
    ''' Builds a tree of properties. 
    ''' </summary>
    Private Sub BuildPropertiesTree()
        Dim rootGroup As PropertyNode = Me.CreateNewGroupTree()

        ' Clear all nodes and build new tree based on the current property 
        ' containers.
        TreeViewProperties.BeginUpdate()
        TreeViewProperties.Nodes.Clear()
        For Each group As PropertyNode In rootGroup.Children
            BuildTreeNodes(group, TreeViewProperties.Nodes)
        Next group
        TreeViewProperties.ExpandAll()
        ' Nodes(0) is only used when at least one top-level node remains after hidden groups and
        ' properties are skipped.
        If TreeViewProperties.Nodes.Count > 0 Then
            TreeViewProperties.Nodes(0).EnsureVisible()
        End If
        TreeViewProperties.EndUpdate()
    End Sub

    ''' <summary>
    ''' Creates a new node for the property tree and adds it into parent's 
    ''' collection of children.
    ''' </summary>
    ''' <param name="group">The group or property to be displayed in property 
    ''' grid.</param>
    ''' <param name="parentNodes">The collection of children, where the new 
    ''' group node will be placed.</param>
    Private Sub BuildTreeNodes(ByVal group As PropertyNode, _
     ByVal parentNodes As TreeNodeCollection)
        ' This check covers groups only. A property with this name is still shown.
        If (Not group.IsProperty) AndAlso (group.Name = "[invisible]") Then
            ' Never show any group with the invisible property name!
            Return
        End If

        If Me.IsHiddenPropertyOrGroup(group) Then
            Return
        End If

        Dim groupNode As New TreeNode(group.DisplayName)
        ' Tag is set before Checked. Checked mirrors the current selection, so any AfterCheck it
        ' triggers leaves the selection unchanged.
        groupNode.Tag = group
        groupNode.NodeFont = Me.GetGroupFont(False)
        parentNodes.Add(groupNode)

        If (group.IsProperty OrElse group.HideChildren) Then
            groupNode.Checked = Me.IsPropertyChecked(group)
        End If

        If Me.IsDisabledPropertyOrGroup(group) Then
            ' Disable the property, or the group shown as a single node 
            ' if any of its children is disabled.
            groupNode.Tag = Nothing
            TreeViewProperties.SetNodeEnabled(groupNode, False)
        End If

        If Not group.HideChildren Then

            ' Only groups that list their children are bold. Properties and groups shown as a
            ' single node keep the regular font.
            If group.Children.Count > 0 Then
                groupNode.NodeFont = Me.GetGroupFont(True)
            End If

            ' Create child nodes too, unless the children should be hidden.
            For Each subgroup As PropertyNode In group.Children
                Me.BuildTreeNodes(subgroup, groupNode.Nodes)
            Next subgroup
        End If
    End Sub

#Region " TreeViewProperties "
    Private Sub TreeViewProperties_AfterCheck(ByVal sender As Object, _
     ByVal e As TreeViewEventArgs) Handles TreeViewProperties.AfterCheck
        Try
            Me.SelectProperty(TryCast(e.Node.Tag, PropertyNode), e.Node.Checked)
        Catch
        End Try
    End Sub
#End Region

#Region " Helper Methods "
    Private Function GetGroupFont(ByVal isBold As Boolean) As Font

        If _FontBoldProtected Is Nothing Then
            ' The first call replaces the tree's own font with a bold copy. Both fonts are then
            ' kept for the life of the control.
            TreeViewProperties.Font = New Font(TreeViewProperties.Font, _
             FontStyle.Bold)
            _FontBoldProtected = TreeViewProperties.Font
            _FontNormalProtected = New Font(_FontBoldProtected, FontStyle.Regular)
        End If

        If Not isBold Then
            Return _FontNormalProtected
        End If

        Return _FontBoldProtected
    End Function

    Private Sub SelectProperty(ByVal property_or_group As PropertyNode, _
     ByVal isSelected As Boolean)
        If property_or_group Is Nothing Then
            Return
        End If

        ' A group shown as a single node is selected/deselected by 
        ' selecting/deselecting all properties in its subtree.
        If (property_or_group.IsProperty) Then

            ' A property is added only if it is missing, so clicking never creates duplicates.
            ' List.Remove drops only the first match.
            If Me.IsSelectedProperty(property_or_group.Name) Then

                ' It was selected, deselect it.
                If Not isSelected Then
                    Me._SelectedProperties.Remove(property_or_group.Name)
                End If
            Else

                ' It wasn't selected, select it.
                If isSelected Then
                    Me._SelectedProperties.Add(property_or_group.Name)
                End If
            End If
        ElseIf (property_or_group.HideChildren) Then

            ' Add / remove all subproperties, if the group is selected / unselected 
            ' (selection made by user).
            For Each subGroup As PropertyNode In property_or_group.Children
                ' Only properties and nested single-node groups are changed. A nested group that
                ' shows its children is passed over, so its properties keep their selection.
                Me.SelectProperty(subGroup, isSelected)
            Next
        End If
    End Sub

    Private Function IsHiddenPropertyOrGroup(ByVal property_or_group _
     As PropertyNode) As Boolean

        If property_or_group.IsProperty Then
            Return IsHiddenProperty(property_or_group.Name)
        ElseIf Not property_or_group.HideChildren Then

            For Each subGroup As PropertyNode In property_or_group.Children
                If Not Me.IsHiddenPropertyOrGroup(subGroup) Then
                    Return False
                End If
            Next
            ' All child groups are also hidden - this group also, i.e.
            Return True
        Else

            ' A group shown as a single node is hidden if any child is hidden.
            For Each subGroup As PropertyNode In property_or_group.Children
                If Me.IsHiddenPropertyOrGroup(subGroup) Then
                    Return True
                End If
            Next
            ' A single-node group with no children is never hidden.
            Return False
        End If

    End Function

    Private Function IsDisabledPropertyOrGroup(ByVal property_or_group _
     As PropertyNode) As Boolean
        ' A group that shows its children is never disabled itself; only its own properties can
        ' be.
        If property_or_group.IsProperty Then
            Return IsDisabledProperty(property_or_group.Name)
        ElseIf property_or_group.HideChildren Then

            For Each subgroup As PropertyNode In property_or_group.Children

                If Me.IsDisabledPropertyOrGroup(subgroup) Then
                    Return True
                End If
            Next
        End If

        Return False
    End Function

    Private Function IsPropertyChecked(ByVal property_or_group _
     As PropertyNode) As Boolean
        If property_or_group.IsProperty Then
            Return IsSelectedProperty(property_or_group.Name)
        End If

        ' A group that shows its children is never counted as checked. A single-node group that
        ' contains such a group is therefore never checked either.
        If Not property_or_group.HideChildren Then
            Return False
        End If

        ' Group is checked only if all child groups are checked.
        For Each subGroup As PropertyNode In property_or_group.Children

            If Not Me.IsPropertyChecked(subGroup) Then
                Return False
            End If
        Next

        ' A single-node group with no children counts as checked.
        Return True
    End Function

#Region " IsBlah "
    ''' <summary>
    ''' Checks whether the property with specified name is selected.
    ''' </summary>
    ''' <param name="propertyName">The property to check.</param>
    ''' <returns>True if the property with specified name are selected,otherwise 
    ''' false.</returns>
    Private Function IsSelectedProperty(ByVal propertyName As String) _
     As Boolean

        For Each visibleProperty As String In Me.SelectedProperties

            ' String.Equals compares ordinally, so names must match case exactly. The same holds
            ' for hidden and disabled names.
            If propertyName.Equals(visibleProperty) Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Checks whether the property with specified name is hiden.
    ''' </summary>
    ''' <param name="propertyName">The property to check.</param>
    ''' <returns>True if the property with specified name is hidden, otherwise 
    ''' false.</returns>
    Private Function IsHiddenProperty(ByVal propertyName As String) As Boolean
        For Each hiddenProperty As String In Me.HiddenProperties
            If propertyName.Equals(hiddenProperty) Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Checks whether the property with specified name is disabled.
    ''' </summary>
    ''' <param name="propertyName">The property to check.</param>
    ''' <returns>True if the property with specified name is disabled, otherwise 
    ''' false.</returns>
    Private Function IsDisabledProperty(ByVal propertyName As String) As Boolean

        For Each disabledProperty As String In Me.DisabledProperties
            If propertyName.Equals(disabledProperty) Then
                Return True
            End If
        Next

        Return False
    End Function
#End Region

    Private Function CreateNewGroupTree() As PropertyNode
        Dim groups As IDictionary(Of String, PropertyNode) = _
         Me.GetPropertyGroups()

        ' The root has an empty name and is never shown itself; only its children become top-level
        ' tree nodes.
        Dim parentGroup As New PropertyNode("", Nothing, 0, False, Nothing)
        For Each group As PropertyNode In groups.Values
            ' Only groups without a parent hang directly under the root. Nested groups are reached
            ' through their parents.
            If group.Parent Is Nothing Then
                parentGroup.AddChild(group)
            End If
        Next group

        For Each prop As SettingsProperty In Me.Profile.Properties
            Dim propName As String = prop.Name
            Dim displayName As String = _
             Nothing
            If prop.Attributes.ContainsKey(GetType(SettingsDescriptionAttribute)) _
             Then

                Dim desc As SettingsDescriptionAttribute = _
                 DirectCast(prop _
                 .Attributes(GetType(SettingsDescriptionAttribute)),  _
                 SettingsDescriptionAttribute)
                displayName = desc.Description
            End If
            ' Properties without SettingsGroupAttribute sort with priority 100.
            Dim groupPriority As Integer = 100
            Dim groupName As String = Nothing
            If prop.Attributes.ContainsKey(GetType(SettingsGroupAttribute)) Then
                Dim gra As SettingsGroupAttribute = _
                 DirectCast(prop.Attributes(GetType(SettingsGroupAttribute)),  _
                 SettingsGroupAttribute)

                groupPriority = gra.Priority
                groupName = gra.GroupName
            End If

            ' A property without a group name sits directly under the root and is sorted by its
            ' priority among the top-level groups.
            If String.IsNullOrEmpty(groupName) Then
                Dim property_or_group As New PropertyNode(propName, displayName _
                 , groupPriority, _
                 False, parentGroup)

                property_or_group.IsProperty = True

            Else

                If (Not groups.ContainsKey(groupName)) Then
                    ' A group named only by a property, with no SettingsGroupInfoAttribute, gets
                    ' priority 0, no description and visible children. It is stored so later
                    ' properties join the same group.
                    groups(groupName) = _
                     New PropertyNode(groupName, Nothing, 0, False, parentGroup)
                End If

                Dim property_or_group As New PropertyNode(propName, displayName _
                 , groupPriority, _
                False, groups(groupName))
                property_or_group.IsProperty = True
            End If

        Next prop

        Return parentGroup
    End Function

    Private Function GetPropertyGroups() As IDictionary(Of String, PropertyNode)
        ' Returns the groups declared by attributes and the parent groups, 
        ' which are missing and should be included to build the multi-level 
        ' property groups hierarchy.

        Dim groups As New Dictionary(Of String, PropertyNode)

        ' Attributes declared on base classes are not included, and the returned order is not
        ' fixed. A child group can therefore be read before its parent group.
        Dim attrs As Object() = _
         Me.Profile.GetType.GetCustomAttributes(False)

        For Each attr As Object In attrs

            Dim groupAttr As SettingsGroupInfoAttribute = _
             TryCast(attr, SettingsGroupInfoAttribute)
            If groupAttr IsNot Nothing Then

                ' Find and set parent group.
                Dim parentGroup As PropertyNode = Nothing

                If Not String.IsNullOrEmpty(groupAttr.ParentGroupName) Then
                    If Not groups.ContainsKey( _
                       groupAttr.ParentGroupName) Then

                        ' The parent is not declared yet, so a placeholder with priority 0 and no
                        ' description stands in for it. It is replaced once the parent's own
                        ' attribute is read.
                        groups(groupAttr.ParentGroupName) = New PropertyNode( _
                         groupAttr.ParentGroupName, Nothing, 0, False, Nothing)
                    End If
                    parentGroup = groups(groupAttr.ParentGroupName)
                End If

                Dim newGroup As New PropertyNode( _
                groupAttr.GroupName, groupAttr.Description, _
                groupAttr.Priority, _
                groupAttr.HideChildren, parentGroup)

                ' We need to create a new group (to be able to use new attributes).
                ' If the group was already created (e.g. as a parent of another 
                ' group), we need to re-add all its childs into the new group, 
                ' because the child groups were assigned to the "old" group 
                ' instance.
                If groups.ContainsKey(groupAttr.GroupName) Then
                    Dim originalGroup As PropertyNode = _
                    groups(groupAttr.GroupName)

                    ' Children attached to the placeholder are moved onto the new instance so the
                    ' hierarchy survives the replacement. This only iterates the old list, so
                    ' adding to newGroup is fine while it runs.
                    For Each subGroup As PropertyNode In originalGroup.Children
                        newGroup.AddChild(subGroup)
                    Next subGroup
                End If
                groups(groupAttr.GroupName) = newGroup
            End If

        Next

        Return groups
    End Function
#End Region
End Class
End Namespace
