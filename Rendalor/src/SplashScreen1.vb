''' <summary>
''' Splash screen form.
''' </summary>
Partial Public NotInheritable Class SplashScreen

    ''' <summary>
    ''' Handles the Loading event to set up the splash screen details.
    ''' </summary>
    Private Sub SplashScreen_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        'Set the Main Title
        If My.Application.Info.Title <> "" Then
            ' The designer text is only a placeholder. The title is set on every load, and the
            ' version and status labels are blanked below.
            ApplicationTitle.Text = My.Application.Info.Title
        Else
            'If the Application Title (in Project Properties) was not defined, use the Assembly Name
            ApplicationTitle.Text = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If

        'Do not show version string
        Version.Text = ""

        'Do not set status text at this time
        Status.Text = ""

    End Sub

End Class
