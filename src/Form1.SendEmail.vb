' Sends one HTML shipping notification for each row of DataGridHead when BtnSendEmail is clicked.
' Each message is built from carrier template files, the row's address and totals, and the order
' items loaded into DataGridFa. For each row the templates are re-read and the order number is
' substituted into them. The shipment number then picks the carrier template and tracking text,
' and the items are queried from an OleDb or SqlClient source chosen by Type. One SmtpClient and
' one MailMessage are reused for every row, together with form-level fields for connections,
' adapters, the dataset and mail settings. A row whose shipment number is too short stops the
' whole run, and PocetEmailu separately shows the grid's row count in a label.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub BtnSendEmail_Click(sender As System.Object, e As System.EventArgs) Handles BtnSendEmail.Click

        ' Created once and reused for every row, so its recipient list must be cleared before each
        ' send.
        Dim MyMailMessage As New System.Net.Mail.MailMessage
        Dim SMTP As New System.Net.Mail.SmtpClient
        ' Incremented only after SMTP.Send returns without an exception; it is shown in both the
        ' final message box and the early-abort message box.
        Dim CelkovyPocetOdeslanychEmailu As Integer

        Dim EmailPostaText As String
        Dim EmailPPLtext As String
        Dim EmailZasilkovnaText As String
        Dim EmailPodpisovaZpravaText As String
        Dim SRPosta As StreamReader
        Dim SRPPL As StreamReader
        Dim SRZasilkovna As StreamReader
        Dim SRPodpis As StreamReader

        ' Template paths are relative, so they resolve against the process working directory. Any
        ' failure here is swallowed and the strings stay Nothing, which & concatenation treats as
        ' empty.
        Try
            SRPosta = New StreamReader("EmailPosta.txt")
            ' ReadToEnd consumes the whole stream, so the loop body runs at most once. For an
            ' empty file it does not run at all, and the variable keeps its earlier value.
            Do While SRPosta.EndOfStream <> True
                EmailPostaText = SRPosta.ReadToEnd()
            Loop
            SRPosta.Close()

            SRPPL = New StreamReader("EmailPPL.txt")
            Do While SRPPL.EndOfStream <> True
                EmailPPLtext = SRPPL.ReadToEnd()
            Loop
            SRPPL.Close()

            SRZasilkovna = New StreamReader("EmailZasilkovna.txt")
            Do While SRZasilkovna.EndOfStream <> True
                EmailZasilkovnaText = SRZasilkovna.ReadToEnd()
            Loop
            SRZasilkovna.Close()

            SRPodpis = New StreamReader("EmailPodpis.txt")
            Do While SRPodpis.EndOfStream <> True
                EmailPodpisovaZpravaText = SRPodpis.ReadToEnd()
            Loop
            SRPodpis.Close()

        Catch ex As Exception

        End Try

        ' Example: 3 rows gives Minimum 1, Maximum 3 and start value 1; with no rows, Math.Max
        ' keeps Maximum at 1, so it is never below Minimum.
        Me.Cursor = Cursors.WaitCursor
        ToolStripProgressBar1.Visible = True
        ToolStripProgressBar1.Minimum = 1
        ToolStripProgressBar1.Maximum = Math.Max(DataGridHead.Rows.Count, 1)
        ToolStripProgressBar1.Value = 1
        ToolStripProgressBar1.Step = 1

        For row = 0 To DataGridHead.Rows.Count() - 1

            Dim EmailPrijemce As String
            Dim CisloObjednavky As String
            Dim JmenoPrijemce As String
            Dim FirmaPrijemce As String
            Dim NazevFirmyPrijemce As String
            Dim UliceDorucovaciPrijemce As String
            Dim PSCDorucovaciPrijemce As String
            Dim ObecDorucovaciPrijemce As String
            Dim KcTotal As String
            Dim DobirkaMsg As String
            Dim CisloZasilky As String

            Dim OnlineTrackingLink As String
            Dim OnlineTrackingMsg As String
            Dim TextNadpisEmailu As String
            Dim TextHlavicka As String
            Dim TextTheEnd As String

            Dim HlaskaFakturaCelkem As String
            Dim PolozkyHTML As String
            Dim Prolinka As String
            Dim TextZasilky As String
            Dim SQL_Kolo As String
            Dim CisloFaktury As Integer
            Dim EmailText As String

            Dim SREmailPosta As StreamReader
            Dim SREmailPPL As StreamReader
            Dim SREmailZasilkovna As StreamReader
            Dim SREmailPodpis As StreamReader

            'formatovani a odesilani emailu
            EmailPrijemce = DataGridHead.Rows(row).Cells("Utvar2").Value.ToString
            ' The templates are re-read for every row because the Replace calls below overwrite
            ' #CisloObjednavky# in the shared strings. Without the re-read, later rows would keep
            ' the first row's order number.
            Try
                SREmailPosta = New StreamReader("EmailPosta.txt")
                Do While SREmailPosta.EndOfStream <> True
                    EmailPostaText = SREmailPosta.ReadToEnd()
                Loop
                SREmailPosta.Close()
            Catch ex As Exception

            End Try
            Try
                SREmailPPL = New StreamReader("EmailPPL.txt")
                Do While SREmailPPL.EndOfStream <> True
                    EmailPPLtext = SREmailPPL.ReadToEnd()
                Loop
                SREmailPPL.Close()
            Catch ex As Exception

            End Try
            Try
                SREmailZasilkovna = New StreamReader("EmailZasilkovna.txt")
                Do While SREmailZasilkovna.EndOfStream <> True
                    EmailZasilkovnaText = SREmailZasilkovna.ReadToEnd()
                Loop
                SREmailZasilkovna.Close()
            Catch ex As Exception

            End Try
            Try
                SREmailPodpis = New StreamReader("EmailPodpis.txt")
                Do While SREmailPodpis.EndOfStream <> True
                    EmailPodpisovaZpravaText = SREmailPodpis.ReadToEnd()
                Loop
                SREmailPodpis.Close()
            Catch ex As Exception

            End Try


            ' Only the three carrier templates get the order number; the signature text is used
            ' unchanged.
            CisloObjednavky = DataGridHead.Rows(row).Cells("CisloObj").Value.ToString
            EmailPostaText = Replace(EmailPostaText, "#CisloObjednavky#", CisloObjednavky)
            EmailPPLtext = Replace(EmailPPLtext, "#CisloObjednavky#", CisloObjednavky)
            EmailZasilkovnaText = Replace(EmailZasilkovnaText, "#CisloObjednavky#", CisloObjednavky)

            JmenoPrijemce = DataGridHead.Rows(row).Cells("Jmeno2").Value.ToString
            FirmaPrijemce = DataGridHead.Rows(row).Cells("Firma2").Value.ToString

            ' Worked cases: Jmeno2 "A" with empty Firma2 gives "A"; "A" and "B" give "B<BR>A"; "X"
            ' in both gives "X", because the last line overrides; both empty gives "".
            If JmenoPrijemce <> "" And FirmaPrijemce = "" Then NazevFirmyPrijemce = JmenoPrijemce
            If JmenoPrijemce = "" And FirmaPrijemce <> "" Then NazevFirmyPrijemce = FirmaPrijemce
            If JmenoPrijemce <> "" And FirmaPrijemce <> "" Then NazevFirmyPrijemce = FirmaPrijemce + "<BR>" + JmenoPrijemce
            If JmenoPrijemce = FirmaPrijemce Then NazevFirmyPrijemce = FirmaPrijemce

            UliceDorucovaciPrijemce = DataGridHead.Rows(row).Cells("ulice2").Value.ToString
            PSCDorucovaciPrijemce = DataGridHead.Rows(row).Cells("PSC2").Value.ToString
            ObecDorucovaciPrijemce = DataGridHead.Rows(row).Cells("Obec2").Value.ToString

            ' Example: a KcCelkem of "1234,0000" becomes "1234,00". A value such as "1234,5000"
            ' contains no ",0000" and is left as it is.
            KcTotal = "<p>Celkem: " + Replace(DataGridHead.Rows(row).Cells("KcCelkem").Value.ToString, ",0000", ",00") + "Kč</p>"
            ' pokud je dobirka, ponecham tuto vetu
            If DataGridHead.Rows(row).Cells("RelForUh").Value.ToString = "4" Then
                ' Used only when RelForUh is "4"; it quotes the same trimmed KcCelkem amount as
                ' KcTotal.
                DobirkaMsg = "<p>Zásilka Vám bude doručena na dobírku. Dobírkovou částku ve výši " + Replace(DataGridHead.Rows(row).Cells("KcCelkem").Value.ToString, ",0000", ",00") + " Kč zaplatíte při jejím převzetí.</p>"
            Else ' pri jine volbe platby text odstranim
                DobirkaMsg = ""
            End If

            ' kontrola cisla zasilky
            CisloZasilky = ""
            ' CisloZasilkyEmail holds either the name of the grid column with the shipment number
            ' or the text "false". With "false" the number stays "", fails the length check below
            ' and ends the run at the first row.
            If CisloZasilkyEmail.ToString <> "false" Then
                CisloZasilky = DataGridHead.Rows(row).Cells(CisloZasilkyEmail.ToString).Value.ToString
            End If
            ' kontrola delky retezce
            If Len(CisloZasilky) < 5 Then
                ' Exit Sub ends processing of all remaining rows; messages already sent stay sent,
                ' and their count is reported.
                MsgBox("Chyba! Není vloženo číslo zásilky - procedura odesílání bude ukončena!", MsgBoxStyle.Exclamation, "Chyba při sestavování emailu")
                ToolStripProgressBar1.Visible = False
                Me.Cursor = Cursors.Arrow
                MsgBox("Počet odeslaných emailových zpráv: " & CelkovyPocetOdeslanychEmailu, MsgBoxStyle.Information)
                Exit Sub
            End If

            ' Two-letter prefixes choose the postal tracking link, and the numeric prefixes in the
            ' ElseIf choose the PPL tracking link. Both links simply append the shipment number to
            ' a fixed URL.
            If CisloZasilky.StartsWith("BO") Or CisloZasilky.StartsWith("BA") Or CisloZasilky.StartsWith("BB") Or CisloZasilky.StartsWith("RR") Or CisloZasilky.StartsWith("DR") Or CisloZasilky.StartsWith("NP") Then 'nastaveni online trackingu pro CP/Zasilkovnu
                OnlineTrackingLink = "http://www.postaonline.cz/trackandtrace/-/zasilka/" & CisloZasilky
                OnlineTrackingMsg = "<p>Číslo Vaší zásilky je " & CisloZasilky & "<BR>Pohyb zásilky lze kdykoliv ověřit na stránkách České pošty po kliknutí na tento odkaz: <a href = " & OnlineTrackingLink & ">" & CisloZasilky & "</a></p>"
            ElseIf CisloZasilky.StartsWith("810") Or CisloZasilky.StartsWith("407") Or CisloZasilky.StartsWith("807") Or CisloZasilky.StartsWith("207") Then 'nastaveni online trackingu pro PPL
                OnlineTrackingLink = "http://www.ppl.cz/main2.aspx?cls=Package&idSearch=" & CisloZasilky
                OnlineTrackingMsg = "<p>Číslo Vaší zásilky je " & CisloZasilky & "<BR>Pohyb zásilky lze <b>následující pracovní den </b>ověřit u společnosti PPL po kliknutí na tento odkaz: <a href = " & OnlineTrackingLink & ">" & CisloZasilky & "</a></p>"
            Else 'pokud tam je cislo, co nepoznam, tak posilam email bez trackingu
                ' Numbers starting with "Z" also end up here, so they never get a tracking
                ' paragraph.
                OnlineTrackingMsg = ""
            End If

            ' Rows whose recipient cell holds this marker text are skipped entirely: no message,
            ' no progress step and no item query.
            If EmailPrijemce <> "chybí email" Then

                TextNadpisEmailu = "<html><head><STYLE TYPE=""text/css""><!-- body{font-family: Arial; font-size: 10pt;} TD{font-family: Arial; font-size: 10pt; font-style:italic} ---> </STYLE></head><body><p><font size=""1"">Toto je automatická zpráva odeslaná po expedici Vaší objednávky. Přečtěte si prosím pozorně následující pokyny a informace. Děkujeme.</font></p>"
                TextHlavicka = ""
                ' NazevFirmyPrijemce may already contain a <BR>, which gives the company and the
                ' person separate lines in the address block.
                TextZasilky = "<p><U>Dodací adresa: </U><BR>" & NazevFirmyPrijemce & "<BR>" & UliceDorucovaciPrijemce & "<BR>" & PSCDorucovaciPrijemce & "  " & ObecDorucovaciPrijemce & "</p>"
                TextTheEnd = "<p>Během cca. deseti dnů obdržíte email s dotazníkem spokojenosti zákazníka od společnosti Heuréka. Rádi bychom Vás požádali o vyplnění těchto několika otázek.<BR>Děkujeme za Vaši důvěru.</p>"
                HlaskaFakturaCelkem = "<B><I>Faktura celkem:      " & KcTotal & " Kč včetně DPH</I></B>"
                Prolinka = "<hr>"
                PolozkyHTML = "<p>Zásilka obsahuje následující položky:<table>"
                ' The ID cell value is converted implicitly to Integer and used as the RefAg key
                ' for the item query.
                CisloFaktury = DataGridHead.Rows(row).Cells("ID").Value
                ' The grid is unbound and the dataset cleared first because Fill adds rows to the
                ' existing "Kolo" table; without this, the previous order's items would appear in
                ' this email too.
                DataGridFa.DataSource = Nothing
                dsPolozkyFA.Clear()
                DataGridHead.Refresh()
                ' Only two Type values load items. For any other value no query runs, and the item
                ' table is built from whatever DataGridFa holds after being unbound.
                If Type.ToString() = "TURC" Then
                    Try
                        'Nahrani obsahu  z ACCESS DB
                        SQL_Kolo = "SELECT * FROM FApol WHERE RefAg = ?"
                        con = New OleDbConnection(ConnectString)

                        da.SelectCommand = New OleDbCommand(SQL_Kolo, con)
                        ' OleDb parameters are matched by position to "?", so the name given here
                        ' has no effect.
                        da.SelectCommand.Parameters.AddWithValue("?", CisloFaktury)
                        ' The command builder derives the insert, delete and update commands from
                        ' the select on con. Only the select is used in this method.
                        cb = New OleDbCommandBuilder(da)
                        da.InsertCommand = cb.GetInsertCommand()
                        da.DeleteCommand = cb.GetDeleteCommand()
                        da.UpdateCommand = cb.GetUpdateCommand()
                        ' AddWithKey makes Fill also load primary-key information into the "Kolo"
                        ' table schema.
                        da.MissingSchemaAction = MissingSchemaAction.AddWithKey
                    Catch ex As Exception
                        MsgBox("Došlo k chybě! " & ex.Message, MsgBoxStyle.Exclamation, "Chyba!")
                        Me.Cursor = Cursors.Arrow
                        Exit Sub
                    End Try

                    Try
                        ' A failure here ends the whole run with the cursor restored. Unlike the
                        ' missing-number path, it shows no sent count.
                        da.Fill(dsPolozkyFA, "Kolo")
                        With DataGridFa
                            .DataSource = dsPolozkyFA
                            .DataMember = "Kolo"
                        End With
                    Catch ex As Exception
                        MsgBox(ex.Message)
                        Me.Cursor = Cursors.Arrow
                        Exit Sub
                    End Try

                ElseIf Type.ToString() = "U1FMRTE=" Then
                    SQL_Kolo = "SELECT * FROM FApol WHERE RefAg = @RefAg"
                    Try
                        ' The SqlClient branch uses the named @RefAg parameter and fills the same
                        ' "Kolo" table, so the item loop below works for either source.
                        conSQL = New SqlConnection(ConnectString)
                        daSQL.SelectCommand = New SqlCommand(SQL_Kolo, conSQL)
                        daSQL.SelectCommand.Parameters.AddWithValue("@RefAg", CisloFaktury)
                        daSQL.Fill(dsPolozkyFA, "Kolo")
                        With DataGridFa
                            .DataSource = dsPolozkyFA
                            .DataMember = "Kolo"
                        End With
                    Catch ex As Exception
                        MsgBox("Došlo k chybě SQL! " & ex.Message, MsgBoxStyle.Exclamation, "Chyba!")
                        Me.Cursor = Cursors.Arrow
                        Exit Sub
                    End Try
                End If

                Try
                    Dim countDgrid As Integer

                    ' The upper bound skips the grid's trailing empty row. An empty grid gives an
                    ' upper bound of -2 or -1, so the loop does not run.
                    For countDgrid = 0 To DataGridFa.Rows.Count - 2 'posledni radek je prazdny - ignoruji
                        Dim CenaPolozky As String
                        CenaPolozky = DataGridFa.Rows(countDgrid).Cells("KcJedn").Value.ToString
                        ' For example, "199,0000" becomes "199,00" before it goes into the item
                        ' table; the whole part is left as it is.
                        If CenaPolozky Like "*[.,]0000" Then CenaPolozky = Strings.Left(CenaPolozky, Len(CenaPolozky) - 2)
                        ' Each item row shows the SText description, then quantity and unit joined
                        ' with no space (for example "2ks"), then the unit price.
                        PolozkyHTML = PolozkyHTML & "<tr><td>" & DataGridFa.Rows(countDgrid).Cells("SText").Value.ToString & "</td><td>&nbsp; &nbsp;" & DataGridFa.Rows(countDgrid).Cells("Mnozstvi").Value.ToString & DataGridFa.Rows(countDgrid).Cells("MJ").Value.ToString & "</td><td>&nbsp; &nbsp;" & CenaPolozky & "Kč</td></tr>"
                    Next
                    PolozkyHTML = PolozkyHTML & "</table></p>"
                Catch ex As Exception
                    MsgBox(ex.ToString)
                End Try
                'sestaveni emailu pro odeslani
                If CisloZasilky.StartsWith("BO") Or CisloZasilky.StartsWith("BA") Or CisloZasilky.StartsWith("BB") Or CisloZasilky.StartsWith("RR") Or CisloZasilky.StartsWith("DR") Or CisloZasilky.StartsWith("NP") Then 'podminka pro CP/Zasilkovnu
                    ' The same prefix tests as the tracking choice above, so each carrier template
                    ' is always paired with its own tracking paragraph.
                    EmailText = TextNadpisEmailu & EmailPostaText & PolozkyHTML & KcTotal & DobirkaMsg & TextZasilky & OnlineTrackingMsg & EmailPodpisovaZpravaText
                ElseIf CisloZasilky.StartsWith("810") Or CisloZasilky.StartsWith("407") Or CisloZasilky.StartsWith("807") Or CisloZasilky.StartsWith("207") Then ' podminka pro PPL
                    EmailText = TextNadpisEmailu & EmailPPLtext & PolozkyHTML & KcTotal & DobirkaMsg & TextZasilky & OnlineTrackingMsg & EmailPodpisovaZpravaText
                ElseIf CisloZasilky.StartsWith("Z") Then 'podminka pro Zasilkovnu
                    ' "Z" numbers use the Zasilkovna template with neither the delivery address
                    ' block nor tracking text.
                    EmailText = TextNadpisEmailu & EmailZasilkovnaText & PolozkyHTML & KcTotal & DobirkaMsg & EmailPodpisovaZpravaText
                Else ' cislo, co nepoznam: email bez sablony dopravce a bez trackingu
                    ' Unrecognised numbers get the generic layout: items, total, cash-on-delivery
                    ' note, address and signature, with no carrier template.
                    EmailText = TextNadpisEmailu & PolozkyHTML & KcTotal & DobirkaMsg & TextZasilky & EmailPodpisovaZpravaText
                End If

                ' Stepped before sending, so the bar counts rows processed rather than messages
                ' delivered. PerformStep stops at Maximum.
                ToolStripProgressBar1.PerformStep()

                Try
                    'odesilani emailu
                    If My.Computer.Network.IsAvailable = True Then
                        ' SMTP settings are applied again for every row from the form's settings;
                        ' EmailPort is converted implicitly to the Integer port.
                        SMTP.Credentials = New System.Net.NetworkCredential(EmailJmeno.ToString, EmailHeslo.ToString)
                        SMTP.Port = EmailPort.ToString
                        SMTP.Host = EmailSMTP.ToString
                        ' A value of 1 enables SSL and 0 disables it; any other value leaves
                        ' EnableSsl as it was.
                        If EmailSSL.ToString = 1 Then
                            SMTP.EnableSsl = True
                        ElseIf EmailSSL.ToString = 0 Then
                            SMTP.EnableSsl = False
                        End If
                        ' Clearing is required because the message object is shared; without it,
                        ' each send would also go to every earlier recipient.
                        MyMailMessage.To.Clear()
                        ' When a test address is configured, every message goes there instead of
                        ' to the customer, while the content still uses the customer's row data.
                        If EmailAdresaTest.ToString <> "" Then
                            MyMailMessage.To.Add(EmailAdresaTest.ToString)
                        Else
                            MyMailMessage.To.Add(EmailPrijemce)
                        End If

                        MyMailMessage.From = New System.Net.Mail.MailAddress(EmailFrom.ToString)
                        MyMailMessage.Subject = "Vaše objednávka č. " & CisloObjednavky & " byla právě odeslána."
                        MyMailMessage.Body = EmailText
                        MyMailMessage.IsBodyHtml = True 'nechat to HTML emailem
                        SMTP.Send(MyMailMessage)
                        ' Reached only when Send did not throw, so failed sends are never counted.
                        CelkovyPocetOdeslanychEmailu = CelkovyPocetOdeslanychEmailu + 1

                    ElseIf My.Computer.Network.IsAvailable = False Then
                        ' Without a network, no send is attempted and the loop moves on to the
                        ' next row, so this box can appear once per row.
                        MsgBox("Chyba - v tuto chvíli nejste připojeni k internetu.", vbCritical + vbOKOnly, "Odesílání emailů")
                    End If
                Catch ex As Exception
                    ' A send error is reported for this row only, and the loop continues with the
                    ' next one.
                    MsgBox("Došlo k chybě. Zkontrolujte prosím také zadané údaje v nastavení aplikace. Popis chyby:" & vbNewLine & ex.Message, vbCritical + vbOKOnly, "Odesílání emailů")
                End Try

                'konec mailu odesilani
            End If
        Next
        Me.Cursor = Cursors.Arrow
        ' After a normal finish, the cursor is restored but the progress bar is left visible.
        MsgBox("Počet odeslaných emailových zpráv: " & CelkovyPocetOdeslanychEmailu, MsgBoxStyle.Information)
    End Sub

    Private Sub PocetEmailu()
        ' Counts every row of DataGridHead, including rows that will be skipped for a missing
        ' email.
        LblPocetZasilek.Text = "Počet emailů: " & DataGridHead.RowCount.ToString
    End Sub
End Class
