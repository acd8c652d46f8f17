' Lists what is unsaved before the user confirms a save: one indented line per modified project,
' then solution and preferences entries, all read from the SettingsManager passed in. The
' constructor fixes font and DPI scaling first and then grows the list box in proportion to the
' form.
Namespace Settings

  Public Class SaveCompleteSettingsDialog

#Region " Private properties "

    Private _settings As SettingsManager

#End Region

#Region " Initializer "

    Friend Sub New(settings As SettingsManager)

      ' This call is required by the Windows Form Designer.
      Me.InitializeComponent()

      ' Add any initialization after the InitializeComponent() call.
      _settings = settings
      ' Heights are captured before the font and DPI fixes so the growth factor can be measured
      ' afterwards.
      Dim preHeight As Integer = Me.Height
      Dim preListBoxHeight As Integer = ListBox1.Height

      FormFontAndScaleFixer.FixFont(Me)
      FormFontAndScaleFixer.FixDpiScale(Me)

      ' resize listbox
      Dim scalingFactor As Double = (Me.Height / preHeight)
      ' Example: a form growing from 300 to 450 gives factor 1.5, so a 100-pixel list box would
      ' become 150.
      Dim newHeight As Integer = CInt(preListBoxHeight * scalingFactor)
      ' The new height is applied only if it enlarges the box and keeps its bottom above the Yes
      ' button.
      If ((newHeight > ListBox1.Height) AndAlso (ListBox1.Top + newHeight < Me.ButtonYes.Top)) Then
        ListBox1.Height = newHeight
      End If

    End Sub

#End Region

#Region " Eventhandlers "

    Private Sub SaveCompleteSettingsDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

      ' Any exception ends the listing silently, leaving whatever entries were already added.
      Try
        ListBox1.Items.Clear()

        ' The heading is added only when at least one project reports changes, and each modified
        ' project follows under it.
        If _settings.AreProjectsModified() Then
          ListBox1.Items.Add("Project properties of:")

          For Each pref As ProjectSettings2 In _settings.ProjectSettingsData.Values
            If pref.IsModified Then
              ListBox1.Items.Add("  " & DteProjectHelper.GetFolderName(pref.Project.Name))
            End If
          Next
        End If

        If _settings.SolutionStore.IsModified Then
          ListBox1.Items.Add("Solution properties")
        End If

        If _settings.ArePreferencesModified Then
          ListBox1.Items.Add("VSdocman preferences")
        End If
      Catch
      End Try

    End Sub

#End Region

  End Class

End Namespace
