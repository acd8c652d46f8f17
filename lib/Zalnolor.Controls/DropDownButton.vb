''' <summary>
''' A small button that shows a drop-down arrow in place of its text. The owner opens its menu in
''' the Click handler; the text serves as the button's accessible name.
''' </summary>
Public Class DropDownButton
    Inherits Button

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim state As ButtonState = ButtonState.Flat
        If Not Enabled Then state = ButtonState.Inactive
        ControlPaint.DrawComboButton(e.Graphics, ClientRectangle, state)
    End Sub

End Class
