Imports System.IO

''' <summary>
''' Možnosti > Nastavení: opens each e-mail template that BtnSendEmail reads in FormEmailEdit.
''' </summary>
Public Class Options
    Inherits System.Windows.Forms.Form

    ' The template being edited; FormEmailEdit saves its text to this name plus ".txt".
    Public TextEmailButtonEdit As String

    Public Sub New()
        Me.Text = "Nastavení"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(260, 170)
        Dim top As Integer = 10
        For Each template As String In {"EmailPosta", "EmailPPL", "EmailZasilkovna", "EmailPodpis"}
            Dim button As New Button With {.Name = "Btn" & template, .Text = template, .Tag = template,
                                           .Location = New Point(10, top), .Size = New Size(240, 30)}
            AddHandler button.Click, AddressOf BtnEmailEdit_Click
            Me.Controls.Add(button)
            top += 38
        Next
    End Sub

    Private Sub BtnEmailEdit_Click(sender As Object, e As EventArgs)
        TextEmailButtonEdit = CType(sender, Button).Tag.ToString
        If File.Exists(TextEmailButtonEdit + ".txt") Then
            FormEmailEdit.TextBoxEmailEdit.Text = File.ReadAllText(TextEmailButtonEdit + ".txt")
        Else
            FormEmailEdit.TextBoxEmailEdit.Text = ""
        End If
        FormEmailEdit.ShowDialog()
    End Sub
End Class
