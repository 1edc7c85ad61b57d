' Writes every row of DataGridHead as one semicolon-separated line to Ulozenka_export.csv in the
' folder Cesta_CSV_VydejniMista, under a fixed 24-column header. Each row passes through separate
' Try blocks in a fixed order: name split, contact data, order data, pickup branch, carrier
' service, and cash-on-delivery amount with currency. The form-level settings TelefonFromAD,
' TelefonEditFormat, EmailFromAD, PoznamkaAS and ICO decide which grid columns feed each field.
' The message boxes give each failure its own outcome: a skipped row, a row written anyway, or the
' end of the whole export.
Imports System.Data.OleDb
Imports System.IO
Imports System.Text

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Globalni promenne"
    'globalni promenne

#End Region

#Region " Rucni Generator vydejek - pro ULOZENKU "
    ''' <summary>
    ''' Rucni Generator vydejek - pro ULOZENKU
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnUlozenkaExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnUlozenkaExport.Click
        ' Encoding.Default is the system ANSI code page on .NET Framework, so the Czech header
        ' text is written in that code page, not UTF-8.
        Dim Kodovani As System.Text.Encoding = System.Text.Encoding.Default

        'soubor pro export 
        Dim Soubor As String
        Soubor = Cesta_CSV_VydejniMista.ToString + "Ulozenka_export.csv"
        ' A separator is added only when the path lacks one, so both "C:\exp" and "C:\exp\" give
        ' "C:\exp\Ulozenka_export.csv".
        Dim strPosledniZnak As String = Microsoft.VisualBasic.Right(Cesta_CSV_VydejniMista.ToString, 1)
        If strPosledniZnak = "\" Then
        Else
            Soubor = Cesta_CSV_VydejniMista.ToString + "\" + "Ulozenka_export.csv"
        End If
        ' Append is False, so each run replaces the previous export file instead of adding to it.
        Dim objWriter As System.IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(Soubor, False, Kodovani)

        'nazev sloupcu CSV
        objWriter.WriteLine("objednávka;jméno;příjmení;email;telefon;balíků;dobírka;heslo;vyzvednutí;podatelna;variabil;poznámka;kód zák.;plnoletost;prijimat_karty;firma;ulice;obec;psc;pojisteni;vaha;měna;stát;prepravní služba")


        ' These variables live for the whole method and are shared by all rows, so a field that a
        ' failed step leaves unset keeps the previous row's value.
        Dim CisloObjednávky As String
        Dim Jmeno As String, Jmeno2() As String
        Dim Email As String
        Dim Telefon As String
        Dim Firma As String
        Dim Ulice As String
        Dim Ulice1, Ulice2 As String
        Dim Obec As String
        Dim PSC As String
        Dim PoznamkaDopravce As String
        Dim Heslo2 As String
        Dim Pozn As String
        Dim RelForUh As String
        Dim VarSym As String
        Dim VyzvPobocka As String
        Dim Pojisteni As String
        Dim DobirkaCastka As Decimal
        Dim Menamista As String
        Dim StatMistoDoruceni As String
        Dim Poznamka1 As String
        Dim strAKCE As String
        Dim iRadek As Integer
        ' Rises only after a line is written, so it feeds the total in the closing message.
        Dim PocetZapsanych As Integer = 0

