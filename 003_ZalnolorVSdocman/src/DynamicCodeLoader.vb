''' <summary>
''' Compiles Visual Basic source stored as an embedded resource into an in-memory assembly and calls
''' static methods in it by reflection. CallFullVersionMethod loads resource a01 under the key in
''' DynamicCodeName, decrypting it first when the password from RegistryStorage has characters, and
''' then invokes the named method. Compiled assemblies are kept in the shared _assemblies
''' dictionary, so each key is compiled once. Compile errors and errors raised during invocation
''' yield Nothing rather than an exception.
''' </summary>
Friend Class DynamicCodeLoader
    Private Const DynamicCodeName As String = "Zalnolor.VSdocman.FullVersion.DynamicCode"
    ''' <summary>
    ''' Filled only by CompileAssembly, and only after a compile that reports no errors.
    ''' </summary>
    Private Shared _assemblies As New Dictionary(Of String, System.Reflection.Assembly)

    Private Shared Function CompileAssembly(ByVal key As String, ByVal source As String) As System.Reflection.Assembly

        ' A cached assembly for the key skips compilation entirely.
        Dim compiled As System.Reflection.Assembly = GetCachedAssembly(key)

        If compiled Is Nothing Then

            Dim provider As Microsoft.VisualBasic.VBCodeProvider = New Microsoft.VisualBasic.VBCodeProvider()
            Dim parameters As New System.CodeDom.Compiler.CompilerParameters()
            ' Apart from what the compiler adds by default, the source can use types only from
            ' these referenced assemblies.
            parameters.ReferencedAssemblies.Add("system.dll")
            parameters.ReferencedAssemblies.Add("system.xml.dll")
            parameters.ReferencedAssemblies.Add("system.data.dll")
            parameters.ReferencedAssemblies.Add("system.windows.forms.dll")
            parameters.ReferencedAssemblies.Add("system.drawing.dll")

            parameters.GenerateInMemory = True
            parameters.GenerateExecutable = False
            parameters.IncludeDebugInformation = False

            Dim results As System.CodeDom.Compiler.CompilerResults = provider.CompileAssemblyFromSource(parameters, New String() {source})

            ' The Errors collection also holds warnings, so any diagnostic returns Nothing without
            ' caching, and the next call compiles again.
            If results.Errors.Count > 0 Then Return Nothing
            compiled = results.CompiledAssembly
            _assemblies.Add(key, compiled)
            Return compiled
        Else
            Return compiled
        End If

    End Function

    Private Shared Function LoadEncryptedAssembly(ByVal key As String, ByVal resourceName As String, ByVal password As String) As System.Reflection.Assembly

        Dim data() As Byte = ReadResource(resourceName)

        ' The bytes are decrypted only when the password has characters; decrypted or not, they
        ' are read as UTF-8 source text.
        If password.Length > 0 Then data = DesCrypto.Decrypt(data, password)
        Dim source As String = System.Text.Encoding.UTF8.GetString(data)
        Return CompileAssembly(key, source)

    End Function

    Private Shared Function LoadAssembly(ByVal key As String, ByVal resourceName As String) As System.Reflection.Assembly

        Dim password As String = RegistryStorage.GetEmptyString()
        Return LoadEncryptedAssembly(key, resourceName, password)

    End Function

    Private Shared Function ReadResource(ByVal resourceName As String) As Byte()

        Dim executing As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        ' The resource name is prefixed with this class's namespace, so namespace N and name a01
        ' give "N.a01".
        Dim manifestResourceStream As System.IO.Stream = executing.GetManifestResourceStream(GetType(DynamicCodeLoader).Namespace & "." & resourceName)
        Dim data() As Byte = New Byte(CInt(manifestResourceStream.Length) - 1) {}
        manifestResourceStream.Read(data, 0, CInt(manifestResourceStream.Length))
        manifestResourceStream.Close()
        Return data

    End Function

    Private Shared Function InvokeMethod(ByVal key As String, ByVal methodName As String, ByVal args() As Object) As Object

        Return InvokeStaticMethod(GetCachedAssembly(key), methodName, args)

    End Function

    Private Shared Function InvokeStaticMethod(ByVal targetAssembly As System.Reflection.Assembly, ByVal methodName As String, ByVal args() As Object) As Object

        Try
            If targetAssembly Is Nothing Then
                Return Nothing
            End If
            ' methodName must be the full type name plus the method name: "A.B.C.M" gives type
            ' "A.B.C" and method "M".
            Dim dotIndex As Integer = methodName.LastIndexOf("."c)
            Dim typeName As String = methodName.Substring(0, dotIndex)
            Dim shortName As String = methodName.Substring(dotIndex + 1)
            Dim targetType As System.Type = targetAssembly.GetType(typeName)
            ' Both public and non-public static methods are found; an overloaded name makes
            ' GetMethod throw, and the empty Catch turns that into Nothing.
            Dim method As System.Reflection.MethodInfo = targetType.GetMethod(shortName, System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Public)
            Dim result As Object = method.Invoke(Nothing, args)
            Return result
        Catch
        End Try

    End Function


    Private Shared Function GetCachedAssembly(ByVal key As String) As System.Reflection.Assembly

        Dim cached As System.Reflection.Assembly = Nothing
        If _assemblies.TryGetValue(key, cached) Then
            Return cached
        Else
            Return Nothing
        End If

    End Function


    Friend Shared Function CallFullVersionMethod(ByVal methodName As String, ByVal args() As Object) As Object

        ' Each call reads and decrypts the resource again, and only the compilation is skipped
        ' once an assembly is cached.
        LoadAssembly(DynamicCodeName, "a01")
        ' If compilation failed, nothing was cached, so InvokeMethod receives no assembly and
        ' returns Nothing.
        Return InvokeMethod(DynamicCodeName, methodName, args)

    End Function

    Friend Shared Function GetFormattedFooter(ByVal footer As Object) As String

        Try
            Dim methodName As String = "Zalnolor.VSdocman.FullVersion.FullVersionDynamicCode.GetFormattedFooterText"
            Dim args() As Object = New Object() {footer}
            ' A Nothing result makes ToString throw, and the Catch absorbs it, so the function
            ' returns Nothing.
            Return CallFullVersionMethod(methodName, args).ToString()
        Catch
        End Try

    End Function

End Class
