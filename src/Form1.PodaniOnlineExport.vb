' Builds the carrier CSV file export.csv from the rows of DataGridHead. Each row becomes one
' semicolon-separated line with these parts: a carrier code, the recipient's address, phone and
' email, a cash-on-delivery limit and amount, a "+"-joined list of service codes, the weight, the
' variable symbol and a note. String settings fields such as MultiZasilky, TelefonFromAD,
' EmailFromAD, DeliveryFirm, HmotnostPole and PoznamkaAS pick the column or rule for each value.
' ICO switches on fixed per-value overrides. Phone and email can be looked up in DataGridViewAD
' through the row's RefAD. A row that throws is reported and left out of the file and the count.
Imports System.Drawing.Printing
Imports System.Text
Imports System.Data.SqlClient
Imports System.IO
Imports System.Data.OleDb
Imports System.Net.Mail
Imports System.Windows.Forms
Imports System.Windows

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A text field of the carrier CSV files: one that holds the separator, a quote or a line
    ''' break is put in quotes, its quotes doubled, as the imports' TextFieldParser reads it.
    ''' </summary>
    Private Function CsvPole(ByVal Hodnota As String) As String
        ' The Like character list holds ";", a double quote, CR and LF. For example, a;b becomes
        ' "a;b", and say "hi" becomes "say ""hi""" because it holds a quote even without a
        ' separator.
        If Not Hodnota Like "*[;""" & vbCr & vbLf & "]*" Then Return Hodnota
        Return """" & Hodnota.Replace("""", """""") & """"
    End Function

    Private Sub BtnPodaniOnlineExport_Click(sender As Object, e As EventArgs) Handles BtnPodaniOnlineExport.Click


        ' The bar runs from 1 to 5 in four steps, one per stage: 2 on start, 3 once the file is
        ' open, 4 after the row loop, and 5 after the read-back.
        ToolStripProgressBar1.Minimum = 1
        ToolStripProgressBar1.Maximum = 5
        ToolStripProgressBar1.Value = 1
        ToolStripProgressBar1.Step = 1
        ToolStripProgressBar1.PerformStep()


        ' Encoding.Default is the platform's default text encoding, so the file is not written as
        ' UTF-8 with a BOM unless that is the platform default.
        Dim kodovani As Encoding = Encoding.Default
        Dim Cesta_export As String = Cesta_CSV.ToString & "export.csv"

        ' This joins the folder and file name with exactly one backslash. Both C:\data\ and
        ' C:\data give C:\data\export.csv.
        If Strings.Right(Cesta_CSV.ToString, 1) = "\" Then
        Else
            Cesta_export = Cesta_CSV.ToString & "\export.csv"
        End If


        Dim soubor As System.IO.StreamWriter
        Dim dopravce As String
        Dim firma As String
        Dim jmeno As String
        Dim ulice As String
        Dim ulice1 As String
        Dim ulice2 As String
        Dim obec As String
        Dim obec1 As String
        Dim Psc As String
        Dim Stat As String
        Dim Tel As String
        Dim Cod As String = "0"
        Dim Hmotnost As String
        Dim RelForUh As String
        Dim RelForUh1 As String
        Dim VarSym As String
        Dim VarSym2 As String
        Dim Firma_text As String
        Dim Firma_text2 As String
        Dim Firma_text3 As String
        Dim VPrPref As String
        Dim Pozn As String
        Dim Email As String
        Dim Dobirka As Integer
        Dim cislo_zasilky As String
        Dim i As Integer
        Dim PocetZapsanych As Integer = 0

        Try
            ' Append is False, so an existing export.csv is overwritten. If opening fails, the
            ' handler reports it and returns before any row is read.
            soubor = My.Computer.FileSystem.OpenTextFileWriter(Cesta_export, False, kodovani)
        Catch ex As Exception
            MsgBox("Došlo k chybě - patrně nemáte zadánu cestu pro uložení souboru nebo zadaný adresář neexistuje." & ex.ToString, vbCritical, "Chyba POE01")
            Return
        End Try

        ToolStripProgressBar1.PerformStep()

        ' Each iteration has its own Try, so a bad row only skips that row. The catch at the end
        ' of the loop body shows the exception and moves on.
        For i = 0 To (DataGridHead.Rows.Count - 1) Step 1
            Try


                ' MultiZasilky selects how the two-character carrier code is found. "true" reads
                ' it from a column, "false" uses a fixed or configured code, and "DR" forces DR.
                If MultiZasilky.ToString = "true" Then
                    ' When MultiZasilkyPole names some other column, the code comes from the
                    ' column named by ZasilkaPostaPole. Otherwise the column named by
                    ' MultiZasilkyPole itself is used. Only the first two characters are kept.
                    If MultiZasilkyPole.ToString <> "false" And MultiZasilkyPole.ToString <> "RefCin" Then
                        dopravce = Strings.Left(DataGridHead.Rows(i).Cells(ZasilkaPostaPole.ToString).Value.ToString, 2)
                    Else
                        dopravce = Strings.Left(DataGridHead.Rows(i).Cells(MultiZasilkyPole.ToString).Value.ToString, 2)
                    End If
                    ' For one ICO value, a RefCin of 19 maps to DR and anything else to an empty
                    ' code. For other ICO values, the two characters read above stay. Lookup
                    ' errors are ignored, and the code read above is kept.
                    If MultiZasilkyPole.ToString = "RefCin" And SingleZasilkyType.ToString = "RefCin" Then
                        Try
                            If ICO = "11111111" Then
                                If DataGridHead.Rows(i).Cells("RefCin").Value = 19 Then
                                    dopravce = "DR"
                                Else
                                    dopravce = ""
                                End If
                            End If
                        Catch ex As Exception

                        End Try
                    ElseIf MultiZasilkyPole.ToString = "RefDopravci" Then
                        ' RefDopravci numbers map to codes separately for two ICO values (5 or 3
                        ' give DR, 6 or 8 give NP, anything else is empty). An ICO not listed
                        ' keeps the code read from the column.
                        Try
                            If ICO = "28788338" Then
                                If DataGridHead.Rows(i).Cells("RefDopravci").Value = 5 Then
                                    dopravce = "DR"
                                ElseIf DataGridHead.Rows(i).Cells("RefDopravci").Value = 6 Then
                                    dopravce = "NP"
                                Else
                                    dopravce = ""
                                End If
                            End If

                            If ICO = "28798805" Then
                                If DataGridHead.Rows(i).Cells("RefDopravci").Value = 3 Then
                                    dopravce = "DR"
                                ElseIf DataGridHead.Rows(i).Cells("RefDopravci").Value = 8 Then
                                    dopravce = "NP"
                                Else
                                    dopravce = ""
                                End If
                            End If

                        Catch ex As Exception

                        End Try

                    End If

                ElseIf MultiZasilky.ToString = "false" Then
                    ' In single mode, the SingleZasilkyType setting is the code for every row,
                    ' with DR when it is "false". A Pozn2 setting in MultiZasilkyPole then
                    ' replaces it with the first two characters of that row's Pozn2.
                    If SingleZasilkyType.ToString <> "false" Then
                        dopravce = SingleZasilkyType.ToString
                    Else
                        dopravce = "DR"
                    End If
                    If MultiZasilkyPole.ToString = "Pozn2" Then
                        dopravce = Strings.Left(DataGridHead.Rows(i).Cells("Pozn2").Value.ToString, 2)
                    End If
                ElseIf MultiZasilky.ToString = "DR" Then
                    dopravce = "DR"
                End If

                firma = DataGridHead.Rows(i).Cells("Firma2").Value.ToString
                jmeno = DataGridHead.Rows(i).Cells("Jmeno2").Value.ToString
                ulice = DataGridHead.Rows(i).Cells("Ulice2").Value.ToString

                'Toto udelam, abych zkratil adresu, protoze Popisne cislo, ktere je v Ulici pak odpali kvuli funkcnim mistum
                If ICO = "28798805" Then
                    If dopravce = "NP" Then
                        ulice = ""
                    End If
                End If


                ' ulice1, ulice2 and obec1 are written as empty fields and the country is always
                ' CZ. This keeps the column positions of the 20-field layout.
                ulice1 = ""
                ulice2 = ""
                obec1 = ""
                obec = DataGridHead.Rows(i).Cells("Obec2").Value.ToString
                Psc = DataGridHead.Rows(i).Cells("PSC2").Value.ToString
                Stat = "CZ"

                ' In AD mode, Tel starts empty and takes the matching address row's Tel, then GSM
                ' if that flag is set, since the later assignment wins. With the Tel_GSM flag, GSM
                ' is only a fallback when Tel is still empty. A lookup error is shown, but the row
                ' goes on with whatever Tel holds.
                If TelefonFromAD.ToString = "true" Then
                    Tel = ""
                    Try
                        Dim RefAD As String = DataGridHead.Rows(i).Cells("RefAD").Value.ToString
                        For j As Integer = 0 To DataGridViewAD.Rows.Count - 1
                            If DataGridViewAD.Rows(j).Cells("ID").Value = RefAD Then
                                If TelefonFromAD_Tel.ToString = "true" Then
                                    Tel = DataGridViewAD.Rows(j).Cells("Tel").Value.ToString
                                End If
                                If TelefonFromAD_GSM.ToString = "true" Then
                                    Tel = DataGridViewAD.Rows(j).Cells("GSM").Value.ToString
                                End If
                                If TelefonFromAD_Tel_GSM.ToString = "true" Then
                                    If Tel = "" Then
                                        Tel = DataGridViewAD.Rows(j).Cells("GSM").Value.ToString
                                    End If
                                End If
                                Exit For
                            End If
                        Next
                    Catch ex As Exception
                        MsgBox(ex.ToString, vbCritical, "Chyba při načítání dat z adresáře Pohody")
                    End Try
                ElseIf TelefonFromAD.ToString = "Utvar2" Then
                    Tel = DataGridHead.Rows(i).Cells("Utvar2").Value.ToString
                ElseIf TelefonFromAD.ToString = "Pozn" Then
                    Tel = DataGridHead.Rows(i).Cells("Pozn").Value.ToString
                ElseIf TelefonFromAD.ToString = "Tel" Then
                    Tel = DataGridHead.Rows(i).Cells("Tel").Value.ToString
                ElseIf TelefonFromAD.ToString = "GSM" Then
                    Tel = DataGridHead.Rows(i).Cells("GSM").Value.ToString
                ElseIf TelefonFromAD.ToString = "false" Then
                    Tel = ""
                End If


                ' Spaces are removed before the prefix test, so "+420 777 123 456" becomes
                ' "+420777123456". It then keeps its last nine characters, "777123456";
                ' "420777123456" gives the same result.
                If TelefonEditFormat.ToString = "true" Then
                    Tel = Tel.Replace(" ", "")
                    If Strings.Left(Tel, 3) = "420" Then Tel = Strings.Right(Tel, 9)
                    If Strings.Left(Tel, 4) = "+420" Then Tel = Strings.Right(Tel, 9)
                End If

                If TelefonEditFormat.ToString = "420" Then
                    Tel = Tel.Replace(" ", "")
                    If Strings.Left(Tel, 3) = "420" Then Tel = Strings.Right(Tel, 9)
                    If Strings.Left(Tel, 4) = "+420" Then Tel = Strings.Right(Tel, 9)
                    ' The "420" mode normalises the number the same way and then prefixes "+420",
                    ' unless Tel is empty.
                    If Tel <> "" Then Tel = "+420" & Tel
                End If

                ' The cash-on-delivery limit depends on the carrier code: 30000 for BO, DR, NP and
                ' NB, 500 for BB, and 0 for BA, R, RD, RR and any other code.
                Cod = "0"
                If dopravce = "BO" Or dopravce = "DR" Or dopravce = "NP" Or dopravce = "NB" Then
                    Cod = "30000"
                End If
                If dopravce = "BB" Then
                    Cod = "500"
                End If
                If dopravce = "BA" Or dopravce = "R" Or dopravce = "RD" Or dopravce = "RR" Then Cod = "0"
                ' RelForUh of "4" marks a cash-on-delivery row. RelForUh1 starts the service code
                ' list with 41 for the listed carriers and 4 for the others. A non-4 row starts
                ' with an empty list and a zero amount.
                RelForUh = DataGridHead.Rows(i).Cells("RelForUh").Value.ToString

                If RelForUh = "4" Then
                    If dopravce = "BO" Or dopravce = "BB" Or dopravce = "DR" Or dopravce = "NP" Or dopravce = "RR" Or dopravce = "NB" Then
                        RelForUh1 = "41"
                        ' Dobirka is an Integer, so the KcCelkem value is converted with VB
                        ' rounding, which rounds halves to even: 100.5 becomes 100 and 101.5
                        ' becomes 102. A DBNull value throws, and the row is skipped by the outer
                        ' catch.
                        Dobirka = DataGridHead.Rows(i).Cells("KcCelkem").Value
                    Else
                        RelForUh1 = "4"
                        Dobirka = DataGridHead.Rows(i).Cells("KcCelkem").Value
                    End If
                Else
                    RelForUh1 = ""
                    Dobirka = 0
                End If


                'EMAIL
                If EmailFromAD.ToString = "true" Then

                    ' Email is reset before the search, so a RefAD with no matching ID gives an
                    ' empty email rather than the previous row's value.
                    Email = ""
                    Dim Ref As String = DataGridHead.Rows(i).Cells("RefAD").Value.ToString

                    For j As Integer = 0 To (DataGridViewAD.Rows.Count - 1) Step 1
                        If DataGridViewAD.Rows(j).Cells("ID").Value = Ref Then
                            Email = DataGridViewAD.Rows(j).Cells("Email").Value.ToString
                            Exit For
                        End If

                    Next

                ElseIf EmailFromAD.ToString = "Pozn2" Then
                    Email = DataGridHead.Rows(i).Cells("Pozn2").Value.ToString
                ElseIf EmailFromAD.ToString = "Email" Then
                    Email = DataGridHead.Rows(i).Cells("Email").Value.ToString
                ElseIf EmailFromAD.ToString = "false" Then
                    Email = ""
                End If


                ' The "+" separator is only added when the list already has a code. So a
                ' cash-on-delivery row with both phone and email gets 41+45, and a plain row gets
                ' 45. With neither phone nor email, nothing is added.
                If RelForUh1 <> "" Then
                    If Tel <> "" And Email <> "" Then
                        RelForUh1 = RelForUh1 & "+45"
                    ElseIf Tel = "" And Email <> "" Then
                        RelForUh1 = RelForUh1 & "+46"
                    ElseIf Tel <> "" And Email = "" Then
                        RelForUh1 = RelForUh1 & "+34"
                    End If
                Else
                    If Tel <> "" And Email <> "" Then
                        RelForUh1 = RelForUh1 & "45"
                    ElseIf Tel = "" And Email <> "" Then
                        RelForUh1 = RelForUh1 & "46"
                    ElseIf Tel <> "" And Email = "" Then
                        RelForUh1 = RelForUh1 & "34"
                    End If
                End If

                Firma_text = ""
                Firma_text2 = ""
                ' Firm text is only set for BO, DR, NP and NB. "firma" copies Firma2, and "all"
                ' writes the literal word text. "IC" and "false" leave both fields empty. Code 40
                ' is added only when some firm text was set.
                If dopravce = "BO" Or dopravce = "DR" Or dopravce = "NP" Or dopravce = "NB" Then
                    If DeliveryFirm.ToString = "firma" Then
                        Firma_text = DataGridHead.Rows(i).Cells("Firma2").Value.ToString
                        Firma_text2 = DataGridHead.Rows(i).Cells("Firma2").Value.ToString
                    End If
                    If DeliveryFirm.ToString = "IC" Then
                    End If
                    If DeliveryFirm.ToString = "all" Then
                        Firma_text = "text"
                        Firma_text2 = "text"
                    End If
                    If DeliveryFirm.ToString = "false" Then
                        Firma_text = ""
                        Firma_text2 = ""
                    End If

                    If RelForUh1 <> "" Then
                        If Firma_text <> "" Or Firma_text2 <> "" Then 'Rele 4
                            RelForUh1 = RelForUh1 & "+40"
                        End If
                    Else
                        If Firma_text <> "" Or Firma_text2 <> "" Then 'Rele 4
                            RelForUh1 = RelForUh1 & "40"
                        End If
                    End If

                End If

                ' RR adds code 50, joined with "+" when the list is not empty, for example
                ' 41+45+50.
                If RelForUh1 <> "" Then
                    If dopravce = "RR" Then 'DO VLASTNICH RUKOU PRIJEMCE
                        RelForUh1 = RelForUh1 & "+50"
                    End If
                Else
                    If dopravce = "RR" Then
                        RelForUh1 = RelForUh1 & "50"
                    End If
                End If

                ' For this ICO, DR and NP rows get a fixed list that replaces everything built
                ' above. The list depends only on whether the row is cash on delivery, so the
                ' phone, email and firm codes are not kept. Other carriers keep the built list.
                If ICO = "28788338" Then
                    If RelForUh = "4" Then
                        If dopravce = "DR" Then
                            RelForUh1 = "41+90+7+45+97"
                        ElseIf dopravce = "NP" Then
                            RelForUh1 = "41+90+7+45"
                        End If
                    Else
                        If dopravce = "DR" Then
                            RelForUh1 = "90+7+45+97"
                        ElseIf dopravce = "NP" Then
                            RelForUh1 = "90+7+45"
                        End If
                    End If

                End If

                ' 1A is added with the same separator rule, so an empty list becomes 1A and 45
                ' becomes 45+1A.
                If ICO = "24294195" Then
                    If dopravce = "DR" Then
                        RelForUh1 = RelForUh1 & If(RelForUh1 = "", "", "+") & "1A"
                    End If

                End If


                If ICO = "27085431" Then
                    ' VPrPrefCas is read for every row of this ICO, but only DR rows use it. A
                    ' adds 1A, B adds 1B, and other values add nothing.
                    VPrPref = DataGridHead.Rows(i).Cells("VPrPrefCas").Value.ToString
                    If dopravce = "DR" Then
                        If VPrPref = "A" Then
                            RelForUh1 = RelForUh1 & If(RelForUh1 = "", "", "+") & "1A"
                        ElseIf VPrPref = "B" Then
                            RelForUh1 = RelForUh1 & If(RelForUh1 = "", "", "+") & "1B"
                        End If
                    End If
                End If

                ' "P" is written when this row has firm text, "F" otherwise.
                If Firma_text <> "" Or Firma_text2 <> "" Then
                    Firma_text3 = "P"
                Else
                    Firma_text3 = "F"
                End If


                ' HmotnostPole names the weight column, and a missing or failing column gives an
                ' empty weight. When it is "false", the weight comes from Pozn, or from Pozn2 for
                ' one ICO value.
                If Not HmotnostPole.ToString = "false" Then
                    Try
                        Hmotnost = DataGridHead.Rows(i).Cells(HmotnostPole.ToString).Value.ToString
                    Catch ex As Exception
                        Hmotnost = ""
                    End Try
                Else
                    Hmotnost = DataGridHead.Rows(i).Cells("Pozn").Value.ToString
                    If ICO = 28798805 Then
                        Hmotnost = DataGridHead.Rows(i).Cells("Pozn2").Value.ToString
                    End If
                End If

                ' The "real" and "math1" values are not column names of their own. Here the
                ' earlier lookup result is replaced with the Pozn column.
                If HmotnostPole.ToString = "real" Or HmotnostPole.ToString = "math1" Then
                    Hmotnost = DataGridHead.Rows(i).Cells("Pozn").Value.ToString
                End If


                ' VarSym2 is always written, but VarSym only when the code list starts with 41.
                ' For example, 41+45 gets it, while 4+45 or 90+7+45+97 leaves it empty.
                VarSym2 = DataGridHead.Rows(i).Cells("VarSym").Value.ToString
                If Strings.Left(RelForUh1, 2) = "41" Then
                    VarSym = VarSym2
                Else
                    VarSym = ""
                End If

                ' PoznamkaAS is the name of the note column. The values "cislo" and "Pozn" also
                ' add a label in front of the text.
                If PoznamkaAS.ToString <> "false" Then
                    Pozn = DataGridHead.Rows(i).Cells(PoznamkaAS.ToString).Value.ToString
                    If PoznamkaAS.ToString = "cislo" Then Pozn = "Faktura číslo: " & Pozn
                    If PoznamkaAS.ToString = "Pozn" Then Pozn = "Poznámka: " & Pozn
                Else
                    Pozn = ""
                End If

                ' When the name is empty, the firm moves into the name field and the firm field is
                ' cleared, so the recipient name is never blank while a firm exists.
                If jmeno = "" Then
                    jmeno = firma
                    firma = ""
                End If

                'tady to zlobi :-) takze takovej hnusnej hak
                If ICO = 25793390 Or ICO = 24753700 Then
                    ' CisloObj is read only for these two ICO values and is written as the extra
                    ' last field.
                    cislo_zasilky = DataGridHead.Rows(i).Cells("CisloObj").Value.ToString
                    ' This row has the same 20 semicolon-separated fields as the other branch,
                    ' plus a 21st field with the order number. Text holding a ";" is quoted.
                    soubor.WriteLine(dopravce & ";" & CsvPole(firma) & ";" & CsvPole(jmeno) & ";" & CsvPole(ulice) & ";" & ulice1 & ";" & ulice2 & ";" & CsvPole(obec) & ";" & obec1 & ";" & Psc & ";" & Stat & ";" & CsvPole(Tel) & ";" & Cod & ";" & Dobirka & ";" & Hmotnost & ";" & RelForUh1 & ";" & VarSym2 & ";" & VarSym & ";" & CsvPole(Email) & ";" & Firma_text3 & ";" & CsvPole(Pozn) & ";" & cislo_zasilky)
                Else
                    ' Only firma, jmeno, ulice, obec, Tel, Email and Pozn pass through CsvPole.
                    ' The other fields, including the "+"-joined code list, are written as they
                    ' stand. Dobirka is written as an integer.
                    soubor.WriteLine(dopravce & ";" & CsvPole(firma) & ";" & CsvPole(jmeno) & ";" & CsvPole(ulice) & ";" & ulice1 & ";" & ulice2 & ";" & CsvPole(obec) & ";" & obec1 & ";" & Psc & ";" & Stat & ";" & CsvPole(Tel) & ";" & Cod & ";" & Dobirka & ";" & Hmotnost & ";" & RelForUh1 & ";" & VarSym2 & ";" & VarSym & ";" & CsvPole(Email) & ";" & Firma_text3 & ";" & CsvPole(Pozn))
                End If
                ' The count grows only after the line is written. A row that throws anywhere above
                ' it is neither in the file nor in the total.
                PocetZapsanych = PocetZapsanych + 1


            Catch ex As Exception
                ' The message box blocks until it is closed, and then the loop continues with the
                ' next row.
                MsgBox(ex.ToString)
            End Try

        Next
        ToolStripProgressBar1.PerformStep()

        ' Closing flushes the writer, so the read-back below sees the whole file.
        soubor.Close()
        ' The finished file is read back with the default encoding of ReadAllText and echoed to
        ' the console output.
        Console.WriteLine(My.Computer.FileSystem.ReadAllText(Cesta_export))

        ToolStripProgressBar1.PerformStep()
        ' Rows that failed and were skipped are not counted.
        MsgBox("Soubor CSV byl úspěšně vyexportován do zadaného umístění:" & vbLf & vbLf & Cesta_CSV.ToString & vbLf & vbLf & "Celkový počet zásilek: " & PocetZapsanych & "ks", MsgBoxStyle.Information, "Informace")
    End Sub

End Class
