' Two button handlers export the rows of DataGridHead to semicolon-separated CSV files, one file
' per carrier format, each written into the folder held by Cesta_CSV_GLS or Cesta_CSV_INTIME. Each
' handler walks the grid row by row inside its own Try, so a row that throws is reported in a
' message box and skipped while later rows are still written. Phone and email come either from the
' first DataGridViewAD row whose ID matches the row's RefAD, or from a head-grid column, as chosen
' by the shared TelefonFromAD and EmailFromAD settings. Text fields pass through CsvPole before
' being joined. After the loop the writer is closed, the file is echoed to the console and a
' message box reports how many shipments were written.
Imports System.IO
Imports System.Resources
Imports System.Threading.Thread
Imports System.Security.Permissions
Imports System.Text

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes a header line and then one line per head-grid row, in the header's order: amount,
    ''' recipient name, street, town, postcode, country name, phone, VarSym as order number, an
    ''' empty column and email, each followed by a semicolon.
    ''' </summary>
    Private Sub BtnGLSexport_Click(sender As Object, e As EventArgs) Handles BtnGLSexport.Click

        ' Encoding.Default is whatever the runtime reports as its default encoding, so the bytes
        ' written for Czech characters such as those in Česká republika depend on it.
        Dim TypeEncoding = System.Text.Encoding.Default
        ' When the folder ends with a backslash the name is appended directly; otherwise the Else
        ' branch inserts one, so both "out\" and "out" give "out\GLS_export.csv".
        Dim file_name_GLS As String = Cesta_CSV_GLS.ToString & "GLS_export.csv"
        If Microsoft.VisualBasic.Right(Cesta_CSV_GLS.ToString, 1) = "\" Then
        Else
            file_name_GLS = Cesta_CSV_GLS.ToString & "\GLS_export.csv"
        End If

        ' Append is False, so each export truncates and replaces the previous GLS_export.csv
        ' instead of adding to it.
        Dim writer_GLS As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(file_name_GLS, False, TypeEncoding)

        Dim Obj_jmeno, Zkratka, TextEmail, FullName, DOB, Tel,
            Zeme, PSC2, Obec2, Ulice2, Firma2, Jmeno2 As String
        ' RelForUh1 is built from the payment base code plus a suffix chosen by which contact
        ' fields are present; below, it is read only to decide CharPozn.
        Dim RelForUh As String
        Dim RelForUh1 As String
        Dim VarSym As String
        Dim TextPozn As String
        Dim CharPozn As String
        Dim Dobirka As String

        Dim Cod As String = "0"
        '-------------------------------------------------------------------------------------HEAD

        writer_GLS.WriteLine("celkova_cena;jmeno;ulice;mesto;psc;republika;telefon;cislo_objednavky;nic;email;")


        Dim radek0 As Integer
        Dim PocetZapsanych As Integer = 0
        For radek0 = 0 To DataGridHead.Rows.Count - 1 Step +1
            Try
                ' Zkratka is "BO" for every row, so the BO branches below are the ones taken:
                ' Cod "30000" and base code "41" on payment rows.
                Zkratka = "BO"
                ' A cell whose Value is Nothing makes .Value.ToString throw, which sends the whole
                ' row to the outer Catch with "Error 335", so the row is not written.
                Firma2 = DataGridHead.Rows(radek0).Cells("Firma2").Value.ToString
                Jmeno2 = DataGridHead.Rows(radek0).Cells("Jmeno2").Value.ToString
                ' When Firma2 is empty the recipient name Jmeno2 takes its place.
                If Firma2 = "" Then
                    Firma2 = Jmeno2
                End If
                Ulice2 = DataGridHead.Rows(radek0).Cells("Ulice2").Value.ToString
                ' These fields are reset on each row, so when no lookup branch below assigns them,
                ' the line gets empty phone or email rather than the previous row's values.
                FullName = ""
                DOB = ""
                Obj_jmeno = ""
                Tel = ""
                TextEmail = ""
                Obec2 = DataGridHead.Rows(radek0).Cells("Obec2").Value.ToString
                PSC2 = DataGridHead.Rows(radek0).Cells("PSC2").Value.ToString
                Zeme = "CZ"


                ' The phone lookup has its own Try: a failure here shows "Error 336", Tel stays
                ' empty from the reset above, and the row is still written.
                Try

                    ' With "true", the phone comes from the first DataGridViewAD row whose ID
                    ' equals RefAD, and stays empty when none does.
                    If TelefonFromAD.ToString = "true" Then
                        Dim Nazev_ID = DataGridHead.Rows(radek0).Cells("RefAD").Value.ToString

                        ' Scans every DataGridViewAD row until a match, so the cost is one pass
                        ' over the AD grid per head row.
                        For riadok = 0 To DataGridViewAD.Rows.Count - 1 Step +1
                            ' The Object cell value is compared with a String, which relies on
                            ' late-bound Visual Basic comparison rules.
                            If DataGridViewAD.Rows(riadok).Cells("ID").Value = Nazev_ID Then
                                Tel = DataGridViewAD.Rows(riadok).Cells("Tel").Value.ToString
                                Exit For
                            End If
                        Next
                    ElseIf TelefonFromAD.ToString = "Utvar2" Then
                        Tel = DataGridHead.Rows(radek0).Cells("Utvar2").Value.ToString
                    ElseIf TelefonFromAD.ToString = "Pozn" Then
                        Tel = DataGridHead.Rows(radek0).Cells("Pozn").Value.ToString
                    ElseIf TelefonFromAD.ToString = "Tel" Then
                        Tel = DataGridHead.Rows(radek0).Cells("Tel").Value.ToString
                    ElseIf TelefonFromAD.ToString = "false" Then
                        Tel = ""
                    End If

                Catch ex As Exception
                    MsgBox("Error 336  " & ex.ToString)
                End Try '--telefon


                If Zkratka = "BO" Then
                    Cod = "30000"
                End If
                If Zkratka = "BB" Then
                    Cod = "500"
                End If
                If Zkratka = "BA" Or Zkratka = "R" Or Zkratka = "RD" Then
                    Cod = "0"
                End If

                ' RelForUh "4" selects the payment branch, where the amount comes from KcCelkem;
                ' any other value gives an empty base code and an amount of "0".
                RelForUh = DataGridHead.Rows(radek0).Cells("RelForUh").Value.ToString
                If RelForUh = "4" Then 'uhrady
                    If Zkratka = "BO" Or Zkratka = "BB" Then
                        RelForUh1 = "41"
                        ' The Object from KcCelkem is converted to String under the current
                        ' culture, so a fractional amount may be written with a comma as the
                        ' decimal separator.
                        Dobirka = DataGridHead.Rows(radek0).Cells("KcCelkem").Value
                    Else
                        RelForUh1 = "4"
                        Dobirka = DataGridHead.Rows(radek0).Cells("KcCelkem").Value
                    End If
                Else 'vratky a ostatni
                    RelForUh1 = ""
                    Dobirka = "0"
                End If


                ' Mirrors the phone selection but runs outside the inner Try, so a failure here
                ' goes to the outer Catch and skips the entire row.
                If EmailFromAD.ToString = "true" Then
                    Dim Nazev_ID = DataGridHead.Rows(radek0).Cells("RefAD").Value.ToString

                    For riadok = 0 To DataGridViewAD.Rows.Count - 1 Step +1
                        If DataGridViewAD.Rows(riadok).Cells("ID").Value = Nazev_ID Then

                            TextEmail = DataGridViewAD.Rows(riadok).Cells("Email").Value.ToString
                            Exit For
                        End If
                    Next
                ElseIf EmailFromAD.ToString = "Pozn2" Then
                    TextEmail = DataGridHead.Rows(radek0).Cells("Pozn2").Value.ToString
                ElseIf EmailFromAD.ToString = "Email" Then
                    TextEmail = DataGridHead.Rows(radek0).Cells("Email").Value.ToString
                ElseIf EmailFromAD.ToString = "false" Then
                    TextEmail = ""
                End If '--email

                ' Payment rows get their base code joined to the suffix with "+", other rows get
                ' the suffix alone; with both phone and email empty no suffix is added. Example:
                ' base "41" with a phone and no email gives "41+34"; a non-payment row with only
                ' an email gives "46".
                If Not RelForUh1 = "" Then
                    If Not Tel = "" And Not TextEmail = "" Then
                        RelForUh1 = RelForUh1 & "+45"
                    ElseIf Tel = "" And Not TextEmail = "" Then
                        RelForUh1 = RelForUh1 & "+46"
                    ElseIf Not Tel = "" And TextEmail = "" Then
                        RelForUh1 = RelForUh1 & "+34"
                    End If

                Else
                    If Not Tel = "" And Not TextEmail = "" Then
                        RelForUh1 = RelForUh1 & "45"
                    ElseIf Tel = "" And Not TextEmail = "" Then
                        RelForUh1 = RelForUh1 & "46"
                    ElseIf Not Tel = "" And TextEmail = "" Then
                        RelForUh1 = RelForUh1 & "34"
                    End If

                End If


                If DataGridHead.Rows(radek0).Cells("Pozn").Value = Nothing Then
                Else
                    TextPozn = DataGridHead.Rows(radek0).Cells("Pozn").Value.ToString
                End If '--pozn

                RelForUh = DataGridHead.Rows(radek0).Cells("RelForUh").Value.ToString
                If RelForUh = "4" Then 'uhrady
                    VarSym = DataGridHead.Rows(radek0).Cells("VarSym").Value.ToString
                Else 'vratky
                    VarSym = DataGridHead.Rows(radek0).Cells("VarSym").Value.ToString
                End If '--rady

                ' Only BO or BB payment rows can give a code starting with "41", since the bare
                ' suffixes start with "45", "46" or "34"; so only those rows copy VarSym into
                ' CharPozn.
                If Microsoft.VisualBasic.Left(RelForUh1, 2) = "41" Then
                    CharPozn = VarSym
                Else
                    CharPozn = ""
                End If


                Dim Republika As String

                Republika = ""
                ' Republika fills the republika column; it is chosen by ICO and stays empty for ICOs
                ' not listed here.
                If ICO = "70599041" Then
                    Republika = "Slovenská republika"
                End If
                If ICO = "71540326" Or ICO = "24294195" Or ICO = "24719749" Then
                    Republika = "Česká republika"
                End If
                ' For these two ICO values a CmCelkem other than "0" replaces the KcCelkem amount
                ' on payment rows and sets it to "0" on other rows; the country name is then
                ' chosen from the numeric RefZeme2 value.
                If ICO = "28788338" Or ICO = "27321151" Then

                    If DataGridHead.Rows(radek0).Cells("CmCelkem").Value <> "0" Then
                        If RelForUh = "4" Then
                            Dobirka = DataGridHead.Rows(radek0).Cells("CmCelkem").Value
                        Else
                            Dobirka = "0"
                        End If

                    End If

                    ' Any exception while reading or comparing RefZeme2 falls back to Česká
                    ' republika instead of skipping the row.
                    Try
                        If (DataGridHead.Rows(radek0).Cells("RefZeme2").Value = 40) Then
                            Republika = "Česká republika"
                        End If
                        ' 187 maps to Slovenská republika only for the first of the two ICO
                        ' values, and 193 and 63 only for the second; any other code except 40
                        ' leaves Republika empty.
                        If ICO = "28788338" Then
                            If (DataGridHead.Rows(radek0).Cells("RefZeme2").Value = 187) Then
                                Republika = "Slovenská republika"
                            End If
                        End If
                        If ICO = "27321151" Then
                            If (DataGridHead.Rows(radek0).Cells("RefZeme2").Value = 193) Then
                                Republika = "Slovenská republika"
                            End If
                            If (DataGridHead.Rows(radek0).Cells("RefZeme2").Value = 63) Then
                                Republika = "Finsko"
                            End If
                        End If
                    Catch ex As Exception
                        Republika = "Česká republika"
                    End Try

                End If


                ' The two semicolons after VarSym leave the header's nic column empty, and the
                ' trailing semicolon matches the header line's trailing one.
                writer_GLS.WriteLine(Dobirka & ";" & CsvPole(Jmeno2) & ";" & CsvPole(Ulice2) & ";" & CsvPole(Obec2) & ";" & PSC2 & ";" & Republika & ";" & CsvPole(Tel) & ";" & VarSym & ";;" & CsvPole(TextEmail) & ";")
                PocetZapsanych = PocetZapsanych + 1


            Catch ex As Exception
                MsgBox("Error 335  " & ex.ToString)
            End Try '--jednoradek
        Next '--radek0

        ' Closing flushes the writer's buffer, which ReadAllText on the next line needs in order
        ' to see the complete file.
        writer_GLS.Close()
        ' Only echoes the written file to the console; the export itself is already complete at
        ' this point.
        Console.WriteLine(My.Computer.FileSystem.ReadAllText(file_name_GLS))
        ' Only the rows written are counted, not those that failed.
        MsgBox("Soubor CSV byl úspěšně vyexportován do zadaného umístění:" & vbLf & vbLf & Cesta_CSV_GLS.ToString & vbLf & vbLf & "Celkový počet zásilek: " & PocetZapsanych & "ks", MsgBoxStyle.Information, "Informace")
    End Sub

    ''' <summary>
    ''' Writes no header, then one line per row with these fields: company, country code, street,
    ''' town, postcode, an empty column, contact name, email, phone twice, a constant 1, note,
    ''' CharPozn, CenaCm2, celkovaCena and VarSym.
    ''' </summary>
    Private Sub BtnINTIMEexport_Click(sender As Object, e As EventArgs) Handles BtnINTIMEexport.Click

        Dim TypeEncoding = System.Text.Encoding.Default
        ' Uses the same trailing-backslash rule as the GLS export, giving a path ending in
        ' \Intime_export.csv.
        Dim file_name_INTIME As String = Cesta_CSV_INTIME.ToString & "Intime_export.csv"
        If Microsoft.VisualBasic.Right(Cesta_CSV_INTIME.ToString, 1) = "\" Then
        Else
            file_name_INTIME = Cesta_CSV_INTIME.ToString & "\Intime_export.csv"
        End If

        '================================================
        Dim writer_INTIME As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(file_name_INTIME, False, TypeEncoding)
        '------------------------------------------------
        Dim Obj_jmeno, Zkratka, TextEmail, FullName, DOB, Tel,
            Zeme, PSC2, Obec2, Ulice2, Firma2, Jmeno2 As String
        Dim RelForUh As String
        Dim VarSym As String
        Dim TextPozn As String
        Dim CharPozn As String
        ' A non-numeric cell value assigned to CenaCm2, or to celkovaCena through CInt, throws
        ' InvalidCastException, which the row's Catch reports, and the row is skipped.
        Dim CenaCm2 As Integer

        Dim Cod As String = "0"
        Dim celkovaCena As Decimal
        '-------------------------------------------------------------------------------------HEAD
        Dim pocetZasilek As Integer = 0
        Dim portPaid As Integer
        Dim radek0 As Integer
        For radek0 = 0 To DataGridHead.Rows.Count - 1 Step +1
            Try
                ' Unlike the GLS export, the phone and email lookups below have no inner Try, so a
                ' failure in either skips the whole row through the Catch at the end.
                Zkratka = "BO"
                Firma2 = DataGridHead.Rows(radek0).Cells("Firma2").Value.ToString
                Jmeno2 = DataGridHead.Rows(radek0).Cells("Jmeno2").Value.ToString
                If Firma2 = "" Then
                    Firma2 = Jmeno2
                End If
                Ulice2 = DataGridHead.Rows(radek0).Cells("Ulice2").Value.ToString
                FullName = ""
                DOB = ""
                Obj_jmeno = ""
                Tel = ""
                TextEmail = ""
                Obec2 = DataGridHead.Rows(radek0).Cells("Obec2").Value.ToString
                PSC2 = DataGridHead.Rows(radek0).Cells("PSC2").Value.ToString
                Zeme = DataGridHead.Rows(radek0).Cells("PSC2").Value.ToString
                If Zeme = "" Then
                    Zeme = "CZ"
                End If

                If TelefonFromAD.ToString = "true" Then
                    Dim Nazev_ID = DataGridHead.Rows(radek0).Cells("RefAD").Value.ToString

                    For riadok = 0 To DataGridViewAD.Rows.Count - 1 Step +1
                        If DataGridViewAD.Rows(riadok).Cells("ID").Value = Nazev_ID Then
                            Tel = DataGridViewAD.Rows(riadok).Cells("Tel").Value.ToString
                            Exit For
                        End If
                    Next
                ElseIf TelefonFromAD.ToString = "Utvar2" Then
                    Tel = DataGridHead.Rows(radek0).Cells("Utvar2").Value.ToString
                ElseIf TelefonFromAD.ToString = "Pozn" Then
                    Tel = DataGridHead.Rows(radek0).Cells("Pozn").Value.ToString
                ElseIf TelefonFromAD.ToString = "Tel" Then
                    Tel = DataGridHead.Rows(radek0).Cells("Tel").Value.ToString
                ElseIf TelefonFromAD.ToString = "false" Then
                    Tel = ""
                End If

                ' With TelefonEditFormat set to "true", spaces are removed and a leading 420 or
                ' +420 is cut by keeping the last nine characters. Example: "+420 602 123 456"
                ' becomes "+420602123456", the 420 test fails, the +420 test passes, and Right
                ' gives "602123456". A 00420 prefix matches neither test and is kept.
                If TelefonEditFormat.ToString = "true" Then
                    Tel = Tel.Replace(" ", "")
                    If Microsoft.VisualBasic.Left(Tel, 3) = "420" Then
                        Tel = Microsoft.VisualBasic.Right(Tel, 9)
                    End If
                    If Microsoft.VisualBasic.Left(Tel, 4) = "+420" Then
                        Tel = Microsoft.VisualBasic.Right(Tel, 9)
                    End If
                End If

                If Zkratka = "BO" Then
                    Cod = "30000"
                End If
                If Zkratka = "BB" Then
                    Cod = "500"
                End If
                If Zkratka = "BA" Or Zkratka = "R" Or Zkratka = "RD" Then
                    Cod = "0"
                End If

                RelForUh = DataGridHead.Rows(radek0).Cells("RelForUh").Value.ToString
                If RelForUh = "4" Then 'uhrady
                    If Zkratka = "BO" Or Zkratka = "BB" Then
                        ' CInt rounds half to even, so a KcCelkem of 1250.5 becomes 1250 before
                        ' being stored in the Decimal celkovaCena.
                        celkovaCena = CInt(DataGridHead.Rows(radek0).Cells("KcCelkem").Value)
                        portPaid = 1
                    Else
                        celkovaCena = CInt(DataGridHead.Rows(radek0).Cells("KcCelkem").Value)
                        portPaid = 1
                    End If
                Else 'vratky a ostatni
                    celkovaCena = 0
                    portPaid = 0
                End If


                ' The implicit conversion to Integer rounds the same way as CInt, so on CZK
                ' payment rows CenaCm2 and celkovaCena hold the same number.
                CenaCm2 = DataGridHead.Rows(radek0).Cells("KcCelkem").Value

                If EmailFromAD.ToString = "true" Then
                    Dim Nazev_ID = DataGridHead.Rows(radek0).Cells("RefAD").Value.ToString

                    For riadok = 0 To DataGridViewAD.Rows.Count - 1 Step +1
                        If DataGridViewAD.Rows(riadok).Cells("ID").Value = Nazev_ID Then

                            TextEmail = DataGridViewAD.Rows(riadok).Cells("Email").Value.ToString
                            Exit For
                        End If
                    Next
                ElseIf EmailFromAD.ToString = "Pozn2" Then
                    TextEmail = DataGridHead.Rows(radek0).Cells("Pozn2").Value.ToString
                ElseIf EmailFromAD.ToString = "Email" Then
                    TextEmail = DataGridHead.Rows(radek0).Cells("Email").Value.ToString
                ElseIf EmailFromAD.ToString = "false" Then
                    TextEmail = ""
                End If

                ' TextPozn is assigned on every path, so a note never carries over from the
                ' previous row.
                If ICO = "04873149" Then
                    TextPozn = DataGridHead.Rows(radek0).Cells("Pozn2").Value.ToString
                ElseIf ICO = "28798805" Then
                    TextPozn = ""
                Else
                    TextPozn = DataGridHead.Rows(radek0).Cells("Pozn").Value.ToString
                End If

                RelForUh = DataGridHead.Rows(radek0).Cells("RelForUh").Value.ToString
                VarSym = DataGridHead.Rows(radek0).Cells("VarSym").Value.ToString


                ' PoznamkaAS names the head-grid column to read; a name that is not a column of
                ' the grid makes Cells throw and the row is skipped. With "cislo" a value of 15
                ' becomes "Faktura číslo: 15".
                If PoznamkaAS.ToString <> "false" Then
                    CharPozn = DataGridHead.Rows(radek0).Cells(PoznamkaAS.ToString).Value.ToString
                    If PoznamkaAS.ToString = "cislo" Then
                        CharPozn = "Faktura číslo: " & CharPozn
                    End If

                Else
                    CharPozn = ""
                End If

                ' Incremented before the currency check; a row refused by the licence branch is
                ' taken off again.
                pocetZasilek = pocetZasilek + 1
                ' A CmCelkem other than "0" takes the foreign-currency path: payment rows take
                ' CmCelkem as celkovaCena without CInt rounding, while CenaCm2 keeps the KcCelkem
                ' value. On this path a line, with country "SK", is written only for ICO 24294195.
                If DataGridHead.Rows(radek0).Cells("CmCelkem").Value <> "0" Then
                    'tato zasilka je v jiné mene

                    If RelForUh = "4" Then 'uhrady
                        celkovaCena = DataGridHead.Rows(radek0).Cells("CmCelkem").Value
                        portPaid = 1
                    Else
                        portPaid = 0
                    End If

                    If ICO = "24294195" Then

                        writer_INTIME.WriteLine(CsvPole(Firma2) & ";" & "SK" & ";" & CsvPole(Ulice2) & ";" & CsvPole(Obec2) & ";" & PSC2 & ";;" & CsvPole(Jmeno2) & ";" & CsvPole(TextEmail) & ";" & CsvPole(Tel) & ";" & CsvPole(Tel) & ";1;" & CsvPole(TextPozn) & ";" & CsvPole(CharPozn) & ";" & CenaCm2 & ";" & celkovaCena & ";" & VarSym)

                    Else

                        ' The dialog appears once for every such row, and nothing is written for
                        ' it.
                        MsgBox("Byla nalezena označená faktura v jiné měně - pro tuto funkci exportu nemáte zakoupenou licenci. Označujte pouze faktury v CZK, popř. kontaktujte autora programu pro dokoupení potřebné licence.", MsgBoxStyle.Exclamation, "Chyba licence!")
                        pocetZasilek = pocetZasilek - 1
                    End If

                Else
                    '-----------------------------------
                    '-----------------------------------
                    writer_INTIME.WriteLine(CsvPole(Firma2) & ";" & "CZ" & ";" & CsvPole(Ulice2) & ";" & CsvPole(Obec2) & ";" & PSC2 & ";;" & CsvPole(Jmeno2) & ";" & CsvPole(TextEmail) & ";" & CsvPole(Tel) & ";" & CsvPole(Tel) & ";1;" & CsvPole(TextPozn) & ";" & CsvPole(CharPozn) & ";" & CenaCm2 & ";" & celkovaCena & ";" & VarSym)

                End If
            Catch ex As Exception
                ' A row that throws before the count is incremented leaves pocetZasilek unchanged.
                MsgBox(ex.ToString)
            End Try '--jednoradek
        Next '--radek0

        ' Flushes the buffered lines before the file is read back on the next line.
        writer_INTIME.Close()
        Console.WriteLine(My.Computer.FileSystem.ReadAllText(file_name_INTIME))


        ' The total is pocetZasilek, the rows written.
        MsgBox("Soubor CSV byl úspěšně vyexportován do zadaného umístění:" & vbLf & vbLf & Cesta_CSV_INTIME.ToString & vbLf & vbLf & "Celkový počet zásilek: " & pocetZasilek & "ks", MsgBoxStyle.Information, "Informace")

    End Sub
End Class
