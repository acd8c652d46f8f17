' Stand-in for Visual Studio: the IDE's globals, status bar, source control and undo context, as
' far as the project calls them. Nothing is under source control here, and no undo is recorded.
' Every other member throws NotImplementedException.

''' <summary>
''' Named values that programs and add-ins share through the IDE. A name never set reads Nothing.
''' </summary>
Public Class Globals
    Implements EnvDTE.Globals

    Private ReadOnly m_variables As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE.Globals.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Parent As Object Implements EnvDTE.Globals.Parent
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property VariableValue(ByVal VariableName As String) As Object Implements EnvDTE.Globals.VariableValue
        Get
            Dim value As Object = Nothing
            m_variables.TryGetValue(VariableName, value)
            Return value
        End Get
        Set(value As Object)
            m_variables(VariableName) = value
        End Set
    End Property

    Public Property VariablePersists(ByVal VariableName As String) As Boolean Implements EnvDTE.Globals.VariablePersists
        Get
            Throw New NotImplementedException()
        End Get
        Set(value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property VariableExists(ByVal Name As String) As Boolean Implements EnvDTE.Globals.VariableExists
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property VariableNames As Object Implements EnvDTE.Globals.VariableNames
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class

Public Class StatusBar
    Implements EnvDTE.StatusBar

    Private m_text As String = ""

    Public Sub Clear() Implements EnvDTE.StatusBar.Clear
        Throw New NotImplementedException()
    End Sub

    Public Sub Animate(ByVal [On] As Boolean, ByVal AnimationType As Object) Implements EnvDTE.StatusBar.Animate
        Throw New NotImplementedException()
    End Sub

    Public Sub Progress(ByVal InProgress As Boolean, Optional ByVal Label As String = "", Optional ByVal AmountCompleted As Integer = 0, Optional ByVal Total As Integer = 0) Implements EnvDTE.StatusBar.Progress
        Throw New NotImplementedException()
    End Sub

    Public Sub SetXYWidthHeight(ByVal X As Integer, ByVal Y As Integer, ByVal Width As Integer, ByVal Height As Integer) Implements EnvDTE.StatusBar.SetXYWidthHeight
        Throw New NotImplementedException()
    End Sub

    Public Sub SetLineColumnCharacter(ByVal Line As Integer, ByVal Column As Integer, ByVal Character As Integer) Implements EnvDTE.StatusBar.SetLineColumnCharacter
        Throw New NotImplementedException()
    End Sub

    Public Sub Highlight(ByVal Highlight As Boolean) Implements EnvDTE.StatusBar.Highlight
        Throw New NotImplementedException()
    End Sub

    Public Function ShowTextUpdates(ByVal TextUpdates As Boolean) As Boolean Implements EnvDTE.StatusBar.ShowTextUpdates
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE.StatusBar.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Parent As EnvDTE.DTE Implements EnvDTE.StatusBar.Parent
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property Text As String Implements EnvDTE.StatusBar.Text
        Get
            Return m_text
        End Get
        Set(value As String)
            m_text = value
        End Set
    End Property

End Class

''' <summary>
''' No item is under source control, so none is checked out or can be.
''' </summary>
Public Class SourceControl
    Implements EnvDTE.SourceControl

    Public Function IsItemUnderSCC(ByVal ItemName As String) As Boolean Implements EnvDTE.SourceControl.IsItemUnderSCC
        Return False
    End Function

    Public Function IsItemCheckedOut(ByVal ItemName As String) As Boolean Implements EnvDTE.SourceControl.IsItemCheckedOut
        Return False
    End Function

    Public Function CheckOutItem(ByVal ItemName As String) As Boolean Implements EnvDTE.SourceControl.CheckOutItem
        Return False
    End Function

    Public Function CheckOutItems(ByRef ItemNames As Object()) As Boolean Implements EnvDTE.SourceControl.CheckOutItems
        Throw New NotImplementedException()
    End Function

    Public Sub ExcludeItem(ByVal ProjectFile As String, ByVal ItemName As String) Implements EnvDTE.SourceControl.ExcludeItem
        Throw New NotImplementedException()
    End Sub

    Public Sub ExcludeItems(ByVal ProjectFile As String, ByRef ItemNames As Object()) Implements EnvDTE.SourceControl.ExcludeItems
        Throw New NotImplementedException()
    End Sub

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE.SourceControl.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Parent As EnvDTE.DTE Implements EnvDTE.SourceControl.Parent
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class

''' <summary>
''' Opens and closes an undo unit. Edits made while it is open are not recorded for undo.
''' </summary>
Public Class UndoContext
    Implements EnvDTE.UndoContext

    Private m_isOpen As Boolean = False

    Public Sub Open(ByVal Name As String, Optional ByVal Strict As Boolean = False) Implements EnvDTE.UndoContext.Open
        m_isOpen = True
    End Sub

    Public Sub Close() Implements EnvDTE.UndoContext.Close
        m_isOpen = False
    End Sub

    Public Sub SetAborted() Implements EnvDTE.UndoContext.SetAborted
        Throw New NotImplementedException()
    End Sub

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE.UndoContext.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Parent As EnvDTE.DTE Implements EnvDTE.UndoContext.Parent
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property IsStrict As Boolean Implements EnvDTE.UndoContext.IsStrict
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property IsAborted As Boolean Implements EnvDTE.UndoContext.IsAborted
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property IsOpen As Boolean Implements EnvDTE.UndoContext.IsOpen
        Get
            Return m_isOpen
        End Get
    End Property

End Class
