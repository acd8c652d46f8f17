' Stand-in for Visual Studio: the documents of the IDE. A code file's document holds its text in
' memory from the first time the file is opened or its code model read; Save writes the text
' back. A document is open when it has a window, as after DTE.OpenFile. Only the members that
' the project calls do work; every other member throws NotImplementedException.
Imports System.IO
Imports System.Text

''' <summary>
''' A code file's text, open in a window or only read by its code model.
''' </summary>
Public Class Document
    Implements EnvDTE.Document

    Private ReadOnly m_dte As DTEBase
    Private ReadOnly m_projectItem As ProjectItem
    Private ReadOnly m_fullName As String
    Private ReadOnly m_encoding As Encoding
    Private ReadOnly m_textDocument As TextDocument
    Private m_savedVersion As Integer
    Private m_window As Window = Nothing

    ''' <summary>
    ''' Reads the file, keeping whether it starts with a byte order mark, as Save does again.
    ''' </summary>
    Friend Sub New(ByVal dte As DTEBase, ByVal projectItem As ProjectItem, ByVal fullName As String)
        m_dte = dte
        m_projectItem = projectItem
        m_fullName = fullName
        Dim bytes() As Byte = File.ReadAllBytes(fullName)
        ' Every file is read as UTF-8, and only the byte order mark is checked. Visual Studio also
        ' recognises other encodings, such as UTF-16.
        m_encoding = New UTF8Encoding(bytes.Length >= 3 AndAlso bytes(0) = &HEF AndAlso bytes(1) = &HBB AndAlso bytes(2) = &HBF)
        m_textDocument = New TextDocument(Me, m_encoding.GetString(bytes).TrimStart(ChrW(&HFEFF)))
        m_savedVersion = m_textDocument.Buffer.Version
    End Sub

    Friend ReadOnly Property TextDocument As TextDocument
        Get
            Return m_textDocument
        End Get
    End Property

    Friend ReadOnly Property IsOpen As Boolean
        Get
            Return m_window IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Opens the document in a window, the first time it is opened.
    ''' </summary>
    Friend Function Open(ByVal windows As Windows) As Window
        If m_window Is Nothing Then
            ' Every window is created with the text document kind, whatever the file is. Visual
            ' Studio can open a file in a designer or another editor instead.
            m_window = windows.AddWindow(New Window(windows, EnvDTE.Constants.vsDocumentKindText, Name, Nothing, Me))
        End If
        Return m_window
    End Function

    Friend Sub Closed()
        m_window = Nothing
    End Sub

    Public Sub Activate() Implements EnvDTE.Document.Activate
        m_window.Activate()
    End Sub

    Public Sub Close(Optional ByVal Save As EnvDTE.vsSaveChanges = CType(3, EnvDTE.vsSaveChanges)) Implements EnvDTE.Document.Close
        Throw New NotImplementedException()
    End Sub

    Public Function NewWindow() As EnvDTE.Window Implements EnvDTE.Document.NewWindow
        Throw New NotImplementedException()
    End Function

    Public Function Redo() As Boolean Implements EnvDTE.Document.Redo
        Throw New NotImplementedException()
    End Function

    Public Function Undo() As Boolean Implements EnvDTE.Document.Undo
        Throw New NotImplementedException()
    End Function

    Public Function Save(Optional ByVal FileName As String = "") As EnvDTE.vsSaveStatus Implements EnvDTE.Document.Save
        File.WriteAllText(If(FileName = "", m_fullName, FileName), m_textDocument.Buffer.FileText, m_encoding)
        m_savedVersion = m_textDocument.Buffer.Version
        Return EnvDTE.vsSaveStatus.vsSaveSucceeded
    End Function

    Public Function [Object](Optional ByVal ModelKind As String = "") As Object Implements EnvDTE.Document.Object
        ' The text document is the automation object of a code file, whatever the kind asked.
        Return m_textDocument
    End Function

    Public Sub PrintOut() Implements EnvDTE.Document.PrintOut
        Throw New NotImplementedException()
    End Sub

    Public Sub ClearBookmarks() Implements EnvDTE.Document.ClearBookmarks
        Throw New NotImplementedException()
    End Sub

    Public Function MarkText(ByVal Pattern As String, Optional ByVal Flags As Integer = 0) As Boolean Implements EnvDTE.Document.MarkText
        Throw New NotImplementedException()
    End Function

    Public Function ReplaceText(ByVal FindText As String, ByVal ReplaceWith As String, Optional ByVal Flags As Integer = 0) As Boolean Implements EnvDTE.Document.ReplaceText
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE.Document.DTE
        Get
            Return m_dte
        End Get
    End Property

    Public ReadOnly Property Kind As String Implements EnvDTE.Document.Kind
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Collection As EnvDTE.Documents Implements EnvDTE.Document.Collection
        Get
            Return m_dte.Documents
        End Get
    End Property

    Public ReadOnly Property ActiveWindow As EnvDTE.Window Implements EnvDTE.Document.ActiveWindow
        Get
            Return m_window
        End Get
    End Property

    Public ReadOnly Property FullName As String Implements EnvDTE.Document.FullName
        Get
            Return m_fullName
        End Get
    End Property

    Public ReadOnly Property Name As String Implements EnvDTE.Document.Name
        Get
            Return IO.Path.GetFileName(m_fullName)
        End Get
    End Property

    Public ReadOnly Property Path As String Implements EnvDTE.Document.Path
        Get
            Return IO.Path.GetDirectoryName(m_fullName) & IO.Path.DirectorySeparatorChar
        End Get
    End Property

    Public Property [ReadOnly] As Boolean Implements EnvDTE.Document.ReadOnly
        Get
            Throw New NotImplementedException()
        End Get
        Set(value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property Saved As Boolean Implements EnvDTE.Document.Saved
        Get
            Return m_textDocument.Buffer.Version = m_savedVersion
        End Get
        Set(value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property Windows As EnvDTE.Windows Implements EnvDTE.Document.Windows
        Get
            Return New Windows(m_dte, If(m_window Is Nothing, New Window() {}, New Window() {m_window}))
        End Get
    End Property

    Public ReadOnly Property ProjectItem As EnvDTE.ProjectItem Implements EnvDTE.Document.ProjectItem
        Get
            Return m_projectItem
        End Get
    End Property

    Public ReadOnly Property Selection As Object Implements EnvDTE.Document.Selection
        Get
            Return m_textDocument.Selection
        End Get
    End Property

    Public ReadOnly Property Extender(ByVal ExtenderName As String) As Object Implements EnvDTE.Document.Extender
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ExtenderNames As Object Implements EnvDTE.Document.ExtenderNames
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ExtenderCATID As String Implements EnvDTE.Document.ExtenderCATID
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property IndentSize As Integer Implements EnvDTE.Document.IndentSize
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property Language As String Implements EnvDTE.Document.Language
        Get
            Throw New NotImplementedException()
        End Get
        Set(value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property TabSize As Integer Implements EnvDTE.Document.TabSize
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property [Type] As String Implements EnvDTE.Document.Type
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class

''' <summary>
''' The open documents, 1-based or found by name or full name.
''' </summary>
Public Class Documents
    Implements EnvDTE.Documents

    Private ReadOnly m_dte As DTEBase
    Private ReadOnly m_documents As New List(Of Document)

    Friend Sub New(ByVal dte As DTEBase)
        m_dte = dte
    End Sub

    Friend Sub Add(ByVal document As Document)
        If Not m_documents.Contains(document) Then
            m_documents.Add(document)
        End If
    End Sub

    Friend Sub Remove(ByVal document As Document)
        m_documents.Remove(document)
    End Sub

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements EnvDTE.Documents.GetEnumerator, System.Collections.IEnumerable.GetEnumerator
        Return m_documents.GetEnumerator()
    End Function

    Public Function Item(ByVal index As Object) As EnvDTE.Document Implements EnvDTE.Documents.Item
        If TypeOf index Is String Then
            Dim found As Document = m_documents.Find(Function(d) String.Equals(d.Name, CStr(index), StringComparison.OrdinalIgnoreCase) OrElse String.Equals(d.FullName, CStr(index), StringComparison.OrdinalIgnoreCase))
            If found Is Nothing Then
                Throw New ArgumentException("There is no open document " & CStr(index) & ".")
            End If
            Return found
        End If
        Return m_documents(CInt(index) - 1)
    End Function

    Public Function Add(ByVal Kind As String) As EnvDTE.Document Implements EnvDTE.Documents.Add
        Throw New NotImplementedException()
    End Function

    Public Sub CloseAll(Optional ByVal Save As EnvDTE.vsSaveChanges = CType(3, EnvDTE.vsSaveChanges)) Implements EnvDTE.Documents.CloseAll
        Throw New NotImplementedException()
    End Sub

    Public Sub SaveAll() Implements EnvDTE.Documents.SaveAll
        For Each document As Document In m_documents
            document.Save()
        Next
    End Sub

    Public Function Open(ByVal PathName As String, Optional ByVal Kind As String = "Auto", Optional ByVal [ReadOnly] As Boolean = False) As EnvDTE.Document Implements EnvDTE.Documents.Open
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE.Documents.DTE
        Get
            Return m_dte
        End Get
    End Property

    Public ReadOnly Property Parent As EnvDTE.DTE Implements EnvDTE.Documents.Parent
        Get
            Return m_dte
        End Get
    End Property

    Public ReadOnly Property Count As Integer Implements EnvDTE.Documents.Count
        Get
            Return m_documents.Count
        End Get
    End Property

End Class
