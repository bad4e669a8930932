' Stand-in for System.Windows.Forms.Help.ShowHelp(Control, String[, HelpNavigator, Object]), which
' Mono ships as a stub that does nothing. It sits in the program's namespace, so the program's
' Help.ShowHelp calls bind here before the imported System.Windows.Forms.Help. As on Windows, a
' help file (HTML, PDF) is looked up as given or beside the program and handed to the desktop's
' opener, xdg-open (Mono's own shell execute opens no documents); a topic becomes the page's
' anchor; a file that is not there throws ArgumentException.

Namespace DD4

    Public NotInheritable Class Help

        Private Sub New()
        End Sub

        Public Shared Sub ShowHelp(ByVal parent As Control, ByVal url As String)
            ShowHelp(parent, url, HelpNavigator.TableOfContents, Nothing)
        End Sub

        Public Shared Sub ShowHelp(ByVal parent As Control, ByVal url As String, ByVal command As HelpNavigator, ByVal parameter As Object)
            Dim file As String = url.Replace("\"c, IO.Path.DirectorySeparatorChar)
            If Not IO.File.Exists(file) Then file = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, file)
            If Not IO.File.Exists(file) Then Throw New ArgumentException("Help URL '" & url & "' could not be resolved.", "url")
            Dim target As String = New Uri(IO.Path.GetFullPath(file)).AbsoluteUri
            If command = HelpNavigator.Topic AndAlso TypeOf parameter Is String Then target &= "#" & CStr(parameter)
            Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("xdg-open", """" & target & """") With {.UseShellExecute = False})
        End Sub

    End Class

End Namespace
