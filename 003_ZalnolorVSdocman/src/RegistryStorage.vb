' Stores trial-evaluation data in the current user's registry under Software\SuppID\Class and
' reads it back: a start date, a usage record and a version, each as one string value. Every save
' opens Software for writing, creates both subkeys if they are absent and writes a value passed
' through EditorBusyState.EncodeValue. Every load opens the same path read-only and applies
' EditorBusyState.DecodeValue. The date and usage-record loads seed storage themselves: when the
' value is missing or unreadable, they save a fresh value based on the current time and return it.
' LoadVersion returns Nothing instead. GetDaysSinceStart and GetUsageCount read through
' EditorBusyState rather than calling the loads here.
Imports Microsoft.Win32

''' <exclude />
Friend Class RegistryStorage

    Friend Shared Function GetEmptyString() As String
        Try
            Return String.Empty
        Catch
        End Try
    End Function

    Friend Shared Function AlwaysFalse() As Boolean
        Return False
    End Function

#Region "Evaluation Days"

    Friend Shared Function GetDaysSinceStart() As Integer
        Try
            ' Preset so that the result stays 1 if reading EditorBusyState.StartDate throws. The
            ' count is inclusive: a start date of today gives 1, and a start three days ago gives
            ' 4.
            GetDaysSinceStart = 1
            GetDaysSinceStart = DateTime.Now.Date.Subtract(EditorBusyState.StartDate.Date).Days + 1
        Catch
        End Try
    End Function

    ''' <summary>
    ''' Only the short date string in the current culture is stored, so the time of day is dropped.
    ''' CreateSubKey opens a subkey that already exists instead of replacing it.
    ''' </summary>
    Friend Shared Sub SaveDate(ByVal startDate As DateTime)
        Try
            Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey("Software", True)
            key = key.CreateSubKey("SuppID")
            key = key.CreateSubKey("Class")
            key.SetValue("{8C4BC6F0-29BE-472d-B67C-6C32DC515202}", EditorBusyState.EncodeValue(startDate.ToShortDateString()))
        Catch
        End Try
    End Sub

    Friend Shared Function LoadDate() As DateTime
        Try
            ' A missing key makes OpenSubKey return Nothing, so the next call throws and control
            ' reaches the outer Catch, which resets the start date to now.
            Dim rkDatas As RegistryKey = Registry.CurrentUser.OpenSubKey("Software")
            rkDatas = rkDatas.OpenSubKey("SuppID")
            rkDatas = rkDatas.OpenSubKey("Class")
            Dim storedValue As String = CStr(rkDatas.GetValue("{8C4BC6F0-29BE-472d-B67C-6C32DC515202}", String.Empty))
            storedValue = EditorBusyState.DecodeValue(storedValue)
            If (storedValue.Length = 0) Then
                SaveDate(DateTime.Now)
                Return DateTime.Now
            Else
                Try
                    ' Parsing uses the current culture, the same one ToShortDateString used when
                    ' the value was saved.
                    Return DateTime.Parse(storedValue)
                Catch
                    SaveDate(DateTime.Now)
                    Return DateTime.Now
                End Try
            End If
        Catch
            SaveDate(DateTime.Now)
            Return DateTime.Now
        End Try
    End Function

#End Region

#Region "Evaluation Runs"

    Friend Shared Function GetUsageCount() As Integer
        Try
            ' Preset so that the result stays 1 if reading EditorBusyState.CurrentUsageRecord
            ' throws.
            GetUsageCount = 1
            GetUsageCount = EditorBusyState.CurrentUsageRecord.UsageCount
        Catch
        End Try
    End Function

#End Region

    ''' <exclude />
    Friend Class UsageRecord
        Friend [Date] As DateTime
        Friend UsageCount As Integer

        ''' <summary>
        ''' X4 pads the count to at least four uppercase hex digits, so a count of 26 is written
        ''' after the date as "001A".
        ''' </summary>
        Public Overrides Function ToString() As String
            Return [Date].ToShortDateString() & Format(UsageCount, "X4")
        End Function

        ''' <summary>
        ''' Reverses ToString by reading the last four characters as hex and the rest as the date:
        ''' "…001A" gives a count of 26.
        ''' </summary>
        Friend Shared Function FromString(ByVal value As String) As UsageRecord
            Dim record As New UsageRecord
            record.UsageCount = Convert.ToInt32(Right(value, 4), 16)
            value = Left(value, Len(value) - 4)
            record.[Date] = DateTime.Parse(value)
            Return record
        End Function
    End Class


