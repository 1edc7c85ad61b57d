''' <summary>
''' Opens a document or web address in the default program. On Windows Process.Start hands it to
''' the shell. Mono on Linux does not: it tries to run the target itself and throws, so there the
''' target goes to xdg-open, which is not waited for.
''' </summary>
Module DefaultProgram
    Sub Open(target As String)
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then
            Process.Start(target)
            Return
        End If
        ' A file that does not exist throws, as Process.Start does.
        If Not target.Contains("://") AndAlso Not IO.File.Exists(target) Then Throw New IO.FileNotFoundException("", target)
        Process.Start(New ProcessStartInfo("xdg-open", """" & target & """") With {.UseShellExecute = False})
    End Sub
End Module
