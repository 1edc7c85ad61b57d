Partial Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBoxDatumMin As TextBox
    Friend WithEvents TextBoxDatumMax As TextBox
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents RadioButtonMark As RadioButton
    Friend WithEvents RadioButtonDate As RadioButton
    Friend WithEvents BtnDeleteLine As Button
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents DataGridViewFaPol As DataGridView
    Friend WithEvents DataGridViewSkz As DataGridView
    Friend WithEvents DataGridViewICO As DataGridView
    Friend WithEvents DataGridViewAD As DataGridView
    Friend WithEvents LblPocetZasilek As Label
    Friend WithEvents LblEmail As Label
    Friend WithEvents LblTelefon As Label
    Friend WithEvents BtnSaveImport As Button
    Friend WithEvents DataGridCsvImport As DataGridView
    Friend WithEvents DataGridFa As DataGridView
    Friend WithEvents PictureBoxEmaily As PictureBox
    Friend WithEvents AktivníLicenceToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RB_ZS As RadioButton
End Class
