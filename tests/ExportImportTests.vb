Imports System.IO

''' <summary>Jobs 10, 12, 13: carrier files written from the export grid, read into the import grid and saved.</summary>
Public Class ExportImportTests
    ''' <summary>Runs an export on the demo rows and returns the lines of the file it wrote.</summary>
    Private Function Export(handler As String, fileName As String) As String()
        Dim form = UI.Start()
        UI.Click(form, "BtnLoadDataExport_Click")
        Dim path = IO.Path.Combine("export", fileName)
        File.Delete(path)
        UI.Click(form, handler)
        Return File.ReadAllLines(path)
    End Function

    Public Sub PodaniOnlineExportWritesServiceCodesCashOnDeliveryAndPhones()
        Dim lines = Export("BtnPodaniOnlineExport_Click", "export.csv")
        Check.Equal(4, lines.Length)
        Check.Equal("DR;Alfa s.r.o.;Jan Novák;Dlouhá 12;;;Praha;;11000;CZ;777123456;30000;1500;0.8;41+45+40;2026001;2026001;jan.novak@example.com;P;", lines(0))
        Check.Equal("DR;;Petra Svobodová;Krátká 3;;;Brno;;60200;CZ;603111222;30000;0;0;34;2026002;;;F;", lines(1))
        Check.Contains("Celkový počet zásilek: 4ks", Dialogs.All)
    End Sub

    Public Sub PplExportRefusesForeignCurrencyWithoutLicenceKey()
        Dim lines = Export("BtnPPLexport_Click", "ppl_export.csv")
        Check.Equal(3, lines.Length)
        Check.Equal("Alfa s.r.o.;Jan Novák;Dlouhá 12;Praha;11000;777123456;1500;2026001;jan.novak@example.com;;;", lines(0))
        Check.Equal("Petra Svobodová;Petra Svobodová;Krátká 3;Brno;60200;;0;2026002;;;;", lines(1))
        Check.Contains("CHYBA 551", Dialogs.All)
        Check.IsTrue(Not Dialogs.All.Contains("úspěšně"), "no success message")
    End Sub

    Public Sub DpdExportWritesCashOnDeliveryInCrowns()
        Dim lines = Export("BtnDPDexport_Click", "DPD_export.csv")
        Check.Equal(4, lines.Length)
        Check.Equal("Jan Novák;Alfa s.r.o.;Dlouhá 12;Praha;11000;CZ;+420 777 123 456;;;1500;CZK;0;2026001;0.8;jan.novak@example.com", lines(0))
    End Sub

    Public Sub GlsExportWritesHeaderAndRows()
        Dim lines = Export("BtnGLSexport_Click", "GLS_export.csv")
        Check.Equal("celkova_cena;jmeno;ulice;mesto;psc;republika;telefon;cislo_objednavky;nic;email;", lines(0))
        Check.Equal(5, lines.Length)
        Check.Equal("1500;Jan Novák;Dlouhá 12;Praha;11000;;+420 777 123 456;2026001;;jan.novak@example.com;", lines(1))
        Check.Equal("0;Petra Svobodová;Krátká 3;Brno;60200;;;2026002;;;", lines(2))
    End Sub

    Public Sub IntimeExportSkipsForeignCurrencyRow()
        Dim lines = Export("BtnINTIMEexport_Click", "Intime_export.csv")
        Check.Equal(3, lines.Length)
        Check.Equal("Alfa s.r.o.;CZ;Dlouhá 12;Praha;11000;;Jan Novák;jan.novak@example.com;777123456;777123456;1;0.8;;1500;1500;2026001", lines(0))
        Check.Contains("Chyba licence!", Dialogs.All)
    End Sub

    Public Sub GeisExportNumbersRows()
        Dim lines = Export("BtnGEISexport_Click", "GEIS_export.csv")
        Check.Equal(3, lines.Length)
        Check.Equal("1;Alfa s.r.o.;Jan Novák;Dlouhá 12;Praha;11000;777123456;1500;1;2026001;jan.novak@example.com;;;", lines(0))
        Check.Contains("Chyba licence!", Dialogs.All)
    End Sub

    Public Sub UlozenkaExportSplitsNames()
        Dim lines = Export("BtnUlozenkaExport_Click", "Ulozenka_export.csv")
        Check.Equal(5, lines.Length)
        Check.Equal("OBJ1001;Jan;Novák;jan.novak@example.com;777123456;1;1500;;;;2026001;0.8;;;1;Alfa s.r.o.;Dlouhá 12;Praha;11000;;DR;czk;;", lines(1))
        Check.Contains("Nalezena faktura v cizí měně", Dialogs.All)
    End Sub

    Public Sub ZasilkovnaExportWritesVersionAndPrefixedPhones()
        Dim lines = Export("BtnZasilkovnaExport_Click", "zasilkovna_export.csv")
        Check.Equal("verze 4", lines(0))
        Check.Equal(6, lines.Length)
        Check.Equal(";2026001;Jan;Novák;Alfa s.r.o.;jan.novak@example.com;+420777123456;1500;CZK;1500;;;;;;Dlouhá 12;;Praha;11000;", lines(2))
    End Sub

    Public Sub ToptransExportWritesItsSample()
        Dim form = UI.Start()
        UI.Click(form, "BtnToptransExport_Click")
        Check.Contains("<nakl_firma>TOPTRANS EU CESKE BUDEJOVICE</nakl_firma>", File.ReadAllText("c:/product.xml"))
    End Sub

    ''' <summary>Loads the import invoices, then reads a carrier file chosen in the file dialog.</summary>
    Private Function Import(handler As String, fileName As String) As Form1
        Dim form = UI.Start()
        UI.Click(form, "BtnLoadDataImport_Click")
        Dialogs.FileDialog = form.OpenFileDialog1
        Dialogs.FileToOpen = Path.GetFullPath(Path.Combine("data", fileName))
        UI.Click(form, handler)
        Check.IsTrue(form.BtnSaveImport.Enabled AndAlso form.DataGridCsvImport.Visible, "import grid and save button")
        Return form
    End Function

    Public Sub PodaniOnlineImportFillsGrid()
        Dim form = Import("BtnPodaniOnlineImport_Click", "podani_online.csv")
        Check.Equal(2, form.DataGridCsvImport.RowCount)
        Check.Equal("DR000111222CZ", UI.Column(form.DataGridCsvImport, 0, "Column0"))
        Check.Equal("VS", form.DataGridCsvImport.Columns("Column23").HeaderText)
    End Sub

    Public Sub PplImportFillsGrid()
        Dim form = Import("BtnPPLimport_Click", "ppl.csv")
        Check.Equal("40700011122", UI.Column(form.DataGridCsvImport, 0, "Column1"))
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
        Dim again = UI.Start()
        UI.Click(again, "BtnLoadDataImport_Click")
        Dim saved = again.DataGridHead.Rows.Cast(Of DataGridViewRow).Single(Function(r) r.Cells("VarSym").Value = "2026002")
        Check.Equal("DR000111222CZ", saved.Cells("Pozn2").Value)
    End Sub
End Class
