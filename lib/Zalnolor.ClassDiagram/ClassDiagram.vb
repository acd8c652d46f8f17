Imports System.Drawing.Imaging
Imports System.Globalization
Imports System.Net
Imports System.Security.Cryptography
Imports EnvDTE

''' <summary>
''' A class diagram drawn as an image: one box a type, at the place the diagram file gives it, with
''' the type's name, kind and members. The image is saved as a PNG file and described by an HTML
''' image map.
''' </summary>
Public Class ClassDiagram
    Implements IDisposable

    ' Diagram files give places and widths in inches.
    Private Const PixelsPerInch As Single = 96
    Private Const DefaultWidth As Single = 1.5
    Private Const Margin As Integer = 10
    Private Const HeaderHeight As Integer = 36
    Private Const LineHeight As Integer = 16

    Private ReadOnly _name As String
    Private ReadOnly _boxes As New List(Of KeyValuePair(Of String, Rectangle))
    Private ReadOnly _errors As New StringBuilder
    Private _image As Bitmap

    ''' <summary>
    ''' Reads the diagram file and draws its types.
    ''' </summary>
    ''' <param name="diagramPath">The full path of the class diagram file.</param>
    ''' <param name="types">The project's types by full name.</param>
    Friend Sub New(ByVal diagramPath As String, ByVal types As Dictionary(Of String, CodeType))
        _name = getDiagramUniqueName(diagramPath)

        Dim document As New XmlDocument
        document.Load(diagramPath)

        ' Each type element (Class, Interface, Struct, Enum, Delegate, ...) has a name and a place.
        Dim kinds As New List(Of String)
        Dim members As New List(Of List(Of String))
        Dim size As New Size(2 * Margin, 2 * Margin)
        For Each element As XmlElement In document.DocumentElement.SelectNodes("*[@Name and Position]")
            Dim typeName As String = element.GetAttribute("Name")
            Dim memberNames As New List(Of String)
            Dim type As CodeType = Nothing
            If types.TryGetValue(typeName, type) Then
                For Each member As CodeElement In type.Members
                    memberNames.Add(member.Name & If(member.Kind = vsCMElement.vsCMElementFunction, "()", ""))
                Next
            Else
                _errors.AppendLine("The type " & typeName & " was not found in the project.")
            End If

            Dim position As XmlElement = element("Position")
            Dim box As New Rectangle(Margin + ToPixels(position, "X", 0), Margin + ToPixels(position, "Y", 0),
                ToPixels(position, "Width", DefaultWidth), HeaderHeight + memberNames.Count * LineHeight + 6)
            _boxes.Add(New KeyValuePair(Of String, Rectangle)(typeName, box))
            kinds.Add(element.Name)
            members.Add(memberNames)
            size = New Size(Math.Max(size.Width, box.Right + Margin), Math.Max(size.Height, box.Bottom + Margin))
        Next

        _image = New Bitmap(size.Width, size.Height)
        Using g As Graphics = Graphics.FromImage(_image)
            g.Clear(Color.White)
            For i As Integer = 0 To _boxes.Count - 1
                DrawBox(g, _boxes(i).Key, kinds(i), members(i), _boxes(i).Value)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' The problems met while drawing, one a line; empty when there were none.
    ''' </summary>
    Public ReadOnly Property ErrorText() As String
        Get
            Return _errors.ToString()
        End Get
    End Property

    ''' <summary>
    ''' Returns the name, without extension, of the image made from a diagram file: the file's name
    ''' and a hash of its full path, so that diagrams of the same name in other folders don't clash.
    ''' </summary>
    Public Shared Function getDiagramUniqueName(ByVal diagramPath As String) As String
        Dim name As String = Path.GetFileNameWithoutExtension(diagramPath.Trim())
        name = RegularExpressions.Regex.Replace(name, "[^A-Za-z0-9_-]", "_")
        Using md5 As MD5 = MD5.Create()
            Dim hash As Byte() = md5.ComputeHash(Encoding.UTF8.GetBytes(Path.GetFullPath(diagramPath.Trim()).ToLowerInvariant()))
            Return "diagram_" & name & "_" & BitConverter.ToString(hash, 0, 4).Replace("-", "").ToLowerInvariant()
        End Using
    End Function

    ''' <summary>
    ''' Saves the diagram as a PNG file, named by getDiagramUniqueName, in the given folder.
    ''' </summary>
    Public Sub ExportAsPng(ByVal folder As String)
        Directory.CreateDirectory(folder)
        ' Saved through a stream: GDI+ opens a named file itself, past the runtime's path mapping.
        Using stream As FileStream = File.Create(Path.Combine(folder, _name & ".png"))
            _image.Save(stream, ImageFormat.Png)
        End Using
    End Sub

    ''' <summary>
    ''' Returns the HTML that shows the PNG file with an image map: one area a type box, titled with
    ''' the type's full name.
    ''' </summary>
    Public Function ExportAsHtml() As String
        Dim html As New StringBuilder
        html.AppendLine("<img src=""" & _name & ".png"" usemap=""#" & _name & """ alt="""" style=""border:0"" />")
        html.AppendLine("<map name=""" & _name & """>")
        For Each box As KeyValuePair(Of String, Rectangle) In _boxes
            Dim title As String = WebUtility.HtmlEncode(box.Key)
            html.AppendLine(String.Format(CultureInfo.InvariantCulture, "<area shape=""rect"" coords=""{0},{1},{2},{3}"" alt=""{4}"" title=""{4}"" />",
                box.Value.Left, box.Value.Top, box.Value.Right, box.Value.Bottom, title))
        Next
        html.AppendLine("</map>")
        Return html.ToString()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If _image IsNot Nothing Then _image.Dispose()
        _image = Nothing
    End Sub

    Private Shared Function ToPixels(ByVal position As XmlElement, ByVal attribute As String, ByVal defaultInches As Single) As Integer
        Dim inches As Single = defaultInches
        If position.HasAttribute(attribute) Then inches = Single.Parse(position.GetAttribute(attribute), CultureInfo.InvariantCulture)
        Return CInt(inches * PixelsPerInch)
    End Function

    ''' <summary>
    ''' Draws a type's box: a header with the short name and the kind, then a line a member.
    ''' </summary>
    Private Shared Sub DrawBox(ByVal g As Graphics, ByVal typeName As String, ByVal kind As String, ByVal members As List(Of String), ByVal box As Rectangle)
        Dim shortName As String = typeName.Substring(typeName.LastIndexOf("."c) + 1)
        Using font As New Font(FontFamily.GenericSansSerif, 8.25F), boldFont As New Font(font, FontStyle.Bold), italicFont As New Font(font, FontStyle.Italic),
            format As New StringFormat(StringFormatFlags.NoWrap)
            format.Trimming = StringTrimming.EllipsisCharacter
            Using headerBrush As New SolidBrush(Color.FromArgb(221, 230, 247))
                g.FillRectangle(headerBrush, box.Left, box.Top, box.Width, HeaderHeight)
            End Using
            format.Alignment = StringAlignment.Center
            g.DrawString(shortName, boldFont, Brushes.Black, New RectangleF(box.Left, box.Top + 3, box.Width, LineHeight), format)
            g.DrawString(kind, italicFont, Brushes.DimGray, New RectangleF(box.Left, box.Top + 3 + LineHeight, box.Width, LineHeight), format)
            format.Alignment = StringAlignment.Near
            For i As Integer = 0 To members.Count - 1
                g.DrawString(members(i), font, Brushes.Black, New RectangleF(box.Left + 6, box.Top + HeaderHeight + 3 + i * LineHeight, box.Width - 8, LineHeight), format)
            Next
            g.DrawLine(Pens.DimGray, box.Left, box.Top + HeaderHeight, box.Right, box.Top + HeaderHeight)
            g.DrawRectangle(Pens.DimGray, box)
        End Using
    End Sub

End Class
