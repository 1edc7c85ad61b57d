' Loads the application's settings from options.ini next to the executable into form-level
' variables, uses them to build a database connection string and fill the DataGridHead grid, and
' handles the top menu and toolbar buttons. RefreshOptions has to run before ConnectionToDatabase,
' because the connection string is assembled from values it reads: Type, SQLserver, StringStart,
' ICO, StringEnd, Rok and the login data. ConnectionToDatabase in turn has to run before a load,
' since LoadDataDatagridHead opens its connection from ConnectString. The SMS and email indicator
' routines read TestSMS and EmailAdresaTest, set icons and tooltips, and share the single
' ToolTip1.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Text
Imports System.Net.Mail
Imports System.ComponentModel
Imports VB = Microsoft.VisualBasic
Imports System.Security.Cryptography
Imports System.Data
Partial Public Class Form1
    Inherits System.Windows.Forms.Form


#Region "Nacitani systemovych proměnných"
    'Nacitani hodnot z options.ini
    Sub RefreshOptions()
        ' Each key is read from options.ini in the startup folder with an empty default. Apart
        ' from TextSMS, every key gets a 255-character buffer, so a longer value in the file is
        ' cut to fit. A missing key raises no error; the variable simply receives the default.
        Try
            GetPrivateProfileString("Global", "cesta_data", "", Cesta_Data, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("Global", "rok", "", Rok, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("Global", "StringStart", "", StringStart, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("Global", "StringEnd", "", StringEnd, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            ' Type selects the database backend later in ConnectionToDatabase and
            ' LoadDataDatagridHead, and only two literal values are recognised there.
            GetPrivateProfileString("Global", "Type", "", Type, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("Global", "Login", "", Login, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("Global", "Password", "", Password, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("Global", "SQLserver", "", SQLserver, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            'ICO a Firma naši společnosti
            GetPrivateProfileString("CODE", "14E531B0CE77A7803307744157E39CF22C4664E6FDDD26F60ECD92F", "", PplExport_CiziMena, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("CODE", "F01D69CCD8D51B6703D8221DDEB312A3BB7BF728CFC67F9B5BEC6B4", "", ICO_Code, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("CODE", "E80BEF40C0BD13D1FAAA1BF222251FF6D567B15F9BB7CBC5BFD7296", "", Firma_Code, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            ' ICO and Firma are stored as Base64 text of UTF-8 bytes. A value that is not valid
            ' Base64 makes FromBase64String throw a FormatException, which lands in the Catch
            ' below. ICO becomes part of the database name in ConnectionToDatabase.
            ICO = System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(ICO_Code.ToString()))
            Firma = System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(Firma_Code.ToString()))
            'NACITANI FIRMA a ICO - KONEC
            'PODANI ONLINE
            GetPrivateProfileString("PodaniOnlineExport", "cesta_csv", "", Cesta_CSV, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("PodaniOnlineExport", "MultiZasilky", "", MultiZasilky, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("PodaniOnlineExport", "SingleZasilkyType", "", SingleZasilkyType, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("PodaniOnlineExport", "MultiZasilkyPole", "", MultiZasilkyPole, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("PodaniOnlineExport", "DeliveryFirm", "", DeliveryFirm, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("PodaniOnlineExport", "HmotnostPole", "", HmotnostPole, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("PodaniOnlineExport", "EmailFromAD", "", EmailFromAD, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("PodaniOnlineExport", "TelefonFromAD", "", TelefonFromAD, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("PodaniOnlineExport", "TelefonFromAD_GSM", "", TelefonFromAD_GSM, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("PodaniOnlineExport", "TelefonFromAD_Tel", "", TelefonFromAD_Tel, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("PodaniOnlineExport", "TelefonFromAD_Tel_GSM", "", TelefonFromAD_Tel_GSM, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("PodaniOnlineExport", "TelefonEditFormat", "", TelefonEditFormat, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("PodaniOnlineExport", "PoznamkaAS", "", PoznamkaAS, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("PodaniOnlineExport", "InputHmotnost", "", InputHmotnost, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("PodaniOnlineExport", "AutoHmotnost", "", AutoHmotnost, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("PodaniOnlineExport", "InputType", "", InputType, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("PodaniOnlineExport", "OrderVariant", "", OrderVariant, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("PodaniOnlineExport", "ZasilkaPostaPole", "", ZasilkaPostaPole, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("PPL", "Cesta_CSV_PPL", "", Cesta_CSV_PPL, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("PPL", "ZasilkaPPLpole", "", ZasilkaPPLpole, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("GLS", "Cesta_CSV_GLS", "", Cesta_CSV_GLS, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("DPD", "Cesta_CSV_DPD", "", Cesta_CSV_DPD, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("INTIME", "Cesta_CSV_INTIME", "", Cesta_CSV_INTIME, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("GEIS", "Cesta_CSV_GEIS", "", Cesta_CSV_GEIS, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("VydejniMista", "Cesta_CSV_VydejniMista", "", Cesta_CSV_VydejniMista, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            'Načtení nospných parametrů pro SMS kompaktní AQ
            GetPrivateProfileString("SMS", "UserSMS", "", UserSMS, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("SMS", "PasswordSMS", "", PasswordSMS, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("SMS", "SenderSMS", "", SenderSMS, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("SMS", "TestSMS", "", TestSMS, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            ' TextSMS gets a 1024-character buffer, unlike the other keys, so a longer SMS text is
            ' read whole.
            GetPrivateProfileString("SMS", "TextSMS", "", TextSMS, 1024, System.Windows.Forms.Application.StartupPath + "\options.ini")
            'Načtení parametrů pro email
            GetPrivateProfileString("EMAILY", "EmailFrom", "", EmailFrom, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("EMAILY", "EmailSMTP", "", EmailSMTP, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("EMAILY", "EmailJmeno", "", EmailJmeno, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("EMAILY", "EmailHeslo", "", EmailHeslo, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("EMAILY", "EmailPort", "", EmailPort, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("EMAILY", "EmailSSL", "", EmailSSL, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("EMAILY", "EmailAdresaTest", "", EmailAdresaTest, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("EMAILY", "CisloZasilkyEmail", "", CisloZasilkyEmail, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            'Parametry pro kontrolu doručeni
            GetPrivateProfileString("KONTROLA", "DatumPPLmin", "", DatumPPLmin, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("KONTROLA", "DatumPPLmax", "", DatumPPLmax, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("KONTROLA", "DatumDRmax", "", DatumDRmax, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("KONTROLA", "DatumDRmin", "", DatumDRmin, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("KONTROLA", "DatumRRmax", "", DatumRRmax, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
            GetPrivateProfileString("KONTROLA", "DatumRRmin", "", DatumRRmin, 255, System.Windows.Forms.Application.StartupPath + "\options.ini")
        Catch ex As Exception
            ' Any exception from the reads or the decoding ends here: the user sees error 02 and
            ' Application.Exit is called to shut the application down.
            VB.MsgBox("Chyba 02 - Soubor Options.ini buďto chybí nebo byl změněn/poškozen.", MsgBoxStyle.Critical)
            Application.Exit()
        End Try
    End Sub

    'Nacitani casu na Form1
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Start()
        ' Format D gives the long date and T the long time of the current culture, so the text
        ' follows the system's regional settings; it is rewritten on every tick.
        ToolStripStatusLabel2.Text = "Dnes je " & DateTime.Now.ToString("D") & " a je přesně " & DateTime.Now.ToString("T")
    End Sub

    'Indikace SMS testovaciho rezimu na Form
    Sub SMSindikace()
        'Testovací režim SMS
        If TestSMS.ToString = "1" Then
            PictureBoxSMS.Image = My.Resources.red
            ToolTip1.SetToolTip(PictureBoxSMS, "Testovací režim SMS - zprávy se neodešlou!")
            'Ostry režin SMS
        ElseIf TestSMS.ToString = "0" Then
            PictureBoxSMS.Image = My.Resources.green
            ToolTip1.SetToolTip(PictureBoxSMS, "Ostrý režim SMS - zprávy se odešlou!")
        End If
        'Popis
        ToolTip1.AutoPopDelay = 7000
        ToolTip1.InitialDelay = 500
        ToolTip1.ReshowDelay = 500
        ToolTip1.ShowAlways = True
    End Sub

    'Indikace Emailovych zprav testovaciho rezimu na Form
    Sub EmailIndikace()
        'Testovací režim Emailu
        If EmailAdresaTest.ToString <> "" Then
            PictureBoxEmaily.Image = My.Resources.red
            ToolTip1.SetToolTip(PictureBoxEmaily, "Testovací režim - emailové zprávy se neodešlou na adresy zákazníků ale na zadanou adresu:  " & EmailAdresaTest.ToString)
            'Ostry režin Emailu
        ElseIf EmailAdresaTest.ToString = "" Then
            PictureBoxEmaily.Image = My.Resources.green
            ToolTip1.SetToolTip(PictureBoxEmaily, "Ostrý režim - emailové zprávy se odešlou na adresy zákazníků.")
        End If
        'Popis
        ToolTip1.AutoPopDelay = 7000
        ToolTip1.InitialDelay = 500
        ToolTip1.ReshowDelay = 500
        ToolTip1.ShowAlways = True
    End Sub
#End Region

#Region "Nastaveni a dekodovani vstupnich resources"
    'Vytvoreni ConnectionString pro SQL nebo Turc
    Private Sub ConnectionToDatabase()
        'Rozpoznani pripojení
        Try
            ' The first literal selects SQL Server through SqlClient, and TURC selects a Jet .mdb
            ' file through OleDb. Any other Type value leaves ConnectString unchanged.
            If Type.ToString = "U1FMRTE=" Then
                'Kontrola Login a Password
                If Login.ToString <> "" And Password.ToString <> "" Then
                    ConnectString = "Data Source=" & SQLserver.ToString & ";Initial Catalog=" & StringStart.ToString & ICO & StringEnd.ToString & "_" & Rok.ToString & ";User ID=" & Login.ToString & ";Password=" & Password.ToString
                Else
                    ConnectString = "Data Source=" & SQLserver.ToString & ";Initial Catalog=" & StringStart.ToString & ICO & StringEnd.ToString & "_" & Rok.ToString & ";Integrated Security=SSPI;"
                End If
            ElseIf Type.ToString = "TURC" Then
                ' The Jet provider opens an Access .mdb file in folder Cesta_Data, named the same
                ' way as the SQL catalog, for example Cesta_Data\DB12345678X_7.mdb.
                ConnectString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Cesta_Data.ToString & "\" & StringStart.ToString & ICO & StringEnd.ToString & "_" & Rok.ToString & ".mdb;"
            End If
        Catch ex As Exception

        End Try
    End Sub

    'Funkce stazeni dat na Datagridhead
    Private Sub LoadDataDatagridHead()
        'Vycisteni Datagrid head
        DataGridHead.DataSource = Nothing
        dsHead.Clear()
        DataGridHead.Refresh()
        'Nacitani novych dat
        If Type.ToString = "TURC" Then
            Dim LoadDataDatagridHeadPassQueryTurc As String
            ' RadioButtonMark picks rows flagged in column Sel, and RadioButtonDate picks rows
            ' whose Datum is today. Both filters also require RelTPFak = 1.
            If RadioButtonMark.Checked = True Then
                LoadDataDatagridHeadPassQueryTurc = "SELECT * FROM FA WHERE Sel = true AND RelTPFak = 1"
            ElseIf RadioButtonDate.Checked = True Then
                LoadDataDatagridHeadPassQueryTurc = "SELECT * FROM FA WHERE DATEVALUE(Datum) = DATE() AND RelTPFak = 1"
            End If
            Try
                con = New OleDbConnection(ConnectString)
                ' The command builder derives INSERT, DELETE and UPDATE commands from this SELECT
                ' on table FA. That needs the result to carry a primary key or unique column;
                ' without one, the Get calls throw and the Catch below reports error 138.
                da.SelectCommand = New OleDbCommand(LoadDataDatagridHeadPassQueryTurc, con)
                cb = New OleDbCommandBuilder(da)
                da.InsertCommand = cb.GetInsertCommand
                da.DeleteCommand = cb.GetDeleteCommand
                da.UpdateCommand = cb.GetUpdateCommand
                ' AddWithKey makes Fill also load the table's key information, so rows are matched
                ' by key and the resulting table has a primary key.
                da.MissingSchemaAction = MissingSchemaAction.AddWithKey
            Catch ex As Exception
                VB.MsgBox("Došlo k chybě! " & ex.Message, VB.MsgBoxStyle.Exclamation, "Chyba 138")
                Me.Cursor = System.Windows.Forms.Cursors.Arrow
                Exit Sub
            End Try
            Try
                ' Fill opens and closes con by itself. Rows go into table Kolo of dsHead, which
                ' the grid then shows through DataMember.
                da.Fill(dsHead, "Kolo")
                With DataGridHead
                    .DataSource = dsHead
                    .DataMember = "Kolo"
                    .Visible = True
                End With
            Catch ex As Exception
                VB.MsgBox(ex.Message)
            End Try
        ElseIf Type.ToString = "U1FMRTE=" Then
            Dim LoadDataDatagridHeadPassQuerySQL As String
            If RadioButtonMark.Checked = True Then
                ' T-SQL has no true literal, so the flag is compared with 1 instead of the Jet
                ' query's true.
                LoadDataDatagridHeadPassQuerySQL = "SELECT * FROM FA WHERE Sel = 1 AND RelTPFak = 1"
            ElseIf RadioButtonDate.Checked = True Then
                ' The date filter is not available on SQL Server: the user is told, and the method
                ' returns before any query runs.
                VB.MsgBox("V SQL verzi tento filtr zatím není funkční", VB.MsgBoxStyle.OkOnly)
                Me.Cursor = System.Windows.Forms.Cursors.Arrow
                Exit Sub
            End If
            Try
                conSQL = New SqlConnection(ConnectString)
                ' Unlike the Jet branch, no command builder is set up here, so daSQL gets only a
                ' SELECT command in this method.
                daSQL.SelectCommand = New SqlCommand(LoadDataDatagridHeadPassQuerySQL, conSQL)
                daSQL.Fill(dsHead, "Kolo")
                With DataGridHead
                    .DataSource = dsHead
                    .DataMember = "Kolo"
                    .Visible = True
                End With
            Catch ex As Exception
                VB.MsgBox("Došlo k chybě SQL! " & ex.Message, VB.MsgBoxStyle.Exclamation, "Chyba 139")
                Me.Cursor = System.Windows.Forms.Cursors.Arrow
                Exit Sub
            End Try
        End If
    End Sub

#End Region

#Region "Ovladaci prvky TOP menu"
    Private Sub BtnExitApp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnExitApp.Click
        'Ukonceni aplikace
        Application.Exit()
    End Sub

    Private Sub KonecToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KonecToolStripMenuItem.Click
        'Ukonceni aplikace
        Application.Exit()
    End Sub

    Private Sub LicenčníPodmínkyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LicenčníPodmínkyToolStripMenuItem.Click
        Try
            ' If licence.txt is missing, or no program is set to open it, DefaultProgram.Open throws.
            ' The program then closes, because it may not be used without the licence terms.
            DefaultProgram.Open("licence.txt")
        Catch ex As Exception
            VB.MsgBox("V adresáři s programem chybí licenční podmínky. Program není možné používat bez souhlasu s licenčními podmínkami.", VB.MsgBoxStyle.Exclamation, "Chyba")
            Application.Exit()
        End Try
    End Sub

    Private Sub OProgramuToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OProgramuToolStripMenuItem.Click
        ' Show opens the about box without blocking, so the main form stays usable while it is
        ' open.
        AboutBox1.Show()
    End Sub

    Private Sub NastaveníToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NastaveníToolStripMenuItem.Click
        ' ShowDialog is modal: this handler waits until the settings dialog is closed.
        Options.ShowDialog()
    End Sub

    Private Sub AktivníLicenceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AktivníLicenceToolStripMenuItem.Click
        ' The licence routines run before the strings are read, so whatever state they update is
        ' current when the summary is built.
        LicenceExport()
        LicenceImport()
        LicenceSMS()
        LicenceEmaily()
        LicenceKontrolaDoruceni()
        ' The export and import licence texts are joined with vbCr into one string. The SMS, email
        ' and delivery-check texts follow, each on its own line.
        VB.MsgBox((POexport & vbCr &
                  PPLexport & vbCr &
                  TopTransExport & vbCr &
                  DPDexport & vbCr &
                  GLSexport & vbCr &
                  IntimeExport & vbCr &
                  GeisExport & vbCr &
                  UlozenkaExport & vbCr &
                  ZasilkovnaExport & vbCr &
                  ZasilkomatExport & vbCr &
                  PplParcelShopExport & vbCr &
                  POimport & vbCr &
                  PPLimport & vbCr &
                  UlozenkaImport & vbCr &
                  ZasilkovnaImport & vbCr &
                  ZasilkomatImport & vbCr &
                  PplParcelShopImport & vbCr) +
                  SMSlicence + ControlChars.Cr +
                  EmailyLicence + ControlChars.Cr +
                  KontrolaDoruceniLicence, VB.MsgBoxStyle.Information, "Přehled licencí")
    End Sub

    Private Sub BtnLoadDataExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnLoadDataExport.Click
        Me.Cursor = Cursors.WaitCursor
        ' The bar runs from 1 to 5 in steps of 1. The four PerformStep calls below move it through
        ' 2, 3, 4 and 5, so it ends full.
        ToolStripProgressBar1.Minimum = 1
        ToolStripProgressBar1.Maximum = 5
        ToolStripProgressBar1.Value = 1
        ToolStripProgressBar1.Step = 1
        'Nastaveni connection stringu
        ConnectionToDatabase()
        ToolStripProgressBar1.PerformStep()
        LoadDataExport()
        ToolStripProgressBar1.PerformStep()

        DataGridHead.Visible = True
        ' ReadOnly set to False lets the user edit the loaded rows directly in the grid.
        DataGridHead.ReadOnly = False
        DataGridHead.ColumnHeadersDefaultCellStyle.Font = Font8
        DataGridHead.DefaultCellStyle.Font = Font8
        ToolStripProgressBar1.PerformStep()

        BtnDeleteLine.Enabled = True
        DatagridHeadSizeNormal()

        PocetZasilekExport()
        ToolStripProgressBar1.PerformStep()
        'Kontrola LICENCE
        LicenceExport()
        Me.Cursor = System.Windows.Forms.Cursors.Arrow
    End Sub

#End Region
End Class
