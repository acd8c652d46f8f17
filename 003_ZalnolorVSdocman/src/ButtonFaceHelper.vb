Imports Microsoft.VisualBasic.Compatibility.VB6

''' <summary>
''' Puts images on command bar buttons and window tabs. Button faces go through the system
''' clipboard, which is backed up and restored around each paste.
''' </summary>
Friend Class ButtonFaceHelper

    ''' <summary>
    ''' System clipboard format id for bitmap face.
    ''' </summary>
    Private Shared bitmapFace As String = String.Empty

    ''' <summary>
    ''' System clipboard format id for bitmap mask.
    ''' </summary>
    Private Shared bitmapMask As String = String.Empty

    ''' <summary>
    ''' Stores a copy of the clipboard data while a button face is pasted.
    ''' It is restored afterwards.
    ''' </summary>
    Private Shared storedData As DataObject = Nothing

    ''' <summary>
    ''' Convert bitmap to the memory stream - used to save bitmap 
    ''' to the System clipboard in special format.
    ''' </summary>
    Private Shared Function ConvertToStream(ByVal bitmap As Bitmap) As IO.MemoryStream

        Dim destStream As New IO.MemoryStream
        ' On any failure the Catch falls through and the function returns Nothing.
        Try
            bitmap.Save(destStream, System.Drawing.Imaging.ImageFormat.Bmp)

            ' 14 = bitmap header (ASC code 424D followed by file size)
            Dim srcBuffer As Byte() = destStream.GetBuffer
            ' Drops the 14-byte BMP file header, so the stream starts at the bitmap info header.
            ' For a 1078-byte BMP, copying starts at offset 14.
            Dim destBuffer As Byte() = New Byte(CInt(destStream.Length) - 14) {}

            ' GetBuffer may be longer than the data written, so Length, not the buffer size,
            ' bounds the copy.
            Array.Copy(srcBuffer, srcBuffer.GetLowerBound(0) + 14, destBuffer, destBuffer.GetLowerBound(0), CInt(destStream.Length) - 14)
            destStream = New IO.MemoryStream(destBuffer)

            Return destStream
        Catch : End Try
    End Function

    ''' <summary>
    ''' Sets image data into toolbar button
    ''' </summary>
    ''' <param name="bitmapPath">Bitmap path file</param>
    ''' <param name="maskPath">Mask path file</param>
    ''' <param name="button">Toolbar button</param>
    Friend Shared Sub SetButtonImageFromFiles(ByVal bitmapPath As String, ByVal maskPath As String, ByVal button As Microsoft.VisualStudio.CommandBars.CommandBarButton)
        Dim bitmap As Drawing.Bitmap
        Dim mask As Drawing.Bitmap
        Try
            bitmap = New Bitmap(bitmapPath)
            mask = New Bitmap(maskPath)
            PasteButtonImage(bitmap, mask, button)
        Catch : Finally
            ' If a bitmap failed to load it is Nothing. The inner Try absorbs the resulting
            ' exception from Dispose.
            Try
                bitmap.Dispose()
                mask.Dispose()
            Catch : End Try
        End Try
    End Sub

    ''' <summary>
    ''' Sets image data into toolbar button. 
    ''' </summary>
    ''' <param name="assemblyPath">Assembly path</param>
    ''' <param name="bitmapResourceName">Bitmap resource name</param>
    ''' <param name="maskResourceName">Mask resource name</param>
    ''' <param name="button">Toolbar button</param>
    ''' <remarks>Wrong assembly path or wrong resource name causes exception and button image is not set.</remarks>
    Friend Shared Sub SetButtonImageFromResources(ByVal assemblyPath As String, _
        ByVal bitmapResourceName As String, ByVal maskResourceName As String, _
        ByVal button As Microsoft.VisualStudio.CommandBars.CommandBarButton)
        Dim res As Resources.ResourceManager
        Dim bitmap As Bitmap
        Dim mask As Bitmap
        Try
            res = New Resources.ResourceManager(assemblyPath, Reflection.Assembly.GetExecutingAssembly)
            bitmap = CType(res.GetObject(bitmapResourceName), Drawing.Bitmap)
            mask = CType(res.GetObject(maskResourceName), Drawing.Bitmap)

            ' The face gets the masked-out pixels in the shell background color. The mask is
            ' applied separately below.
            Dim transparentBitmap As Drawing.Bitmap = ConvertToTransparent2008Style(bitmap, mask)

            CType(button, Microsoft.VisualStudio.CommandBars._CommandBarButton).Picture = _
                CType(Support.ImageToIPictureDisp(transparentBitmap), stdole.StdPicture)

            ' Separate Try, so a failure setting the mask keeps the picture already set.
            Try
                CType(button, Microsoft.VisualStudio.CommandBars._CommandBarButton).Mask = _
                    CType(Support.ImageToIPictureDisp(mask), stdole.StdPicture)
            Catch : End Try
            transparentBitmap.Dispose()

        Catch : Finally
            Try
                bitmap.Dispose()
                mask.Dispose()
            Catch : End Try
        End Try

    End Sub

    ''' <summary>
    ''' Sets button image
    ''' </summary>
    ''' <param name="bitmap">Bitmap</param>
    ''' <param name="mask">Mask</param>
    ''' <param name="button">Button</param>
    ''' <remarks>This method doesn't work on Windows 7 x86, it is necessary to set not only transparent background,
    ''' but also original button face (It's question why it doesn't work too). It is necessary to set image
    ''' to the original button BEFORE the method is called.</remarks>
    Friend Shared Sub PasteButtonImage(ByVal bitmap As Bitmap, ByVal mask As Bitmap, ByVal button As Microsoft.VisualStudio.CommandBars.CommandBarButton)
        'Create DataObject with image for system clipboard
        Dim data As New DataObject

        'Create memory stream for transparent image
        Dim maskStream As New IO.MemoryStream
        Dim bmpStream As New IO.MemoryStream

        Try
            ' Both streams are needed only for the two toolbar formats added below.
            bmpStream = ConvertToStream(bitmap)
            maskStream = ConvertToStream(mask)

            'NOTE: when "Copy Face" is used to system clipboard and then "Paste Face" is
            'used to toolbar button, then the button background is transparent. If "Paste"
            'is used to system clipboard then transparent image is also pasted, but with
            'background image.

            'Get toolbar clipboard format IDs - bitmapFace and bitmapMask are updated inside function call.
            SaveDefaultFormats(button, bitmap)

            data.SetData(DataFormats.Dib, bitmap) 'Transparent image - with white background (used for buttons in old IDEs, below Windows 7)

            ' bitmapFace and bitmapMask must already hold format names, so SaveDefaultFormats has
            ' to run before these SetData calls.
            data.SetData(bitmapFace, bmpStream) ' Image with green background - used for main part of button in Windows 7.
            data.SetData(bitmapMask, maskStream) 'Black-white mask - used for shape of button in Windows 7.

            'Save formats which are now in the system clipboard
            BackupClipboard()

            'Set system clipboard to transparent image
            SetClipboardWithRetry(data)

            'Paste transparent image from system clipboard to toolbar button and preserve its transparency
            CType(button, Microsoft.VisualStudio.CommandBars._CommandBarButton).PasteFace()

            'Restore original data to system clipboard and clear backup clipboard formats
            RestoreClipboard()
        Catch : Finally
            RestoreClipboard()
        End Try
    End Sub

    ''' <summary>
    ''' Finds the clipboard formats which toolbar buttons use for their face and mask. 
    ''' </summary>
    ''' <param name="button">Toolbar button</param>
    ''' <remarks>If it is not done then images are not saved to Visual Studio settings and cause exception when Visual Studio is launched.</remarks>
    Private Shared Sub SaveDefaultFormats(ByVal button As Microsoft.VisualStudio.CommandBars.CommandBarButton, ByVal bitmap As Bitmap)
        Try
            ' The format names are looked up once per process. After the first call both are
            ' non-empty and later calls return here.
            If bitmapFace.Length <> 0 And bitmapMask.Length <> 0 Then Exit Sub

            ' Fallback names, kept if no matching stream format is found on the clipboard.
            bitmapFace = "Toolbar Button Face"
            bitmapMask = "Toolbar Button Mask"
            ' This backup is restored below, also on failure, before PasteButtonImage takes its own backup.
            ' storedData holds only one backup, so the two must not overlap.
            BackupClipboard()

            ''If PasteFace is not done then it is not possible to get image formats which VS uses:
            Try
                ' The button must already have a pasted face, or CopyFace below does not produce
                ' the formats Visual Studio uses.
                Dim data As New DataObject
                data.SetData(DataFormats.Dib, bitmap)
                SetClipboardWithRetry(data)
                CType(button, Microsoft.VisualStudio.CommandBars._CommandBarButton).PasteFace()
            Catch : End Try

            ''CopyFace sets image formats which are used to save button to VS settings
            CType(button, Microsoft.VisualStudio.CommandBars._CommandBarButton).CopyFace()
            ' The copied face must be read before RestoreClipboard puts the user's data back.
            Dim backupData As IDataObject = GetClipboardWithRetry()
            RestoreClipboard()

            Dim format As String
            For Each format In backupData.GetFormats
                Dim f As String = format
                Select Case f
                    Case DataFormats.Dib, DataFormats.Palette, DataFormats.Bitmap
                        'Ignore formats for which the image is to big and app has incorrect behaviour
                    Case Else
                        Try
                            ' Formats whose data is not a MemoryStream fail the cast and are
                            ' skipped by the inner Catch.
                            Dim stream As IO.MemoryStream = CType(backupData.GetData(format), IO.MemoryStream)
                            Dim b() As Byte = stream.ToArray
                            ' A first byte of 40 is the size of a bitmap info header. Byte 14 is
                            ' the low byte of its bit count: 1 bit per pixel marks the mask, any
                            ' other depth the face.
                            If b(0) = System.Byte.Parse("40") Then
                                If b(14) = System.Byte.Parse("1") Then
                                    bitmapMask = format
                                Else
                                    bitmapFace = format
                                End If
                            End If
                        Catch : End Try
                End Select
            Next
        Catch
            RestoreClipboard()
        End Try
    End Sub

    ''' <summary>
    ''' Set transparent background to an image, it may be used even if the background is not white.
    ''' </summary>
    Private Shared Function ConvertToTransparent2008Style(ByVal bitmapOrig As Bitmap, ByVal mask As Bitmap) As Bitmap
        ' mask must be at least as large as bitmapOrig, or GetPixel throws.
        Dim res As New Bitmap(bitmapOrig.Width, bitmapOrig.Height, Imaging.PixelFormat.Format24bppRgb)
        Dim backColorOnShell2008 As Color = Color.FromArgb(0, 254, 0)
        Dim transparent As Color = Color.FromArgb(0, 255, 0)

        For i As Integer = 0 To res.Width - 1
            For j As Integer = 0 To res.Height - 1
                Dim mc As Color = mask.GetPixel(i, j)
                ' Only exact opaque white in the mask counts as background.
                If mc.ToArgb = Color.FromArgb(255, 255, 255).ToArgb Then
                    res.SetPixel(i, j, backColorOnShell2008)
                Else
                    Dim c As Color = bitmapOrig.GetPixel(i, j)
                    ' A visible pixel that already equals the background color is changed to
                    ' (0,255,0), so it stays distinct from masked-out pixels.
                    If c.ToArgb = backColorOnShell2008.ToArgb Then
                        c = transparent
                    End If
                    res.SetPixel(i, j, c)
                End If
            Next
        Next

        Return res
    End Function

    ''' <summary>
    ''' Set transparent background to an image.
    ''' </summary>
    Private Shared Function ConvertToTransparent(ByVal bitmapOrig As Bitmap, ByVal mask As Bitmap) As Bitmap
        ' Format24bppRgb keeps no alpha, so Color.Transparent is stored as its RGB part, white.
        Dim res As New Bitmap(bitmapOrig.Width, bitmapOrig.Height, Imaging.PixelFormat.Format24bppRgb)
        Dim transparent As Color = Color.Transparent

        For i As Integer = 0 To res.Width - 1
            For j As Integer = 0 To res.Height - 1
                Dim mc As Color = mask.GetPixel(i, j)
                If mc.ToArgb <> Color.FromArgb(255, 255, 255).ToArgb Then
                    Dim c As Color = bitmapOrig.GetPixel(i, j)
                    res.SetPixel(i, j, c)
                Else
                    res.SetPixel(i, j, transparent)
                End If
            Next
        Next

        Return res
    End Function

    ''' <summary>
    ''' Gets bitmap with transparent background.
    ''' </summary>
    Friend Shared Function LoadTransparentBitmap(ByVal assemblyPath As String, _
        ByVal bitmapResourceName As String, ByVal maskResourceName As String) As Bitmap

        Dim bitmap As Bitmap
        Dim mask As Bitmap
        Dim res As Bitmap
        Try
            ' The returned bitmap belongs to the caller. Finally disposes only the two source
            ' bitmaps. On failure the function returns Nothing.
            Dim resourceManager As New Resources.ResourceManager(assemblyPath, Reflection.Assembly.GetExecutingAssembly)
            bitmap = CType(resourceManager.GetObject(bitmapResourceName), Drawing.Bitmap)
            mask = CType(resourceManager.GetObject(maskResourceName), Drawing.Bitmap)

            res = ConvertToTransparent(bitmap, mask)

            Return res
        Catch : Finally
            Try
                bitmap.Dispose()
                mask.Dispose()
            Catch : End Try
        End Try

    End Function

    ''' <summary>
    ''' Sets the tab picture of a window. 
    ''' </summary>
    ''' <param name="assemblyPath">Assembly path</param>
    ''' <param name="bitmapResourceName">Bitmap resource name</param>
    ''' <param name="maskResourceName">Mask resource name</param>
    ''' <param name="window">Window to set tab picture.</param>
    ''' <remarks>Wrong assembly path or wrong resource name causes exception and tab picture is not set.</remarks>
    Friend Shared Sub SetTabPictureFromResources(ByVal assemblyPath As String, _
        ByVal bitmapResourceName As String, ByVal maskResourceName As String, _
        ByVal window As EnvDTE.Window)

        Dim res As Resources.ResourceManager
        Dim bitmap As Bitmap
        Dim mask As Bitmap
        Try
            res = New Resources.ResourceManager(assemblyPath, Reflection.Assembly.GetExecutingAssembly)
            bitmap = CType(res.GetObject(bitmapResourceName), Drawing.Bitmap)
            mask = CType(res.GetObject(maskResourceName), Drawing.Bitmap)

            Dim transparentBitmap As Drawing.Bitmap = ConvertToTransparent(bitmap, mask)
            Dim hBmp As IntPtr = transparentBitmap.GetHbitmap()

            Try
                ' SetTabPicture takes an Object. If the IntPtr handle is rejected, the same handle
                ' is passed as an Int32.
                window.SetTabPicture(hBmp)
            Catch
                window.SetTabPicture(hBmp.ToInt32)
            Finally
                transparentBitmap.Dispose()
            End Try

        Catch : Finally
            Try
                bitmap.Dispose()
                mask.Dispose()
            Catch : End Try
        End Try

    End Sub

    ''' <summary>
    ''' Saves data to system clipboard. Tries 10 times before it fails.
    ''' </summary>
    ''' <param name="data">Data to place on the clipboard.</param>
    ''' <param name="copy">
    ''' This parameter is passed to the SetDataObject method.
    ''' If True, the Clipboard continues to return the data even after 
    ''' the calling application closes. If the data is too large, 
    ''' this process could impact the performance of the system.
    ''' </param>
    ''' <remarks>
    ''' Throws a System.Runtime.InteropServices.ExternalException
    ''' if the operation was not successful after several retries.
    ''' It typically occurs when the Clipboard is busy.
    ''' </remarks>
    Friend Shared Sub SetClipboardWithRetry(ByVal data As Object, Optional ByVal copy As Boolean = False)
        ' 10 tries with a 100 ms sleep after each failure, so about 1 second of waiting before the
        ' ExternalException.
        For curOuterLoop As Integer = 1 To 10
            Try
                Clipboard.SetDataObject(data, copy)
                Exit Sub
            Catch
                System.Threading.Thread.Sleep(100)
            End Try
        Next
        Throw New Runtime.InteropServices.ExternalException("Data could not be set to the Clipboard. This typically occurs when the Clipboard is being used by another process.")
    End Sub

    ''' <summary>
    ''' Retrieves the data from the system clipboard. 
    ''' Tries 10 times before it fails.
    ''' </summary>
    ''' <remarks>
    ''' Throws a System.Runtime.InteropServices.ExternalException
    ''' if the operation was not successful after several retries.
    ''' It typically occurs when the Clipboard is busy.
    ''' </remarks>
    Friend Shared Function GetClipboardWithRetry() As IDataObject
        ' Same retry count and delay as SetClipboardWithRetry.
        For curOuterLoop As Integer = 1 To 10
            Try
                Return Clipboard.GetDataObject
            Catch
                System.Threading.Thread.Sleep(100)
            End Try
        Next
        Throw New Runtime.InteropServices.ExternalException("Data could not be retrieved from the Clipboard. This typically occurs when the Clipboard is being used by another process.")
    End Function

    ''' <summary>
    ''' Copies the current contents of the clipboard 
    ''' to the storedData field. 
    ''' </summary>
    Friend Shared Sub BackupClipboard()

        Try
            ' Each call replaces storedData, so a second backup before a restore loses the first.
            Dim curData As IDataObject = Clipboard.GetDataObject

            'Retrieve existing clipboard data
            storedData = New DataObject

            ' Copy existing clipboard data to the new data object
            ' Currently, Enhanced metafile data cannot be set to the
            ' clipboard. If it is retrieved, sets to the clipboard will
            ' throw an exception
            Dim s As String
            For Each s In curData.GetFormats ' curData.GetFormats() does return EnhancedMetafile, can't set them
                Select Case s
                    ' Copying EnhancedMetafile data into storedData would make the later
                    ' SetDataObject in RestoreClipboard throw.
                    Case DataFormats.EnhancedMetafile
                        'Skip invalid formats
                    Case Else
                        storedData.SetData(s, curData.GetData(s))
                End Select
            Next
        Catch : End Try

    End Sub

    ''' <summary>
    ''' Restores the data in the storedData field 
    ''' to the clipboard.
    ''' </summary>
    Friend Shared Sub RestoreClipboard()
        Try
            ' copy = True keeps the restored data on the clipboard after the add-in unloads. If
            ' setting throws, storedData is kept, because the next line is skipped.
            If Not storedData Is Nothing Then Clipboard.SetDataObject(storedData, True)
            storedData = Nothing
        Catch : End Try
    End Sub

End Class
