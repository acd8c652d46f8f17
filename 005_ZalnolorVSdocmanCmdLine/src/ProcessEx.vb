Imports System.Management
Imports System.Collections.Generic
''' <summary>
''' Wraps a process and adds its command line and parent process id, both read through WMI.
''' </summary>
Class ProcessEx
    ' Allow access to command line options passed to other process.

    Private m_Process As Process
    Private m_CommandLine As String = ""
    Private m_ParentProcessId As Integer = 0

    ReadOnly Property Process() As Process
        Get
            Return m_Process
        End Get
    End Property

    ReadOnly Property CommandLine() As String
        Get
            Return m_CommandLine
        End Get
    End Property

    ReadOnly Property ParentProcessId() As Integer
        Get
            Return m_ParentProcessId
        End Get
    End Property

    ''' <summary>
    ''' If the WMI query fails, CommandLine stays "" and ParentProcessId stays 0.
    ''' </summary>
    Sub New(ByVal proc As Process)
        m_Process = proc

        Try
            Using searcher As New ManagementObjectSearcher( _
            "SELECT * FROM Win32_Process WHERE ProcessId = " & proc.Id)
                For Each retObject As ManagementObject In searcher.Get()
                    m_CommandLine = CType(retObject("CommandLine"), String)
                    ' WMI returns ParentProcessId as a boxed UInteger, so the DirectCast to
                    ' UInteger has to come before the conversion to Integer.
                    m_ParentProcessId = CType(DirectCast(retObject("ParentProcessId"), UInteger), Integer)
                Next
            End Using

        Catch ex As Exception
            ' We didn't find the process information. Be silent.
        End Try

    End Sub

    ' Recursive search for all processes spawned by my top parent process
    Public Shared Function GetAllProcessesSpawnedBy(ByVal parentProcessId As UInteger) As List(Of Process)
        Dim processList As New List(Of Process)

        ' Returns all descendants depth first, each child followed by its own descendants.
        Using searcher As New ManagementObjectSearcher("SELECT * FROM Win32_Process WHERE ParentProcessId=" & Convert.ToString(parentProcessId))
        Using managementObjectCollection As ManagementObjectCollection = searcher.[Get]()
        If managementObjectCollection.Count > 0 Then
            For Each managementObject As ManagementObject In managementObjectCollection
                Dim procId As UInteger = DirectCast(managementObject("ProcessId"), UInteger)
                ' Add the process to the processList
                Try
                    Dim proc As Process = Process.GetProcessById(CInt(procId))
                    processList.Add(proc)
                Catch ex As ArgumentException
                    ' The process has already exited; skip it.
                End Try
                ' Look for any process spawned by that process
                processList.AddRange(GetAllProcessesSpawnedBy(procId))
            Next
        End If
        End Using
        End Using

        Return processList
    End Function

End Class
