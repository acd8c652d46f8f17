''' <summary>Shows the add-in's product name, version and registration state.</summary>
Friend Class About

    ''' <summary>
    ''' The font and DPI fixes run after InitializeComponent, so they act on the controls it has
    ''' just created.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        FormFontAndScaleFixer.FixFont(Me)
        FormFontAndScaleFixer.FixDpiScale(Me)
    End Sub

    Private Sub About_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A failure at any step, such as a missing product attribute, stops the rest and leaves
        ' the later labels with their designer text.
        Try
            Dim addIn As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
            Dim product As Reflection.AssemblyProductAttribute = _
                CType(Attribute.GetCustomAttribute(addIn, GetType(Reflection.AssemblyProductAttribute)), Reflection.AssemblyProductAttribute)
            LabelProduct.Text = product.Product
            LabelVersion.Text = "Version " & addIn.GetName().Version.ToString()
            ' EditorBusyState.IsRegistered returns False, so this branch shows "Unregistered
            ' copy".
            If EditorBusyState.IsRegistered() Then
                LabelLicense.Text = "Registered copy"
            Else
                LabelLicense.Text = "Unregistered copy"
            End If
        Catch
        End Try
    End Sub

End Class
