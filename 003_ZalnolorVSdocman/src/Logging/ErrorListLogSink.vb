Imports EnvDTE
Imports EnvDTE80
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio.Shell.Interop
Imports Microsoft.VisualStudio
Imports System.Collections.Generic
Imports Microsoft.VisualBasic

Namespace Logging

    ''' <summary>
    ''' Adds or removes error messages into/from Visual Studio's Error list window.
    ''' </summary>
    Friend Class ErrorListLogSink
        Inherits LogSinkBase
        Implements System.IServiceProvider

        Private _dte As EnvDTE.DTE
        Private _outputPane As OutputWindowPane = Nothing
        Private _reportedWarnings As New LineList

        ''' <summary>
        ''' Shared across all instances: the first instance creates the provider and is kept as its
        ''' service provider, and the task list collects tasks from every instance, so Flush on any
        ''' instance clears them all.
        ''' </summary>
        Private Shared _errorListProvider As ErrorListProvider = Nothing
        Private Shared _errorTasks As List(Of ErrorTask) = Nothing

        Public Sub New(ByVal dte As EnvDTE.DTE)
            _dte = dte
            InitializeProvider()
        End Sub

        ''' <summary>
        ''' Plain messages are not shown in the error list; only warnings from WriteEntry are.
        ''' </summary>
        Public Overrides Sub Write(ByVal message As String)
        End Sub

        Public Overrides Sub WriteEntry(ByVal message As String, ByVal source As String, ByVal line As Integer, ByVal column As Integer)
            ' A repeated warning text is skipped, but after Flush it is listed again because the
            ' error list is cleared too.
            If (Not _reportedWarnings.Contains(message)) Then
                _reportedWarnings.Add(message)
                AddError(source, message, TaskErrorCategory.Warning, line, column)
            End If
        End Sub

        Public Overrides Sub Flush()
            _reportedWarnings = New LineList
            ' The error list keeps warnings only until the next flush.
            RemoveAllErrors()
        End Sub

        ' Creates the list of errors and a provider for the errors
        Private Sub InitializeProvider()
            ' If creation fails, the provider stays Nothing; AddError then fails inside its own
            ' catch, so warnings are not listed but nothing is thrown.
            Try
                If (_errorTasks Is Nothing) Then
                    _errorTasks = New List(Of ErrorTask)
                End If
                If (_errorListProvider Is Nothing) Then
                    _errorListProvider = New ErrorListProvider(Me)
                    _errorListProvider.ProviderName = "VSdocman Error Provider"
                    _errorListProvider.ProviderGuid = New Guid("71E7C3C4-05FB-46e8-88A7-F6777B05EF4E")
                End If
            Catch
            End Try
        End Sub

        ' Provides the return value from a service
        Private Function GetService(ByVal serviceType As Type) As Object Implements System.IServiceProvider.GetService
            Dim service As Object = Nothing
            Try
                ' A failed lookup returns Nothing instead of throwing.
                service = Package.GetGlobalService(serviceType)
            Catch
            End Try
            Return service
        End Function

        Private Sub AddProjectItemError(ByVal project As EnvDTE.Project, ByVal projectItem As ProjectItem, ByVal text As String, ByVal category As TaskErrorCategory, ByVal line As Integer, ByVal column As Integer)
            Dim hierarchy As IVsHierarchy = Nothing
            Try
                Dim solution As IVsSolution = DirectCast(GetService(GetType(IVsSolution)), IVsSolution)
                ErrorHandler.ThrowOnFailure(solution.GetProjectOfUniqueName(project.UniqueName, hierarchy))

                ' Creates and populates an instance of the ErrorTask object
                ' The event handler added to each new ErrorTask will be called whenever the Task gets activated
                Dim errorTask As New ErrorTask
                errorTask.ErrorCategory = category
                errorTask.HierarchyItem = hierarchy
                errorTask.Document = projectItem.FileNames(0)
                errorTask.Line = line - 1
                errorTask.Column = column
                errorTask.Text = text
                AddHandler errorTask.Navigate, AddressOf errorTask_Navigate

                _errorTasks.Add(errorTask)

                ' Puts the error message on the error list
                _errorListProvider.Tasks.Add(errorTask)
            Catch
            End Try
        End Sub

        Private Sub AddError(ByVal document As String, ByVal text As String, ByVal category As TaskErrorCategory, ByVal line As Integer, ByVal column As Integer)
            Try
                Dim errorTask As New ErrorTask
                errorTask.ErrorCategory = category
                errorTask.Document = document
                If line <> Integer.MinValue Then errorTask.Line = line - 1
                errorTask.Column = column
                errorTask.Text = text
                AddHandler errorTask.Navigate, AddressOf errorTask_Navigate

                ' Tracked here so RemoveAllErrors can detach the handler and remove only the tasks
                ' this sink added.
                _errorTasks.Add(errorTask)

                ' Puts the error message on the error list
                _errorListProvider.Tasks.Add(errorTask)
            Catch
            End Try
        End Sub

        ' Handles the error navigation event
        ' Navigates to the document in the code view
        Private Sub errorTask_Navigate(ByVal sender As Object, ByVal e As System.EventArgs)
            Try
                Dim errorTask As ErrorTask = DirectCast(sender, ErrorTask)

                ' Causes the sender to display the source Line of the item
                ' that is currently selected in the Error List
                ' without this, the error will be thrown one line up
                errorTask.Line += 1
                _errorListProvider.Navigate(errorTask, New Guid(EnvDTE.Constants.vsViewKindCode))
                ' Restores the stored value so the entry still shows the same line after
                ' navigation.
                errorTask.Line -= 1
            Catch
            End Try
        End Sub

        ' Removes each ErrorTask from the list that is handled by this handler
        Private Sub RemoveAllErrors()
            Try
                If (Not _errorTasks Is Nothing) Then
                    ' Runs backwards because RemoveError removes each task from this same list; a
                    ' forward loop would skip entries.
                    For i As Integer = _errorTasks.Count - 1 To 0 Step -1
                        Dim errorTask As ErrorTask = _errorTasks(i)
                        RemoveError(errorTask)
                    Next
                End If
            Catch
            End Try
        End Sub

        ' Removes the event handler of the task and removes the task from the lists
        Private Sub RemoveError(ByVal errorTask As ErrorTask)
            Try
                _errorListProvider.SuspendRefresh()
                RemoveHandler errorTask.Navigate, AddressOf errorTask_Navigate
                _errorTasks.Remove(errorTask)
                _errorListProvider.Tasks.Remove(errorTask)
            Catch
            Finally
                ' Resuming in Finally keeps the list from being left with refresh suspended when a
                ' removal fails.
                _errorListProvider.ResumeRefresh()
            End Try
        End Sub

    End Class
End Namespace
