Imports System.IO

''' <summary>Jobs 10, 12, 13: carrier files written from the export grid, read into the import grid and saved.</summary>
Public Class ExportImportTests
    ''' <summary>
    ''' Runs an export on the demo rows, first changed by prepare where given, and returns the
    ''' lines of the file it wrote.
    ''' </summary>
    Private Function Export(handler As String, fileName As String, Optional prepare As Action(Of Form1) = Nothing) As String()
        Dim form = UI.Start()
        ' The export grid is loaded before prepare runs, so prepare changes rows and settings that
        ' the export handler then reads.
        UI.Click(form, "BtnLoadDataExport_Click")
        If prepare IsNot Nothing Then prepare(form)
        Dim path = IO.Path.Combine("export", fileName)
        ' Deleting first keeps a file left by an earlier test from passing. If the handler writes
        ' nothing, ReadAllLines throws and the test fails.
        File.Delete(path)
        UI.Click(form, handler)
        Return File.ReadAllLines(path)
    End Function

    Public Sub PodaniOnlineExportWritesServiceCodesCashOnDeliveryAndPhones()
        Dim lines = Export("BtnPodaniOnlineExport_Click", "export.csv")
        ' Podani Online writes no header, so the four lines are the four grid rows in order.
        Check.Equal(4, lines.Length)
        Check.Equal("DR;Alfa s.r.o.;Jan Novák;Dlouhá 12;;;Praha;;11000;CZ;777123456;30000;1500;0.8;41+45+40;2026001;2026001;jan.novak@example.com;P;", lines(0))
        ' Row 2026002 has no firm, e-mail or second symbol, and gives 0 in the two fields where
        ' 2026001 gives 1500 and 0.8.
        Check.Equal("DR;;Petra Svobodová;Krátká 3;;;Brno;;60200;CZ;603111222;30000;0;0;34;2026002;;;F;", lines(1))
        Check.Contains("Celkový počet zásilek: 4ks", Dialogs.All)
    End Sub

    Public Sub PodaniOnlineExportTakesEachRowsOwnCarrierFirmAndPhone()
        ' The carrier code comes from Pozn2: a BA row after a DR row with a firm, and a phone
        ' prefixed with +420 where there is one.
        Dim lines = Export("BtnPodaniOnlineExport_Click", "export.csv",
            Sub(form)
                UI.Setting(form, "MultiZasilkyPole", "Pozn2")
                UI.Setting(form, "TelefonEditFormat", "420")
                ' Only row 1 changes to BA. In the expected lines, 30000 becomes 0 on that line
                ' alone, while both DR lines keep it.
                form.DataGridHead.Rows(1).Cells("Pozn2").Value = "BA"
            End Sub)
        Check.Equal("DR;Alfa s.r.o.;Jan Novák;Dlouhá 12;;;Praha;;11000;CZ;+420777123456;30000;1500;0.8;41+45+40;2026001;2026001;jan.novak@example.com;P;", lines(0))
        Check.Equal("BA;;Petra Svobodová;Krátká 3;;;Brno;;60200;CZ;+420603111222;0;0;0;34;2026002;;;F;", lines(1))
        ' Row 2026003 has no phone, and its field stays empty rather than becoming a bare +420.
        Check.Equal("DR;Beta a.s.;Karel Dvořák;Nádražní 5;;;Ostrava;;70200;CZ;;30000;2500;2.5;41+40;2026003;2026003;;P;", lines(2))
    End Sub

    Public Sub ExportsKeepRowWithoutAddressBookEntryAndItsTextApart()
        ' Row 2026002 has no address-book entry, a one-word name and a ";" in its street: it gets
        ' no phone or e-mail of the row before, its own line, and its street in quotes.
        Dim prepare As Action(Of Form1) =
            Sub(form)
                Dim row = form.DataGridHead.Rows(1)
                row.Cells("RefAD").Value = 99
                row.Cells("Jmeno2").Value = "Petra"
                row.Cells("Ulice2").Value = "Krátká 3; byt 5"
            End Sub
        ' Each entry is a handler name and the file it writes, separated by a space. The file
        ' names hold no spaces, so Split gives exactly those two parts.
        For Each run As String In {"BtnPodaniOnlineExport_Click export.csv", "BtnPPLexport_Click ppl_export.csv", "BtnDPDexport_Click DPD_export.csv",
                            "BtnGLSexport_Click GLS_export.csv", "BtnINTIMEexport_Click Intime_export.csv", "BtnGEISexport_Click GEIS_export.csv",
                            "BtnUlozenkaExport_Click Ulozenka_export.csv", "BtnZasilkovnaExport_Click zasilkovna_export.csv"}
            Dim parts = run.Split(" "c)
            ' SingleOrDefault throws when more than one line contains 2026002, so this also checks
            ' that the row is written once and not repeated.
            Dim line = Export(parts(0), parts(1), prepare).SingleOrDefault(Function(l) l.Contains("2026002"))
            Check.IsTrue(line IsNot Nothing, parts(1) & " has no line for 2026002: " & Dialogs.All)
            ' 777 and jan.novak come from row 0, the row just before 2026002, so either one on
            ' this line means its contacts were carried over.
            Check.IsTrue(Not line.Contains("777") AndAlso Not line.Contains("jan.novak"), parts(1) & " takes the row before's contacts: " & line)
            ' The street contains the separator ;, so it must be quoted or the line would gain an
            ' extra field.
            Check.Contains("""Krátká 3; byt 5""", line)
        Next
    End Sub

    Public Sub PplExportRefusesForeignCurrencyWithoutLicenceKey()
        Dim lines = Export("BtnPPLexport_Click", "ppl_export.csv")
        ' Three of the four rows are written: the foreign-currency row 2026004 is left out, error
        ' 551 is shown and no success message follows.
        Check.Equal(3, lines.Length)
        Check.Equal("Alfa s.r.o.;Jan Novák;Dlouhá 12;Praha;11000;777123456;1500;2026001;jan.novak@example.com;;;", lines(0))
        ' With no firm, the person's name fills the firm field too, whereas Podani Online leaves
        ' that field empty.
        Check.Equal("Petra Svobodová;Petra Svobodová;Krátká 3;Brno;60200;;0;2026002;;;;", lines(1))
        Check.Contains("CHYBA 551", Dialogs.All)
        Check.IsTrue(Not Dialogs.All.Contains("úspěšně"), "no success message")
    End Sub

    Public Sub DpdExportWritesCashOnDeliveryInCrowns()
        Dim lines = Export("BtnDPDexport_Click", "DPD_export.csv")
        Check.Equal(4, lines.Length)
        ' DPD writes the phone as +420 with spaces and the amount with the currency CZK.
        Check.Equal("Jan Novák;Alfa s.r.o.;Dlouhá 12;Praha;11000;CZ;+420 777 123 456;;;1500;CZK;0;2026001;0.8;jan.novak@example.com", lines(0))
    End Sub

    Public Sub GlsExportWritesHeaderAndRows()
        Dim lines = Export("BtnGLSexport_Click", "GLS_export.csv")
        Check.Equal("celkova_cena;jmeno;ulice;mesto;psc;republika;telefon;cislo_objednavky;nic;email;", lines(0))
        Check.Equal(5, lines.Length)
        Check.Equal("1500;Jan Novák;Dlouhá 12;Praha;11000;;+420 777 123 456;2026001;;jan.novak@example.com;", lines(1))
        ' Without phone or e-mail the row keeps those fields empty, so it still has the header's
        ' 11 fields.
        Check.Equal("0;Petra Svobodová;Krátká 3;Brno;60200;;;2026002;;;", lines(2))
    End Sub

    Public Sub IntimeExportSkipsForeignCurrencyRow()
        ' Intime writes three lines and reports a count of 3 next to the licence error, so the
        ' count follows the rows written, not the grid's four.
        Dim lines = Export("BtnINTIMEexport_Click", "Intime_export.csv")
        Check.Equal(3, lines.Length)
        Check.Equal("Alfa s.r.o.;CZ;Dlouhá 12;Praha;11000;;Jan Novák;jan.novak@example.com;777123456;777123456;1;0.8;;1500;1500;2026001", lines(0))
        Check.Contains("Chyba licence!", Dialogs.All)
        Check.Contains("Celkový počet zásilek: 3ks", Dialogs.All)
    End Sub

    Public Sub GeisExportNumbersRows()
        Dim lines = Export("BtnGEISexport_Click", "GEIS_export.csv")
        Check.Equal(3, lines.Length)
        ' The first field is a running number that starts at 1 on the first line.
        Check.Equal("1;Alfa s.r.o.;Jan Novák;Dlouhá 12;Praha;11000;777123456;1500;1;2026001;jan.novak@example.com;;;", lines(0))
        Check.Contains("Chyba licence!", Dialogs.All)
        Check.Contains("Celkový počet zásilek: 3ks", Dialogs.All)
    End Sub

    Public Sub UlozenkaExportSplitsNamesAndLeavesOutForeignCurrencyRow()
        Dim lines = Export("BtnUlozenkaExport_Click", "Ulozenka_export.csv")
        Check.Equal(4, lines.Length)
        Check.Equal("OBJ1001;Jan;Novák;jan.novak@example.com;777123456;1;1500;;;;2026001;0.8;;;1;Alfa s.r.o.;Dlouhá 12;Praha;11000;;DR;czk;;", lines(1))
        Check.IsTrue(Not lines.Any(Function(l) l.Contains("2026004")), "foreign currency row left out")
        Check.Contains("Nalezena faktura v cizí měně", Dialogs.All)
        Check.Contains("Celkový počet zásilek: 3ks", Dialogs.All)
    End Sub

    Public Sub ZasilkovnaExportWritesVersionAndPrefixedPhones()
        Dim lines = Export("BtnZasilkovnaExport_Click", "zasilkovna_export.csv")
        Check.Equal("verze 4", lines(0))
        Check.Equal(5, lines.Length)
        ' lines(2) holds the first row, so two lines come before the rows: the version line and
        ' one more, giving 2 plus 3 rows.
        Check.Equal(";2026001;Jan;Novák;Alfa s.r.o.;jan.novak@example.com;+420777123456;1500;CZK;1500;;;;;;Dlouhá 12;;Praha;11000;", lines(2))
        Check.IsTrue(Not lines.Any(Function(l) l.Contains("2026004")), "foreign currency row left out")
    End Sub

    Public Sub ToptransExportWritesItsSample()
        Dim form = UI.Start()
        UI.Click(form, "BtnToptransExport_Click")
        ' The Toptrans handler writes to the fixed path c:/product.xml rather than under export,
        ' and only its firm element is checked here.
        Check.Contains("<nakl_firma>TOPTRANS EU CESKE BUDEJOVICE</nakl_firma>", File.ReadAllText("c:/product.xml"))
    End Sub

    ''' <summary>Loads the import invoices, then reads a carrier file chosen in the file dialog.</summary>
    Private Function Import(handler As String, fileName As String) As Form1
        Dim form = UI.Start()
        ' The invoice list is loaded first, as a user would before reading a carrier file.
        UI.Click(form, "BtnLoadDataImport_Click")
        ' Setting FileDialog and FileToOpen before the click lets the Dialogs timer type the full
        ' path into the dialog and press its open button once the dialog shows.
        Dialogs.FileDialog = form.OpenFileDialog1
        Dialogs.FileToOpen = Path.GetFullPath(Path.Combine("data", fileName))
        UI.Click(form, handler)
        Check.IsTrue(form.BtnSaveImport.Enabled AndAlso form.DataGridCsvImport.Visible, "import grid and save button")
        Return form
    End Function

    Public Sub CancelledImportsLeaveSavingOff()
        For Each button As String In {"BtnPPLimport_Click", "BtnUlozenkaImport_Click", "BtnZasilkovnaImport_Click"}
            Dim form = UI.Start()
            UI.Click(form, "BtnLoadDataImport_Click")
            ' The private cancelButton field is read by reflection, which needs the FileDialog
            ' implementation in use to have a field of that name.
            Dim cancel = CType(GetType(FileDialog).GetField("cancelButton", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(form.OpenFileDialog1), Button)
            Dialogs.Handler = Function(f)
                                  ' The click is posted with BeginInvoke because the handler runs
                                  ' inside the Dialogs timer and must return first. Returning True
                                  ' keeps Dialogs from recording a message.
                                  f.BeginInvoke(Sub() cancel.PerformClick())
                                  Return True
                              End Function
            UI.Click(form, button)
            ' After a cancel the save button stays disabled and the cursor is not left as the wait
            ' cursor.
            Check.IsTrue(Not form.BtnSaveImport.Enabled AndAlso form.Cursor IsNot Cursors.WaitCursor, button)
        Next
    End Sub

    Public Sub ImportOfShortLinesEndsWithoutWaitCursor()
        ' A later line shorter than the first is read with its fields; a file narrower than the
        ' layout is refused with a message.
        Dim file = Path.GetFullPath("short.csv")
        ' The second line has only 3 of the first line's 9 fields, and lines end with vbLf alone.
        IO.File.WriteAllText(file, "1;2026002;Z 0001112223;Petra;Svobodova;0;CZK;Brno;603111222" & vbLf & "2;2026003;Z 0001112224" & vbLf)
        Dim form = UI.Start()
        Dialogs.FileDialog = form.OpenFileDialog1
        Dialogs.FileToOpen = file
        UI.Click(form, "BtnZasilkovnaImport_Click")
        ' Column2 of row 1 is the short line's third field, Z 0001112224.
        Check.Equal("Z 0001112224", UI.Column(form.DataGridCsvImport, 1, "Column2"))
        Check.IsTrue(form.BtnSaveImport.Enabled AndAlso form.Cursor IsNot Cursors.WaitCursor, "short line read")
        IO.File.WriteAllText(file, "U000111222,Petra,Svobodova" & vbLf)
        ' A fresh form is started so nothing from the first import remains in its grids.
        form = UI.Start()
        Dialogs.FileDialog = form.OpenFileDialog1
        Dialogs.FileToOpen = file
        UI.Click(form, "BtnUlozenkaImport_Click")
        Check.Contains("Došlo k chybě!", Dialogs.All)
        Check.IsTrue(form.Cursor IsNot Cursors.WaitCursor, "cursor after a narrow file")
    End Sub

    Public Sub PodaniOnlineImportFillsGrid()
        Dim form = Import("BtnPodaniOnlineImport_Click", "podani_online.csv")
        Check.Equal(2, form.DataGridCsvImport.RowCount)
        ' Column0 holds the shipment number, and Column23 carries the header VS.
        Check.Equal("DR000111222CZ", UI.Column(form.DataGridCsvImport, 0, "Column0"))
        Check.Equal("VS", form.DataGridCsvImport.Columns("Column23").HeaderText)
    End Sub

    Public Sub PplImportFillsGrid()
        Dim form = Import("BtnPPLimport_Click", "ppl.csv")
        Check.Equal("40700011122", UI.Column(form.DataGridCsvImport, 0, "Column1"))
        ' The PPL file puts the parcel number in Column1 and the invoice number 2026002 in
        ' Column18.
        Check.Equal("2026002", UI.Column(form.DataGridCsvImport, 0, "Column18"))
    End Sub

    Public Sub UlozenkaImportFillsGrid()
        Dim form = Import("BtnUlozenkaImport_Click", "ulozenka.csv")
        Check.Equal("U000111222", UI.Column(form.DataGridCsvImport, 0, "Column0"))
    End Sub

    Public Sub ZasilkovnaImportFillsGrid()
        Dim form = Import("BtnZasilkovnaImport_Click", "zasilkovna.csv")
        Check.Equal("Z 0001112223", UI.Column(form.DataGridCsvImport, 0, "Column2"))
    End Sub

    Public Sub SavingImportWritesShipmentNumberIntoInvoice()
        Dim form = Import("BtnPodaniOnlineImport_Click", "podani_online.csv")
        UI.Click(form, "BtnSaveImport_Click")
        Check.Contains("Počet úspěšně zapsaných čísel zásilek: 1", Dialogs.All)
        Check.IsTrue(Not Dialogs.All.Contains("Chyba"), "no error: " & Dialogs.All)
        ' A new form reloads the invoices from the server, so the check below sees what was
        ' stored, not what the open grid still shows.
        Dim again = UI.Start()
        UI.Click(again, "BtnLoadDataImport_Click")
        Dim saved = again.DataGridHead.Rows.Cast(Of DataGridViewRow).Single(Function(r) r.Cells("VarSym").Value = "2026002")
        ' DR000111222CZ, read from Column0 of the carrier file, is now in Pozn2 of invoice
        ' 2026002.
        Check.Equal("DR000111222CZ", saved.Cells("Pozn2").Value)
    End Sub
End Class
