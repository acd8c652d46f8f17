''' <summary>
''' Carries the console control signal type to handlers of ConsoleEvents.Closing.
''' </summary>
Friend Class ConsoleClosingEventArgs
    Inherits EventArgs

    Private m_CtrlType As CtrlTypes

    Public ReadOnly Property CtrlType() As CtrlTypes
        Get
            Return m_CtrlType
        End Get
    End Property

    Public Sub New(ByVal ctrlType As CtrlTypes)
        Me.m_CtrlType = ctrlType
    End Sub

End Class
