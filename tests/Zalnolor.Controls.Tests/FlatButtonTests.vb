Imports System.Drawing
Imports Zalnolor.Controls

Public Class FlatButtonTests

   <Fact>
   Public Sub ACaptionShowsOnAButtonAsLowAsTheMainWindowsOnes()
      ' The main window's Reset, Import and Export buttons are 45 by 19 pixels.
      Using button As New FlatButton(), face As New Bitmap(45, 19)
         ' The button gets the bitmap's size so DrawToBitmap paints its whole face into the 45 by
         ' 19 image.
         button.Size = face.Size
         button.BackColor = Color.White
         button.ForeColor = Color.Black
         button.Text = "Export"
         button.DrawToBitmap(face, New Rectangle(Point.Empty, face.Size))
         Dim dark As Integer = 0
         ' The two-pixel margin leaves the border out; of the pixels inside, more than 20 with
         ' brightness below 0.5 mean the black caption was drawn on the white face.
         For x As Integer = 2 To face.Width - 3
            For y As Integer = 2 To face.Height - 3
               If face.GetPixel(x, y).GetBrightness() < 0.5 Then dark += 1
            Next
         Next
         Assert.True(dark > 20, "caption pixels: " & dark)
      End Using
   End Sub

End Class
