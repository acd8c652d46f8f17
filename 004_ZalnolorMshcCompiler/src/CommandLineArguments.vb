Option Strict On
Option Explicit On

''' <summary>
''' Parses the whole command line once, in the constructor; the properties only expose the
''' results.
''' </summary>
Friend Class CommandLineArguments

   'Holds original command line arguments.
   Private original_args As String()

   'If no parameters specified, this is set to True.
   Private m_noArguments As Boolean = True
   Friend ReadOnly Property noArguments() As Boolean
      Get
         Return m_noArguments
      End Get
   End Property

   'True for /? parameter presence.
   Private m_help As Boolean = False
   Friend ReadOnly Property help() As Boolean
      Get
         Return m_help
      End Get
   End Property

   'Contains path to MSHC file from command line.
   Private m_mshcPath As String = ""
   Friend ReadOnly Property MshcPath() As String
      Get
         Return m_mshcPath
      End Get
   End Property

   'Contains path to file which contains list of files to be used for creating
   'the MSHC file.
   Private m_FileList As String
   Friend ReadOnly Property FileList() As String
      Get
         Return m_FileList
      End Get
   End Property

   'Contains path to base directory.
   Private m_baseDirectory As String = ""
   Friend ReadOnly Property baseDirectory() As String
      Get
         Return m_baseDirectory
      End Get
   End Property

   Public Sub New(ByVal args As String())
      ' With no arguments original_args stays Nothing and every property keeps its initial
      ' value.
      If args.Length = 0 Then
         m_noArguments = True
         Return
      End If

      m_noArguments = False

      'Keep the original command line arguments. This copy is used for
      'later checking of the parameter presence.
      original_args = args

      'Case-ignoring check for parameter presence; found parameters and their
      'values are marked in the working copy.
      Dim tmp_args() As String = CType(args.Clone, String())
      ' Each call prefixes the matched name and its value with " * " in tmp_args, so a value
      ' that was already taken is never used as the MSHC path below.
      m_baseDirectory = getArgValue(tmp_args, "/baseDirectory", True)
      m_FileList = getArgValue(tmp_args, "/fileList", True)
      ' /? takes no value, so getArgValue returns "yes" when it is present and "" when it is
      ' absent.
      m_help = getArgValue(tmp_args, "/?", False).Length > 0

      'MSHC file to be created with very last command line parameter.
      If tmp_args.Length > 0 Then
         Dim lastArg As String = tmp_args(tmp_args.Length - 1)
         ' For example, "/fileList list.txt out.mshc" gives out.mshc, but with "/fileList
         ' list.txt" the last argument is marked and MshcPath stays empty.
         If Not lastArg.StartsWith(" * ") Then m_mshcPath = lastArg
      End If
   End Sub

   '/// <summary>Gets value of given parameter.</summary>
   '/// <param name="args">Array of command line parameters. 
   '/// For already checked parameters ' * ' is added to the beginning,
   '/// ie after check of '/baseDirectory "D:\"' the array is: 
   '/// {" * /baseDirectory", " * D:\"}</param>
   '/// <param name="argName">Parameter name (with prefix, ie. '/fileList')</param>
   '/// <param name="requiresValue">If true, the parameter must have non-empty
   '/// value (ie. "/fileList list.txt")</param>
   '/// <remarks>Array args contains two values for already checked parameter 
   '/// with value. First value has prefix ' * ' and contains parameter name, 
   '/// for example: " * /baseDirectory". Second value is the parameter value
   '/// with the same prefix, for example: " * D:\".</remarks>
   Private Function getArgValue(ByVal args() As String, ByVal argName As String, _
                                ByVal requiresValue As Boolean) As String

      Dim value As String = ""
      ' Matching ignores case, so "/FILELIST" matches "/fileList".
      argName = argName.ToLower()
      For i As Integer = 0 To args.Length - 1
         If args(i).ToLower() = argName Then 'if argument found
            ' Only the first occurrence is handled. The marking changes the caller's array,
            ' which is why callers pass a clone.
            args(i) = " * " + args(i)
            If requiresValue Then 'if argument should have value
               ' If a parameter that needs a value is the last argument, "" is returned, the
               ' same as when it is absent.
               If i < args.Length - 1 Then 'if argument value exists
                  value = args(i + 1)
                  args(i + 1) = " * " + args(i + 1)
               End If
            Else 'if it has no value, set dummy non-empty value
               value = "yes"
            End If
            Return value
         End If
      Next

      Return value
   End Function

   '/// <summary>Check parameter existence.</summary>
   Friend Function argumentExists(ByVal argName As String) As Boolean
      ' A fresh clone on every call leaves original_args unmarked, so repeated checks give the
      ' same answer.
      Dim tmp_args() As String = CType(original_args.Clone, String())
      Return getArgValue(tmp_args, argName, False).Length > 0
   End Function
End Class
