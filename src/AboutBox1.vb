''' <summary>
''' Nápověda > O programu: product name and version.
''' </summary>
Public Class AboutBox1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The whole dialog is built in code as a fixed-size window with no maximize or minimize
    ''' buttons, holding one label and an OK button.
    ''' </summary>
    Public Sub New()
        Me.Text = "O programu " & Application.ProductName
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(300, 110)
        Me.Controls.Add(New Label With {.Name = "LabelProductName", .Text = Application.ProductName & " " & Application.ProductVersion,
                                        .Location = New Point(12, 15), .AutoSize = True})
        ' The button sits near the bottom-right of the 300 by 110 client area, and a modal caller
        ' receives DialogResult OK when it is clicked.
        Dim OKButton As New Button With {.Name = "OKButton", .Text = "OK", .Location = New Point(213, 75), .DialogResult = DialogResult.OK}
        AddHandler OKButton.Click, Sub() Me.Close()
        Me.Controls.Add(OKButton)
        ' Pressing Enter clicks OK.
        Me.AcceptButton = OKButton
    End Sub
End Class
