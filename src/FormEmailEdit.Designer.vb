<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormEmailEdit
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormEmailEdit))
        Me.TextBoxEmailEdit = New System.Windows.Forms.TextBox()
        Me.BtnSaveEmailEdit = New System.Windows.Forms.Button()
        Me.BtnCancelEmailEdit = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'TextBoxEmailEdit
        '
        Me.TextBoxEmailEdit.Location = New System.Drawing.Point(-2, 1)
        Me.TextBoxEmailEdit.Multiline = True
        Me.TextBoxEmailEdit.Name = "TextBoxEmailEdit"
        Me.TextBoxEmailEdit.Size = New System.Drawing.Size(890, 510)
        Me.TextBoxEmailEdit.TabIndex = 0
        '
        'BtnSaveEmailEdit
        '
        Me.BtnSaveEmailEdit.Location = New System.Drawing.Point(790, 526)
        Me.BtnSaveEmailEdit.Name = "BtnSaveEmailEdit"
        Me.BtnSaveEmailEdit.Size = New System.Drawing.Size(75, 23)
        Me.BtnSaveEmailEdit.TabIndex = 1
        Me.BtnSaveEmailEdit.Text = "Uložit"
        Me.BtnSaveEmailEdit.UseVisualStyleBackColor = True
        '
        'BtnCancelEmailEdit
        '
        Me.BtnCancelEmailEdit.Location = New System.Drawing.Point(27, 526)
        Me.BtnCancelEmailEdit.Name = "BtnCancelEmailEdit"
        Me.BtnCancelEmailEdit.Size = New System.Drawing.Size(75, 23)
        Me.BtnCancelEmailEdit.TabIndex = 2
        Me.BtnCancelEmailEdit.Text = "Zrušit"
        Me.BtnCancelEmailEdit.UseVisualStyleBackColor = True
        '
        'FormEmailEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(888, 561)
        Me.Controls.Add(Me.BtnCancelEmailEdit)
        Me.Controls.Add(Me.BtnSaveEmailEdit)
        Me.Controls.Add(Me.TextBoxEmailEdit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormEmailEdit"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Editace emailových zpráv"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TextBoxEmailEdit As TextBox
    Friend WithEvents BtnSaveEmailEdit As Button
    Friend WithEvents BtnCancelEmailEdit As Button
End Class
