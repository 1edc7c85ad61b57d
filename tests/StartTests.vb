Imports System.IO

''' <summary>Jobs 1-6: start, menus, options, about box, licences.</summary>
Public Class StartTests
    Public Sub StartShowsDemoTitleStatusAndLamps()
        Dim form = UI.Start()
        Check.Equal("TelvoTix " & Application.ProductVersion & " - SQL", form.Text)
        ' The status bar shows the licensee, registration number and year, with two spaces before
        ' each label.
        Check.Equal("Licencovaný uživatel: Demo obchod s.r.o.  IČO: 12345678  Rok: 2026", form.ToolStripStatusLabel1.Text)
        Check.Contains("Dnes je ", form.ToolStripStatusLabel2.Text)
        ' In demo mode only export loading is enabled; import, SMS, e-mail and delivery-check
        ' loading stay disabled.
        Check.IsTrue(form.BtnLoadDataExport.Enabled AndAlso Not form.BtnLoadDataImport.Enabled AndAlso Not form.BtnLoadDataSMS.Enabled AndAlso
                     Not form.BtnLoadDataEmail.Enabled AndAlso Not form.BtnLoadDataKD.Enabled, "demo restrictions")
        ' A lamp is read from the colour of pixel (5,5): 220,0,0 is red for test mode and 0,170,0
        ' is green for live mode. ToArgb is compared because Color equality also compares names.
        Check.Equal(Color.FromArgb(220, 0, 0).ToArgb(), CType(form.PictureBoxSMS.Image, Bitmap).GetPixel(5, 5).ToArgb(), "SMS lamp")
        Check.Contains("Testovací režim SMS", form.ToolTip1.GetToolTip(form.PictureBoxSMS))
        Check.Equal(Color.FromArgb(0, 170, 0).ToArgb(), CType(form.PictureBoxEmaily.Image, Bitmap).GetPixel(5, 5).ToArgb(), "e-mail lamp")
        Check.Contains("Ostrý režim", form.ToolTip1.GetToolTip(form.PictureBoxEmaily))
    End Sub

    Public Sub LampsFollowTestAndLiveSettings()
        Dim form = UI.Start()
        ' Setting TestSMS to "0" and an e-mail test address should swap both lamps: SMS turns
        ' green and e-mail turns red.
        UI.Setting(form, "TestSMS", "0")
        UI.Setting(form, "EmailAdresaTest", "test@demo.example")
        ' The indicator routines run after the settings change so the lamps are redrawn from the
        ' new values.
        UI.Click(form, "SMSindikace")
        UI.Click(form, "EmailIndikace")
        Check.Equal(Color.FromArgb(0, 170, 0).ToArgb(), CType(form.PictureBoxSMS.Image, Bitmap).GetPixel(5, 5).ToArgb(), "SMS lamp")
        Check.Equal(Color.FromArgb(220, 0, 0).ToArgb(), CType(form.PictureBoxEmaily.Image, Bitmap).GetPixel(5, 5).ToArgb(), "e-mail lamp")
        Check.Contains("test@demo.example", form.ToolTip1.GetToolTip(form.PictureBoxEmaily))
    End Sub

    Public Sub OptionsDialogSavesEditedTemplate()
        ' The template is read first and written back in Finally, so the edit made here does not
        ' reach other tests.
        Dim original = File.ReadAllText("EmailPPL.txt")
        Dim shownText As String = Nothing
        Try
            Dim form = UI.Start()
            ' Handles two forms and returns False for any other. Options gets a deferred click on
            ' its PPL button and then closes; the editor records the text it shows, replaces it
            ' and saves.
            Dialogs.Handler = Function(f)
                                  If TypeOf f Is Options Then
                                      ' BeginInvoke defers the click and the close until the
                                      ' Options form is running its own message loop.
                                      f.BeginInvoke(Sub()
                                                        CType(f.Controls("BtnEmailPPL"), Button).PerformClick()
                                                        f.Close()
                                                    End Sub)
                                  ElseIf TypeOf f Is FormEmailEdit Then
                                      Dim editor = CType(f, FormEmailEdit)
                                      shownText = editor.TextBoxEmailEdit.Text
                                      editor.TextBoxEmailEdit.Text = "<p>Upraveno #CisloObjednavky#</p>"
                                      editor.BeginInvoke(Sub() editor.BtnSaveEmailEdit.PerformClick())
                                  Else
                                      Return False
                                  End If
                                  Return True
                              End Function
            UI.Click(form, "NastaveníToolStripMenuItem_Click")
            Check.Equal(original, shownText, "text shown")
            Check.Equal("<p>Upraveno #CisloObjednavky#</p>", File.ReadAllText("EmailPPL.txt"))
            Check.Contains("Text byl uložen do souboru EmailPPL.txt", Dialogs.All)
            ' A template that cannot be written is not reported as saved, and its editor stays open.
            Dialogs.Texts.Clear()
            Dim unsaved = New FormEmailEdit
            ' MyProject.Forms is not public, so reflection is used to get the default Options
            ' instance. The expected error shows that .txt is appended to TextEmailButtonEdit to
            ' form the file path.
            Dim options = CType(GetType(Form1).Assembly.GetType("TelvoTix.My.MyProject+MyForms").GetProperty("Options").GetValue(
                GetType(Form1).Assembly.GetType("TelvoTix.My.MyProject").GetProperty("Forms", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).GetValue(Nothing)), Options)
            ' A path inside a folder that does not exist makes the save fail.
            options.TextEmailButtonEdit = "no-such-folder/EmailPPL"
            unsaved.Show()
            UI.Click(unsaved, "BtnSaveEmailEdit_Click")
            Check.Contains("Error opening no-such-folder/EmailPPL.txt", Dialogs.All)
            Check.IsTrue(Not Dialogs.All.Contains("Text byl uložen") AndAlso unsaved.Visible, "not saved: " & Dialogs.All)
        Finally
            ' Restores the template even when a check above fails.
            File.WriteAllText("EmailPPL.txt", original)
        End Try
    End Sub

    Public Sub ActiveLicencesNameTheDemoLicences()
        Dim form = UI.Start()
        UI.Click(form, "AktivníLicenceToolStripMenuItem_Click")
        ' In the demo licence the two export licences are active and the GLS and SMS licences are
        ' not.
        Check.Contains("Přehled licencí", Dialogs.All)
        Check.Contains("Licence Podání online Export aktivní", Dialogs.All)
        Check.Contains("Licence PPL export aktivní", Dialogs.All)
        Check.Contains("Licence GLS Export neaktivní", Dialogs.All)
        Check.Contains("Licence SMS zprávy neaktivní", Dialogs.All)
    End Sub

    Public Sub AboutBoxShowsProductAndVersion()
        Dim form = UI.Start()
        UI.Click(form, "OProgramuToolStripMenuItem_Click")
        Dim about = Application.OpenForms.OfType(Of AboutBox1).Single()
        ' The product name and version are both shown in one label, separated by a space.
        Check.Equal(Application.ProductName & " " & Application.ProductVersion, about.Controls("LabelProductName").Text)
    End Sub

    Public Sub LicenceTermsOpenInTheDefaultProgram()
        Dim record = UI.RecordDefaultProgram()
        Dim form = UI.Start()
        UI.Click(form, "LicenčníPodmínkyToolStripMenuItem_Click")
        ' Exactly one launch is expected, for licence.txt, and no message box may appear.
        Check.Equal("licence.txt", String.Join("|", UI.Opened(record, 1)))
        Check.Equal("", Dialogs.All, "messages")
        Check.IsTrue(form.Visible, "program keeps running")
    End Sub

    Public Sub MissingLicenceTermsEndTheProgram()
        Dim record = UI.RecordDefaultProgram()
        ' Moving the file instead of deleting it lets Finally put it back whatever happens.
        File.Move("licence.txt", "licence.txt.away")
        Try
            Dim form = UI.Start()
            UI.Click(form, "LicenčníPodmínkyToolStripMenuItem_Click")
            Check.Contains("V adresáři s programem chybí licenční podmínky.", Dialogs.All)
            ' A disposed or hidden main window both count as the program ending.
            Check.IsTrue(form.IsDisposed OrElse Not form.Visible, "main window closed")
            ' Nothing is launched when the terms are missing.
            Check.Equal(0, UI.Opened(record, 0).Length, "nothing opened")
        Finally
            File.Move("licence.txt.away", "licence.txt")
        End Try
    End Sub

    Public Sub KonecEndsTheProgram()
        Dim form = UI.Start()
        UI.Click(form, "KonecToolStripMenuItem_Click")
        Check.IsTrue(form.IsDisposed OrElse Not form.Visible, "main window closed")
    End Sub
End Class
