Imports System.Collections.Generic
Imports System.Windows.Forms
Imports System.Drawing

''' <summary>
''' Static class for windows forms font and scale modification.
''' </summary>
''' <remarks></remarks>
Public NotInheritable Class FormFontAndScaleFixer
    ''' <summary>
    ''' Fonts of form controls which will be changed for font family from GetSystemDialogFont and
    ''' scale mode on DPI. Font Microsoft Sans Serif does not change on DPI and Tahoma or other leave on Win XP and current on Win 7
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared ReadOnly s_fontsForChange As List(Of String) = New List(Of String)(New String() {"Microsoft Sans Serif", "Tahoma"})

    ''' <summary>
    ''' Stays Nothing when the fix is disabled; FixFont returns before using it in that case.
    ''' </summary>
    Private Shared s_dialogFont As Font
    Private Shared s_bWindowsSupportFontFix As Boolean

    Private Sub New()
    End Sub

    Shared Sub New()
        ' Win9x-family platforms get no font fix at all.
        If System.Environment.OSVersion.Platform = PlatformID.Win32Windows Then
            ' we do not support form font fix on Windows 98, Millennium Edition, NT 4.0, 
            ' 2000 and probably on others under NT (version less than 4), for example Windows NT 3.51
            s_bWindowsSupportFontFix = False
            Return
        End If
        ' Major version 6 and above use the message box font and version 5 uses the dialog
        ' font; below 5 the fix stays off.
        If (Environment.OSVersion.Version.Major < 5) Then
            s_bWindowsSupportFontFix = False
        ElseIf (Environment.OSVersion.Version.Major >= 6) Then
            s_bWindowsSupportFontFix = True
            s_dialogFont = System.Drawing.SystemFonts.MessageBoxFont
        Else
            s_bWindowsSupportFontFix = True
            s_dialogFont = System.Drawing.SystemFonts.DialogFont
        End If
    End Sub

    ''' <summary>
    ''' Converts fonts of form controls with font family Microsoft Sans Serif and Tahoma to form font from system font family
    ''' </summary>
    ''' <param name="ctrl">Control in the form.</param>
    ''' <remarks>
    ''' If the form uses Microsoft Sans Serif font and use SetAutoScaleMode(Windows.Forms.AutoScaleMode.Font) after call this function 
    ''' form will grow, but the control will leave the same then will fall out of the form.
    ''' </remarks>
    Public Shared Sub FixFont(ByVal ctrl As Windows.Forms.Control)
        Dim freeFont As Font
        If Not s_bWindowsSupportFontFix Then
            Return
        End If
        ' Only controls in one of the listed families are changed, but children are visited in
        ' every case.
        If FormFontAndScaleFixer.s_fontsForChange.IndexOf(ctrl.Font.Name) > -1 Then
            Dim sizeIsEight As Boolean = True
            Dim styleIsRegular As Boolean = True
            ' True only for sizes strictly between 8 and 9, e.g. the 8.25pt designer default;
            ' exactly 8 or 9 counts as a custom size.
            If ctrl.Font.Size <= 8.0F OrElse ctrl.Font.Size >= 9.0F Then
                sizeIsEight = False
            End If
            If ctrl.Font.Italic OrElse ctrl.Font.Strikeout OrElse ctrl.Font.Underline OrElse ctrl.Font.Bold Then
                styleIsRegular = False
            End If
            If sizeIsEight AndAlso styleIsRegular Then
                ' Default-looking fonts take the shared system font object as it is, including
                ' its size.
                ctrl.Font = FormFontAndScaleFixer.s_dialogFont
            Else
                Dim style As FontStyle = FontStyle.Regular
                If Not styleIsRegular Then
                    If ctrl.Font.Italic Then
                        style = style Or FontStyle.Italic
                    End If
                    If ctrl.Font.Strikeout Then
                        style = style Or FontStyle.Strikeout
                    End If
                    If ctrl.Font.Underline Then
                        style = style Or FontStyle.Underline
                    End If
                    If ctrl.Font.Bold Then
                        style = style Or FontStyle.Bold
                    End If
                End If
                ' A custom size or style keeps the control's own points and style and only
                ' swaps the family, e.g. 10pt bold becomes 10pt bold in the system family.
                Dim sizeInPoints As Single = FormFontAndScaleFixer.s_dialogFont.SizeInPoints
                If Not sizeIsEight Then
                    sizeInPoints = ctrl.Font.SizeInPoints
                End If
                freeFont = New System.Drawing.Font(FormFontAndScaleFixer.s_dialogFont.Name, sizeInPoints, style, GraphicsUnit.Point)
                ctrl.Font = freeFont
            End If
        End If
        For Each control As Windows.Forms.Control In ctrl.Controls
            FormFontAndScaleFixer.FixFont(control)
        Next
    End Sub

    ''' <summary>
    ''' Sets AutoScaleMode property to DPI and changes AutoScaleDimensions to 96,96.
    ''' </summary>
    ''' <param name="ctrl">Control in the form.</param>
    Public Shared Sub FixDpiScale(ByVal ctrl As Windows.Forms.Control)
        ' Only the top container scales by DPI against a 96 DPI design base; nested containers
        ' are set to Inherit below so they follow this one instead of scaling again.
        If TypeOf ctrl Is Windows.Forms.ContainerControl Then
            Dim container As ContainerControl = CType(ctrl, ContainerControl)
            ' Mono scales at once on each of the two settings, the first against the old mode;
            ' with layout suspended it scales once, by DPI as Windows does.
            container.SuspendLayout()
            container.AutoScaleDimensions = New SizeF(96.0F, 96.0F)
            container.AutoScaleMode = Windows.Forms.AutoScaleMode.Dpi
            container.ResumeLayout(False)
        End If
        For Each control As Windows.Forms.Control In ctrl.Controls
            ' Children go through CancelFixDpiScale, not FixDpiScale, so only ctrl itself gets
            ' Dpi mode.
            FormFontAndScaleFixer.CancelFixDpiScale(control)
        Next
    End Sub

    Private Shared Sub CancelFixDpiScale(ByVal control As Windows.Forms.Control)
        If TypeOf control Is ContainerControl Then
            Dim container As ContainerControl = CType(control, ContainerControl)
            container.AutoScaleDimensions = New SizeF(96.0F, 96.0F)
            container.AutoScaleMode = Windows.Forms.AutoScaleMode.Inherit
        End If
        For Each ctrl As Windows.Forms.Control In control.Controls
            FormFontAndScaleFixer.CancelFixDpiScale(ctrl)
        Next
    End Sub
End Class
