Imports System.IO
Imports System.Text
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Buttons"


    ''' <summary>
    ''' Reads a comma-delimited file into a new DataTable whose columns are all strings named
    ''' Column0, Column1 and so on, shows it in DataGridCsvImport, and sets ImportSaveID so
    ''' BtnSaveImport_Click knows which columns hold the variable symbol and the shipment number.
    ''' </summary>
    Private Sub BtnUlozenkaImport_Click(sender As Object, e As EventArgs) Handles BtnUlozenkaImport.Click
        If OpenFileDialog1.ShowDialog() <> DialogResult.OK Then Exit Sub
        Dim sFileName As String = OpenFileDialog1.FileName
        Me.Cursor = Cursors.WaitCursor()
        DataGridCsvImport.DefaultCellStyle.Font = Font8
        ' Create a new TextFieldParser. Specify the delimiter and set
        ' any other applicable options.
        Dim MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(sFileName, System.Text.Encoding.Default) With {
                .TextFieldType = FileIO.FieldType.Delimited
            }
        ' Only the delimiter separates this handler from BtnZasilkovnaImport_Click, which uses a
        ' semicolon.
        MyReader.SetDelimiters(",")
        ' Read in the fields for the current record.
        ' Loop to read and display the data for the
        ' current record.
        ' Setup the table columns
        Dim table As DataTable = Nothing
        Dim column As DataColumn
        Dim row As DataRow
        Dim colCount As Integer
        Dim i As Integer
        Dim currentRow As String()
        While Not MyReader.EndOfData
            Try
                currentRow = MyReader.ReadFields()
                ' ReadFields can return Nothing, and such a result adds no row and does not create
                ' the table.
                If Not currentRow Is Nothing Then
                    If table Is Nothing Then
                        ' Create a DataTable and add columns to it
                        table = New DataTable("TextFileTable")
                        ' Get the number of fields from the first line read
                        colCount = currentRow.GetUpperBound(0)
                        For i = 0 To colCount
                            ' Create a generic column and add it to the DataTable
                            column = New DataColumn
                            column.DataType = System.Type.GetType("System.String")
                            column.ColumnName = "Column" & i
                            column.Caption = "Column" & i
                            column.ReadOnly = True
                            column.Unique = False
                            table.Columns.Add(column)
                        Next
                    End If
                    ' Add a row based on the current row we just read; a shorter line leaves its
                    ' missing columns empty
                    row = table.NewRow
                    ' Fields beyond the first record's width are dropped. For example, with
                    ' colCount 8 a later record of 11 fields gives Math.Min(8, 10) = 8, so fields
                    ' 9 and 10 are lost.
                    For i = 0 To Math.Min(colCount, currentRow.GetUpperBound(0))
                        row("Column" & i) = currentRow(i).ToString()
                    Next
                    table.Rows.Add(row)
                End If
            Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
                ' The parser moves past the malformed line, so after the message the loop carries
                ' on with the next record.
                MsgBox("Řádek " & ex.Message & " není platný a bude přeskočen.")
            End Try
        End While
        ' Dispose of the TextFieldParser
        MyReader.Dispose()
        ' If the file held no records, table is still Nothing and the grid gets no columns. The
        ' named column lookups below then fail and end in the Catch, as they also do when the
        ' first record had fewer than nine fields.
        DataGridCsvImport.DataSource = table
        Dim intColN As Integer
        Try
            ' Every column is hidden first, so only Column0 to Column8 are shown and any wider
            ' file keeps its extra columns out of view.
            For intColN = 0 To DataGridCsvImport.Columns.Count - 1
                DataGridCsvImport.Columns(intColN).Visible = False
            Next
            DataGridCsvImport.Columns("Column0").Visible = True
            DataGridCsvImport.Columns("Column1").Visible = True
            DataGridCsvImport.Columns("Column2").Visible = True
            DataGridCsvImport.Columns("Column3").Visible = True
            DataGridCsvImport.Columns("Column4").Visible = True
            DataGridCsvImport.Columns("Column5").Visible = True
            DataGridCsvImport.Columns("Column6").Visible = True
            DataGridCsvImport.Columns("Column7").Visible = True
            DataGridCsvImport.Columns("Column8").Visible = True

            DataGridCsvImport.Columns("Column0").Width = 170
            DataGridCsvImport.Columns("Column1").Width = 190
            DataGridCsvImport.Columns("Column2").Width = 150
            DataGridCsvImport.Columns("Column3").Width = 170
            DataGridCsvImport.Columns("Column4").Width = 80
            DataGridCsvImport.Columns("Column5").Width = 80
            DataGridCsvImport.Columns("Column6").Width = 170
            DataGridCsvImport.Columns("Column7").Width = 390
            DataGridCsvImport.Columns("Column8").Width = 180
        Catch ex As Exception
            ' On this path BtnSaveImport stays as it was and ImportSaveID is not changed, so a
            ' failed layout does not prepare a save.
            MsgBox("Došlo k chybě! " & ex.ToString, MsgBoxStyle.Exclamation, "Chyba!")
            DataGridCsvImport.Visible = True
            Me.Cursor = Cursors.Arrow()
            Exit Sub
        End Try
        DataGridCsvImport.ColumnHeadersVisible = False
        DataGridCsvImport.Visible = True
        BtnSaveImport.Enabled = True
        ' This exact string is what BtnSaveImport_Click tests to pick Column3 as the variable
        ' symbol and Column0 as the shipment number.
        ImportSaveID = "ULOZENKA"
        BtnSaveImport.Focus()
        Me.Cursor = Cursors.Arrow()
    End Sub

    ''' <summary>
    ''' Works like BtnUlozenkaImport_Click, but the file is semicolon-delimited and ImportSaveID is
    ''' set to "Zasilkovna".
    ''' </summary>
    Private Sub BtnZasilkovnaImport_Click(sender As Object, e As EventArgs) Handles BtnZasilkovnaImport.Click
        If OpenFileDialog1.ShowDialog() <> DialogResult.OK Then Exit Sub
        Dim sFileName As String = OpenFileDialog1.FileName
        Me.Cursor = Cursors.WaitCursor
        DataGridCsvImport.DefaultCellStyle.Font = Font8
        ' Create a new TextFieldParser. Specify the delimiter and set
        ' any other applicable options.
        Dim MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(sFileName, System.Text.Encoding.Default) With {
                .TextFieldType = FileIO.FieldType.Delimited
            }
        MyReader.SetDelimiters(";")
        ' Read in the fields for the current record.
        ' Loop to read and display the data for the
        ' current record.
        ' Setup the table columns
        Dim table As DataTable = Nothing
        Dim column As DataColumn
        Dim row As DataRow
        Dim colCount As Integer
        Dim i As Integer
        Dim currentRow As String()
        While Not MyReader.EndOfData
            Try
                currentRow = MyReader.ReadFields()
                If Not currentRow Is Nothing Then
                    If table Is Nothing Then
                        ' Create a DataTable and add columns to it
                        table = New DataTable("TextFileTable")
                        ' Get the number of fields from the first line read
                        colCount = currentRow.GetUpperBound(0)
                        For i = 0 To colCount
                            ' Create a generic column and add it to the DataTable
                            column = New DataColumn
                            column.DataType = System.Type.GetType("System.String")
                            column.ColumnName = "Column" & i
                            column.Caption = "Column" & i
                            column.ReadOnly = True
                            column.Unique = False
                            table.Columns.Add(column)
                        Next
                    End If
                    ' Add a row based on the current row we just read; a shorter line leaves its
                    ' missing columns empty
                    row = table.NewRow
                    For i = 0 To Math.Min(colCount, currentRow.GetUpperBound(0))
                        row("Column" & i) = currentRow(i).ToString()
                    Next
                    table.Rows.Add(row)
                End If
            Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
                MsgBox("Řádek " & ex.Message & " není platný a bude přeskočen.")
            End Try
        End While
        ' Dispose of the TextFieldParser
        MyReader.Dispose()
        DataGridCsvImport.DataSource = table
        Dim intColN As Integer
        Try
            For intColN = 0 To DataGridCsvImport.Columns.Count - 1
                DataGridCsvImport.Columns(intColN).Visible = False
            Next
            DataGridCsvImport.Columns("Column0").Visible = True
            DataGridCsvImport.Columns("Column1").Visible = True
            DataGridCsvImport.Columns("Column2").Visible = True
            DataGridCsvImport.Columns("Column3").Visible = True
            DataGridCsvImport.Columns("Column4").Visible = True
            DataGridCsvImport.Columns("Column5").Visible = True
            DataGridCsvImport.Columns("Column6").Visible = True
            DataGridCsvImport.Columns("Column7").Visible = True
            DataGridCsvImport.Columns("Column8").Visible = True

            DataGridCsvImport.Columns("Column0").Width = 170
            DataGridCsvImport.Columns("Column1").Width = 190
            DataGridCsvImport.Columns("Column2").Width = 150
            DataGridCsvImport.Columns("Column3").Width = 170
            DataGridCsvImport.Columns("Column4").Width = 80
            DataGridCsvImport.Columns("Column5").Width = 80
            DataGridCsvImport.Columns("Column6").Width = 170
            DataGridCsvImport.Columns("Column7").Width = 390
            DataGridCsvImport.Columns("Column8").Width = 180
        Catch ex As Exception
            MsgBox("Došlo k chybě! " & ex.ToString, MsgBoxStyle.Exclamation, "Chyba!")
            DataGridCsvImport.Visible = True
            Me.Cursor = Cursors.Arrow()
            Exit Sub
        End Try
        DataGridCsvImport.ColumnHeadersVisible = False
        DataGridCsvImport.Visible = True
        BtnSaveImport.Enabled = True
        ' BtnSaveImport_Click matches this exact spelling; its column choice for Zasilkovna also
        ' depends on ICO.
        ImportSaveID = "Zasilkovna"
        BtnSaveImport.Focus()
        Me.Cursor = Cursors.Arrow()
    End Sub


    ''' <summary>
    ''' Writes imported shipment numbers into DataGridHead. Each import row's variable symbol is
    ''' compared with the VarSym cell of every head row, the number goes into the head column named
    ''' by SaveFieldName, and the changed table is then saved through the adapter that matches Type.
    ''' </summary>
    Private Sub BtnSaveImport_Click(sender As Object, e As EventArgs) Handles BtnSaveImport.Click
        Dim VarSym As String
        Dim CisloZasilky As String
        Dim Zapis As Integer
        Dim VPrPrep As String
        Dim SearchVarSym As String
        Dim SearchCisloZasilky As String
        Dim SaveFieldName As String
        ' Each ImportSaveID value gives three things: the import column with the variable symbol,
        ' the import column with the shipment number, and the carrier name that is written for one
        ' ICO.
        If ImportSaveID = "PO" Then
            SearchVarSym = "Column23"
            SearchCisloZasilky = "Column0"
            SaveFieldName = ZasilkaPostaPole.ToString
            VPrPrep = "Česká pošta"
        End If
        If ImportSaveID = "PPL" Then
            SearchVarSym = "Column18"
            SearchCisloZasilky = "Column1"
            SaveFieldName = ZasilkaPPLpole.ToString
            VPrPrep = "PPL"
        End If
        If ImportSaveID = "ULOZENKA" Then
            SearchVarSym = "Column3"
            SearchCisloZasilky = "Column0"
            SaveFieldName = ZasilkaPPLpole.ToString
            VPrPrep = "Uloženka"
        End If
        If ImportSaveID = "Zasilkovna" Then
            If ICO = 27085431 Then
                SearchVarSym = "Column4"
                SearchCisloZasilky = "Column7"
                SaveFieldName = ZasilkaPPLpole.ToString
                VPrPrep = "Zásilkovna"
            Else
                ' In this branch VPrPrep is not set. It is only read at the write below when ICO
                ' is 27085431, which this Else excludes.
                SearchVarSym = "Column1"
                SearchCisloZasilky = "Column2"
                SaveFieldName = ZasilkaPPLpole.ToString
            End If
        End If
        ToolStripProgressBar1.Minimum = 1
        ' Math.Max keeps Maximum at least 1, so an empty import grid still gives a valid range
        ' with Minimum 1.
        ToolStripProgressBar1.Maximum = Math.Max(DataGridCsvImport.Rows.Count, 1)
        ToolStripProgressBar1.Value = 1
        ToolStripProgressBar1.Step = 1
        ToolStripProgressBar1.Step = DataGridCsvImport.Rows.Count
        ToolStripProgressBar1.Visible = True
        Try
            For Each row As DataGridViewRow In DataGridCsvImport.Rows
                Try
                    ' A Nothing cell throws on ToString. VarSym then becomes "", and the row skips
                    ' the head scan below.
                    VarSym = row.Cells(SearchVarSym).Value.ToString
                    CisloZasilky = row.Cells(SearchCisloZasilky).Value.ToString
                Catch Ex As Exception
                    MsgBox("Chyba 1A " & Ex.ToString, MsgBoxStyle.Exclamation)
                    VarSym = ""
                End Try
                Try
                    ' Rows with an empty variable symbol also skip the PerformStep call, so the
                    ' bar only moves for rows that were searched.
                    If VarSym <> "" Then
                        'DO zjištění VarSym
                        For Each rw As DataGridViewRow In DataGridHead.Rows
                            Try
                                ' A head row whose VarSym cell is Nothing throws here. The empty
                                ' Catch below skips that row without a message.
                                If rw.Cells("VarSym").Value.ToString = VarSym Then
                                    Try
                                        rw.Cells(SaveFieldName).Value = CisloZasilky
                                        If ICO = "27085431" Then
                                            rw.Cells("VPrPrepravce").Value = VPrPrep
                                        End If
                                        Zapis += 1
                                    Catch Ex As Exception
                                        'Sem error pro zapis pole posta
                                        MsgBox("Chyba 1D " & Ex.ToString, MsgBoxStyle.Exclamation)
                                    End Try
                                End If
                            Catch Ex As Exception
                            End Try
                        Next
                        ToolStripProgressBar1.PerformStep()
                    End If
                Catch Ex As Exception
                    MsgBox("Chyba 1B " & Ex.ToString, MsgBoxStyle.Exclamation)
                End Try
            Next
        Catch Ex As Exception
            MsgBox("Chyba 1 " & Ex.ToString, MsgBoxStyle.Exclamation)
        End Try

        Try
            ' EndEdit commits any cell still being edited before the table is handed to the
            ' adapter.
            bindingSource1.EndEdit()
            Dim DT As DataTable

            ' The casts need the grid's DataSource to be a BindingSource whose DataSource is a
            ' DataTable. Otherwise the Catch reports Chyba 2 and exits before the count is shown.
            bindingSource1 = DataGridHead.DataSource
            DT = bindingSource1.DataSource
            ' "TURC" saves through the OleDb adapter and the other value through the SQL adapter.
            ' With any other Type nothing is saved, but the count message still appears.
            If Type.ToString = "TURC" Then dataAdapter.Update(DT) Else If Type.ToString = "U1FMRTE=" Then dataAdapterSQL.Update(DT)
        Catch Ex As Exception
            MsgBox("Chyba 2 " & Ex.ToString, MsgBoxStyle.Exclamation)
            Exit Sub
        End Try
        MsgBox("Počet úspěšně zapsaných čísel zásilek: " & Zapis.ToString, MsgBoxStyle.Information, "Výsledek importu")
        ' Disabling the button stops the same import from being saved again until a new file is
        ' imported.
        BtnSaveImport.Enabled = False

    End Sub

    ''' <summary>
    ''' Sends one SMS for each DataGridHead row through the HTTP gateway. The phone number is taken
    ''' from Pozn2 and normalised to nine digits, and the order number from CisloObj is put into the
    ''' configured text. Replies that start with "OK" are counted, and every reply is collected for
    ''' an optional log.
    ''' </summary>
    Private Sub BtnSendSMS_Click(sender As Object, e As EventArgs) Handles BtnSendSMS.Click
        Dim UserText As String = UserSMS.ToString()
        Dim PasswordText As String = PasswordSMS.ToString()
        Dim TestText As String = TestSMS.ToString()
        Dim SenderText As String = SenderSMS.ToString()

        Dim TelText As String
        Dim CisloObjednavky As String
        Dim i As Integer = 0
        Dim LogText As String = ""

        Me.Cursor = Cursors.WaitCursor
        ToolStripProgressBar1.Minimum = 1
        ToolStripProgressBar1.Maximum = Math.Max(DataGridHead.Rows.Count, 1)
        ToolStripProgressBar1.Value = 1
        ToolStripProgressBar1.Step = 1
        For j As Integer = 0 To DataGridHead.Rows.Count - 1
            Try
                TelText = DataGridHead.Rows(j).Cells("Pozn2").Value.ToString()
                CisloObjednavky = DataGridHead.Rows(j).Cells("CisloObj").Value.ToString()
                ' Replace already removes every space in one pass, so this loop runs its body at
                ' most once.
                While InStr(TelText, " ") <> 0
                    TelText = Replace(TelText, " ", "")
                End While
                ' Examples: "+420 600 000 000" loses its spaces and becomes "+420600000000", which
                ' fails this test because it starts with "+" and is handled by the next check,
                ' giving "600000000". "420600000000" becomes "600000000" here.
                If Strings.Left(TelText, 3) = "420" Then
                    TelText = Mid(TelText, 4)
                End If
                If Strings.Left(TelText, 4) = "+420" Then
                    TelText = Replace(TelText, "+420", "")
                End If

                ' A wrong length only shows a warning. The row is still sent.
                If Len(TelText) <> 9 Then
                    MsgBox("Chybný formát čísla na řádku: " & (j + 1), MsgBoxStyle.Critical)
                End If

                ' A first digit of 6 or 7 counts as a mobile number. For any other number the user
                ' is asked, and No ends the whole loop without the summary or the log.
                If Strings.Left(TelText, 1) = "6" Or Strings.Left(TelText, 1) = "7" Then

                Else
                    Dim OdesilatChybne As MsgBoxResult = MsgBox("Chybné tel. číslo (nejedná se o mobilní číslo) na řádku: " & (j + 1) & vbCr & "Mám pokračovat v odesílání?", MsgBoxStyle.YesNo)
                    If OdesilatChybne = MsgBoxResult.No Then
                        Me.Cursor = Cursors.Arrow()
                        Exit Sub
                    End If
                End If
                Dim SmsText As String = TextSMS.ToString()
                ' Every "#CisloObjednavky#" in the configured text is replaced by this row's order
                ' number.
                SmsText = Replace(SmsText, "#CisloObjednavky#", CisloObjednavky)
                ' The 420 prefix that was stripped above is added back to both the recipient and
                ' the sender. The test flag and encoding from options.ini go in the query string.
                Dim request = System.Net.WebRequest.Create("http://api.klikniavolej.cz:80/smsgateway.pl?user=" & UserText & "&password=" & PasswordText & "&number=420" & TelText & "&sender=420" & SenderText & "&text=" & SmsText & "&test=" & TestText & "&encoding=" & EncodingSMS)
                Dim response As System.Net.HttpWebResponse = request.GetResponse()
                Dim dataStream As IO.Stream = response.GetResponseStream()
                Dim reader As New System.IO.StreamReader(dataStream)
                Dim sendOdpoved As String = reader.ReadToEnd()
                ' Success is decided only by the reply starting with "OK". Log entries for
                ' successful sends include the phone number, while entries for failed sends hold
                ' only the reply and the text.
                If (Strings.Left(sendOdpoved.ToString, 2) = "OK") Then
                    i += 1
                    LogText = LogText & sendOdpoved.ToString & vbCr & TelText & " - " & SmsText & vbCr
                Else
                    MsgBox("Zpráva pro telefon " & TelText & " nebyla odeslána! Došlo k chybě! Log chyby: " & sendOdpoved.ToString, MsgBoxStyle.Critical)
                    LogText = LogText & sendOdpoved.ToString & vbCr & SmsText & vbCr
                End If

                reader.Close()
                dataStream.Close()
                response.Close()
                ' Rows that throw never reach this step, so the bar can stop short of its maximum.
                ToolStripProgressBar1.PerformStep()

            Catch ex As Exception
                ' Any failure in a row, such as a missing cell or a network error, shows the
                ' exception and the loop goes on with the next row.
                MsgBox(ex.ToString)
            End Try
        Next
        Me.Cursor = Cursors.Arrow()
        ' i counts only the replies that started with "OK", not the rows that were tried.
        Dim odsMsg As MsgBoxResult = MsgBox("Bylo úspěšně odesláno " & i.ToString & " SMS zpráv. Chcete vidět log zpracování?", MsgBoxStyle.YesNo)
        If odsMsg = MsgBoxResult.Yes Then
            FormLog.RichTextBoxLog.Text = LogText
            FormLog.Show()
        End If
    End Sub

#End Region


End Class
