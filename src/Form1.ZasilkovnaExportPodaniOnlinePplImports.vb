' Exports the rows of DataGridHead to a semicolon-separated shipment file, and imports two kinds
' of semicolon-separated files into DataGridCsvImport for later saving. The export walks the head
' rows and gathers recipient, phone, e-mail, amount and per-ICO sender fields for each. It
' normalises the phone number and writes one line per row after a fixed two-line header. Both
' imports follow one pattern: TextFieldParser reads the chosen file, the first line fixes a
' DataTable of read-only string columns named after their position, and the table is bound to the
' grid. Each import then shows its own set of columns, enables BtnSaveImport and sets ImportSaveID
' to mark which import filled the grid.
Imports System.Text

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every row of DataGridHead is exported, not only selected ones. Errors are handled at three
    ''' levels. A failing field group shows a numbered message and then either skips the row or goes
    ''' on. A failure while reading the branch or shop cell stops the whole export. Anything else is
    ''' caught per row as "Chyba 880".
    ''' </summary>
    Private Sub BtnZasilkovnaExport_Click(sender As Object, e As EventArgs) Handles BtnZasilkovnaExport.Click
        Dim csv_enc As Encoding = System.Text.Encoding.Default
        Dim csv_file As String = Cesta_CSV_VydejniMista.ToString & "zasilkovna_export.csv"
        ' If the folder path already ends with a backslash, the file name from the line above is
        ' kept. Otherwise a separator is added, so C:\Export gives
        ' C:\Export\zasilkovna_export.csv.
        If Strings.Right(Cesta_CSV_VydejniMista.ToString, 1) = "\" Then
        Else
            csv_file = Cesta_CSV_VydejniMista.ToString & "\zasilkovna_export.csv"
        End If

        ' Append is False, so an existing file of this name is overwritten rather than extended.
        ' The file uses the system default encoding, not an explicit UTF-8.
        Dim objWriter As System.IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(csv_file, False, csv_enc)

        ' The two header lines are written before any data, so they are in the file even when no
        ' row is exported.
        objWriter.WriteLine("verze 4")
        objWriter.WriteLine("")
        'verze 4
        'adresa;vs;prijemce prijmeni;prijemce jmeno; prijemce firma;email;telefon;dobirka;obsah;hmotnost;poznamka;odesilatel;adresa_doruceni;mena;sms_oznameni;ulozit_adresu;jazyk;osobni_odber;
        Dim Poznamka, Dobirka, CisloObj As String
        Dim Email, Pozn2 As String

        Dim Telefon, Jmeno, DisJmeno, VS, PobVyzvednuti, Firma, Ulice As String
        Dim CeleJmeno As String
        Dim PocetZapsanych As Integer = 0
        Dim Mesto, PSC As String
        Dim RelaceAS As String
        Dim PLATITEL As String
        Dim CENA_CELKEM, MENA As String
        Dim DobirkaCastka As Decimal, i2 As Integer

        ' Each row runs in its own Try block, so one failing row does not stop the rows after it.
        For i2 = 0 To DataGridHead.Rows.Count - 1
            Try

                '###########################################################################################################################
                CeleJmeno = DataGridHead.Rows(i2).Cells("Jmeno2").Value.ToString 'jmeno a prijmeni 
                Dim JmenoPrijmeni As String()
                Try
                    ' Splitting on single spaces: "A B C" gives three tokens and only the first
                    ' two are written. The added space gives a name with no space an empty second
                    ' token.
                    JmenoPrijmeni = (CeleJmeno & " ").Split(" ")
                Catch ex As Exception
                    MsgBox("Chyba 881 " + ex.Message, MsgBoxStyle.Exclamation, "Chyba!")
                End Try

                '###########################################################################################################################

                'PRIJEMCE JMENO
                Try
                    ' Each .Value.ToString call throws when a cell holds Nothing. Any such failure
                    ' in this block shows Chyba 882 and skips the row.
                    Firma = DataGridHead.Rows(i2).Cells("Firma2").Value.ToString 'firma
                    Ulice = DataGridHead.Rows(i2).Cells("Ulice2").Value.ToString 'ulice
                    Jmeno = ""
                    DisJmeno = ""
                    PobVyzvednuti = ""
                    ' Telefon and Email start empty for each row, so a setting that matches none
                    ' of the branches below leaves them empty.
                    Telefon = ""
                    Email = ""
                    Mesto = DataGridHead.Rows(i2).Cells("Obec2").Value.ToString 'mesto
                    PSC = DataGridHead.Rows(i2).Cells("PSC2").Value.ToString 'psc
                    Pozn2 = DataGridHead.Rows(i2).Cells("Pozn").Value.ToString 'poznamka

                    ' TelefonFromAD chooses the phone source. "true" looks the number up in the
                    ' address-book grid through the row's RefAD. Utvar2, Pozn, Tel and GSM name a
                    ' head-row column to read. "false" gives no phone.
                    If TelefonFromAD.ToString = "true" Then
                        Dim sid_ad As String = DataGridHead.Rows(i2).Cells("RefAD").Value.ToString
                        Dim i2_ad As Integer
                        For i2_ad = 0 To DataGridViewAD.Rows.Count - 1
                            ' The first address-book row whose ID equals RefAD supplies the phone
                            ' and ends the search. With no match the phone stays empty.
                            If DataGridViewAD.Rows(i2_ad).Cells("ID").Value = sid_ad Then
                                Telefon = DataGridViewAD.Rows(i2_ad).Cells("Tel").Value.ToString
                                Exit For
                            End If
                        Next
                    Else
                        If TelefonFromAD.ToString = "Utvar2" Then Telefon = DataGridHead.Rows(i2).Cells("Utvar2").Value.ToString
                        If TelefonFromAD.ToString = "Pozn" Then Telefon = DataGridHead.Rows(i2).Cells("Pozn").Value.ToString
                        If TelefonFromAD.ToString = "Tel" Then
                            Telefon = DataGridHead.Rows(i2).Cells("Tel").Value.ToString
                            ' For the "Tel" setting, an empty Tel cell falls back to the GSM
                            ' column.
                            If Telefon = "" Then Telefon = DataGridHead.Rows(i2).Cells("GSM").Value.ToString
                        End If
                        If TelefonFromAD.ToString = "GSM" Then Telefon = DataGridHead.Rows(i2).Cells("GSM").Value.ToString
                        If TelefonFromAD.ToString = "false" Then Telefon = ""
                    End If

                    ' Worked example: "+420 777 123 456" loses its spaces and becomes
                    ' "+420777123456". Its first four characters are "+420", so the last nine
                    ' digits "777123456" remain. The lines below then turn that into
                    ' "+420777123456".
                    If TelefonEditFormat.ToString = "true" Then
                        Telefon = Telefon.Replace(" ", "")
                        If Strings.Left(Telefon, 3) = "420" Then Telefon = Strings.Right(Telefon, 9)
                        If Strings.Left(Telefon, 4) = "+420" Then Telefon = Strings.Right(Telefon, 9)
                    End If
                    ' The prefix is added to a number that has none, also when TelefonEditFormat is
                    ' off. An empty number stays empty.
                    If Strings.Left(Telefon, 3) = "420" Then Telefon = "+" + Telefon
                    ' With formatting off, "777 123 456" is not stripped of spaces and becomes
                    ' "+420777 123 456". A number already starting with "+" is left as it is.
                    If Telefon <> "" And Strings.Left(Telefon, 1) <> "+" Then Telefon = "+420" + Telefon
                    '#############################
                    If EmailFromAD.ToString = "true" Then
                        Dim sid_ad As String = DataGridHead.Rows(i2).Cells("RefAD").Value.ToString
                        Dim i2_ad As Integer
                        For i2_ad = 0 To DataGridViewAD.Rows.Count - 1
                            If DataGridViewAD.Rows(i2_ad).Cells("ID").Value = sid_ad Then
                                Email = DataGridViewAD.Rows(i2_ad).Cells("Email").Value.ToString
                                Exit For
                            End If
                        Next
                    Else
                        If EmailFromAD.ToString = "Pozn2" Then Email = DataGridHead.Rows(i2).Cells("Pozn2").Value.ToString
                        If EmailFromAD.ToString = "Email" Then Email = DataGridHead.Rows(i2).Cells("Email").Value.ToString
                        If EmailFromAD.ToString = "false" Then Email = ""
                    End If

                Catch ex As Exception
                    ' Continue For skips the write, so the row is missing from the file and from
                    ' the final count.
                    MsgBox("Chyba 882 " + ex.Message, MsgBoxStyle.Exclamation, "Chyba!")
                    Continue For
                End Try

                '###########################################################################################################################
                'FORMÁT DOBÍRKY = 1234.12
                Try
                    Dobirka = ""
                    ' RelForUh decides the amount further down: only "4" gives a cash-on-delivery
                    ' amount, and any other value gives 0.
                    RelaceAS = DataGridHead.Rows(i2).Cells("RelForUh").Value.ToString
                    ' Both branches read VarSym, so VS holds the same cell whatever RelForUh
                    ' contains.
                    If RelaceAS = "4" Then
                        VS = DataGridHead.Rows(i2).Cells("VarSym").Value.ToString 'číslo faktury
                    Else
                        VS = DataGridHead.Rows(i2).Cells("VarSym").Value.ToString 'číslo dobírky
                    End If

                    CisloObj = DataGridHead.Rows(i2).Cells("CisloObj").Value.ToString 'číslo dokladu
                    ' The total stays as the cell's text and is written unchanged in the price
                    ' field.
                    CENA_CELKEM = DataGridHead.Rows(i2).Cells("KCcelkem").Value.ToString 'Celková cena faktury

                    ' For this ICO the price field is always the fixed text 10000, whatever the
                    ' row holds.
                    If ICO = "87655781" Then CENA_CELKEM = "10000" 'farnosti nepoužívá hodnota zásilky 10000


                    ' PoznamkaAS holds the name of the column to read the note from, or "false"
                    ' for no note. The value "cislo" is used both as the column name and as the
                    ' trigger for the prefix.
                    If PoznamkaAS.ToString <> "false" Then
                        Poznamka = DataGridHead.Rows(i2).Cells(PoznamkaAS.ToString).Value.ToString 'poznámka
                        If PoznamkaAS.ToString = "cislo" Then Poznamka = "Faktura číslo: " & Poznamka
                    Else
                        Poznamka = ""
                    End If

                Catch ex As Exception
                    ' Unlike the other blocks, a failure here does not skip the row. Processing
                    ' goes on with whatever values were set before the failure.
                    MsgBox("Chyba 883 " + ex.Message, MsgBoxStyle.Exclamation, "Chyba!")
                End Try

                Dim Podatelna As String = ""
                If ICO = "27085431" Then Podatelna = "ostra"
                If ICO = "28798805" Then Podatelna = "4"

                ' RefOdkazDoObchodu fills the pickup-branch field of the output line. Only three
                ' ICO values fill it. For the first and third, the cell's value is assigned as it
                ' stands.
                Dim RefOdkazDoObchodu As String = ""
                Try

                    If ICO = "27085431" Then
                        RefOdkazDoObchodu = DataGridHead.Rows(i2).Cells("Utvar2").Value

                    ElseIf ICO = "87655781" Then
                        RefOdkazDoObchodu = "13"

                    ElseIf ICO = "24294195" Then 'garrezo
                        RefOdkazDoObchodu = DataGridHead.Rows(i2).Cells("VprZasilkovna").Value 'pobocka
                    Else
                        RefOdkazDoObchodu = ""
                    End If

                Catch ex As Exception
                    ' This stops the whole export. The writer is closed with the lines written so
                    ' far, and neither the console echo nor the summary message follows.
                    MsgBox("Chyba ZE01 -  export byl přerušen. U zásilky patrně chybí zadání pobočky vyzvednutí. VS= " + VS.ToString)
                    objWriter.Close()
                    Exit Sub
                End Try
                '///////////////////////////////////////////////////////////
                Dim OdkazNaEshop As String = ""
                Try

                    If ICO = "27085431" Then
                        ' RefCin selects the sending shop. Any value other than the five listed
                        ' leaves the field empty.
                        If DataGridHead.Rows(i2).Cells("RefCin").Value = "1" Then OdkazNaEshop = "www.shop-a.example"
                        If DataGridHead.Rows(i2).Cells("RefCin").Value = "4" Then OdkazNaEshop = "obchod.shop-b.example"
                        If DataGridHead.Rows(i2).Cells("RefCin").Value = "7" Then OdkazNaEshop = "obchod.shop-c.example"
                        If DataGridHead.Rows(i2).Cells("RefCin").Value = "8" Then OdkazNaEshop = "obchod.shop-d.example"
                        If DataGridHead.Rows(i2).Cells("RefCin").Value = "9" Then OdkazNaEshop = "obchod.shop-e.example"

                    ElseIf ICO = "87655781" Then
                        OdkazNaEshop = "shop-f.example"

                    ElseIf ICO = "24294195" Then 'garrezo
                        OdkazNaEshop = "shop-g.example"
                    Else
                        OdkazNaEshop = ""
                    End If

                Catch ex As Exception
                    ' Like ZE01, this closes the file with the lines written so far and ends the
                    ' export.
                    MsgBox("Chyba ZE02-  export byl přerušen. U zásilky patrně chybí zadání odesilatele. VS= " + VS.ToString)
                    objWriter.Close()
                    Exit Sub
                End Try
                '///////////////////////////////////////////////////////////

                Try
                    ' A non-zero CmCelkem marks a foreign-currency document. Only the ICO below
                    ' has handling for it, as EUR; for any other the row is left out.
                    If DataGridHead.Rows(i2).Cells("CmCelkem").Value <> "0" Then
                        ' Only for this ICO is a foreign-currency row exported. It is written with
                        ' currency EUR and PLATITEL set to SVK.
                        If ICO = "27085431" Then
                            If RelaceAS = "4" Then 'pouze faktury
                                ' DobirkaCastka is a Decimal, so the foreign amount keeps its cents. A
                                ' non-numeric cell throws and is reported as "Chyba 884".
                                DobirkaCastka = CDec(DataGridHead.Rows(i2).Cells("CmCelkem").Value) 'cizi mena celkem
                                Poznamka = ""
                            Else
                                ' Documents whose RelForUh is not "4" are sent without a
                                ' cash-on-delivery amount, in either currency.
                                DobirkaCastka = 0
                                Poznamka = ""
                            End If
                            PLATITEL = "SVK"
                            MENA = "EUR"
                        Else
                            ' The message appears once for each foreign-currency row, and the
                            ' export carries on with the next row.
                            MsgBox("Nalezena faktura v cizí měně - export nelze provést. Označte pouze faktury v CZK. Pro případné rozšíření licence kontaktujte autora programu.", MsgBoxStyle.Exclamation, "Chyba v označených dokladech")
                            Continue For
                        End If
                    Else 'pokud je v CZK vsechno standartne
                        ' RelForUh is read again from the same cell as above, so RelaceAS does not
                        ' change here.
                        RelaceAS = DataGridHead.Rows(i2).Cells("RelForUh").Value.ToString
                        If RelaceAS = "4" Then 'pouze faktury
                            ' The column lookup by name ignores case, so KcCelkem is the same
                            ' column as KCcelkem above. CInt rounds to a whole number, halves to
                            ' even: 1234.6 becomes 1235 and 1234.5 becomes 1234. CZK amounts
                            ' therefore lose their cents.
                            DobirkaCastka = CInt(DataGridHead.Rows(i2).Cells("KcCelkem").Value)
                            Poznamka = ""
                        Else
                            DobirkaCastka = 0
                            Poznamka = ""
                        End If
                        PLATITEL = ""
                        MENA = "CZK"
                    End If


                Catch ex As Exception
                    MsgBox("Chyba 884 " + ex.Message, MsgBoxStyle.Exclamation, "Chyba!")
                    Continue For
                End Try

                ' Fields are written in this fixed order: an empty first field, VS, the first two
                ' name tokens, Firma, Email, Telefon, the cash-on-delivery amount, currency, total
                ' price, Dobirka (always empty here), pickup branch, sending shop, two empty
                ' fields, street, an empty field, city, postcode and a trailing separator. Text
                ' holding a ";" is quoted.
                objWriter.WriteLine(";" + VS + ";" + CsvPole(JmenoPrijmeni(0).ToString) + ";" + CsvPole(JmenoPrijmeni(1).ToString) + ";" + CsvPole(Firma) + ";" + CsvPole(Email) + ";" + CsvPole(Telefon) + ";" + CStr(DobirkaCastka) + ";" + MENA + ";" + CENA_CELKEM + ";" + Dobirka + ";" + RefOdkazDoObchodu + ";" + OdkazNaEshop + ";" + ";" + ";" + CsvPole(Ulice) + ";" + ";" + CsvPole(Mesto) + ";" + PSC + ";")
                PocetZapsanych = PocetZapsanych + 1

            Catch ex As Exception
                ' Chyba 880 shows the full exception text, including the stack trace, and the loop
                ' then moves to the next row.
                MsgBox("Chyba 880 " + ex.ToString)
            End Try
        Next
        ' The writer is closed before the file is read back, so every buffered line is on disk
        ' when its whole content is echoed to the console.
        objWriter.Close()
        Console.WriteLine(My.Computer.FileSystem.ReadAllText(csv_file))

        ' Only the rows written are counted, so rows skipped under "Chyba 880" are not.
        MsgBox("Soubor CSV byl úspěšně vyexportován do zadaného umístění:" & vbLf & vbLf & Cesta_CSV_VydejniMista.ToString & vbLf & vbLf & "Celkový počet zásilek: " & PocetZapsanych & "ks", MsgBoxStyle.Information, "Informace")
    End Sub
    ''' <summary>
    ''' Lets the user pick a CSV file and loads it into DataGridCsvImport, one string column per
    ''' field of the first line. It then shows a fixed subset of those columns with Czech headers
    ''' and widths. Only if every step succeeds does it enable BtnSaveImport and set ImportSaveID to
    ''' "PO".
    ''' </summary>
    Private Sub BtnPodaniOnlineImport_Click(sender As Object, e As EventArgs) Handles BtnPodaniOnlineImport.Click
        OpenFileDialog1.Filter = "CSV soubory|*.csv"
        OpenFileDialog1.Title = "Zvolte CSV soubor pro import"
        ' Cancelling the dialog leaves the grid, cursor and save state untouched.
        If OpenFileDialog1.ShowDialog() <> DialogResult.OK Then Exit Sub
        Dim FilePath As String = OpenFileDialog1.FileName
        Me.Cursor = Cursors.WaitCursor
        DataGridCsvImport.DefaultCellStyle.Font = Font8

        Dim i3 As Integer
        Try
            ' TextFieldParser splits on ";" and, by default, treats a field in double quotes as
            ' one field, so a quoted ";" does not split it.
            Dim TextFileReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(FilePath, System.Text.Encoding.Default)
            TextFileReader.TextFieldType = FileIO.FieldType.Delimited
            TextFileReader.SetDelimiters(";")
            Dim TextFileTable As DataTable = Nothing
            Dim TextLine As String()
            Dim TextLineColumn As DataColumn
            Dim TextLineNewRow As DataRow
            Dim TextLineColumnUBound As Integer
            Dim TextLineColumnCounter As Integer
            Try
                While Not TextFileReader.EndOfData
                    Try
                        TextLine = TextFileReader.ReadFields
                        If TextLine IsNot Nothing Then
                            ' The first line that parses creates the table, and its field count
                            ' fixes the number of columns. That line is stored as data, not used
                            ' as a header.
                            If TextFileTable Is Nothing Then
                                TextFileTable = New DataTable("TextFileTable") 'Create new TextFileTable
                                TextLineColumnUBound = TextLine.GetUpperBound(0) 'Get upper bound of textline Array
                                'Is used to fill n columns 
                                For TextLineColumnCounter = 0 To TextLineColumnUBound
                                    TextLineColumn = New DataColumn
                                    TextLineColumn.DataType = System.Type.GetType("System.String")
                                    TextLineColumn.ColumnName = "Column" & TextLineColumnCounter
                                    TextLineColumn.Caption = "Column" & TextLineColumnCounter
                                    TextLineColumn.ReadOnly = True
                                    TextLineColumn.Unique = False
                                    TextFileTable.Columns.Add(TextLineColumn)
                                Next
                            End If
                            TextLineNewRow = TextFileTable.NewRow 'Create the new row
                            ' Fields beyond the first line's count are dropped. A later line with
                            ' fewer fields throws here, and the handler below ends the reading.
                            For TextLineColumnCounter = 0 To TextLineColumnUBound
                                'Use textline Array to fill the text in the columns, the column name is used to identify the correct position in the collumn set and insert text
                                TextLineNewRow("Column" & TextLineColumnCounter) = TextLine(TextLineColumnCounter).ToString
                            Next
                            'All columns have now been filled with data so add this new row to the table.
                            TextFileTable.Rows.Add(TextLineNewRow)
                        End If
                    Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
                        ' A malformed line is only reported; reading goes on with the next line.
                        ' The message text comes from the parser.
                        MsgBox("Řádek " & ex.Message & " není platný a bude přeskočen.")
                    End Try
                End While
            Catch ex As Exception
                ' Any other failure stops the reading, but the rows read so far are still bound to
                ' the grid below.
                MsgBox("Chyba Import2A - " & ex.ToString, MsgBoxStyle.Exclamation, "Chyba!")
            End Try
            TextFileReader.Dispose()
            ' If the file held no parsable line, TextFileTable is Nothing and the grid is left
            ' without data.
            DataGridCsvImport.DataSource = TextFileTable

        Catch ex As Exception
            ' Reaching here, for example when the file cannot be opened, ends the import without a
            ' message and leaves the save state unchanged.
            Me.Cursor = Cursors.Arrow
            Exit Sub
        End Try

        Try

            ' All columns are hidden first, then only the listed ones are shown. The first line
            ' must have at least 52 fields for Column50 and Column51 to exist. Otherwise a lookup
            ' fails and the handler below reports it.
            For i3 = 0 To DataGridCsvImport.Columns.Count - 1
                DataGridCsvImport.Columns(i3).Visible = False
            Next
            DataGridCsvImport.Columns("Column0").Visible = True
            DataGridCsvImport.Columns("Column2").Visible = True
            DataGridCsvImport.Columns("Column3").Visible = True
            DataGridCsvImport.Columns("Column8").Visible = True
            DataGridCsvImport.Columns("Column10").Visible = True
            DataGridCsvImport.Columns("Column11").Visible = True
            DataGridCsvImport.Columns("Column14").Visible = True
            DataGridCsvImport.Columns("Column18").Visible = True
            DataGridCsvImport.Columns("Column19").Visible = True
            DataGridCsvImport.Columns("Column50").Visible = True
            DataGridCsvImport.Columns("Column51").Visible = True
            DataGridCsvImport.Columns("Column23").Visible = True

            DataGridCsvImport.Columns("Column0").Width = 120
            DataGridCsvImport.Columns("Column2").Width = 120
            DataGridCsvImport.Columns("Column3").Width = 40
            DataGridCsvImport.Columns("Column8").Width = 170
            DataGridCsvImport.Columns("Column10").Width = 170
            DataGridCsvImport.Columns("Column11").Width = 140
            DataGridCsvImport.Columns("Column14").Width = 190
            DataGridCsvImport.Columns("Column18").Width = 60
            DataGridCsvImport.Columns("Column23").Width = 140
            DataGridCsvImport.Columns("Column50").Width = 180
            DataGridCsvImport.Columns("Column51").Width = 150


            DataGridCsvImport.Columns("Column0").HeaderText = "Číslo zásilky"
            DataGridCsvImport.Columns("Column2").HeaderText = "Datum a čas"
            DataGridCsvImport.Columns("Column3").HeaderText = ""
            DataGridCsvImport.Columns("Column8").HeaderText = "Jméno"
            DataGridCsvImport.Columns("Column10").HeaderText = "Firma"
            DataGridCsvImport.Columns("Column11").HeaderText = "Ulice"
            DataGridCsvImport.Columns("Column14").HeaderText = "Obec"
            DataGridCsvImport.Columns("Column18").HeaderText = "Dobírka"
            DataGridCsvImport.Columns("Column19").HeaderText = "Udaná cena"
            DataGridCsvImport.Columns("Column23").HeaderText = "VS"
            DataGridCsvImport.Columns("Column50").HeaderText = "Email"
            DataGridCsvImport.Columns("Column51").HeaderText = "Telefon"

        Catch ex As Exception
            MsgBox("Došlo k chybě! " + ex.ToString, MsgBoxStyle.Exclamation, "Chyba!")

            ' After a failure the grid stays bound and visible, but BtnSaveImport and ImportSaveID
            ' are not changed.
            DataGridCsvImport.Visible = True
            Me.Cursor = Cursors.Arrow
            Exit Sub
        End Try

        DataGridCsvImport.ColumnHeadersVisible = True
        DataGridCsvImport.Visible = True

        BtnSaveImport.Enabled = True
        ' ImportSaveID is set only after the grid is fully laid out, so a failed import leaves the
        ' previous value in place.
        ImportSaveID = "PO"
        BtnSaveImport.Focus()
        Me.Cursor = Cursors.Arrow

    End Sub
    ''' <summary>
    ''' Loads a CSV file into DataGridCsvImport in the same way as the first import, but with a
    ''' different visible column set and with headers hidden. ImportSaveID is set to "PPL". A later
    ''' line shorter than the first is accepted instead of ending the reading.
    ''' </summary>
    Private Sub BtnPPLimport_Click(sender As Object, e As EventArgs) Handles BtnPPLimport.Click
        ' Cancelling, or a file that cannot be read, ends the import and leaves saving as it was.
        Try
            OpenFileDialog1.Filter = "CSV soubory|*.csv"
            OpenFileDialog1.Title = "Zvolte CSV soubor pro import"
            If OpenFileDialog1.ShowDialog() <> DialogResult.OK Then Exit Sub

            Dim FilePath As String = OpenFileDialog1.FileName
            Me.Cursor = Cursors.WaitCursor
            DataGridCsvImport.DefaultCellStyle.Font = Font8
            ' Unlike the first import, a reading failure other than a malformed line goes straight
            ' to the outer handler, which ends the import without a message.
            Dim TextFileReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(FilePath, System.Text.Encoding.Default)

            TextFileReader.TextFieldType = FileIO.FieldType.Delimited
            TextFileReader.SetDelimiters(";")
            Dim TextFileTable As DataTable = Nothing
            Dim TextLine As String()
            Dim TextLineColumn As DataColumn
            Dim TextLineNewRow As DataRow
            Dim TextLineColumnUBound As Integer
            Dim TextLineColumnCounter As Integer

            While Not TextFileReader.EndOfData
                Try
                    TextLine = TextFileReader.ReadFields
                    If TextLine IsNot Nothing Then
                        ' As in the first import, the first line fixes the columns and is also
                        ' kept as a data row.
                        If TextFileTable Is Nothing Then
                            TextFileTable = New DataTable("TextFileTable") 'Create new TextFileTable
                            TextLineColumnUBound = TextLine.GetUpperBound(0) 'Get upper bound of textline Array
                            'Is used to fill n columns 
                            For TextLineColumnCounter = 0 To TextLineColumnUBound
                                TextLineColumn = New DataColumn
                                TextLineColumn.DataType = System.Type.GetType("System.String")
                                TextLineColumn.ColumnName = "Column" & TextLineColumnCounter
                                TextLineColumn.Caption = "Column" & TextLineColumnCounter
                                TextLineColumn.ReadOnly = True
                                TextLineColumn.Unique = False
                                TextFileTable.Columns.Add(TextLineColumn)
                            Next
                        End If
                        TextLineNewRow = TextFileTable.NewRow 'Create the new row
                        ' The column count comes from the first line. A shorter later line leaves
                        ' its missing columns empty.
                        For TextLineColumnCounter = 0 To Math.Min(TextLineColumnUBound, TextLine.GetUpperBound(0))
                            'Use textline Array to fill the text in the columns, the column name is used to identify the correct position in the collumn set and insert text
                            TextLineNewRow("Column" & TextLineColumnCounter) = TextLine(TextLineColumnCounter).ToString
                        Next
                        'All columns have now been filled with data so add this new row to the table.
                        TextFileTable.Rows.Add(TextLineNewRow)
                    End If
                Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
                    MsgBox("Řádek " & ex.Message & " není platný a bude přeskočen.")
                End Try
            End While
            TextFileReader.Dispose()

            ' An empty file leaves TextFileTable as Nothing, so the grid is bound to no data.
            DataGridCsvImport.DataSource = TextFileTable

            Try
                Dim i3 As Integer
                ' The first line must have at least 23 fields for Column22 to exist. Otherwise the
                ' error below is shown and saving is not enabled.
                For i3 = 0 To DataGridCsvImport.Columns.Count - 1
                    DataGridCsvImport.Columns(i3).Visible = False
                Next
                DataGridCsvImport.Columns("Column1").Visible = True
                DataGridCsvImport.Columns("Column3").Visible = True
                DataGridCsvImport.Columns("Column11").Visible = True
                DataGridCsvImport.Columns("Column12").Visible = True
                DataGridCsvImport.Columns("Column13").Visible = True
                DataGridCsvImport.Columns("Column14").Visible = True
                DataGridCsvImport.Columns("Column18").Visible = True
                DataGridCsvImport.Columns("Column20").Visible = True
                DataGridCsvImport.Columns("Column21").Visible = True
                DataGridCsvImport.Columns("Column22").Visible = True

                DataGridCsvImport.Columns("Column1").Width = 140
                DataGridCsvImport.Columns("Column3").Width = 150
                DataGridCsvImport.Columns("Column11").Width = 150
                DataGridCsvImport.Columns("Column12").Width = 170
                DataGridCsvImport.Columns("Column13").Width = 150
                DataGridCsvImport.Columns("Column14").Width = 60
                DataGridCsvImport.Columns("Column18").Width = 190
                DataGridCsvImport.Columns("Column20").Width = 190
                DataGridCsvImport.Columns("Column21").Width = 190
                DataGridCsvImport.Columns("Column22").Width = 190
            Catch ex As Exception
                MsgBox("Došlo k chybě v CSV! " + ex.ToString, MsgBoxStyle.Exclamation, "Chyba!")
                DataGridCsvImport.Visible = True
                Me.Cursor = Cursors.Arrow
                Exit Sub
            End Try

        Catch ex As Exception
            Me.Cursor = Cursors.Arrow
            Exit Sub
        End Try
        ' Headers stay hidden because no HeaderText is set for this layout; the columns would only
        ' show their generated names.
        DataGridCsvImport.ColumnHeadersVisible = False
        DataGridCsvImport.Visible = True
        BtnSaveImport.Enabled = True
        ' Set only after every earlier step succeeds, so any failure above keeps the previous
        ' ImportSaveID and save-button state.
        ImportSaveID = "PPL"
        BtnSaveImport.Focus()
        Me.Cursor = Cursors.Arrow
    End Sub


End Class