#Region "Save evaluation settings"

    Friend Shared Sub SaveUsageRecord(ByVal record As UsageRecord)
        Try
            Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey("Software", True)
            key = key.CreateSubKey("SuppID")
            key = key.CreateSubKey("Class")
            key.SetValue("{8C4BC6F0-29BE-472d-B67C-6C32DC515201}", EditorBusyState.EncodeValue(record.ToString))
        Catch
        End Try
    End Sub

    Friend Shared Function LoadUsageRecord() As UsageRecord
        Dim record As New UsageRecord
        Try
            ' This default record (now, count 1) is saved and returned when the value is missing,
            ' empty, unreadable or unparseable. A record that parses is returned without any
            ' write.
            record.[Date] = DateTime.Now
            record.UsageCount = 1

            Dim rkDatas As RegistryKey = Registry.CurrentUser.OpenSubKey("Software")
            rkDatas = rkDatas.OpenSubKey("SuppID")
            rkDatas = rkDatas.OpenSubKey("Class")

            Dim storedValue As String = CStr(rkDatas.GetValue("{8C4BC6F0-29BE-472d-B67C-6C32DC515201}", String.Empty))
            storedValue = EditorBusyState.DecodeValue(storedValue)
            If (storedValue.Length = 0) Then
                'ok
            Else
                Try
                    Return UsageRecord.FromString(storedValue)
                Catch
                    SaveUsageRecord(record)
                    Return record
                End Try
            End If
            SaveUsageRecord(record)
            Return record
        Catch
            SaveUsageRecord(record)
            Return record
        End Try
    End Function

    ''' <summary>
    ''' Checks the raw stored text without decoding it. Returns True only when the path exists and
    ''' the usage-record value is non-empty.
    ''' </summary>
    Friend Shared Function HasStoredValue() As Boolean
        Try
            Dim rkDatas As RegistryKey = Registry.CurrentUser.OpenSubKey("Software")
            rkDatas = rkDatas.OpenSubKey("SuppID")
            rkDatas = rkDatas.OpenSubKey("Class")
            Dim storedValue As String = CStr(rkDatas.GetValue("{8C4BC6F0-29BE-472d-B67C-6C32DC515201}", String.Empty))
            If (storedValue.Length = 0) Then
                Return False
            End If
        Catch
            Return False
        End Try
        Return True
    End Function
#End Region

#Region "User License Info"

    Friend Shared Sub SaveVersion(ByVal version As Version)
        Try
            Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey("Software", True)
            key = key.CreateSubKey("SuppID")
            key = key.CreateSubKey("Class")
            ' A Version built with only major and minor reports -1 for Build and Revision, so
            ' those are written as "-1". On load, the Version constructor rejects negative parts,
            ' and LoadVersion then returns Nothing.
            key.SetValue("{DE25A234-3788-4abf-B751-C7C0075CB28A}", EditorBusyState.EncodeValue(version.Major.ToString + "." + version.Minor.ToString + "." + version.Build.ToString + "." + version.Revision.ToString))
        Catch
        End Try
    End Sub

    Friend Shared Function LoadVersion() As Version
        Try
            Dim rkDatas As RegistryKey = Registry.CurrentUser.OpenSubKey("Software")
            rkDatas = rkDatas.OpenSubKey("SuppID")
            rkDatas = rkDatas.OpenSubKey("Class")
            Dim storedValue As String = CStr(rkDatas.GetValue("{DE25A234-3788-4abf-B751-C7C0075CB28A}", String.Empty))
            storedValue = EditorBusyState.DecodeValue(storedValue)
            If (storedValue.Length = 0) Then
                Return Nothing
            Else
                ' Needs at least four dot-separated numeric parts. Fewer parts, or text that is
                ' not a number, throws, and the Catch turns that into Nothing.
                Dim strArray As String() = storedValue.Split(New Char() {"."c})
                Dim verInfo As New Version(Int32.Parse(strArray(0)), Int32.Parse(strArray(1)), Int32.Parse(strArray(2)), Int32.Parse(strArray(3)))
                Return verInfo
            End If
        Catch
            Return Nothing
        End Try
    End Function

#End Region
End Class
