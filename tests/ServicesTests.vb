Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>Jobs 15, 17, 19: SMS gateway, e-mails over SMTP and delivery checks, behind the licence.</summary>
Public Class ServicesTests
    ''' <summary>
    ''' Folder read from an environment variable that holds the SMS log and the mail store;
    ''' Path.Combine throws if the variable is unset, so every test here depends on it.
    ''' </summary>
    Private ReadOnly State As String = Environment.GetEnvironmentVariable("STANDIN_STATE")

    Public Sub SendSmsCountsSentMessagesAndReportsRefusedNumber()
        ' Deleting the log first means the line count checked below covers only this run;
        ' File.Delete does nothing when the file is absent.
        File.Delete(Path.Combine(State, "sms.log"))
        Dim form = UI.Start()
        UI.Click(form, "BtnLoadDataSMS_Click")
        ' Row 3 has no number: its format warning, "continue?" (Yes), the gateway's refusal, then
        ' the count with "see the log?" (Yes).
        For Each answer In {DialogResult.OK, DialogResult.Yes, DialogResult.OK, DialogResult.Yes}
            ' The answers are queued before the click because the dialogs they answer open while
            ' the send is running.
            Dialogs.Answers.Enqueue(answer)
        Next
        UI.Click(form, "BtnSendSMS_Click")
        Check.Contains("Chybné tel. číslo (nejedná se o mobilní číslo) na řádku: 3", Dialogs.All)
        Check.Contains("nebyla odeslána! Došlo k chybě! Log chyby: ERROR 402", Dialogs.All)
        Check.Contains("Bylo úspěšně odesláno 3 SMS zpráv.", Dialogs.All)
        ' Single throws unless exactly one log window is open, so the final Yes must have opened
        ' exactly one.
        Check.Contains("777123456 - Vase objednavka OBJ1001 byla odeslana.", Application.OpenForms.OfType(Of FormLog).Single().RichTextBoxLog.Text)
        Dim sent = File.ReadAllLines(Path.Combine(State, "sms.log"))
        ' Three lines match the count of three reported in the dialog.
        Check.Equal(3, sent.Length)
        ' Each log line has tab-separated fields: TEST, the two numbers with 420 prepended, and
        ' the text. For example, 777123456 in the log window appears here as 420777123456.
        Check.Equal("TEST" & vbTab & "420777123456" & vbTab & "420777000111" & vbTab & "Vase objednavka OBJ1001 byla odeslana.", sent(0))
    End Sub

    ''' <summary>Subject, recipients and decoded body of each message the SMTP server kept.</summary>
    Private Function Mails() As List(Of String)
        Dim result As New List(Of String)
        ' Ordering by write time puts the messages in sending order, so sent(0) is the first
        ' message sent.
        For Each file In Directory.GetFiles(Path.Combine(State, "mail", "new")).OrderBy(Function(f) IO.File.GetLastWriteTimeUtc(f))
            Dim message = IO.File.ReadAllText(file)
            ' The headers end at the first blank line; CRLF is tried first and bare LF second. If
            ' neither is found, split stays -1 and Substring throws.
            Dim split = message.IndexOf(vbCrLf & vbCrLf) : If split < 0 Then split = message.IndexOf(vbLf & vbLf)
            ' Folded header lines (a newline followed by a space or tab) are joined with one
            ' space, so an encoded subject or address that spans lines is matched as one piece
            ' below.
            Dim headers = Regex.Replace(message.Substring(0, split), "\r?\n[ \t]+", " ")
            ' Trim removes the blank separator line and any trailing whitespace, leaving only the
            ' payload for decoding.
            Dim body = message.Substring(split).Trim()
            If Regex.IsMatch(headers, "Content-Transfer-Encoding:\s*base64", RegexOptions.IgnoreCase) Then
                body = System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(body))
            ElseIf Regex.IsMatch(headers, "Content-Transfer-Encoding:\s*quoted-printable", RegexOptions.IgnoreCase) Then
                ' Soft line breaks (an = at the end of a line) are removed first so that split
                ' lines rejoin. Then, for example, "=C5=A1" becomes the bytes C5 A1, which UTF-8
                ' decodes to "š".
                body = QuotedPrintable(Regex.Replace(body, "=\r?\n", ""))
            End If
            ' Decodes UTF-8 encoded words: B words as base64, and Q words as quoted-printable with
            ' underscores meaning spaces. For example, "=?utf-8?Q?Va=C5=A1e_objedn=C3=A1vka?="
            ' gives "Vaše objednávka".
            headers = Regex.Replace(headers, "=\?utf-8\?([BQ])\?([^?]*)\?=", Function(m) If(m.Groups(1).Value.ToUpper() = "B",
                System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(m.Groups(2).Value)), QuotedPrintable(m.Groups(2).Value.Replace("_", " "))), RegexOptions.IgnoreCase)
            ' Headers and body are joined into one string so that a single Contains check can
            ' match text in either part.
            result.Add(headers & vbLf & body)
        Next
        Return result
    End Function

    ''' <summary>
    ''' Collects raw bytes and decodes them only once at the end, so a character written as several
    ''' =XX escapes is rebuilt correctly.
    ''' </summary>
    Private Function QuotedPrintable(encoded As String) As String
        Dim raw As New List(Of Byte)
        Dim i = 0
        While i < encoded.Length
            ' An escape needs both hex digits inside the string, so a trailing "=" or "=4" is
            ' copied as literal text.
            If encoded(i) = "="c AndAlso i + 2 < encoded.Length Then
                ' Convert.ToByte with base 16 throws a FormatException when the two characters are
                ' not hex digits, for example "=ZZ".
                raw.Add(Convert.ToByte(encoded.Substring(i + 1, 2), 16)) : i += 3
            Else
                ' Plain characters are turned back into UTF-8 bytes so they can sit alongside the
                ' decoded escape bytes.
                raw.AddRange(System.Text.Encoding.UTF8.GetBytes(encoded(i))) : i += 1
            End If
        End While
        Return System.Text.Encoding.UTF8.GetString(raw.ToArray())
    End Function

    ''' <summary>
    ''' Clears both mail folders so that Mails sees only the messages from this test, then starts
    ''' the form and loads the e-mail rows. Each e-mail test edits cells or settings only after this
    ''' call.
    ''' </summary>
    Private Function LoadEmails() As Form1
        For Each folder In {"new", "cur"}
            Dim dir = Path.Combine(State, "mail", folder)
            ' A folder that does not exist is skipped, not created.
            If Directory.Exists(dir) Then
                For Each f In Directory.GetFiles(dir)
                    File.Delete(f)
                Next
            End If
        Next
        Dim form = UI.Start()
        UI.Click(form, "BtnLoadDataEmail_Click")
        Return form
    End Function

    Public Sub SendEmailsWithTemplateItemsAndTrackingLink()
        Dim form = LoadEmails()
        UI.Click(form, "BtnSendEmail_Click")
        Check.Contains("Počet odeslaných emailových zpráv: 2", Dialogs.All)
        Dim sent = Mails()
        Check.Equal(2, sent.Count)
        Check.Contains("To: jan.novak@example.com", sent(0))
        Check.Contains("Vaše objednávka č. OBJ1001 byla právě odeslána.", sent(0))
        Check.Contains("Vaše objednávka č. OBJ1001 byla předána České poště.", sent(0))
        ' Each item is an HTML table row, with the quantity padded by &nbsp; and followed by "ks".
        Check.Contains("<tr><td>Kniha</td><td>&nbsp; &nbsp;2ks</td>", sent(0))
        Check.Contains("<a href = http://www.postaonline.cz/trackandtrace/-/zasilka/DR123456789CZ>", sent(0))
        Check.Contains("To: objednavky@gama.example", sent(1))
        Check.Contains("je na cestě na výdejní místo Zásilkovny", sent(1))
        Check.Contains("<tr><td>Kniha</td><td>&nbsp; &nbsp;1ks</td>", sent(1))
        Check.IsTrue(Not sent(1).Contains("Doprava"), "only the invoice's own items")
    End Sub

    Public Sub TestAddressTakesAllMail()
        Dim form = LoadEmails()
        ' With a test address set, both messages go to that address instead of each row's own, and
        ' the count stays at two.
        UI.Setting(form, "EmailAdresaTest", "kontrola@demo.example")
        UI.Click(form, "BtnSendEmail_Click")
        Dim sent = Mails()
        Check.Equal(2, sent.Count)
        Check.IsTrue(sent.All(Function(m) m.Contains("To: kontrola@demo.example")), "all to the test address")
    End Sub

    Public Sub RowWithoutShipmentNumberEndsTheRun()
        Dim form = LoadEmails()
        ' An empty shipment number in the first row stops the run before any mail is sent, so the
        ' count is 0 and the store stays empty.
        form.DataGridHead.Rows(0).Cells("Pozn2").Value = ""
        UI.Click(form, "BtnSendEmail_Click")
        Check.Contains("Chyba! Není vloženo číslo zásilky - procedura odesílání bude ukončena!", Dialogs.All)
        Check.Contains("Počet odeslaných emailových zpráv: 0", Dialogs.All)
        Check.Equal(0, Mails().Count)
    End Sub

    Public Sub EmailOfUnknownCarrierCarriesItsOwnOrderAndPrices()
        Dim form = LoadEmails()
        ' Giving row 3 an unknown carrier's number still yields two messages, and the second one
        ' must not carry over text from the row before it.
        form.DataGridHead.Rows(3).Cells("Pozn2").Value = "X1234567"
        UI.Click(form, "BtnSendEmail_Click")
        Dim sent = Mails()
        Check.Equal(2, sent.Count)
        Check.IsTrue(Not sent(1).Contains("OBJ1001 byla předána"), "no text of the row before")
        Check.Contains("Hlavná 8", sent(1))
        ' The price is shown with two decimals and the Kč suffix.
        Check.Contains("<td>&nbsp; &nbsp;10000.00Kč</td>", sent(1))
    End Sub

    Public Sub SendingWithoutRowsReportsNothingSent()
        Dim form = UI.Start()
        UI.Click(form, "BtnSendEmail_Click")
        Check.Contains("Počet odeslaných emailových zpráv: 0", Dialogs.All)
        ' The single No answers the question that follows the SMS count.
        Dialogs.Answers.Enqueue(DialogResult.No)
        UI.Click(form, "BtnSendSMS_Click")
        Check.Contains("Bylo úspěšně odesláno 0 SMS zpráv.", Dialogs.All)
    End Sub

    ''' <summary>Loads the delivery-check rows for a carrier and checks them at its service.</summary>
    Private Function CheckDelivery(carrier As RadioButton, form As Form1) As DataGridView
        ' The radio button is checked first because it decides which carrier's rows are loaded and
        ' which service is queried.
        carrier.Checked = True
        UI.Click(form, "BtnLoadDataKD_Click")
        UI.Click(form, "BtnCheckDelivery_Click")
        Return form.DataGridHead
    End Function

    Private Function Status(grid As DataGridView, shipment As String) As DataGridViewCell
        ' Finds the row whose Pozn2 equals the shipment number and returns its Utvar2 cell, where
        ' the check writes the status. Single throws if the number is missing or appears twice.
        Return grid.Rows.Cast(Of DataGridViewRow).Single(Function(r) r.Cells("Pozn2").Value = shipment).Cells("Utvar2")
    End Function

    Public Sub DeliveryCheckAtCeskaPosta()
        Dim form = UI.Start()
        Dim grid = CheckDelivery(form.RB_DR, form)
        Check.Equal("", Dialogs.All, "messages")
        Check.Equal("Doručeno adresátovi", Status(grid, "DR123456789CZ").Value)
        Check.Equal(Color.PaleGreen, Status(grid, "DR123456789CZ").Style.BackColor)
        Check.Equal("Zásilka neexistuje", Status(grid, "NP555555555CZ").Value)
        ' A shipment that does not exist is coloured Tomato, which differs from the LightCoral
        ' used for an undelivered PPL parcel.
        Check.Equal(Color.Tomato, Status(grid, "NP555555555CZ").Style.BackColor)
    End Sub

    Public Sub DeliveryCheckAtPpl()
        Dim form = UI.Start()
        Dim grid = CheckDelivery(form.RB_PPL, form)
        Check.Equal("Doručeno", Status(grid, "40712345678").Value)
        Check.Equal(Color.PaleGreen, Status(grid, "40712345678").Style.BackColor)
        Check.Equal("Nedoručeno", Status(grid, "DR123456789CZ").Value)
        Check.Equal(Color.LightCoral, Status(grid, "DR123456789CZ").Style.BackColor)
    End Sub

    Public Sub DeliveryCheckAtZasilkovna()
        Dim form = UI.Start()
        Dim grid = CheckDelivery(form.RB_ZS, form)
        Check.Equal(1, grid.RowCount)
        Check.Equal("Vydáno na pobočce", Status(grid, "Z 1234567890").Value)
        Check.Equal(Color.PaleGreen, Status(grid, "Z 1234567890").Style.BackColor)
    End Sub

    Public Sub DoubleClickOnShipmentNumberOpensTrackingPage()
        Dim record = UI.RecordDefaultProgram()
        Dim form = LoadEmails()
        Dim grid = form.DataGridHead
        ' OnCellContentDoubleClick is protected, so it is called through reflection to raise the
        ' event without mouse input.
        Dim onDoubleClick = GetType(DataGridView).GetMethod("OnCellContentDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        ' Three shipment cells from different carriers, plus one name cell that must open nothing
        ' and show only the wrong-choice message.
        For Each cell In {grid.Rows(0).Cells("Pozn2"), grid.Rows(2).Cells("Pozn2"), grid.Rows(3).Cells("Pozn2"), grid.Rows(0).Cells("Jmeno2")}
            ' CurrentCell is set to the same cell as the event arguments, so either source gives
            ' the handler the same cell.
            grid.CurrentCell = cell
            onDoubleClick.Invoke(grid, {New DataGridViewCellEventArgs(cell.ColumnIndex, cell.RowIndex)})
        Next
        ' Each carrier's tracking address has the shipment number appended as is, including the
        ' space in the last one.
        Check.Equal("http://www.postaonline.cz/trackandtrace/-/zasilka/DR123456789CZ|" &
                    "http://www.ppl.cz/main2.aspx?cls=Package&idSearch=40712345678|" &
                    "https://www.zasilkovna.cz/vyhledavani/Z 1234567890", String.Join("|", UI.Opened(record, 3)))
        Check.Equal("Chybná volba: Klikněte na číslo zásilky prosím!", Dialogs.All)
    End Sub
End Class