#Region "Cyklus pro definice promennych"

        For iRadek = 0 To DataGridHead.Rows.Count - 1

            ' The variables are declared outside the loop. Telefon, Email and strAKCE start empty
            ' on each row, and a row whose contact or amount step fails is left out.
            Try
                '************************* Příprava promenných ****************************
                Jmeno = DataGridHead.Rows(iRadek).Cells("Jmeno2").Value.ToString
                ' Example: "Jan Novak" becomes "Jan Novak " and splits to {"Jan","Novak",""},
                ' giving first name Jan and surname Novak. With "Jan Petr Novak" the surname field
                ' gets "Petr" and the third word is not written.
                Try
                    ' The added space gives a one-word name an empty surname instead of no second part.
                    Jmeno2 = (Jmeno & " ").Split(" ")
                Catch ex As Exception
                    ' The row continues after this message, so Jmeno2 still holds the previous
                    ' row's parts. On the first row it is Nothing, the write then fails, and the
                    ' 880 handler catches it.
                    MsgBox("Chyba 881 " & ex.Message, MsgBoxStyle.Exclamation, "Chyba!")
                End Try

                Try

                    Firma = DataGridHead.Rows(iRadek).Cells("Firma2").Value.ToString
                    ' A row with no company puts the full person name in the firma column.
                    If Firma = "" Then
                        Firma = Jmeno
                    End If
                    Ulice = DataGridHead.Rows(iRadek).Cells("Ulice2").Value.ToString
                    Ulice1 = ""
                    Ulice2 = ""
                    Heslo2 = ""
                    ' Telefon and Email are cleared for each row, so an unknown source setting or
                    ' a failed ID lookup leaves them empty instead of carrying over the last row's
                    ' contact.
                    Telefon = ""
                    Email = ""
                    Obec = DataGridHead.Rows(iRadek).Cells("Obec2").Value.ToString
                    PSC = DataGridHead.Rows(iRadek).Cells("PSC2").Value.ToString
                    Pozn = DataGridHead.Rows(iRadek).Cells("Pozn").Value.ToString
                    '*********************** Export telefonu ********************

                    If TelefonFromAD.ToString = "true" Then
                        Dim RefAD As String
                        Dim r As Integer
                        ' RefAD links the head row to the ID column of DataGridViewAD, which holds
                        ' the Tel and Email used when the source setting is "true".
                        RefAD = DataGridHead.Rows(iRadek).Cells("RefAD").Value.ToString
                        For r = 0 To DataGridViewAD.Rows.Count - 1
                            If DataGridViewAD.Rows(r).Cells("ID").Value = RefAD Then
                                Telefon = DataGridViewAD.Rows(r).Cells("Tel").Value.ToString
                                ' The first matching ID wins. If no ID matches, Telefon stays empty.
                                Exit For
                            End If
                        Next
                    Else
                        ' Any value other than "true" names a head column to read the phone from.
                        ' Unknown values leave the empty phone set above.
                        If TelefonFromAD.ToString = "Utvar2" Then
                            Telefon = DataGridHead.Rows(iRadek).Cells("Utvar2").Value.ToString
                        Else
                            If TelefonFromAD.ToString = "Pozn" Then
                                Telefon = DataGridHead.Rows(iRadek).Cells("Pozn").Value.ToString
                            Else
                                If TelefonFromAD.ToString = "Tel" Then
                                    Telefon = DataGridHead.Rows(iRadek).Cells("Tel").Value.ToString
                                Else
                                    If TelefonFromAD.ToString = "false" Then
                                        Telefon = ""
                                    End If
                                End If
                            End If
                        End If
                    End If
                    ' Example: "+420 603 123 456" loses its spaces to give "+420603123456". The
                    ' three-character check sees "+42", the four-character check matches "+420",
                    ' and Right keeps "603123456". A bare "420603123456" is cut by the first check
                    ' instead.
                    If TelefonEditFormat.ToString = "true" Then
                        Telefon = Telefon.Replace(" ", "")

                        Dim strPrvniZnak As String = Microsoft.VisualBasic.Left(Telefon, 3)
                        If strPrvniZnak = "420" Then
                            Telefon = Microsoft.VisualBasic.Right(Telefon, 9)
                        End If

                        Dim strPrvniZnak2 As String = Microsoft.VisualBasic.Left(Telefon, 4)

                        If strPrvniZnak2 = "+420" Then
                            Telefon = Microsoft.VisualBasic.Right(Telefon, 9)
                        End If

                    End If
                    '*********************** Export emailu ********************

                    If EmailFromAD.ToString = "true" Then
                        Dim RefAD As String
                        Dim r As Integer
                        ' Same lookup as for the phone, reading the Email column of the first
                        ' matching ID.
                        RefAD = DataGridHead.Rows(iRadek).Cells("RefAD").Value.ToString
                        For r = 0 To DataGridViewAD.Rows.Count - 1
                            If DataGridViewAD.Rows(r).Cells("ID").Value = RefAD Then
                                Email = DataGridViewAD.Rows(r).Cells("Email").Value.ToString
                                Exit For
                            End If
                        Next
                    Else
                        ' As with the phone, the setting names a head column, and "false" or an
                        ' unknown value leaves Email empty.
                        If EmailFromAD.ToString = "Pozn2" Then
                            Email = DataGridHead.Rows(iRadek).Cells("Pozn2").Value.ToString
                        Else
                            If EmailFromAD.ToString = "Email" Then
                                Email = DataGridHead.Rows(iRadek).Cells("Email").Value.ToString
                            Else
                                If EmailFromAD.ToString() = "false" Then
                                    Email = ""
                                End If
                            End If
                        End If
                    End If

                Catch ex As Exception
                    ' Continue For skips the row, so no line is written and it is not counted.
                    MsgBox("Chyba 882 " & ex.Message, MsgBoxStyle.Exclamation, "Chyba!")
                    Continue For
                End Try

                Try
                    ' Poznamka1 is written in the 21st field, the one headed vaha.
                    Poznamka1 = DataGridHead.Rows(iRadek).Cells("Pozn2").Value.ToString
                    ' RelForUh "4" is what later makes the row carry a cash-on-delivery amount.
                    RelForUh = DataGridHead.Rows(iRadek).Cells("RelForUh").Value.ToString
                    If RelForUh = "4" Then
                        VarSym = DataGridHead.Rows(iRadek).Cells("VarSym").Value.ToString

                    Else
                        VarSym = DataGridHead.Rows(iRadek).Cells("VarSym").Value.ToString
                    End If
                    CisloObjednávky = DataGridHead.Rows(iRadek).Cells("CisloObj").Value.ToString

                    ' PoznamkaAS holds a column name. The value "cislo" also gets the "Faktura
                    ' číslo: " prefix.
                    If PoznamkaAS.ToString <> "false" Then
                        PoznamkaDopravce = DataGridHead.Rows(iRadek).Cells(PoznamkaAS.ToString).Value.ToString
                        If PoznamkaAS.ToString = "cislo" Then PoznamkaDopravce = "Faktura číslo: " & PoznamkaDopravce
                    Else
                        PoznamkaDopravce = ""
                    End If


                Catch ex As Exception
                    ' This handler does not skip the row, so the order number, VarSym and
                    ' Poznamka1 may still hold the previous row's values when the line is written.
                    MsgBox("Chyba 883 " & ex.Message, MsgBoxStyle.Exclamation, "Chyba!")
                End Try


                ' The posting-office code depends on ICO and goes into the "podatelna" column. Any
                ' other ICO leaves the column empty.
                Dim Podatelna As String
                Podatelna = ""
                If ICO = "27085431" Then Podatelna = "ostra"
                If ICO = "28798805" Then Podatelna = "4"

                '***************************************************

                VyzvPobocka = ""
                Try
                    If ICO = "27085431xxx" Then
                        If DataGridHead.Rows(iRadek).Cells("RefDopravci").Value = "2" Then VyzvPobocka = "pha4"
                        If DataGridHead.Rows(iRadek).Cells("RefDopravci").Value = "4" Then VyzvPobocka = "brno"
                        If DataGridHead.Rows(iRadek).Cells("RefDopravci").Value = "5" Then VyzvPobocka = "ostra"
                        If DataGridHead.Rows(iRadek).Cells("RefDopravci").Value = "6" Then VyzvPobocka = "hk"
                        If DataGridHead.Rows(iRadek).Cells("RefDopravci").Value = "7" Then VyzvPobocka = "pha9"
                        If DataGridHead.Rows(iRadek).Cells("RefDopravci").Value = "8" Then VyzvPobocka = "brno2"
                        If DataGridHead.Rows(iRadek).Cells("RefDopravci").Value = "9" Then VyzvPobocka = "ol"
                        If DataGridHead.Rows(iRadek).Cells("RefDopravci").Value = "10" Then VyzvPobocka = "plzen"
                        If DataGridHead.Rows(iRadek).Cells("RefDopravci").Value = "11" Then VyzvPobocka = "cb"
                        If DataGridHead.Rows(iRadek).Cells("RefDopravci").Value = "12" Then VyzvPobocka = "usti"
                        If DataGridHead.Rows(iRadek).Cells("RefDopravci").Value = "13" Then VyzvPobocka = "pha7"
                        If DataGridHead.Rows(iRadek).Cells("RefDopravci").Value = "14" Then VyzvPobocka = "zlin"
                        If DataGridHead.Rows(iRadek).Cells("RefDopravci").Value = "15" Then VyzvPobocka = "rudna"
                        If DataGridHead.Rows(iRadek).Cells("RefDopravci").Value = "16" Then VyzvPobocka = "pha1"
                        If DataGridHead.Rows(iRadek).Cells("RefDopravci").Value = "17" Then VyzvPobocka = "lib"
                        If DataGridHead.Rows(iRadek).Cells("RefDopravci").Value = "18" Then VyzvPobocka = "brno3"
                        If DataGridHead.Rows(iRadek).Cells("RefDopravci").Value = "19" Then VyzvPobocka = "pha_p"
                        If DataGridHead.Rows(iRadek).Cells("RefDopravci").Value = "20" Then VyzvPobocka = "blava"
                    Else
                        VyzvPobocka = ""
                    End If

                    ' For this ICO the pickup branch code comes from the Utvar2 cell. For the next
                    ' ICO it comes from Pozn.
                    If ICO = "27085431" Then
                        'ceska posta
                        VyzvPobocka = DataGridHead.Rows(iRadek).Cells("Utvar2").Value
                    End If

                    If ICO = "28798805" Then
                        'PPL
                        VyzvPobocka = DataGridHead.Rows(iRadek).Cells("Pozn").Value
                    End If

                Catch ex As Exception
                    ' Assigning an empty (DBNull) cell to the String VyzvPobocka throws. That ends
                    ' the whole export here, not just this row.
                    MsgBox("Chyba -  export byl přerušen. U zásilky patrně chybí zadání pobočky vyzvednutí. VS= " & VarSym.ToString)
                    ' Closing keeps the rows written so far in the file. Exit Sub skips the
                    ' closing message and its count.
                    objWriter.Close()
                    Exit Sub
                End Try

                '****************************** Pobocka vyzvednuti / Pobocka vraceni *********************
                strAKCE = ""
                ' The service code in VPrVprUTService is turned into a carrier-service name only
                ' for this ICO. For other ICOs and unlisted codes the last column stays empty.
                Try
                    If ICO = "27085431" Then

                        '*************************** Ceska posta ************************
                        'dle ceniku ceske posty
                        If DataGridHead.Rows(iRadek).Cells("VPrVprUTService").Value = "1" Then strAKCE = "ulozenka"
                        If DataGridHead.Rows(iRadek).Cells("VPrVprUTService").Value = "3" Then strAKCE = "dpd_classic"
                        If DataGridHead.Rows(iRadek).Cells("VPrVprUTService").Value = "4" Then strAKCE = "dpd_private"
                        If DataGridHead.Rows(iRadek).Cells("VPrVprUTService").Value = "5" Then strAKCE = "ulozenka_parcelshop"
                        If DataGridHead.Rows(iRadek).Cells("VPrVprUTService").Value = "11" Then strAKCE = "ulozenka_partner"

                    Else
                        '*************************** Vse ostatni *******************
                    End If

                Catch ex As Exception


                End Try
                ' The empty handler lets the row be written with whatever strAKCE held when the
                ' failure happened.
                Try

                    'Dobírka - pokud je zadaná a není nulová, tak se upraví na celou částku jinak to bude u dobírky
                    If DataGridHead.Rows(iRadek).Cells("CmCelkem").Value <> "0" Then

                        ' Only this ICO may export foreign-currency invoices, with currency eur
                        ' and state SVK. The amount is collected only when RelForUh is "4".
                        If ICO = "27085431" Then
                            If RelForUh = "4" Then
                                ' DobirkaCastka is a Decimal, so a foreign amount keeps its cents.
                                DobirkaCastka = DataGridHead.Rows(iRadek).Cells("CmCelkem").Value
                                Pojisteni = ""
                            Else
                                DobirkaCastka = 0
                                Pojisteni = ""
                            End If
                            StatMistoDoruceni = "SVK"
                            Menamista = "eur"
                        Else
                            ' The row is left out of the file.
                            MsgBox("Nalezena faktura v cizí měně - export nelze provést. Označte pouze faktury v CZK. Pro případné rozšíření licence kontaktujte autora programu.", MsgBoxStyle.Exclamation, "Chyba v označených dokladech")
                            ' The message shows once for each foreign row, and the loop moves on
                            ' to the next row.
                            Continue For
                        End If


                    Else
                        ' It is read again so this block uses this row's value even if the 883
                        ' block failed before setting it.
                        RelForUh = DataGridHead.Rows(iRadek).Cells("RelForUh").Value.ToString
                        If RelForUh = "4" Then
                            ' CInt rounds to a whole number using banker's rounding: 1499.60
                            ' becomes 1500, and 1234.5 becomes 1234.
                            DobirkaCastka = CInt(DataGridHead.Rows(iRadek).Cells("KcCelkem").Value)
                            Pojisteni = ""
                        Else
                            DobirkaCastka = 0
                            Pojisteni = ""
                        End If
                        ' Domestic rows leave the state empty and mark currency czk.
                        StatMistoDoruceni = ""
                        Menamista = "czk"

                    End If

                Catch ex As Exception
                    ' A failed amount step skips the row, so no shipment is written without a
                    ' settled amount.
                    MsgBox("Chyba 884 " & ex.Message, MsgBoxStyle.Exclamation, "Chyba!")
                    Continue For
                End Try

                '************************* Zápis do CSV ****************************
                objWriter.WriteLine(CisloObjednávky & ";" & CsvPole(Jmeno2(0)) & ";" & CsvPole(Jmeno2(1)) & ";" & CsvPole(Email) & ";" & CsvPole(Telefon) & ";" & "1" & ";" & _
                                    DobirkaCastka & ";" & "" & ";" & VyzvPobocka & ";" & Podatelna & ";" & VarSym & ";" & CsvPole(Pozn) & ";" & "" & ";" & "" & ";" & _
                                    "1" & ";" & CsvPole(Firma) & ";" & CsvPole(Ulice) & ";" & CsvPole(Obec) & ";" & PSC & ";" & Pojisteni & ";" & CsvPole(Poznamka1) & ";" & Menamista & ";" & _
                                    StatMistoDoruceni & ";" & strAKCE)
                ' The free-text fields go through CsvPole. The order number, VarSym, PSC, branch,
                ' amount and service are joined as they are, and the fixed "1" fields fill the
                ' balíků and prijimat_karty columns.
                PocetZapsanych = PocetZapsanych + 1


            Catch ex As Exception
                ' Catches anything the inner blocks do not, including a failing write. The row is
                ' not counted and the loop goes on.
                MsgBox("Chyba 880 " & ex.ToString)
            End Try

        Next

#End Region

        ' The writer must be closed before the read below, so that all buffered text is in the
        ' file.
        objWriter.Close()

        ' Reads the finished file back in full and prints it to the console output.
        Console.WriteLine(My.Computer.FileSystem.ReadAllText(Soubor))
        ' Only the rows written are counted, so rows that failed or were left out are not.
        MsgBox("Soubor CSV byl úspěšně vyexportován do zadaného umístění:" & Chr(10) & Chr(10) & _
               Cesta_CSV_VydejniMista.ToString & Chr(10) & Chr(10) & _
               "Celkový počet zásilek: " & PocetZapsanych & "ks", MsgBoxStyle.Information, "Informace")


    End Sub

#End Region

End Class
