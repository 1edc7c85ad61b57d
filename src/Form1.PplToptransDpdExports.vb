' Exports the rows of DataGridHead to carrier files. Two click handlers each write one
' semicolon-separated line per grid row to a CSV file in a configured folder, and a third writes a
' fixed XML order document. Both CSV handlers follow the same path for each row: read the delivery
' address columns, choose the phone and email source from the form-level settings TelefonFromAD
' and EmailFromAD (optionally looking the contact up in DataGridViewAD by RefAD), work out the
' cash-on-delivery amount from RelForUh, then build and write the line. Each row runs in its own
' Try, so one bad row is reported and skipped while the rest are still written. The XML handler
' relies on createNode being called only between the opening and closing of its root element.
Imports System.Text

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Writes ppl_export.csv into the folder in Cesta_CSV_PPL. Rows whose CmCelkem is not "0" get a
    ''' foreign-currency layout with a country code and EUR. All other rows get the domestic layout,
    ''' with an integer amount and the last two fields empty. The handler can stop partway if it
    ''' meets a foreign row without the required setting, which leaves a partial file.
    ''' </summary>
    Private Sub BtnPPLexport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPPLexport.Click

        ' The bar runs from 1 to 5 in steps of 1 and is stepped four times: to 2 here, to 3 before
        ' the loop, to 4 after it and to 5 once the file is closed.
        ToolStripProgressBar1.Minimum = 1
        ToolStripProgressBar1.Maximum = 5
        ToolStripProgressBar1.Value = 1
        ToolStripProgressBar1.Step = 1
        ToolStripProgressBar1.PerformStep()

        Dim poznamka_uh As String

        Dim encoding As Encoding = System.Text.Encoding.Default
        Dim strCsvRadek As String
        Dim OutFile1 As String

        ' Cesta_CSV_PPL may or may not end in a backslash. "C:\exp\" gives "C:\exp\ppl_export.csv"
        ' from this line, while "C:\exp" is caught below and also ends up as
        ' "C:\exp\ppl_export.csv".
        OutFile1 = Cesta_CSV_PPL.ToString & "ppl_export.csv"

        Dim posledni_znak As String
        posledni_znak = Microsoft.VisualBasic.Right(Cesta_CSV_PPL.ToString, 1)
        If posledni_znak = "\" Then
            Rem OK, nic zde neni... posledni znak je lomeno
        Else
            OutFile1 = Cesta_CSV_PPL.ToString & "\ppl_export.csv"
        End If

        ' Append is False, so an existing file is truncated when it is opened. The writer stays
        ' open for the whole loop and is closed both after the loop and on the early exit for
        ' foreign rows; until then, buffered lines are not guaranteed to be on disk.
        Dim objWriter As System.IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(OutFile1, False, encoding)

        Dim dodac As String                 'typ dokladu
        Dim rel_for_uh As String
        Dim jmeno As String                 'jméno adresáta 
        Dim firma As String                 'firma adresáta 
        Dim adresa1 As String               'ulice 
        Dim adresa2 As String               'doplňující adresní informace (např. dům), nebo 2. název firmy 
        Dim adresa3 As String               'prázdná 
        Dim PSCOdes As String               'PSC 
        Dim mesto As String                 'město 
        Dim kod_zeme As String
        Dim Telefon As String               'bere se do formátu... (xxyyyyyyy) =  xxx yyy yyy 
        Dim Email As String                 'email 
        Dim poznamka As String              'text v poli POZNAMKA 
        Dim dobirka_type As String          '4- dobírka, prázdné 
        Dim dobirka As Integer              'částka v kč, tzn. = 0
        Dim var_symb As String 	            'VS z našeho fakturačního systému
        Dim dobirka_at_de As String

        ' The Object comparisons such as Value <> "0" and Value = 172 compile only with Option
        ' Strict Off and are resolved at run time.
        Dim j As Integer
        Dim PocetZapsanych As Integer = 0

        Dim refERP_ad As String
        Dim PPL_code_zeme As String


        ToolStripProgressBar1.PerformStep()

        ' Rows are read in grid order, and every value a row writes is reassigned inside the loop,
        ' so nothing from the previous row carries over. Any exception, such as a missing column
        ' name or a DBNull amount passed to CInt, jumps to the Catch and that row is not written.
        For j = 0 To DataGridHead.Rows.Count - 1


            Try
                firma = DataGridHead.Rows(j).Cells("Firma2").Value.ToString
                jmeno = DataGridHead.Rows(j).Cells("Jmeno2").Value.ToString
                ' An empty Firma2 falls back to the person's name, so the first field is filled
                ' whenever Jmeno2 has a value.
                If firma = "" Then firma = jmeno

                adresa1 = DataGridHead.Rows(j).Cells("Ulice2").Value.ToString       'ulice
                adresa3 = ""
                adresa2 = ""
                PSCOdes = ""           ' PSC 
                mesto = DataGridHead.Rows(j).Cells("Obec2").Value.ToString
                PSCOdes = DataGridHead.Rows(j).Cells("PSC2").Value.ToString
                kod_zeme = "CZ"
                Telefon = ""
                Email = ""

                ' TelefonFromAD picks the phone source. "true" looks it up in DataGridViewAD by
                ' RefAD. "Utvar2" and "Pozn" read those columns. "Tel" prefers Tel2 and falls back
                ' to Tel. "false" or any other value leaves it empty.
                If TelefonFromAD.ToString = "true" Then
                    refERP_ad = DataGridHead.Rows(j).Cells("RefAD").Value.ToString
                    ' Linear search through DataGridViewAD. The first row whose ID matches wins,
                    ' and any later rows with the same ID are ignored.
                    For t As Integer = 0 To DataGridViewAD.Rows.Count - 1
                        ' ID and RefAD are compared late-bound. If no AD row matches, Telefon
                        ' stays empty.
                        If DataGridViewAD.Rows(t).Cells("ID").Value = refERP_ad Then
                            Telefon = DataGridViewAD.Rows(t).Cells("Tel").Value.ToString
                            Exit For
                        End If
                    Next

                Else
                    If TelefonFromAD.ToString = "Utvar2" Then
                        Telefon = DataGridHead.Rows(j).Cells("Utvar2").Value.ToString
                    Else
                        If TelefonFromAD.ToString = "Pozn" Then
                            Telefon = DataGridHead.Rows(j).Cells("Pozn").Value.ToString
                        Else
                            If TelefonFromAD.ToString = "Tel" Then
                                ' Tel2 wins whenever it is non-empty; only an empty Tel2 falls
                                ' back to Tel.
                                If DataGridHead.Rows(j).Cells("Tel2").Value.ToString = "" Then
                                    Telefon = DataGridHead.Rows(j).Cells("Tel").Value.ToString
                                Else
                                    Telefon = DataGridHead.Rows(j).Cells("Tel2").Value.ToString
                                End If
                            Else
                                ' For "false" and for any unrecognised setting, Telefon keeps the
                                ' empty value set above.
                                If TelefonFromAD.ToString = "false" Then
                                    Telefon = ""
                                End If
                            End If
                        End If

                    End If
                End If


                ' Removes spaces and the 420 prefix, keeping the last nine characters. Example:
                ' "+420 600 111 222" becomes "+420600111222". Its first three characters are
                ' "+42", so the first test fails and the second trims it to "600111222".
                ' "420600111222" is trimmed by the first test instead. Right returns the whole
                ' string when it is shorter than nine characters, so a short number starting with
                ' 420 is left unchanged.
                If TelefonEditFormat.ToString = "true" Then

                    Telefon = Telefon.Replace(" ", "")

                    If Microsoft.VisualBasic.Left(Telefon, 3) = "420" Then
                        Telefon = Microsoft.VisualBasic.Right(Telefon, 9)
                    End If
                    If Microsoft.VisualBasic.Left(Telefon, 4) = "+420" Then
                        Telefon = Microsoft.VisualBasic.Right(Telefon, 9)
                    End If

                End If

                rel_for_uh = DataGridHead.Rows(j).Cells("RelForUh").Value.ToString

                ' RelForUh "4" marks cash on delivery, and the amount comes from KcCelkem. CInt
                ' rounds to the nearest integer with halves going to the even number, so 1234.5
                ' becomes 1234 and 1235.5 becomes 1236. A value that cannot be converted throws,
                ' and the row is skipped. Only dobirka reaches the file, and only in the domestic
                ' layout.
                If rel_for_uh = "4" Then
                    If dodac = "BO" Or dodac = "BB" Then
                        dobirka_type = "41"
                        dobirka = CInt(DataGridHead.Rows(j).Cells("KcCelkem").Value)
                    Else
                        dobirka_type = "4"
                        dobirka = CInt(DataGridHead.Rows(j).Cells("KcCelkem").Value)
                    End If

                Else
                    dobirka_type = ""
                    dobirka = 0
                End If

                ' Email follows the same scheme as the phone. "true" looks up RefAD in
                ' DataGridViewAD, "Pozn2" reads that column, "Email" prefers Email2 over Email,
                ' and "false" or any other value leaves it empty.
                If EmailFromAD.ToString = "true" Then
                    refERP_ad = DataGridHead.Rows(j).Cells("RefAD").Value.ToString
                    For t As Integer = 0 To DataGridViewAD.Rows.Count - 1
                        If DataGridViewAD.Rows(t).Cells("ID").Value = refERP_ad Then
                            Email = DataGridViewAD.Rows(t).Cells("Email").Value.ToString
                            Exit For
                        End If
                    Next
                Else
                    If EmailFromAD.ToString = "Pozn2" Then
                        Email = DataGridHead.Rows(j).Cells("Pozn2").Value.ToString
                    Else
                        If EmailFromAD.ToString = "Email" Then
                            If DataGridHead.Rows(j).Cells("Email2").Value.ToString = "" Then
                                Email = DataGridHead.Rows(j).Cells("Email").Value.ToString
                            Else
                                Email = DataGridHead.Rows(j).Cells("Email2").Value.ToString
                            End If
                        Else
                            If EmailFromAD.ToString = "false" Then
                                Email = ""
                            End If
                        End If
                    End If
                End If


                poznamka = DataGridHead.Rows(j).Cells("Pozn").Value.ToString
                rel_for_uh = DataGridHead.Rows(j).Cells("RelForUh").Value.ToString
                ' Both branches read VarSym, so the variable symbol does not depend on RelForUh.
                If rel_for_uh = "4" Then

                    var_symb = DataGridHead.Rows(j).Cells("VarSym").Value.ToString
                Else

                    var_symb = DataGridHead.Rows(j).Cells("VarSym").Value.ToString
                End If

                ' PoznamkaAS names the column used for the note field, and "false" leaves the note
                ' empty. "cislo" reads the cislo column and adds a prefix, so 12345 becomes
                ' "Faktura číslo: 12345". A setting that names a column the grid lacks makes Cells
                ' throw, and every row is then skipped.
                If Not PoznamkaAS.ToString = "false" Then
                    poznamka_uh = DataGridHead.Rows(j).Cells(PoznamkaAS.ToString).Value.ToString
                    If PoznamkaAS.ToString = "cislo" Then
                        poznamka_uh = "Faktura číslo: " & poznamka_uh
                    End If
                Else
                    poznamka_uh = ""
                End If


                ' A CmCelkem other than "0" marks a foreign-currency document and selects the
                ' layout ending in EUR; otherwise the domestic layout below is used.
                If DataGridHead.Rows(j).Cells("CmCelkem").Value <> "0" Then

                    ' The foreign layout is allowed only when PplExport_CiziMena holds one fixed
                    ' value. Otherwise the user is warned, the writer is closed and the handler
                    ' returns at once. Lines written for earlier rows stay in the file, the
                    ' success message is not shown and the progress bar stays at 3.
                    If PplExport_CiziMena.ToString = "S5V0b0RpZXQgQ1ogcXy5yLm78u" Then
                        Rem Je povoleno exportovat zvolené doklady s cizí měnou do exportu PPL
                    Else

                        MsgBox("CHYBA 551 - V označených dokladech k exportu byla nalezena faktura v cizí měně - k tomuto exportu nemáte potřebnou licenci. Fakturu prosím neoznačujte k exportu a případně kontaktujte autora programu pro více informací k licencím.", MsgBoxStyle.Exclamation)
                        objWriter.Close()
                        Exit Sub
                    End If

                    ' A foreign cash-on-delivery row carries the CmCelkem value as it stands in
                    ' the cell. A foreign row without cash on delivery gets an empty amount,
                    ' whereas the domestic layout writes 0.
                    If rel_for_uh = "4" Then
                        dobirka_at_de = DataGridHead.Rows(j).Cells("CmCelkem").Value
                    Else
                        dobirka_at_de = ""
                    End If

                    ' Only under this ICO is the country taken from RefZeme2. A code not listed
                    ' leaves it empty. Every other ICO always gets "SK".
                    If ICO = "02617862" Then
                        PPL_code_zeme = ""
                        ' The codes tested are all different, so at most one of these assignments
                        ' runs for a row. For example, 148 gives "DE".
                        If DataGridHead.Rows(j).Cells("RefZeme2").Value = 172 Then 'Rakousko
                            PPL_code_zeme = "AT"
                        End If
                        If DataGridHead.Rows(j).Cells("RefZeme2").Value = 20 Then 'Belgie
                            PPL_code_zeme = "BE"
                        End If
                        If DataGridHead.Rows(j).Cells("RefZeme2").Value = 41 Then 'Česká
                            PPL_code_zeme = "CZ"
                        End If
                        If DataGridHead.Rows(j).Cells("RefZeme2").Value = 148 Then 'Německo
                            PPL_code_zeme = "DE"
                        End If
                        If DataGridHead.Rows(j).Cells("RefZeme2").Value = 43 Then 'Dánsko
                            PPL_code_zeme = "DK"
                        End If
                        If DataGridHead.Rows(j).Cells("RefZeme2").Value = 50 Then 'Estonsko
                            PPL_code_zeme = "EE"
                        End If
                        If DataGridHead.Rows(j).Cells("RefZeme2").Value = 209 Then 'Španělsko
                            PPL_code_zeme = "ES"
                        End If
                        If DataGridHead.Rows(j).Cells("RefZeme2").Value = 56 Then 'Finsko
                            PPL_code_zeme = "FI"
                        End If
                        If DataGridHead.Rows(j).Cells("RefZeme2").Value = 57 Then 'Francie
                            PPL_code_zeme = "FR"
                        End If
                        If DataGridHead.Rows(j).Cells("RefZeme2").Value = 250 Then 'UK
                            PPL_code_zeme = "GB"
                        End If
                        If DataGridHead.Rows(j).Cells("RefZeme2").Value = 125 Then 'Maďarko
                            PPL_code_zeme = "HU"
                        End If
                        If DataGridHead.Rows(j).Cells("RefZeme2").Value = 211 Then 'Švýcarsko
                            PPL_code_zeme = "CH"
                        End If
                        If DataGridHead.Rows(j).Cells("RefZeme2").Value = 81 Then 'Irsko
                            PPL_code_zeme = "IE"
                        End If
                        If DataGridHead.Rows(j).Cells("RefZeme2").Value = 84 Then 'Italia
                            PPL_code_zeme = "IT"
                        End If
                        If DataGridHead.Rows(j).Cells("RefZeme2").Value = 120 Then 'Litva
                            PPL_code_zeme = "LT"
                        End If
                        If DataGridHead.Rows(j).Cells("RefZeme2").Value = 121 Then 'Lotyšsko
                            PPL_code_zeme = "LV"
                        End If
                        If DataGridHead.Rows(j).Cells("RefZeme2").Value = 155 Then 'Nizozemsko
                            PPL_code_zeme = "NL"
                        End If
                        If DataGridHead.Rows(j).Cells("RefZeme2").Value = 157 Then 'Norsko
                            PPL_code_zeme = "NO"
                        End If
                        If DataGridHead.Rows(j).Cells("RefZeme2").Value = 170 Then 'Polsko
                            PPL_code_zeme = "PL"
                        End If
                        If DataGridHead.Rows(j).Cells("RefZeme2").Value = 171 Then 'Portugalsko
                            PPL_code_zeme = "PT"
                        End If
                        If DataGridHead.Rows(j).Cells("RefZeme2").Value = 210 Then 'Švédsko
                            PPL_code_zeme = "SE"
                        End If
                        If DataGridHead.Rows(j).Cells("RefZeme2").Value = 190 Then 'Slovinsko
                            PPL_code_zeme = "SI"
                        End If
                        If DataGridHead.Rows(j).Cells("RefZeme2").Value = 189 Then 'Slovensko
                            PPL_code_zeme = "SK"
                        End If

                    Else

                        PPL_code_zeme = "SK"


                    End If


                    ' Foreign layout, 12 fields: firm, name, street, town, postcode, phone,
                    ' amount, variable symbol, email, note, country, currency. Text fields go
                    ' through CsvPole, while postcode, amount, variable symbol and country are
                    ' written unchanged.
                    strCsvRadek = CsvPole(firma) & ";" &
                        CsvPole(jmeno) & ";" &
                        CsvPole(adresa1) & ";" &
                        CsvPole(mesto) & ";" &
                        PSCOdes & ";" &
                        CsvPole(Telefon) & ";" &
                        dobirka_at_de & ";" &
                        var_symb & ";" &
                        CsvPole(Email) & ";" &
                        CsvPole(poznamka_uh) & ";" &
                        PPL_code_zeme & ";" &
                        "EUR"
                    objWriter.WriteLine(strCsvRadek)

                Else

                    ' Domestic layout with the same 12 positions. dobirka is the integer amount, 0
                    ' when there is no cash on delivery. The extra ";" after the note's separator
                    ' leaves the country and currency fields empty.
                    strCsvRadek = CsvPole(firma) & ";" &
                        CsvPole(jmeno) & ";" &
                        CsvPole(adresa1) & ";" &
                        CsvPole(mesto) & ";" &
                        PSCOdes & ";" &
                        CsvPole(Telefon) & ";" &
                        dobirka & ";" &
                        var_symb & ";" &
                        CsvPole(Email) & ";" &
                        CsvPole(poznamka_uh) & ";" &
                        ";" 'To atd za tim, protoze nepotrebuju parametry
                    objWriter.WriteLine(strCsvRadek)

                End If
                PocetZapsanych = PocetZapsanych + 1




            Catch ex As Exception
                ' Shows the full exception text, and the loop then continues with the next row.
                MsgBox(ex.ToString)
            End Try

        Next


        ToolStripProgressBar1.PerformStep()


        ' Closing flushes the buffered writer; the read-back below needs the complete file on
        ' disk.
        objWriter.Close()

        ToolStripProgressBar1.PerformStep()


        ' Echoes the whole written file to the console; the user sees only the message box below.
        Console.WriteLine(My.Computer.FileSystem.ReadAllText(OutFile1))


        ' Only the rows written are counted, not those skipped by the Catch.
        MsgBox("Soubor CSV byl úspěšně vyexportován do zadaného umístění:" & vbLf & vbLf & Cesta_CSV_PPL.ToString & vbLf & vbLf & "Celkový počet zásilek: " & PocetZapsanych & "ks", MsgBoxStyle.Information, "Informace")


    End Sub


    ''' <summary>
    ''' Writes an XML document holding a single zakazka to c:\product.xml. It reads nothing from the
    ''' grids, and every value passed to createNode is a literal.
    ''' </summary>
    Private Sub BtnToptransExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnToptransExport.Click

        ' The path is fixed, and the file is created or overwritten on each click using the system
        ' default encoding.
        Dim x As New System.Xml.XmlTextWriter("c:\product.xml", System.Text.Encoding.Default)
        ' True adds standalone="yes" to the XML declaration.
        x.WriteStartDocument(True)
        ' Elements written from here on are indented by two spaces per nesting level.
        x.Formatting = System.Xml.Formatting.Indented
        x.Indentation = 2
        x.WriteStartElement("zakazky")
        ' createNode must run between opening and closing the root so that zakazka nests inside
        ' zakazky, giving <zakazky><zakazka>…</zakazka></zakazky>.
        createNode("12.09.2011", "TOPTRANS EU CESKE BUDEJOVICE", "123456789", "1999", x)
        x.WriteEndElement()
        ' WriteEndDocument closes any element still open, and Close then flushes and releases the
        ' file.
        x.WriteEndDocument()
        x.Close()

    End Sub

    ''' <summary>
    ''' Writes one zakazka element with datum, nakl_firma, nakl_tel and cena children in that order,
    ''' each holding its argument as text. It opens and closes its own element, so the writer is
    ''' left at the depth it had on entry and the method can be called again for more orders.
    ''' WriteString escapes characters such as &lt; and &amp;.
    ''' </summary>
    Private Sub createNode(ByVal Datum As String, ByVal nakl_firma As String, ByVal nakl_tel As String, ByVal cena As String, ByVal writer As System.Xml.XmlTextWriter)

        writer.WriteStartElement("zakazka")

        writer.WriteStartElement("datum")
        writer.WriteString(Datum)
        writer.WriteEndElement()

        writer.WriteStartElement("nakl_firma")
        writer.WriteString(nakl_firma)
        writer.WriteEndElement()

        writer.WriteStartElement("nakl_tel")
        writer.WriteString(nakl_tel)
        writer.WriteEndElement()

        writer.WriteStartElement("cena")
        writer.WriteString(cena)
        writer.WriteEndElement()

        ' Closes zakazka; without it, a following call would nest inside this element.
        writer.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Writes DPD_export.csv into the folder in Cesta_CSV_DPD, one 15-field line per grid row.
    ''' Unlike BtnPPLexport_Click, it uses one layout for all rows and does not stop partway through
    ''' the loop. Foreign rows differ only in amount, country and currency, and only under one ICO.
    ''' </summary>
    Private Sub BtnDPDexport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDPDexport.Click

        Dim encoding As Encoding = System.Text.Encoding.Default
        Dim strCsvRadek As String
        Dim OutFile1 As String

        ' Same backslash handling as the first export: "C:\exp" and "C:\exp\" both give
        ' "C:\exp\DPD_export.csv".
        OutFile1 = Cesta_CSV_DPD.ToString & "DPD_export.csv"
        Dim posledni_znak As String
        posledni_znak = Microsoft.VisualBasic.Right(Cesta_CSV_DPD.ToString, 1)
        If posledni_znak = "\" Then
            Rem OK, nic zde neni... posledni znak je lomeno
        Else
            OutFile1 = Cesta_CSV_DPD.ToString & "\DPD_export.csv"
        End If
        ' Overwrites any existing file; the writer stays open for the loop and is closed after it.
        Dim objWriter As System.IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(OutFile1, False, encoding)

        Dim rel_for_uh As String ' - TEST PRO REL_FOR_UH, chceme rozlišit -> POKUD 4 = Dobírka (Dodací list, případně Potvrzení objednávky a pevně BO,BB)


        Dim dodac As String         'typ dokladu

        Dim firma As String                 'firma adresáta
        Dim jmeno As String                 'jméno adresáta
        Dim adresa1 As String
        Dim adresa2 As String
        Dim adresa3 As String
        Dim mesto As String
        Dim PSCOdes As String
        Dim kod_zeme As String
        Dim Telefon As String
        Dim dobirka_type As String
        Dim dobirka As Decimal
        Dim Email As String
        Dim poznamka As String
        Dim var_symb As String
        Dim mobrec_var_sym As String
        Dim currency As String
        Dim DPD_code_zeme As String

        Dim refERP_ad As String

        Dim j As Integer
        Dim PocetZapsanych As Integer = 0

        ' Each row is written in full or not at all. An exception outside the inner Try blocks
        ' skips the row with Error 335.
        For j = 0 To DataGridHead.Rows.Count - 1
            Try

                ' dodac is "BO" for every row, so a RelForUh of "4" always yields dobirka_type
                ' "41".
                dodac = "BO"                             '       BO = Dodací list,       BB= Potvrzení objednávky
                firma = DataGridHead.Rows(j).Cells("Firma2").Value.ToString

                jmeno = DataGridHead.Rows(j).Cells("Jmeno2").Value.ToString   'dodací pole
                adresa1 = DataGridHead.Rows(j).Cells("Ulice2").Value.ToString 'dodací pole
                adresa3 = ""
                adresa2 = ""
                PSCOdes = ""
                mesto = DataGridHead.Rows(j).Cells("Obec2").Value.ToString
                PSCOdes = DataGridHead.Rows(j).Cells("PSC2").Value.ToString
                kod_zeme = "CZ"
                Telefon = ""
                Email = ""

                ' A failure reading the phone shows Error 336 but still writes the row, with
                ' Telefon empty.
                Try
                    If TelefonFromAD.ToString = "true" Then
                        refERP_ad = DataGridHead.Rows(j).Cells("RefAD").Value.ToString
                        For t As Integer = 0 To DataGridViewAD.Rows.Count - 1
                            If DataGridViewAD.Rows(t).Cells("ID").Value = refERP_ad Then
                                Telefon = DataGridViewAD.Rows(t).Cells("Tel").Value.ToString
                                Exit For
                            End If
                        Next

                    Else
                        If TelefonFromAD.ToString = "Utvar2" Then
                            Telefon = DataGridHead.Rows(j).Cells("Utvar2").Value.ToString
                        Else
                            If TelefonFromAD.ToString = "Pozn" Then
                                Telefon = DataGridHead.Rows(j).Cells("Pozn").Value.ToString
                            Else
                                If TelefonFromAD.ToString = "Tel" Then
                                    ' This export reads only Tel for the "Tel" setting, without
                                    ' the Tel2 preference used in the first export.
                                    Telefon = DataGridHead.Rows(j).Cells("Tel").Value.ToString
                                Else
                                    If TelefonFromAD.ToString = "false" Then
                                        Telefon = ""
                                    End If
                                End If
                            End If

                        End If
                    End If

                Catch ex As Exception
                    MsgBox("Error 336  " & ex.ToString)
                End Try

                ' Cash on delivery when RelForUh is "4". CInt rounds KcCelkem to a whole number,
                ' halves to even, before it is stored in the Decimal, so the koruna amount never
                ' has decimals.
                rel_for_uh = DataGridHead.Rows(j).Cells("RelForUh").Value.ToString

                If rel_for_uh = "4" Then
                    If dodac = "BO" Or dodac = "BB" Then
                        dobirka_type = "41"
                        dobirka = CInt(DataGridHead.Rows(j).Cells("KcCelkem").Value)
                    Else
                        dobirka_type = "4"
                        dobirka = CInt(DataGridHead.Rows(j).Cells("KcCelkem").Value)
                    End If
                Else
                    dobirka_type = ""
                    dobirka = 0
                End If

                ' Same email sources as the first export, except that "Email" reads only the Email
                ' column.
                If EmailFromAD.ToString = "true" Then
                    refERP_ad = DataGridHead.Rows(j).Cells("RefAD").Value.ToString
                    For t As Integer = 0 To DataGridViewAD.Rows.Count - 1
                        If DataGridViewAD.Rows(t).Cells("ID").Value = refERP_ad Then
                            Email = DataGridViewAD.Rows(t).Cells("Email").Value.ToString
                            Exit For
                        End If
                    Next
                Else
                    If EmailFromAD.ToString = "Pozn2" Then
                        Email = DataGridHead.Rows(j).Cells("Pozn2").Value.ToString
                    Else
                        If EmailFromAD.ToString = "Email" Then
                            Email = DataGridHead.Rows(j).Cells("Email").Value.ToString
                        Else
                            If EmailFromAD.ToString = "false" Then
                                Email = ""
                            End If
                        End If
                    End If
                End If

                poznamka = DataGridHead.Rows(j).Cells("Pozn").Value.ToString
                rel_for_uh = DataGridHead.Rows(j).Cells("RelForUh").Value.ToString

                ' Under this ICO the order number in CisloObj fills the variable-symbol field;
                ' under any other ICO, VarSym does.
                If ICO = "02617862" Then
                    var_symb = DataGridHead.Rows(j).Cells("CisloObj").Value.ToString
                Else
                    var_symb = DataGridHead.Rows(j).Cells("VarSym").Value.ToString
                End If

                ' mobrec_var_sym copies var_symb only for dobirka_type "41". With dodac fixed to
                ' "BO", that means every cash-on-delivery row.
                If Microsoft.VisualBasic.Left(dobirka_type, 2) = "41" Then
                    mobrec_var_sym = var_symb
                Else
                    mobrec_var_sym = ""
                End If

                ' These defaults are reset on every row. Anything not changed below, including
                ' every row under other ICOs, is written as CZ and CZK.
                DPD_code_zeme = "CZ"
                currency = "CZK"

                If ICO = "02617862" Then

                    ' Only under this ICO does a non-zero CmCelkem replace the koruna amount: with
                    ' the foreign total for cash on delivery, and with 0 otherwise. Rows with
                    ' CmCelkem "0" keep the KcCelkem amount set above.
                    If DataGridHead.Rows(j).Cells("CmCelkem").Value <> "0" Then
                        If rel_for_uh = "4" Then 'dobirka BO,BB
                            ' dobirka is a Decimal, so the foreign amount keeps its cents.
                            dobirka = DataGridHead.Rows(j).Cells("CmCelkem").Value
                        Else
                            dobirka = 0
                        End If
                    End If

                    ' If reading RefZeme2 or CmCelkem throws here, the exception is dropped. The
                    ' row is still written, with whatever country and currency were set before the
                    ' failure.
                    Try
                        If ICO = "02617862" Then
                            ' This list has no entry for 41, so any unlisted code, 41 included,
                            ' keeps the "CZ" default rather than becoming empty. Example: 148
                            ' gives "DE", and 999 stays "CZ".
                            If DataGridHead.Rows(j).Cells("RefZeme2").Value = 172 Then 'Rakousko
                                DPD_code_zeme = "AT"
                            End If
                            If DataGridHead.Rows(j).Cells("RefZeme2").Value = 20 Then 'Belgie
                                DPD_code_zeme = "BE"
                            End If
                            If DataGridHead.Rows(j).Cells("RefZeme2").Value = 148 Then 'Německo
                                DPD_code_zeme = "DE"
                            End If
                            If DataGridHead.Rows(j).Cells("RefZeme2").Value = 43 Then 'Dánsko
                                DPD_code_zeme = "DK"
                            End If
                            If DataGridHead.Rows(j).Cells("RefZeme2").Value = 50 Then 'Estonsko
                                DPD_code_zeme = "EE"
                            End If
                            If DataGridHead.Rows(j).Cells("RefZeme2").Value = 209 Then 'Španělsko
                                DPD_code_zeme = "ES"
                            End If
                            If DataGridHead.Rows(j).Cells("RefZeme2").Value = 56 Then 'Finsko
                                DPD_code_zeme = "FI"
                            End If
                            If DataGridHead.Rows(j).Cells("RefZeme2").Value = 57 Then 'Francie
                                DPD_code_zeme = "FR"
                            End If
                            If DataGridHead.Rows(j).Cells("RefZeme2").Value = 250 Then 'UK
                                DPD_code_zeme = "GB"
                            End If
                            If DataGridHead.Rows(j).Cells("RefZeme2").Value = 125 Then 'Maďarko
                                DPD_code_zeme = "HU"
                            End If
                            If DataGridHead.Rows(j).Cells("RefZeme2").Value = 211 Then 'Švýcarsko
                                DPD_code_zeme = "CH"
                            End If
                            If DataGridHead.Rows(j).Cells("RefZeme2").Value = 81 Then 'Irsko
                                DPD_code_zeme = "IE"
                            End If
                            If DataGridHead.Rows(j).Cells("RefZeme2").Value = 84 Then 'Italia
                                DPD_code_zeme = "IT"
                            End If
                            If DataGridHead.Rows(j).Cells("RefZeme2").Value = 120 Then 'Litva
                                DPD_code_zeme = "LT"
                            End If
                            If DataGridHead.Rows(j).Cells("RefZeme2").Value = 121 Then 'Lotyšsko
                                DPD_code_zeme = "LV"
                            End If
                            If DataGridHead.Rows(j).Cells("RefZeme2").Value = 155 Then 'Nizozemsko
                                DPD_code_zeme = "NL"
                            End If
                            If DataGridHead.Rows(j).Cells("RefZeme2").Value = 157 Then 'Norsko
                                DPD_code_zeme = "NO"
                            End If
                            If DataGridHead.Rows(j).Cells("RefZeme2").Value = 170 Then 'Polsko
                                DPD_code_zeme = "PL"
                            End If
                            If DataGridHead.Rows(j).Cells("RefZeme2").Value = 171 Then 'Portugalsko
                                DPD_code_zeme = "PT"
                            End If
                            If DataGridHead.Rows(j).Cells("RefZeme2").Value = 210 Then 'Švédsko
                                DPD_code_zeme = "SE"
                            End If
                            If DataGridHead.Rows(j).Cells("RefZeme2").Value = 190 Then 'Slovinsko
                                DPD_code_zeme = "SI"
                            End If
                            If DataGridHead.Rows(j).Cells("RefZeme2").Value = 189 Then 'Slovensko
                                DPD_code_zeme = "SK"
                            End If
                            ' The currency switches to EUR only for foreign-currency rows; a
                            ' foreign country with a CmCelkem of "0" is written with CZK.
                            If DataGridHead.Rows(j).Cells("CmCelkem").Value <> "0" Then currency = "EUR"
                        End If
                    Catch ex As Exception
                    End Try
                End If

                ' 15 fields: name, firm, street, town, postcode, country, phone, two empty fields,
                ' amount, currency, a constant 0, variable symbol, note and email. Name comes
                ' before firm here, the reverse of the first export. dobirka is a Decimal and is
                ' turned into text with the current culture's decimal separator.
                strCsvRadek = CsvPole(jmeno) & ";" &        'konečný
                    CsvPole(firma) & ";" &                   'konečný
                    CsvPole(adresa1) & ";" &                 'konečný
                    CsvPole(mesto) & ";" &                   'konečný
                    PSCOdes & ";" &                 'konečný
                    DPD_code_zeme & ";" &           'konečný
                    CsvPole(Telefon) & ";" &                 'konečný
                    ";" &
                    ";" &
                    dobirka & ";" &                 'konečný
                    currency & ";" &
                    "0;" &
                    var_symb & ";" &                'konecny
                    CsvPole(poznamka) & ";" &                'konečný
                    CsvPole(Email)                       'konečný

                objWriter.WriteLine(strCsvRadek)
                PocetZapsanych = PocetZapsanych + 1

            Catch ex As Exception
                ' Shows the exception and continues with the next row; that row's line is not
                ' written.
                MsgBox("Error 335  " & ex.ToString)
            End Try

        Next j

        ' Closing flushes the writer before the file is read back below.
        objWriter.Close()

        ' Echoes the whole written file to the console.
        Console.WriteLine(My.Computer.FileSystem.ReadAllText(OutFile1))

        ' Only the rows written are counted, not those that failed.
        MsgBox("Soubor CSV byl úspěšně vyexportován do zadaného umístění:" & vbLf & vbLf & Cesta_CSV_DPD.ToString & vbLf & vbLf & "Celkový počet zásilek: " & PocetZapsanych & "ks", MsgBoxStyle.Information, "Informace")

    End Sub

End Class
