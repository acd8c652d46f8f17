Option Explicit On 
Option Strict On

Imports System
Imports System.Windows.Forms

''' <summary>Class representing the non-modal WaitScreen form.</summary>
Partial Friend Class WaitScreen

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Runs after InitializeComponent, because the fixers work on the controls it creates.
        FormFontAndScaleFixer.FixFont(Me)
        FormFontAndScaleFixer.FixDpiScale(Me)
    End Sub

End Class
