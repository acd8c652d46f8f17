' Turns a C# expression into its runtime value without running it. The constructor prepares
' compiler settings and a source template. EvaluateExpression puts the expression into that
' template as the argument of an attribute, compiles it in memory with CSharpCodeProvider, and
' reads the constant back from the attribute's metadata. A compile error, or a generated type or
' method that cannot be found, gives Nothing. VariableElement2 keeps one shared instance, so every
' variable element uses the same provider, parameters and template.
Imports System.Reflection
Imports System.CodeDom.Compiler
Imports Microsoft.CSharp


Partial Friend Class VariableElement2
  ''' <summary>
  ''' Shared by all VariableElement2 instances. Its fields are written only in the CodeEvaluator
  ''' constructor, so every EvaluateExpression call reuses the same settings.
  ''' </summary>
  Private Shared s_CodeEvaler As New CodeEvaluator
End Class

Friend Class CodeEvaluator

  Private csharpCodeProvider As New CSharpCodeProvider()
  Private compilerParameters As New CompilerParameters()
  Private template As String

  Public Sub New()
    compilerParameters.ReferencedAssemblies.Add("system.dll")
    compilerParameters.ReferencedAssemblies.Add("system.xml.dll")
    compilerParameters.ReferencedAssemblies.Add("system.data.dll")
    compilerParameters.ReferencedAssemblies.Add("system.windows.forms.dll")
    compilerParameters.ReferencedAssemblies.Add("system.drawing.dll")
    ' The code is built as a class library with no entry point. GenerateInMemory makes
    ' CompiledAssembly available as an already loaded assembly.
    compilerParameters.CompilerOptions = "/t:library"
    compilerParameters.GenerateInMemory = True
    ' We are putting each string expression we evaluate
    ' in the body of a CS class we build as follows.
    ' Hence each string expression must be able to compile
    ' as the constant attribute argument on the EvalCode method
    Dim sb As New System.Text.StringBuilder("")
    sb.Append("using System;" & vbLf)
    sb.Append("using System.Xml;" & vbLf)
    sb.Append("using System.Data;" & vbLf)
    sb.Append("using System.Data.SqlClient;" & vbLf)
    sb.Append("using System.Windows.Forms;" & vbLf)
    sb.Append("using System.Drawing;" & vbLf)

    ' Braces are doubled because the template later goes through String.Format. {0} on the
    ' attribute line is the only placeholder, and a single unescaped brace would make that format
    ' call throw.
    sb.Append("namespace CSCodeEvaler{{ " & vbLf)
    sb.Append("public class CSCodeEvalerValue : Attribute {{ public CSCodeEvalerValue(object value) {{ }} }} " & vbLf)
    sb.Append("public class CSCodeEvaler{{ " & vbLf)
    sb.Append("[CSCodeEvalerValue({0})]" & vbLf)
    sb.Append("public static void EvalCode(){{" & vbLf)
    sb.Append("}} " & vbLf)
    sb.Append("}} " & vbLf)
    sb.Append("}}" & vbLf)

    template = sb.ToString
  End Sub

  Public Function EvaluateExpression(ByVal expression As String) As Object

    ' Each call compiles and loads a new assembly. Example: 2 * 8 becomes [CSCodeEvalerValue(2 *
    ' 8)], which C# folds to the constant 16. A non-constant such as DateTime.Now fails to compile
    ' and gives Nothing.
    Dim cr As CompilerResults = csharpCodeProvider.CompileAssemblyFromSource(compilerParameters, String.Format(template, expression))
    If cr.Errors.Count > 0 Then
      ' Error compiling this code
      Return Nothing
    End If

    Dim compiledAssembly As [Assembly] = cr.CompiledAssembly
    Dim instanceType As Type = compiledAssembly.GetType("CSCodeEvaler.CSCodeEvaler")
    If instanceType Is Nothing Then Return Nothing
    Dim mi As MethodInfo = instanceType.GetMethod("EvalCode")
    If mi Is Nothing Then Return Nothing

    ' The value is read from the attribute metadata; no compiled code is run.
    For Each attrData As CustomAttributeData In CustomAttributeData.GetCustomAttributes(mi)
      If attrData.AttributeType.FullName = "CSCodeEvaler.CSCodeEvalerValue" AndAlso attrData.ConstructorArguments.Count = 1 Then
        Dim arg As CustomAttributeTypedArgument = attrData.ConstructorArguments(0)
        Dim result As Object = arg.Value
        ' Metadata stores an enum constant as its underlying integer. Enum.ToObject restores the
        ' enum type, so a later ToString gives the member name rather than the number.
        If result IsNot Nothing AndAlso arg.ArgumentType IsNot Nothing AndAlso arg.ArgumentType.IsEnum Then
          result = [Enum].ToObject(arg.ArgumentType, result)
        End If
        Return result
      End If
    Next
    Return Nothing

  End Function

End Class
