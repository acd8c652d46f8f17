' Class containing the IOleMessageFilter
' thread error-handling functions.

Option Strict On
Option Explicit On 


Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices

' Implement the OLE IMessageFilter interface
<ComImportAttribute()> _
<GuidAttribute("00000016-0000-0000-C000-000000000046")> _
<InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIUnknown)> _
Interface IOleMessageFilter
    ''' <summary>
    ''' PreserveSig passes the integer results to COM as raw return values instead of turning them
    ''' into exceptions. The method order must match the native interface layout.
    ''' </summary>
    <PreserveSigAttribute()> _
    Function HandleInComingCall( _
    ByVal dwCallType As Integer, _
    ByVal hTaskCaller As IntPtr, _
    ByVal dwTickCount As Integer, _
    ByVal lpInterfaceInfo As IntPtr) As Integer

    <PreserveSigAttribute()> _
    Function RetryRejectedCall( _
    ByVal hTaskCallee As IntPtr, _
    ByVal dwTickCount As Integer, _
    ByVal dwRejectType As Integer) As Integer

    <PreserveSigAttribute()> _
    Function MessagePending( _
    ByVal hTaskCallee As IntPtr, _
    ByVal dwTickCount As Integer, _
    ByVal dwPendingType As Integer) As Integer

End Interface

''' <summary>
''' An OLE message filter for the calling thread. Calls that the busy IDE rejects with retry-later
''' are repeated instead of failing at once.
''' </summary>
Friend Class MessageFilter
    Implements IOleMessageFilter

    'Class containing the IOleMessageFilter
    'thread error-handling functions. 

    ' Start the filter.
    Public Shared Sub Register()
        ' Replaces any filter already on the calling thread. The previous filter is not kept for
        ' restoring.
        Dim newFilter As IOleMessageFilter = New MessageFilter()
        Dim oldFilter As IOleMessageFilter = Nothing
        Try
            CoRegisterMessageFilter(newFilter, oldFilter)
        Catch ex As Exception
            ' Ole32 is missing under Mono: no filter then, and the run goes on.
        End Try
    End Sub

    ' Done with the filter, close it.
    Public Shared Sub Revoke()
        Dim oldFilter As IOleMessageFilter = Nothing
        ' Registering Nothing removes the filter from the thread.
        Try
            CoRegisterMessageFilter(Nothing, oldFilter)
        Catch ex As Exception
        End Try
    End Sub

    ' IOleMessageFilter functions.
    ' Handle incoming thread requests.
    Private Function HandleInComingCall(ByVal dwCallType As Integer, _
      ByVal hTaskCaller As System.IntPtr, ByVal dwTickCount As Integer, _
      ByVal lpInterfaceInfo As System.IntPtr) As Integer _
      Implements IOleMessageFilter.HandleInComingCall

        'Return the flag SERVERCALL_ISHANDLED.
        Return 0
    End Function

    ' Thread call was rejected, so try again.
    Private Function RetryRejectedCall(ByVal hTaskCallee As System.IntPtr, _
      ByVal dwTickCount As Integer, ByVal dwRejectType As Integer) _
      As Integer Implements IOleMessageFilter.RetryRejectedCall

        ' flag = SERVERCALL_RETRYLATER.
        If dwRejectType = 2 Then
            ' Retry the thread call immediately if return >=0 & 
            ' <100.
            Return 99
        End If
        ' Too busy; cancel call.
        Return -1
    End Function

    Private Function MessagePending(ByVal hTaskCallee As System.IntPtr, _
      ByVal dwTickCount As Integer, ByVal dwPendingType As Integer) _
      As Integer Implements IOleMessageFilter.MessagePending

        'Return the flag PENDINGMSG_WAITDEFPROCESS.
        Return 2

    End Function


    ' Declare the API registration functions.
    Private Declare Function CoRegisterMessageFilter Lib "Ole32.dll" _
        (ByVal newFilter As IOleMessageFilter, _
            ByRef oldFilter As IOleMessageFilter) As Integer

End Class
