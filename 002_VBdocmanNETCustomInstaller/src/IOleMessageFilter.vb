Imports System
Imports System.Runtime.InteropServices

''' <summary>
''' Provides access to methods that can schedule calls, reject calls, and dispatch calls as they are received by an application.
''' </summary>
<ComImport(), Guid("00000016-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)> _
Friend Interface IOleMessageFilter
    ' Processes incoming call as it is received by an application.
    <PreserveSig()> _
    Function HandleInComingCall(ByVal dwCallType As Integer, _
                                ByVal hTaskCaller As IntPtr, _
                                ByVal dwTickCount As Integer, _
                                ByVal lpInterfaceInfo As IntPtr) As Integer

    ' Indicates whether a message filter that is registered with an application is to retry a call that was rejected.
    <PreserveSig()> _
    Function RetryRejectedCall(ByVal hTaskCallee As IntPtr, _
                               ByVal dwTickCount As Integer, _
                               ByVal dwRejectType As Integer) As Integer

    ''' <summary>
    ''' Called when a message arrives while this thread waits on an outgoing COM call.
    ''' PreserveSig returns the integer as the raw result instead of raising an exception, which
    ''' every member here relies on.
    ''' </summary>
    <PreserveSig()> _
    Function MessagePending(ByVal hTaskCallee As IntPtr, _
                            ByVal dwTickCount As Integer, _
                            ByVal dwPendingType As Integer) As Integer
End Interface
