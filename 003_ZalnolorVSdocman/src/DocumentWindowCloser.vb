' Closes editor windows and running-document entries for project items, mainly in web site
' projects. CloseItemWindows is the guarded entry point: a file not open in any view is found in
' the running document table by its first file name and closed through the solution without
' saving, while an open file only loses its hidden windows. The shared CloseProjectItemWindows
' unloads web items and repeats the hidden-window pass for a code-behind file's page. GetService
' and QueryServiceObject fetch shell services through the DTE object's COM service provider.
Imports EnvDTE
Imports Microsoft.VisualStudio
Imports Microsoft.VisualStudio.Shell.Interop
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

Friend Class DocumentWindowCloser

  ''' <summary>
  ''' Unloading and the first window pass sit outside the Try, so a failure there reaches the
  ''' caller; only the code-behind step is guarded.
  ''' </summary>
  Friend Shared Sub CloseProjectItemWindows(ByVal projItem As ProjectItem)
    Dim webItem As VsWebSite.VSWebProjectItem = CType(projItem.Object, VsWebSite.VSWebProjectItem)
    webItem.Unload()

    If projItem.Document IsNot Nothing Then
      If projItem.Document.Windows.Count > 0 Then
        For Each wnd As Window In projItem.Document.Windows
          If Not wnd.Visible Then
            ' Sometimes the window is still open but invisible, so close it.
            wnd.Close(vsSaveChanges.vsSaveChangesNo)
          End If
        Next
      End If
    Else
      ' No document
    End If

    ' Special case for vsWebSite Code Behind files.
    Try
      Dim itemName As String = projItem.Name
      ' A code-behind name loses its three-character extension to find its page, e.g.
      ' "Default.aspx.vb" becomes "Default.aspx", looked up in the same collection; a missing page
      ' throws and is swallowed.
      If itemName.ToLower.EndsWith(".vb") OrElse itemName.ToLower.EndsWith(".cs") Then
        projItem = projItem.Collection.Item(
          itemName.Substring(0, itemName.Length - 3))
        webItem = CType(projItem.Object, VsWebSite.VSWebProjectItem)
        webItem.Unload()

        ' And close possible open windows
        If projItem.Document IsNot Nothing AndAlso
           projItem.Document.Windows.Count > 0 Then
          For Each wnd As Window In projItem.Document.Windows
            If Not wnd.Visible Then
              wnd.Close(vsSaveChanges.vsSaveChangesNo)
            End If
          Next
        End If
      End If
    Catch
    End Try
  End Sub

  ''' <summary>
  ''' Acts only on topics backed by a code model element, using the project item that contains it.
  ''' </summary>
  Friend Sub CloseWhenFlagged(ByVal topic As Topic2, ByVal project_0 As Project)
    If topic.HasCodeModel Then
      Me.CloseItemWindows(topic.CodeModel.ContainingItem, project_0)
    End If
  End Sub

  Friend Sub CloseItemWindows(ByVal projItem As ProjectItem, ByVal project_0 As Project)
    Try
      ' Non-website projects are left untouched, and any failure is swallowed.
      If DteProjectHelper.IsWebSiteProject(project_0) Then
        If Not projItem.IsOpen(EnvDTE.Constants.vsViewKindAny) Then
          ' File is already saved.
          Me.CloseRunningDocument(projItem)
        Else
          For Each wnd As Window In projItem.Document.Windows
            If Not wnd.Visible Then
              ' Sometimes the window is still open but invisible, so close it.
              wnd.Close(vsSaveChanges.vsSaveChangesNo)
            End If
          Next
        End If
      End If
    Catch
    End Try
  End Sub

  ''' <summary>
  ''' Close doc (including file on disk) inserted into web project.
  ''' </summary>
  Private Sub CloseRunningDocument(ByVal projItem As ProjectItem)
    Try
      Dim sp As Object = Me.GetService(projItem.DTE, GetType(SVsRunningDocumentTable))
      Dim runningDocumentTable As IVsRunningDocumentTable = DirectCast(sp, IVsRunningDocumentTable)
      Dim runningDocumentsEnum As IEnumRunningDocuments
      Dim hr As Integer
      hr = runningDocumentTable.GetRunningDocumentsEnum(runningDocumentsEnum)
      If hr = 0 Then
        Dim rgelt As UInteger()
        Dim pceltFetched As UInteger
        Dim readLocks As UInteger
        Dim pgrfRDTFlags As UInteger
        Dim editLocks As UInteger
        Dim pbstrMkDocument As String
        Dim pIVsHierarchy As IVsHierarchy
        Dim pitemid As UInteger
        Dim pIVsPersistDocData As IntPtr
        Dim found As Boolean = False
        ' One-element buffer for the cookie of each running document; after a match it still holds
        ' that cookie for the close call.
        rgelt = New UInteger(0) {}
        rgelt(0) = 1UI
        runningDocumentsEnum.Reset()
        ' Next returns S_OK while it fetched an entry, so the loop ends when the table is
        ' exhausted.
        Do While runningDocumentsEnum.[Next](1UI, rgelt, pceltFetched) = 0
          hr = runningDocumentTable.GetDocumentInfo(rgelt(0), pgrfRDTFlags, readLocks,
          editLocks, pbstrMkDocument, pIVsHierarchy, pitemid, pIVsPersistDocData)
          ErrorHandler.ThrowOnFailure(hr)
          ' A match exits before the document data pointer is released; that release happens after
          ' the close below.
          If pbstrMkDocument = projItem.FileNames(0) Then
            found = True
            Exit Do
          End If
          ' Non-matching entries drop the COM reference GetDocumentInfo added to the document
          ' data.
          If pIVsPersistDocData <> IntPtr.Zero Then
            Marshal.Release(pIVsPersistDocData)
            pIVsPersistDocData = IntPtr.Zero
          End If
        Loop

        If found Then
          sp = Me.GetService(projItem.DTE, GetType(SVsSolution))
          Dim ivsSolution As IVsSolution = DirectCast(sp, IVsSolution)
          Dim dwSaveOptions As UInteger = CUInt(__VSSLNSAVEOPTIONS.SLNSAVEOPT_NoSave)
          ' Closes the document by hierarchy and cookie with the no-save option, so unsaved edits
          ' are discarded.
          Dim closeResult As Integer = ivsSolution.CloseSolutionElement(dwSaveOptions, pIVsHierarchy, rgelt(0))
          If pIVsPersistDocData <> IntPtr.Zero Then
            Marshal.Release(pIVsPersistDocData)
          End If
          ErrorHandler.ThrowOnFailure(closeResult)
        End If
      End If
    Catch
    End Try
  End Sub

  Private Function GetService(ByVal serviceProvider As Object, ByVal serviceType As Type) As Object
    ' The service type's GUID serves as both the service id and the requested interface id.
    Return Me.QueryServiceObject(serviceProvider, serviceType.GUID)
  End Function

  Private Function QueryServiceObject(ByVal serviceProvider As Object, ByVal serviceGuid As Guid) As Object
    Dim result As Object = Nothing
    Dim guidService As Guid = serviceGuid
    Dim riid As Guid = guidService
    Dim lookup As Microsoft.VisualStudio.OLE.Interop.IServiceProvider = CType(serviceProvider, Microsoft.VisualStudio.OLE.Interop.IServiceProvider)
    Dim servicePtr As IntPtr
    ' A failing HRESULT becomes an exception; on success the pointer is wrapped as a managed
    ' object and the reference QueryService added is released, leaving Nothing if no pointer came
    ' back.
    Dim hr As Integer = lookup.QueryService(guidService, riid, servicePtr)
    If hr <> 0 Then
      Marshal.ThrowExceptionForHR(hr)
    Else
      If Not servicePtr.Equals(IntPtr.Zero) Then
        result = Marshal.GetObjectForIUnknown(servicePtr)
        Marshal.Release(servicePtr)
      End If
    End If
    Return result
  End Function
End Class
