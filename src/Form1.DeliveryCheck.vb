' Refreshes a delivery-status column in the DataGridHead grid by asking an online tracking service
' about each row's parcel number, and opens a tracking web page when a number is double-clicked.
' The checked radio button decides which service is called, how many leading characters of the
' number are sent, and how the reply is turned into a Czech label and a back colour in the
' "Utvar2" cell. RozsahDatumu copies the date bounds for the selected radio button into the two
' date text boxes. Requests run one row after another on the UI thread, so the form waits until
' the last reply has come back.
Imports System.Text
Imports System.Net
Imports System.IO
Imports System.Xml

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Zásilky - kontrola stavu zásilek"

    ''' <summary>
    ''' Fills "Utvar2" for every grid row. One outer Try wraps the whole loop, so the first
    ''' unhandled error (bad reply, network failure, missing element) stops the rows that remain,
    ''' shows the full exception text and leaves earlier rows updated.
    ''' </summary>
    Private Sub BtnCheckDelivery_Click(sender As Object, e As EventArgs) Handles BtnCheckDelivery.Click
        ' With no rows there is nothing to query, so the user is warned and no request is made.
        If DataGridHead.RowCount < 1 Then
            MsgBox("Nejdříve načtěte data do tabulky!", MsgBoxStyle.Exclamation, "Chyba!")
        Else

        Dim zasilky As DataGridViewRow

        ' The wait cursor is set back to the arrow after the loop, whether it finished or stopped
        ' with an error.
        Me.Cursor = Cursors.WaitCursor

        ToolStripProgressBar1.Visible = True
        ' The bar starts at 1 and moves one step per processed row, with the row count as its top
        ' value.
        ToolStripProgressBar1.Minimum = 1
        ToolStripProgressBar1.Maximum = DataGridHead.RowCount
        ToolStripProgressBar1.Value = 1
        ToolStripProgressBar1.Step = 1

        'Pro smyčku pro aktualizaci stavů zásilek v datagridu:
        Try
            ' The radio buttons are read again for each row, so all rows use whichever carrier is
            ' selected at that moment.
            For Each zasilky In DataGridHead.Rows

                If RB_PPL.Checked = True Then
                        ' Only the first 11 characters of the cell in the column named by
                        ' CisloZasilkyEmail are sent, which drops anything after the number in
                        ' that cell.
                        Dim CisloZasilkyPPL As String = Strings.Left(zasilky.Cells(CisloZasilkyEmail.ToString).Value, 11)

                        'Zásilka - dotaz na služby PPL:
                        Dim urlAddress As String = "http://www.ppl.cz/IEGate/IEGate.asmx/GetPackageInfo?PackageID=" & CisloZasilkyPPL
                        Dim xmlDocPPL As New XmlDocument

                        ' Load downloads and parses the reply synchronously; a network or XML
                        ' error here is not caught by the inner Try and ends the whole loop.
                        xmlDocPPL.Load(urlAddress)
                        Dim xmlnodeslistPackageID As XmlNodeList = xmlDocPPL.GetElementsByTagName("PackageID")
                        Dim xmlnodeslistDateDeliv As XmlNodeList = xmlDocPPL.GetElementsByTagName("DateDeliv")
                        Dim xmlnodeslistDelivPerson As XmlNodeList = xmlDocPPL.GetElementsByTagName("DelivPerson")
                        Dim xmlnodeslistDateNotDeliv As XmlNodeList = xmlDocPPL.GetElementsByTagName("DateNotDeliv")

                        ' This Try only covers reading DateDeliv; if the reply has no such
                        ' element, Item(0) is Nothing and the row gets "Chyba" instead of stopping
                        ' the loop.
                        Try
                            ' Any non-empty DateDeliv text marks the parcel delivered (green); an
                            ' empty one marks it not delivered (red).
                            If xmlnodeslistDateDeliv.Item(0).InnerText.ToString <> "" Then
                                zasilky.Cells("Utvar2").Value = "Doručeno"
                                zasilky.Cells("Utvar2").Style.BackColor = Color.PaleGreen
                            Else
                                zasilky.Cells("Utvar2").Value = "Nedoručeno"
                                zasilky.Cells("Utvar2").Style.BackColor = Color.LightCoral
                            End If
                        Catch ex As Exception
                            ' No back colour is set here, so the cell keeps whatever colour it had
                            ' before.
                            zasilky.Cells("Utvar2").Value = "Chyba"
                        End Try


                    ElseIf RB_DR.Checked = True Or RB_RR.Checked = True Then
                        ' This branch sends the first 13 characters and serves both RB_DR and
                        ' RB_RR.
                        Dim CisloZasilkyDR As String = Strings.Left(zasilky.Cells(CisloZasilkyEmail.ToString).Value, 13)

                        'Zásilka - dotaz na služby DR:
                        Dim urlAddress As String = "https://b2c.cpost.cz/services/ParcelHistory/getDataAsXml?idParcel=" & CisloZasilkyDR
                        Dim xmlDocDR As New XmlDocument

                        xmlDocDR.Load(urlAddress)
                        Dim xmlnodeslistState As XmlNodeList = xmlDocDR.GetElementsByTagName("state")

                        ' The reply can hold several state elements, and each one with a listed id
                        ' overwrites the cell, so the last listed id in document order decides the
                        ' label. For example, states "21" then "53" then "91" end as "Doručeno
                        ' adresátovi" on green. Ids not listed leave the cell as it was, and with
                        ' no state elements the cell is not touched at all. After each state, a
                        ' number shorter than 5 characters forces "Zásilka neexistuje" on tomato.
                        For Each state As XmlElement In xmlnodeslistState

                            ' Ids are compared as exact strings, so "9B" and "9b" are different
                            ' values.
                            If state.GetAttribute("id") = "-3" Then
                                zasilky.Cells("Utvar2").Value = "Zásilka neexistuje"
                                zasilky.Cells("Utvar2").Style.BackColor = Color.Tomato
                            ElseIf state.GetAttribute("id") = "21" Then
                                zasilky.Cells("Utvar2").Value = "Podání zásilky"
                                zasilky.Cells("Utvar2").Style.BackColor = Color.LightSkyBlue
                            ElseIf state.GetAttribute("id") = "-B" Then
                                zasilky.Cells("Utvar2").Value = "Přeprava k dodací poště"
                                zasilky.Cells("Utvar2").Style.BackColor = Color.LightSkyBlue
                            ElseIf state.GetAttribute("id") = "51" Then
                                zasilky.Cells("Utvar2").Value = "Příprava k doručení"
                                zasilky.Cells("Utvar2").Style.BackColor = Color.LightSkyBlue
                            ElseIf state.GetAttribute("id") = "53" Then
                                zasilky.Cells("Utvar2").Value = "Probíhá doručení"
                                zasilky.Cells("Utvar2").Style.BackColor = Color.LightGoldenrodYellow
                            ElseIf state.GetAttribute("id") = "82" Then
                                zasilky.Cells("Utvar2").Value = "Uloženo - adresát nezastižen"
                                zasilky.Cells("Utvar2").Style.BackColor = Color.LightPink
                            ElseIf state.GetAttribute("id") = "8E" Then
                                zasilky.Cells("Utvar2").Value = "Poškození zásilky"
                                zasilky.Cells("Utvar2").Style.BackColor = Color.PeachPuff
                            ElseIf state.GetAttribute("id") = "95" Then
                                zasilky.Cells("Utvar2").Value = "Nepřijato adresátem - vrácení zpět"
                                zasilky.Cells("Utvar2").Style.BackColor = Color.LightGray
                            ElseIf state.GetAttribute("id") = "96" Then
                                zasilky.Cells("Utvar2").Value = "Neznámý adresát - vrácení zpět"
                                zasilky.Cells("Utvar2").Style.BackColor = Color.LightGray
                            ElseIf state.GetAttribute("id") = "97" Then
                                zasilky.Cells("Utvar2").Value = "Vrácení zpět - nevyzvednuto"
                                zasilky.Cells("Utvar2").Style.BackColor = Color.LightGray
                            ElseIf state.GetAttribute("id") = "9B" Then
                                zasilky.Cells("Utvar2").Value = "Chybná adresa - vrácení zpět"
                                zasilky.Cells("Utvar2").Style.BackColor = Color.LightSlateGray
                            ElseIf state.GetAttribute("id") = "9E" Then
                                zasilky.Cells("Utvar2").Value = "Chybná adresa - vrácení zpět"
                                zasilky.Cells("Utvar2").Style.BackColor = Color.LightSlateGray
                            ElseIf state.GetAttribute("id") = "9V" Then
                                zasilky.Cells("Utvar2").Value = "Doručeno zpět odesilateli"
                                zasilky.Cells("Utvar2").Style.BackColor = Color.LightSlateGray
                            ElseIf state.GetAttribute("id") = "91" Then
                                zasilky.Cells("Utvar2").Value = "Doručeno adresátovi"
                                zasilky.Cells("Utvar2").Style.BackColor = Color.PaleGreen
                            End If

                            'Pokud neexituje daná zásilka:
                            If Len(CisloZasilkyDR) < 5 Then
                                zasilky.Cells("Utvar2").Value = "Zásilka neexistuje"
                                zasilky.Cells("Utvar2").Style.BackColor = Color.Tomato
                            End If

                        Next

                    ElseIf RB_ZS.Checked = True Then
                        ' Takes up to 14 characters and then removes all spaces, so "Z 1234 5678"
                        ' is sent as "Z12345678".
                        Dim CisloZasilkyZAS As String = Strings.Left(zasilky.Cells(CisloZasilkyEmail.ToString).Value, 14)
                        'Pokud někdo nechá při kopírování do místo posledního čísla mezeru:
                        CisloZasilkyZAS = CisloZasilkyZAS.Replace(" ", "")
                        'Zásilka - dotaz na služby Zásilkovny:
                        Dim request As WebRequest = WebRequest.Create("https://www.zasilkovna.cz/api/rest")
                        ' The status request is an XML body POSTed to the REST endpoint, with
                        ' ContentLength set to the UTF-8 byte count and not the character count,
                        ' so non-ASCII text is measured correctly.
                        request.Method = "POST"
                        'Specify the message:
                        Dim postData As String = "<packetStatus><apiPassword>YOUR_API_PASSWORD</apiPassword>    <packetId>" & CisloZasilkyZAS & "</packetId></packetStatus>"
                        'Encode the data using UTF8 encoder which can support all languages 
                        Dim byteArray() As Byte = System.Text.Encoding.UTF8.GetBytes(postData)
                        'Set the ContentType property of the WebRequest. 
                        request.ContentType = "application/xml"
                        'Set the ContentLength property of the WebRequest. 
                        request.ContentLength = byteArray.Length
                        'Get the request stream. 
                        Dim dataStream As Stream = request.GetRequestStream()
                        'Write the data to the request stream. 
                        dataStream.Write(byteArray, 0, byteArray.Length)
                        'Close the Stream object. 
                        dataStream.Close()
                        'Get the response. 
                        Dim response As WebResponse = request.GetResponse()
                        'Get the stream containing content returned by the server. 
                        dataStream = response.GetResponseStream()
                        'Open the stream using a StreamReader for easy access. 
                        Dim reader As StreamReader = New StreamReader(dataStream)
                        'Read the content.
                        Dim responseFromServer As String = reader.ReadToEnd()
                        'Převedení odpovědi serveru do XML
                        Dim xmldoc As New XmlDocument
                        ' With no resolver, LoadXml does not fetch external DTDs or entities that
                        ' the reply might refer to.
                        xmldoc.XmlResolver = Nothing
                        xmldoc.LoadXml(responseFromServer)
                        'Zpracování odpovědi XML
                        Dim xmlnodeslist As XmlNodeList = xmldoc.GetElementsByTagName("statusCode")

                        ' Only the first statusCode element is read. If it is missing, Item(0) is
                        ' Nothing and the resulting exception stops the whole loop. Codes outside
                        ' 1 to 11 leave the cell unchanged. For example, "5" gives "Připravena k
                        ' vyzvednutí" on tomato.
                        If xmlnodeslist.Item(0).InnerText.ToString = "7" Then
                            zasilky.Cells("Utvar2").Value = "Vydáno na pobočce"
                            zasilky.Cells("Utvar2").Style.BackColor = Color.PaleGreen
                        ElseIf xmlnodeslist.Item(0).InnerText.ToString = "6" Then
                            zasilky.Cells("Utvar2").Value = "Předáno ext. přepravci"
                            zasilky.Cells("Utvar2").Style.BackColor = Color.LightSkyBlue
                        ElseIf xmlnodeslist.Item(0).InnerText.ToString = "1" Then
                            zasilky.Cells("Utvar2").Value = "Data odeslána"
                            zasilky.Cells("Utvar2").Style.BackColor = Color.PeachPuff
                        ElseIf xmlnodeslist.Item(0).InnerText.ToString = "2" Then
                            zasilky.Cells("Utvar2").Value = "V překladišti"
                            zasilky.Cells("Utvar2").Style.BackColor = Color.LightSkyBlue
                        ElseIf xmlnodeslist.Item(0).InnerText.ToString = "3" Then
                            zasilky.Cells("Utvar2").Value = "Čeká na přepravu"
                            zasilky.Cells("Utvar2").Style.BackColor = Color.LightSkyBlue
                        ElseIf xmlnodeslist.Item(0).InnerText.ToString = "4" Then
                            zasilky.Cells("Utvar2").Value = "Na cestě na pobočku"
                            zasilky.Cells("Utvar2").Style.BackColor = Color.LightSkyBlue
                        ElseIf xmlnodeslist.Item(0).InnerText.ToString = "5" Then
                            zasilky.Cells("Utvar2").Value = "Připravena k vyzvednutí"
                            zasilky.Cells("Utvar2").Style.BackColor = Color.Tomato
                        ElseIf xmlnodeslist.Item(0).InnerText.ToString = "8" Then
                            zasilky.Cells("Utvar2").Value = "Připraveno na vrácení"
                            zasilky.Cells("Utvar2").Style.BackColor = Color.LightGray
                        ElseIf xmlnodeslist.Item(0).InnerText.ToString = "9" Then
                            zasilky.Cells("Utvar2").Value = "Odesláno zpět"
                            zasilky.Cells("Utvar2").Style.BackColor = Color.LightSlateGray
                        ElseIf xmlnodeslist.Item(0).InnerText.ToString = "10" Then
                            zasilky.Cells("Utvar2").Value = "Vráceno"
                            zasilky.Cells("Utvar2").Style.BackColor = Color.LightSlateGray
                        ElseIf xmlnodeslist.Item(0).InnerText.ToString = "11" Then
                            zasilky.Cells("Utvar2").Value = "Zásilka zrušena"
                            zasilky.Cells("Utvar2").Style.BackColor = Color.LightSlateGray
                        End If

                        'Zavření všech spojení:
                        reader.Close()
                        dataStream.Close()
                        ' These closes run only when the row finished without an exception. An
                        ' error earlier in the branch skips them.
                        response.Close()

                    End If

                ' Redrawing after each row lets the user watch the statuses fill in while the loop
                ' blocks the UI thread.
                DataGridHead.Refresh()
                ToolStripProgressBar1.PerformStep()

            Next
        Catch ex As Exception
            ' ex.ToString shows the exception type, message and stack trace, not just the message.
            MsgBox(ex.ToString)
        End Try

            Me.Cursor = Cursors.Arrow

        End If

    End Sub

#End Region

    ''' <summary>
    ''' Chooses a tracking page from the text of the current cell's prefix and opens it through
    ''' DefaultProgram.Open, but only when a network connection is reported.
    ''' </summary>
    Private Sub DataGridHead_CellContentDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridHead.CellContentDoubleClick

        Dim TextKopie As String

        ' Uses CurrentCell and not the row and column in e, so the value comes from whichever cell
        ' is current at the moment of the double-click.
        TextKopie = DataGridHead.CurrentCell.Value.ToString

        If My.Computer.Network.IsAvailable Then
            Dim sURL As String
            ' Prefixes are checked in order: "81" or "40", then "DR" or "RR", then a leading "Z".
            ' For example, "DR1234567890C" opens the second URL with the whole text appended, and
            ' any other text shows a hint and opens nothing.
            If Strings.Left(TextKopie, 2) = "81" Or Strings.Left(TextKopie, 2) = "40" Then
                sURL = "http://www.ppl.cz/main2.aspx?cls=Package&idSearch=" & TextKopie
            ElseIf Strings.Left(TextKopie, 2) = "DR" Or Strings.Left(TextKopie, 2) = "RR" Then
                sURL = "http://www.postaonline.cz/trackandtrace/-/zasilka/" & TextKopie
            ElseIf Strings.Left(TextKopie, 1) = "Z" Then
                sURL = "https://www.zasilkovna.cz/vyhledavani/" & TextKopie
            Else
                MsgBox("Klikněte na číslo zásilky prosím!", MsgBoxStyle.Exclamation, "Chybná volba")
                Exit Sub
            End If
            ' DefaultProgram.Open opens the URL with the default browser.
            DefaultProgram.Open(sURL)
        Else
            ' This branch is reached only when no network is reported, so the user gets an error
            ' and no page is opened.
            If My.Computer.Network.IsAvailable = False Then
                MsgBox("Chyba - v tuto chvíli nejste připojeni k internetu.", MsgBoxStyle.Critical, "Kontrola zásilek selhala")
                Exit Sub
            End If
        End If

    End Sub

    ''' <summary>
    ''' RB_PPL, RB_DR and RB_RR each refresh the date bounds when their checked state changes.
    ''' </summary>
    Private Sub RB_PPL_CheckedChanged(sender As Object, e As EventArgs) Handles RB_PPL.CheckedChanged
        RozsahDatumu()
    End Sub

    Private Sub RB_DR_CheckedChanged(sender As Object, e As EventArgs) Handles RB_DR.CheckedChanged
        RozsahDatumu()
    End Sub

    Private Sub RB_RR_CheckedChanged(sender As Object, e As EventArgs) Handles RB_RR.CheckedChanged
        RozsahDatumu()
    End Sub

    ''' <summary>
    ''' Each If runs on its own, so the last true condition decides what the text box shows. RB_PPL
    ''' and RB_ZS share the DatumPPLmin and DatumPPLmax values. If none of these buttons is checked,
    ''' both text boxes keep their previous text.
    ''' </summary>
    Private Sub RozsahDatumu()
        If RB_DR.Checked = True Then TextBoxDatumMin.Text = DatumDRmin.ToString
        If RB_DR.Checked = True Then TextBoxDatumMax.Text = DatumDRmax.ToString
        If RB_RR.Checked = True Then TextBoxDatumMin.Text = DatumRRmin.ToString
        If RB_RR.Checked = True Then TextBoxDatumMax.Text = DatumRRmax.ToString
        If RB_PPL.Checked = True Or RB_ZS.Checked = True Then TextBoxDatumMin.Text = DatumPPLmin.ToString
        If RB_PPL.Checked = True Or RB_ZS.Checked = True Then TextBoxDatumMax.Text = DatumPPLmax.ToString
    End Sub

    ''' <summary>
    ''' The DebuggerNonUserCode attribute makes the debugger treat this method as non-user code, so
    ''' stepping skips over it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The components container is disposed only on an explicit Dispose (disposing True)
            ' and only if it was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placed in Finally so the base form always releases its own resources, even when
            ' disposing the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
