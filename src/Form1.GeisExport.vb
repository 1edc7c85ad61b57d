' Writes GEIS_export.csv into the folder held in Cesta_CSV_GEIS, with one semicolon-separated line
' for each row of DataGridHead. For each row it copies the address fields and takes phone and
' e-mail from a source chosen by the TelefonFromAD and EmailFromAD settings: either a lookup in
' DataGridViewAD by RefAD, or a column of the head row. RelForUh and CmCelkem decide the
' cash-on-delivery amount and the piece count. Text fields go through CsvPole before being joined.
' Each row runs in its own Try, so a failing row shows its exception and the loop goes on with the
' next row. After the loop the file is closed, echoed to the console and the shipment count is
' reported.
Imports System.IO
Imports System.Text

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " GEIS export "

    Private Sub BtnGEISexport_Click(sender As Object, e As EventArgs) Handles BtnGEISexport.Click
        'This sub exports data From program To 'GEIS_export.csv' file


        Dim Kodovani As Encoding = Encoding.Default


        Dim cestaGEIS As String
        ' The file name is appended directly when the folder already ends with a backslash;
        ' otherwise a backslash is inserted. For example, both "C:\Exp" and "C:\Exp\" give
        ' "C:\Exp\GEIS_export.csv".
        cestaGEIS = Cesta_CSV_GEIS.ToString + "GEIS_export.csv"

        If Strings.Right(Cesta_CSV_GEIS.ToString, 1) = "\" Then
        Else
            cestaGEIS = Cesta_CSV_GEIS.ToString + "\GEIS_export.csv"
        End If

        Dim writer As StreamWriter
        ' False means any existing file is overwritten, not appended to. One writer is opened
        ' here, shared by every row of the loop and closed only after the loop.
        writer = My.Computer.FileSystem.OpenTextFileWriter(cestaGEIS, False, Kodovani)

        Dim VarTyp As String
        Dim FirmaGEIS As String
        Dim JmenoGEIS As String
        Dim UliceGEIS As String
        Dim City As String
        Dim Adress1 As String
        Dim Adress2 As String
        Dim Email2 As String
        Dim ZipCodeGEIS As String
        Dim Phone As String
        Dim Email As String
        Dim CountryCodeGEIS As String
        Dim ExtRefGEIS As String
        Dim Pozn As String
        Dim Lang As String
        Dim RelForUh As String
        Dim Dobirka As Integer
        Dim VarSym As String
        Dim VarSym2 As String
        Dim PocetKs As Integer


        Dim PoznamkaAS2 As String
        Dim Cod As String


        Dim Radek As Integer
        Dim PocetZapsanych As Integer

        '-------------------------------------------------------------------------------------------
        Cod = "0"


        ' This counter becomes the first field of each written line, so the lines are numbered
        ' from 1.
        PocetZapsanych = 0

        For Radek = 0 To DataGridHead.Rows.Count - 1
            Try

                ' VarTyp is set to "BO" on every row, so only the BO branches below are taken. Cod
                ' becomes "30000", and with RelForUh "4" ExtRefGEIS starts as "41".
                VarTyp = "BO"
                FirmaGEIS = DataGridHead.Rows(Radek).Cells("Firma2").Value.ToString
                JmenoGEIS = DataGridHead.Rows(Radek).Cells("Jmeno2").Value.ToString
                ' A row with no company uses the person's name in the company field.
                If FirmaGEIS = "" Then
                    FirmaGEIS = JmenoGEIS
                End If
                UliceGEIS = DataGridHead.Rows(Radek).Cells("Ulice2").Value.ToString
                Adress1 = ""
                Adress2 = ""
                Email2 = ""
                Phone = ""
                Email = ""
                City = DataGridHead.Rows(Radek).Cells("Obec2").Value.ToString
                ZipCodeGEIS = DataGridHead.Rows(Radek).Cells("PSC2").Value.ToString

                CountryCodeGEIS = DataGridHead.Rows(Radek).Cells("PSC2").Value.ToString
                If CountryCodeGEIS = "" Then
                    CountryCodeGEIS = "CZ"
                End If

                ' Phone and Email start empty on each row, so a row whose RefAD finds no match,
                ' or a setting matching none of these values, gets none.
                If TelefonFromAD.ToString = "true" Then ' telefon z AD
                    ' The lookup compares the ID cell with RefAD late-bound and stops at the first
                    ' match, so duplicate IDs in DataGridViewAD yield the first row's phone.
                    Dim RefADtel As String = DataGridHead.Rows(Radek).Cells("RefAD").Value.ToString
                    Dim PocitadloADT As Integer
                    For PocitadloADT = 0 To DataGridViewAD.Rows.Count - 1
                        If DataGridViewAD.Rows(PocitadloADT).Cells("ID").Value = RefADtel Then
                            Phone = DataGridViewAD.Rows(PocitadloADT).Cells("Tel").Value.ToString
                            Exit For
                        End If
                    Next

                ElseIf TelefonFromAD.ToString = "Utvar2" Then ' telefon ze sloupce Útvar2'
                    Phone = DataGridHead.Rows(Radek).Cells("Utvar2").Value.ToString
                ElseIf TelefonFromAD.ToString = "Pozn" Then ' telefon ze sloupce Pozn v hlavičce
                    Phone = DataGridHead.Rows(Radek).Cells("Pozn").Value.ToString
                ElseIf TelefonFromAD.ToString = "Tel" Then ' telefon ze sloupce Tel v hlavičce
                    Phone = DataGridHead.Rows(Radek).Cells("Tel").Value.ToString
                    ' With the "Tel" setting, an empty Tel cell falls back to GSM.
                    If Phone = "" Then
                        Phone = DataGridHead.Rows(Radek).Cells("GSM").Value.ToString
                    End If
                ElseIf TelefonFromAD.ToString = "GSM" Then ' Telefon ze sloupce GSM v hlavičce
                    Phone = DataGridHead.Rows(Radek).Cells("GSM").Value.ToString
                ElseIf TelefonFromAD.ToString = "false" Then
                    Phone = ""
                End If

                If TelefonEditFormat.ToString = "true" Then ' Toto by mělo upravit telefony tak aby byly v 00000000

                    ' Worked example: "+420 123 456 789" loses its spaces to become
                    ' "+420123456789". The "420" test fails because the text starts with "+42",
                    ' while the "+420" test keeps the last nine digits, "123456789".
                    ' "420123456789" is cut to the same value by the first test.
                    Phone = Phone.Replace(" ", "") ' Zlikvidovat veškeré mezery v telefonním čísle
                    If Strings.Left(Phone, 3) = "420" Then Phone = Strings.Right(Phone, 9)
                    If Strings.Left(Phone, 4) = "+420" Then Phone = Strings.Right(Phone, 9)
                End If

                If VarTyp = "BO" Then Cod = "30000"
                If VarTyp = "BB" Then Cod = "500"
                If VarTyp = "BA" Or VarTyp = "R" Or VarTyp = "RD" Then Cod = "0"

                RelForUh = DataGridHead.Rows(Radek).Cells("RelForUh").Value.ToString
                ' Only RelForUh "4" gives a cash-on-delivery amount and one piece. Any other value
                ' leaves ExtRefGEIS empty, Dobirka 0 and PocetKs 0.
                If RelForUh = "4" Then
                    If VarTyp = "BO" Or VarTyp = "BB" Then
                        ExtRefGEIS = "41"
                        ' Dobirka is Integer, so a decimal total is rounded to even, e.g. 1234.5
                        ' becomes 1234. A non-numeric value throws and the row is skipped.
                        Dobirka = DataGridHead.Rows(Radek).Cells("KcCelkem").Value
                        PocetKs = 1
                    Else
                        ExtRefGEIS = "4"
                        Dobirka = DataGridHead.Rows(Radek).Cells("KcCelkem").Value
                        PocetKs = 1
                    End If
                Else
                    ExtRefGEIS = ""
                    Dobirka = 0
                    PocetKs = 0
                End If

                If EmailFromAD.ToString = "true" Then ' Email z AD
                    Dim RefADemail As String = DataGridHead.Rows(Radek).Cells("RefAD").Value.ToString
                    Dim PocitadloAD As Integer
                    For PocitadloAD = 0 To DataGridViewAD.Rows.Count - 1

                        ' Same first-match lookup as for the phone, but reading the Email column
                        ' of DataGridViewAD.
                        If DataGridViewAD.Rows(PocitadloAD).Cells("ID").Value = RefADemail Then
                            Email = DataGridViewAD.Rows(PocitadloAD).Cells("Email").Value.ToString ' email z pole email z AD
                            Exit For
                        End If


                    Next

                ElseIf EmailFromAD.ToString = "Pozn2" Then ' Email ze sloupce Pozn2
                    Email = DataGridHead.Rows(Radek).Cells("Pozn2").Value.ToString
                ElseIf EmailFromAD.ToString = "Email" Then ' Email ze sloupce Email v hlavičce
                    Email = DataGridHead.Rows(Radek).Cells("Email").Value.ToString
                ElseIf EmailFromAD.ToString = "false" Then
                    Email = ""
                End If


                ' Contact codes are appended as follows: phone and e-mail give "45", e-mail only
                ' gives "46", phone only gives "34", and neither adds nothing. A "+" separates the
                ' code from an existing value. For example, RelForUh 4 with both contacts gives
                ' "41+45".
                If ExtRefGEIS <> "" Then
                    If Phone <> "" And Email <> "" Then
                        ExtRefGEIS = ExtRefGEIS + "+" + "45"
                    ElseIf Phone = "" And Email <> "" Then
                        ExtRefGEIS = ExtRefGEIS + "+" + "46"
                    ElseIf Phone <> "" And Email = "" Then
                        ExtRefGEIS = ExtRefGEIS + "+" + "34"
                    End If
                Else
                    If Phone <> "" And Email <> "" Then
                        ExtRefGEIS = ExtRefGEIS + "" + "45"
                    ElseIf Phone = "" And Email <> "" Then
                        ExtRefGEIS = ExtRefGEIS + "" + "46"
                    ElseIf Phone <> "" And Email = "" Then
                        ExtRefGEIS = ExtRefGEIS + "" + "34"
                    End If
                End If

                If VarTyp = "BO" Then
                    ' FirC and FirS read the same Firma2 cell, so the test is simply whether
                    ' Firma2 is non-empty. For example, "41+45" becomes "41+45+40", and an empty
                    ' ExtRefGEIS becomes "40".
                    Dim FirC As String = DataGridHead.Rows(Radek).Cells("Firma2").Value.ToString
                    Dim FirS As String = DataGridHead.Rows(Radek).Cells("Firma2").Value.ToString
                    If ExtRefGEIS <> "" Then
                        If FirC <> "" Or FirS <> "" Then
                            ExtRefGEIS = ExtRefGEIS + "+" + "40"
                        End If
                    Else
                        If FirC <> "" Or FirS <> "" Then
                            ExtRefGEIS = ExtRefGEIS + "40"
                        End If
                    End If
                End If

                Dim FirC2 As String = DataGridHead.Rows(Radek).Cells("Firma2").Value.ToString
                Dim FirS2 As String = DataGridHead.Rows(Radek).Cells("Firma2").Value.ToString
                ' Lang is "P" when Firma2 has a value and "F" otherwise.
                If FirC2 <> "" Or FirS2 <> "" Then
                    Lang = "P"
                Else
                    Lang = "F"
                End If

                If DataGridHead.Rows(Radek).Cells("Pozn").Value = Nothing Then

                End If

                Pozn = DataGridHead.Rows(Radek).Cells("Pozn").Value.ToString
                RelForUh = DataGridHead.Rows(Radek).Cells("RelForUh").Value.ToString
                ' Both branches read the same VarSym cell, so VarSym2 does not depend on RelForUh.
                If RelForUh = "4" Then
                    VarSym2 = DataGridHead.Rows(Radek).Cells("VarSym").Value.ToString

                Else
                    VarSym2 = DataGridHead.Rows(Radek).Cells("VarSym").Value.ToString
                End If

                ' VarSym keeps the symbol only when ExtRefGEIS starts with "41", which here
                ' happens when RelForUh is "4".
                If Strings.Left(ExtRefGEIS, 2) = "41" Then
                    VarSym = VarSym2
                Else
                    VarSym = ""
                End If

                ' "false" turns the note off. Any other value is used as a DataGridHead column
                ' name, so a value naming no column throws and the row lands in the Catch. The
                ' value "cislo" also gets the "Faktura číslo: " prefix.
                If PoznamkaAS.ToString = "false" Then
                    PoznamkaAS2 = ""
                Else
                    PoznamkaAS2 = DataGridHead.Rows(Radek).Cells(PoznamkaAS.ToString).Value.ToString
                    If PoznamkaAS.ToString = "cislo" Then
                        PoznamkaAS2 = "Faktura číslo: " + PoznamkaAS2
                    End If
                End If

                ' Rows that throw before this point get no number, and a refused row gives its
                ' number back.
                PocetZapsanych = PocetZapsanych + 1

                'Begin program writing to file

                If DataGridHead.Rows(Radek).Cells("CmCelkem").Value <> "0" Then

                    ' When CmCelkem is not "0", the RelForUh 4 amount is taken from CmCelkem
                    ' instead of KcCelkem, again converted into the Integer Dobirka. Other
                    ' RelForUh values keep Dobirka at 0 and set the pieces to 0.
                    If RelForUh = "4" Then
                        Dobirka = DataGridHead.Rows(Radek).Cells("CmCelkem").Value
                        PocetKs = 1
                    Else
                        PocetKs = 0
                    End If


                    ' In this branch, only a Firma2 equal to this exact value is written, and it
                    ' ends with "SK". Any other Firma2 is refused.
                    If FirC2 = "24294195" Then
                        ' Field order is number, company, name, street, city, ZIP, phone, price,
                        ' pieces, VarSym2, e-mail, note, then "SK". Rows at the other branch end with
                        ' two empty fields instead.
                        writer.WriteLine(PocetZapsanych & "" & ";" & CsvPole(FirmaGEIS) & ";" & CsvPole(JmenoGEIS) & ";" & CsvPole(UliceGEIS) & ";" & CsvPole(City) & ";" & ZipCodeGEIS & ";" & CsvPole(Phone) & ";" & Dobirka & ";" & PocetKs & ";" & VarSym2 & ";" & CsvPole(Email) & ";" & CsvPole(PoznamkaAS2) & ";" & "SK")
                    Else
                        ' The dialog appears once for each refused row, so several such rows raise
                        ' several dialogs during one export.
                        MsgBox("Byla nalezena označená faktura v jiné měně - pro tuto funkci exportu nemáte zakoupenou licenci. Označujte pouze faktury v CZK, popř. kontaktujte autora programu pro dokoupení potřebné licence.", MsgBoxStyle.Exclamation, "Chyba licence!")
                        PocetZapsanych = PocetZapsanych - 1
                    End If

                Else
                    ' Rows whose CmCelkem is "0" skip the Firma2 check and are always written,
                    ' with the amount from KcCelkem.
                    writer.WriteLine(PocetZapsanych & "" & ";" & CsvPole(FirmaGEIS) & ";" & CsvPole(JmenoGEIS) & ";" & CsvPole(UliceGEIS) & ";" & CsvPole(City) & ";" & ZipCodeGEIS & ";" & CsvPole(Phone) & ";" & Dobirka & ";" & PocetKs & ";" & VarSym2 & ";" & CsvPole(Email) & ";" & CsvPole(PoznamkaAS2) & ";" & ";")
                End If

            Catch ex As Exception
                ' The dialog shows the full exception text, stack trace included. The loop then
                ' continues with the next row.
                MsgBox(ex.ToString)
            End Try
        Next

        ' Closing flushes the buffered lines, so it must happen before the file is read back on
        ' the next line.
        writer.Close()

        ' The whole exported file is read back and printed to the console.
        Console.WriteLine(My.Computer.FileSystem.ReadAllText(cestaGEIS))

        ' PocetZapsanych counts the rows written, so rows that failed or were refused are left out.
        MsgBox("Soubor CSV byl úspěšně vyexportován do zadaného umístění:" & vbLf & vbLf & Cesta_CSV_GEIS.ToString & vbLf & vbLf & "Celkový počet zásilek: " & PocetZapsanych & "ks", MsgBoxStyle.Information, "Informace")

    End Sub


#End Region


End Class
