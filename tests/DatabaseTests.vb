''' <summary>Jobs 7, 8, 9, 11, 14, 16, 18: the grids loaded from the SQL Server stand-in.</summary>
Public Class DatabaseTests
    Public Sub ExportLoadShowsMarkedInvoicesWithDepositWeightAndContacts()
        Dim form = UI.Start()
        UI.Click(form, "BtnLoadDataExport_Click")
        Dim grid = form.DataGridHead
        ' Dialogs.All joins every message box text recorded since the test began, so an empty
        ' string means the load raised no message at all, not even an error.
        Check.Equal("", Dialogs.All, "messages")
        Check.Equal(4, grid.RowCount, "marked invoices")
        Check.Equal("Počet zásilek: 4", form.LblPocetZasilek.Text)
        Check.Equal("2026001", UI.Column(grid, 0, "VarSym"))
        ' CDec is needed because Check.Equal uses Object.Equals, which is false between a boxed
        ' Decimal and any other numeric type even at the same amount.
        Check.Equal(1500D, CDec(grid.Rows(0).Cells("KcCelkem").Value), "total with deposit")
        Check.Equal("DR", UI.Column(grid, 0, "Pozn2"))
        ' The weights are joined in grid order, so the expected text fixes both the four values
        ' and the order of the rows; the second row shows 0.
        Check.Equal("0.8|0|2.5|0.4", String.Join("|", grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) Convert.ToString(r.Cells("Pozn").Value))), "weights")
        Check.Equal("Hmotnost|Variabilní symbol", grid.Columns("Pozn").HeaderText & "|" & grid.Columns("VarSym").HeaderText, "headers")
        Check.IsTrue(Not grid.Columns("Cislo").Visible, "layout of the first load")
        ' The grid's empty entry row has IsNewRow set and is left out, so only the four
        ' address-book records count.
        Check.Equal(4, form.DataGridViewAD.Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow), "address book")
        Check.IsTrue(form.BtnPodaniOnlineExport.Enabled AndAlso form.BtnPPLexport.Enabled AndAlso Not form.BtnGLSexport.Enabled, "export buttons by licence")
    End Sub

    Public Sub DeleteLineRemovesChosenRowAndCounts()
        Dim form = UI.Start()
        UI.Click(form, "BtnLoadDataExport_Click")
        ' The chosen row's weight is still being edited when the button is clicked.
        form.DataGridHead.CurrentCell = form.DataGridHead.Rows(1).Cells("Pozn")
        ' The expected result below has no 9.9 anywhere, so the delete must drop the row being
        ' edited without its uncommitted value landing on a neighbouring row.
        form.DataGridHead.BeginEdit(True)
        form.DataGridHead.EditingControl.Text = "9.9"
        UI.Click(form, "BtnDeleteLine_Click")
        Check.Equal("2026001=0.8|2026003=2.5|2026004=0.4", String.Join("|", form.DataGridHead.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("VarSym").Value & "=" & r.Cells("Pozn").Value)))
        Check.Equal("Počet zásilek: 3", form.LblPocetZasilek.Text)
    End Sub

    Public Sub LoadsInAnyOrderShowTheirRowsAndHeaders()
        Dim form = UI.Start()
        Dim grid = form.DataGridHead
        UI.Click(form, "BtnLoadDataExport_Click")
        ' A second click of the same load still shows 4, so each load replaces the grid's rows
        ' rather than adding to them.
        UI.Click(form, "BtnLoadDataExport_Click")
        Check.Equal("Počet zásilek: 4", form.LblPocetZasilek.Text)
        Check.Equal("0.8", UI.Column(grid, 0, "Pozn"))
        Check.Equal("Variabilní symbol", grid.Columns("VarSym").HeaderText)
        ' Every later load reuses the same grid, so rows and headers must switch to that load's
        ' layout: Pozn2 now holds phone numbers under a new header.
        UI.Click(form, "BtnLoadDataSMS_Click")
        Check.Equal("777123456|603111222|chybí tel. číslo|602111222", String.Join("|", grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("Pozn2").Value)))
        Check.Equal("Telefonní číslo", grid.Columns("Pozn2").HeaderText)
        ' RB_DR is checked first, as in DeliveryCheckLoadTakesCarrierPrefixAndDateRange, where the
        ' same load gives these 2 rows.
        form.RB_DR.Checked = True
        UI.Click(form, "BtnLoadDataKD_Click")
        Check.Equal(2, grid.RowCount)
        UI.Click(form, "BtnLoadDataImport_Click")
        Check.Equal("Počet faktur: 6", form.LblPocetZasilek.Text)
        Check.Equal("Číslo FA", grid.Columns("Cislo").HeaderText)
        UI.Click(form, "BtnLoadDataEmail_Click")
        Check.Equal("jan.novak@example.com", UI.Column(grid, 0, "Utvar2"))
        Check.Equal("Počet emailů: 4", form.LblPocetZasilek.Text)
        Check.Equal("", Dialogs.All, "messages")
    End Sub

    Public Sub EnteringRowShowsAddressBookPhoneAndEmail()
        Dim form = UI.Start()
        UI.Click(form, "BtnLoadDataExport_Click")
        form.DataGridHead.CurrentCell = form.DataGridHead.Rows(0).Cells("VarSym")
        ' DoEvents runs whatever the move to a new row queued before the labels are read.
        Application.DoEvents()
        Check.Equal("Telefon: +420 777 123 456", form.LblTelefon.Text)
        Check.Equal("Email: jan.novak@example.com", form.LblEmail.Text)
        form.DataGridHead.CurrentCell = form.DataGridHead.Rows(1).Cells("VarSym")
        Application.DoEvents()
        Check.Equal("Telefon: 603 111 222", form.LblTelefon.Text)
        ' With no e-mail in the address book the label is hidden, so its visibility is checked
        ' instead of its text.
        Check.IsTrue(Not form.LblEmail.Visible, "no e-mail in the address book")
    End Sub

    Public Sub ImportLoadShowsShippedInvoicesNewestFirst()
        Dim form = UI.Start()
        UI.Click(form, "BtnLoadDataImport_Click")
        Check.Equal("", Dialogs.All, "messages")
        Check.Equal(6, form.DataGridHead.RowCount)
        ' Row 0 is 2026005 and the last of the six rows is 2026004, the order the test name calls
        ' newest first.
        Check.Equal("2026005", UI.Column(form.DataGridHead, 0, "VarSym"))
        Check.Equal("2026004", UI.Column(form.DataGridHead, 5, "VarSym"))
        Check.Equal("Počet faktur: 6", form.LblPocetZasilek.Text)
        Check.IsTrue(form.DataGridCsvImport.Visible AndAlso form.DataGridHead.ReadOnly, "import layout")
        Check.IsTrue(form.DataGridHead.Columns("Cislo").HeaderText = "Číslo FA" AndAlso Not form.DataGridHead.Columns("Tel").Visible, "columns of the import layout")
    End Sub

    Public Sub SmsLoadPutsPhoneNumbersInPozn2()
        Dim form = UI.Start()
        UI.Click(form, "BtnLoadDataSMS_Click")
        Dim grid = form.DataGridHead
        Check.Equal("777123456", UI.Column(grid, 0, "Pozn2"))
        Check.Equal("603111222", UI.Column(grid, 1, "Pozn2"))
        ' A row with no phone gets the text chybí tel. číslo in Pozn2 rather than being skipped,
        ' so the count below is still 4.
        Check.Equal("chybí tel. číslo", UI.Column(grid, 2, "Pozn2"))
        Check.Equal("602111222", UI.Column(grid, 3, "Pozn2"))
        Check.Equal("Počet SMS: 4", form.LblPocetZasilek.Text)
    End Sub

    Public Sub EmailLoadPutsAddressesInUtvar2()
        Dim form = UI.Start()
        UI.Click(form, "BtnLoadDataEmail_Click")
        Dim grid = form.DataGridHead
        Check.Equal("jan.novak@example.com", UI.Column(grid, 0, "Utvar2"))
        Check.Equal("chybí email", UI.Column(grid, 1, "Utvar2"))
        Check.Equal("objednavky@gama.example", UI.Column(grid, 3, "Utvar2"))
        Check.Equal("Počet emailů: 4", form.LblPocetZasilek.Text)
    End Sub

    Public Sub DeliveryCheckLoadTakesCarrierPrefixAndDateRange()
        Dim form = UI.Start()
        form.RB_DR.Checked = True
        ' The date range boxes hold 2 and 20 straight after start, before the test sets anything.
        Check.Equal("2", form.TextBoxDatumMin.Text)
        Check.Equal("20", form.TextBoxDatumMax.Text)
        UI.Click(form, "BtnLoadDataKD_Click")
        Dim grid = form.DataGridHead
        Check.Equal("", Dialogs.All, "messages")
        Check.Equal(2, grid.RowCount)
        Check.Equal("DR123456789CZ", UI.Column(grid, 0, "Pozn2"))
        Check.Equal("NP555555555CZ", UI.Column(grid, 1, "Pozn2"))
        ' Utvar2 of the first row holds Netestováno straight after the load, before any other
        ' button is pressed.
        Check.Equal("Netestováno", UI.Column(grid, 0, "Utvar2"))
        Check.IsTrue(grid.Columns("Tel").Visible AndAlso Not grid.Columns("Cislo").Visible, "columns of the delivery-check layout")
        form.RB_RR.Checked = True
        ' With RB_RR and a minimum of 9 no record matches, and the load says so in a message box.
        form.TextBoxDatumMin.Text = "9"
        UI.Click(form, "BtnLoadDataKD_Click")
        Check.Contains("V zadaném rozsahu datumů nebyly nalezeny žádné záznamy.", Dialogs.All)
    End Sub

    Public Sub LoadsFollowTheirFalseSettings()
        ' Manual shipment type with no type column, and the parcel number in Pozn2 ("false").
        Dim form = UI.Start()
        ' UI.Setting rewrites the StringBuilder the form filled from its options, so the next load
        ' sees the new value without restarting the form.
        UI.Setting(form, "InputType", "manual")
        UI.Click(form, "BtnLoadDataExport_Click")
        Check.Equal("", Dialogs.All, "messages")
        Check.Equal("Typ zásilky|Firma", form.DataGridHead.Columns("Pozn2").HeaderText & "|" & form.DataGridHead.Columns("Firma2").HeaderText)
        ' Even with CisloZasilkyEmail set to false, the delivery-check load finds the same 2 rows
        ' without a message.
        UI.Setting(form, "CisloZasilkyEmail", "false")
        form.RB_DR.Checked = True
        UI.Click(form, "BtnLoadDataKD_Click")
        Check.Equal("", Dialogs.All, "messages")
        Check.Equal(2, form.DataGridHead.RowCount)
    End Sub

    Public Sub WrongLoginShowsTheServersRefusal()
        Dim form = UI.Start()
        UI.Setting(form, "Password", "wrong")
        UI.Click(form, "BtnLoadDataExport_Click")
        ' The server's own login refusal text reaches the message after the program's error number
        ' and text.
        Check.Contains("Chyba 139: Došlo k chybě SQL! Login failed for user 'telvotix'.", Dialogs.All)
    End Sub
End Class
