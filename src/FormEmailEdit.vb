Imports System.IO

Public Class FormEmailEdit

    Private Sub BtnCancelEmailEdit_Click(sender As Object, e As EventArgs) Handles BtnCancelEmailEdit.Click
        Me.Close()
    End Sub

    Private Sub BtnSaveEmailEdit_Click(sender As Object, e As EventArgs) Handles BtnSaveEmailEdit.Click

        Dim File As StreamWriter
        Try
            ' False overwrites any existing file, and a relative name resolves against the current
            ' working directory.
            File = New StreamWriter(Options.TextEmailButtonEdit + ".txt", False)
        Catch
            MessageBox.Show("Error opening " + Options.TextEmailButtonEdit + ".txt")
            Exit Sub
        End Try

        Try
            File.Write(TextBoxEmailEdit.Text)
        Catch
            MessageBox.Show("Error writing file")
            Exit Sub
        End Try

        ' Closing flushes the buffered text to disk; without it the file can stay empty. A file that
        ' could not be opened or written has ended the handler above, with the form still open.
        If File IsNot Nothing Then File.Close()

        MessageBox.Show("Text byl uložen do souboru " + Options.TextEmailButtonEdit + ".txt")

        Me.Close()

    End Sub
End Class
