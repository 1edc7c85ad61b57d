' Loads invoices from table FA for a parcel delivery check into DataGridHead and fills in an email
' address for each row. BtnLoadDataKD_Click connects and calls LoadDataKontrolaDoruceni. That
' method picks a parcel-number prefix from the carrier radio buttons and queries FA through OLE DB
' or SqlClient, depending on Type. It binds dataset dsKD, table "Kolo", to the grid, then hides,
' orders, sizes and renames columns and marks every row "Netestováno" in Utvar2. PridejEmaily
' writes over Utvar2 with an email taken either from DataGridViewAD or from the row's own Email
' column, chosen by EmailFromAD.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Text
Imports System.Net.Mail

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only the text "true" or "Email" in EmailFromAD does anything; any other value leaves every
    ''' Utvar2 cell as it was. An empty email found in either source is written as "chybí email".
    ''' </summary>
    Private Sub PridejEmaily()
        'And then read emails for Data base or from Active Directory
        Dim emailFA As String
        Dim NewEmail As String
        Dim i, j As Integer

        If EmailFromAD.ToString = "true" Then
            Dim NewID As String
            For j = 0 To DataGridHead.RowCount - 1

                NewID = DataGridHead.Rows(j).Cells("RefAD").Value.ToString()
                Try
                    ' This is a linear search in which the first AD row whose ID equals RefAD wins
                    ' and Exit For ignores later duplicates. A row with no match keeps its Utvar2
                    ' value, and an exception inside the Try ends the search for this row only.
                    For i = 0 To DataGridViewAD.Rows.Count - 1

                        ' Convert.ToString turns a null ID into an empty string, so such AD rows
                        ' are compared rather than throwing.
                        If (Convert.ToString(DataGridViewAD.Rows(i).Cells("ID").Value) = NewID) Then
                            NewEmail = DataGridViewAD.Rows(i).Cells("Email").Value.ToString
                            If NewEmail <> "" Then
                                DataGridHead.Rows(j).Cells("Utvar2").Value = NewEmail.ToString
                            Else
                                DataGridHead.Rows(j).Cells("Utvar2").Value = "chybí email"
                            End If
                            Exit For
                        End If
                    Next
                Catch ex As Exception

                End Try
            Next
        ElseIf EmailFromAD.ToString = "Email" Then
            For j = 0 To DataGridHead.RowCount - 1
                ' Each row has its own Try, so one failing row is skipped and the rest are still
                ' processed. A DBNull cell reads as an empty string and gets "chybí email".
                Try
                    emailFA = DataGridHead.Rows(j).Cells("Email").Value.ToString
                    If emailFA <> "" Then
                        DataGridHead.Rows(j).Cells("Utvar2").Value = emailFA.ToString
                    Else
                        DataGridHead.Rows(j).Cells("Utvar2").Value = "chybí email"
                    End If
                Catch ex As Exception

                End Try
            Next
        End If
    End Sub

    ''' <summary>
    ''' The progress bar runs from 1 to 5 with step 1, and the four PerformStep calls below take it
    ''' from 1 to 5.
    ''' </summary>
    Private Sub BtnLoadDataKD_Click(sender As Object, e As EventArgs) Handles BtnLoadDataKD.Click
        Cursor = Cursors.WaitCursor
        ToolStripProgressBar1.Minimum = 1
        ToolStripProgressBar1.Maximum = 5
        ToolStripProgressBar1.Value = 1
        ToolStripProgressBar1.Step = 1

        ConnectionToDatabase()
        ToolStripProgressBar1.PerformStep()

        LoadDataDatagridHead()
        ' This runs after LoadDataDatagridHead, so when its query succeeds, its binding of
        ' DataGridHead to dsKD is what the grid shows.
        LoadDataKontrolaDoruceni()

        Call DatagridHeadSizeNormal()
        DataGridHead.Visible = True
        ' ReadOnly blocks only user edits, so code such as PridejEmaily can still write Utvar2.
        DataGridHead.ReadOnly = True
        ToolStripProgressBar1.PerformStep()

        DataGridHead.ColumnHeadersDefaultCellStyle.Font = Font8
        DataGridHead.DefaultCellStyle.Font = Font8
        ToolStripProgressBar1.PerformStep()
        BtnDeleteLine.Enabled = False
        LblPocetZasilek.Text = ""
        LblEmail.Text = ""
        LblTelefon.Text = ""
        ToolStripProgressBar1.PerformStep()
        Call LicenceKontrolaDoruceni()

        Cursor = Cursors.Arrow

    End Sub

    Private Sub LoadDataKontrolaDoruceni()
        ' Clearing dsKD first stops a repeated load from appending rows to the previous result.
        dsKD.Clear()
        DataGridHead.Refresh()
        Dim Prefix As String

        Try
            If RB_DR.Checked = True Then Prefix = "DR"
            If RB_RR.Checked = True Then Prefix = "RR"
            If RB_PPL.Checked = True Then
                ' For PPL the prefix depends on ICO; for example, ICO "04873149" gives "41", so
                ' the filter becomes LIKE '41%'.
                If ICO = "24294195" Then
                    Prefix = "81"
                ElseIf ICO = "74608541" Or ICO = "27085431" Then
                    Prefix = "40"
                ElseIf ICO = "04873149" Then
                    Prefix = "41"
                End If
            End If
            If RB_ZS.Checked = True Then
                ' The prefix keeps its trailing space, so it matches only values starting with "Z"
                ' followed by a space.
                Prefix = "Z "
            End If
        Catch ex As Exception
            MsgBox("Error KD 112 - " & ex.Message)
        End Try

        ' The OLE DB branch uses positional ? placeholders, so the parameters bind by the order
        ' they are added, not by their "@" names.
        If Type.ToString = "TURC" Then
            Dim SqlStr As String
            Try
                ' date() minus a number goes back whole days, so DatumMin 5 and DatumMax 30 select
                ' invoices dated strictly between 30 and 5 days ago. LEFT(..., 13) leaves a short
                ' pattern such as 'DR%' whole.
                SqlStr = "SELECT * FROM FA WHERE (Datum < date() - ?" &
                    ") AND (Datum > date() - ?" &
                    ") AND KcLikv <> 0  AND RelTPFak = 1 AND RelForUh = 4 " &
                    "AND Pozn2 LIKE LEFT('" & Prefix & "%', 13) ORDER by Datum"

                conKD = New OleDbConnection(ConnectString)
                daKD.SelectCommand = New OleDbCommand(SqlStr, conKD)
                ' Val reads the leading number of the text and gives 0 when there is none, so
                ' "abc" means today.
                daKD.SelectCommand.Parameters.AddWithValue("@DatumMin", Val(TextBoxDatumMin.Text))
                daKD.SelectCommand.Parameters.AddWithValue("@DatumMax", Val(TextBoxDatumMax.Text))
                ' The command builder derives insert, delete and update commands from the SELECT.
                ' If the result has no primary key these calls throw, the method shows error 811
                ' and returns before any fill.
                cbKD = New OleDbCommandBuilder(daKD)
                daKD.InsertCommand = cbKD.GetInsertCommand()
                daKD.DeleteCommand = cbKD.GetDeleteCommand()
                daKD.UpdateCommand = cbKD.GetUpdateCommand()
                ' AddWithKey brings FA's key information into the "Kolo" table when it is filled.
                daKD.MissingSchemaAction = MissingSchemaAction.AddWithKey
            Catch ex As Exception
                MsgBox("Došlo k chybě! " & ex.Message, MsgBoxStyle.Exclamation, "Chyba č.811")
                Cursor = Cursors.Arrow
                Exit Sub
            End Try
            Try
                daKD.Fill(dsKD, "Kolo")
                With DataGridHead
                    .DataSource = dsKD
                    .DataMember = "Kolo"
                    .Visible = True
                End With
            Catch ex As Exception
                MsgBox("Error KD 113 - " & ex.Message)
            End Try
        ElseIf Type.ToString = "U1FMRTE=" Then
            Dim SqlStr As String
            ' CisloZasilkyEmail names the parcel number column of FA, and "false" means Pozn2.
            Dim PoleZasilky As String = If(CisloZasilkyEmail.ToString = "false", "Pozn2", CisloZasilkyEmail.ToString)
            ' Only for DR is a second pattern allowed, so rows whose parcel column starts with
            ' "DR" or with "NP" are both loaded.
            If Prefix = "DR" Then
                ' PoleZasilky is put into the SQL text as a column name, so it must name a column
                ' of FA. getdate() minus a number subtracts whole days.
                SqlStr = "SELECT * FROM FA WHERE (Datum < getdate() - @DatumMin" &
                ") AND (Datum > getdate() - @DatumMax" &
                ") AND KcLikv <> 0  AND RelTPFak = 1 " &
                "AND RelForUh = 4 AND (" + PoleZasilky + " LIKE LEFT('" + Prefix + "%', 13) OR " + PoleZasilky + " LIKE LEFT('NP%', 13))" &
                " ORDER by Datum"
            Else
                SqlStr = "SELECT * FROM FA WHERE (Datum < getdate() - @DatumMin" &
                ") AND (Datum > getdate() - @DatumMax" &
                ") AND KcLikv <> 0  AND RelTPFak = 1 " &
                "AND RelForUh = 4 AND " + PoleZasilky + " LIKE LEFT('" + Prefix + "%', 13) ORDER by Datum"
            End If

            Try
                ' Fill opens the closed connection itself and closes it again. This branch builds
                ' no insert, update or delete commands.
                conKDSQL = New SqlConnection(ConnectString)
                daKDSQL.SelectCommand = New SqlCommand(SqlStr, conKDSQL)
                daKDSQL.SelectCommand.Parameters.AddWithValue("@DatumMin", Val(TextBoxDatumMin.Text))
                daKDSQL.SelectCommand.Parameters.AddWithValue("@DatumMax", Val(TextBoxDatumMax.Text))
                daKDSQL.Fill(dsKD, "Kolo")

                With DataGridHead
                    .DataSource = dsKD
                    .DataMember = "Kolo"
                    .Visible = True
                End With
            Catch ex As Exception
                MsgBox("Došlo k chybě SQL! " & ex.Message, MsgBoxStyle.Exclamation, "Chyba KD 114")
                Cursor = Cursors.Arrow
                Exit Sub
            End Try
        End If
        Dim i As Integer
        ' The column indexer returns Nothing for a name missing from the SELECT * result. The
        ' exception then skips the rest of this block and shows KD1.
        Try
            'Here formating must be done, because while loading in caseSQL ADO, data grid, ChangeColumn doesnt work
            For i = 0 To DataGridHead.Columns.Count - 1
                ' Hiding every column first means any FA column not named below stays hidden.
                DataGridHead.Columns(i).Visible = False
            Next
            If CisloZasilkyEmail.ToString <> "false" Then
                DataGridHead.Columns(CisloZasilkyEmail.ToString).Visible = True
            Else
                DataGridHead.Columns("Pozn2").Visible = True
            End If


            DataGridHead.Columns("Firma2").Visible = True
            DataGridHead.Columns("Jmeno2").Visible = True
            DataGridHead.Columns("Ulice2").Visible = True
            DataGridHead.Columns("Obec2").Visible = True
            DataGridHead.Columns("PSC2").Visible = True
            DataGridHead.Columns("Utvar2").Visible = True
            DataGridHead.Columns("KcCelkem").Visible = True

            DataGridHead.Columns("Pozn").Visible = True
            DataGridHead.Columns("VarSym").Visible = True
            DataGridHead.Columns("Tel").Visible = True
            DataGridHead.Columns("Email").Visible = True


            ' These display indexes put Utvar2, Pozn, the parcel column, Jmeno2 and Firma2 first,
            ' and the other visible columns follow them.
            DataGridHead.Columns("Utvar2").DisplayIndex = 0
            DataGridHead.Columns("Pozn").DisplayIndex = 1
            If CisloZasilkyEmail.ToString <> "false" Then
                DataGridHead.Columns(CisloZasilkyEmail.ToString).DisplayIndex = 2
            Else
                DataGridHead.Columns("Pozn2").DisplayIndex = 2
            End If
            DataGridHead.Columns("Jmeno2").DisplayIndex = 3
            DataGridHead.Columns("Firma2").DisplayIndex = 4

            If CisloZasilkyEmail.ToString <> "false" Then
                DataGridHead.Columns(CisloZasilkyEmail.ToString).Width = 100
            Else
                DataGridHead.Columns("Pozn2").Width = 100
            End If
            DataGridHead.Columns("Firma2").Width = 140
            DataGridHead.Columns("Jmeno2").Width = 140
            DataGridHead.Columns("Ulice2").Width = 180
            DataGridHead.Columns("Obec2").Width = 180
            DataGridHead.Columns("PSC2").Width = 60
            DataGridHead.Columns("Utvar2").Width = 200
            DataGridHead.Columns("KcCelkem").Width = 60

            DataGridHead.Columns("Pozn").Width = 160

            DataGridHead.Columns("VarSym").Width = 100
            DataGridHead.Columns("Tel").Width = 100
            DataGridHead.Columns("Email").Width = 160


            'Text alignment  Center in column PSC2, Utvar2, Status zasilky
            DataGridHead.Columns("PSC2").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            DataGridHead.Columns("Utvar2").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            DataGridHead.Columns("KcCelkem").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGridHead.Columns("Pozn").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' Pozn2 gets this alignment even when another column holds the parcel number.
            DataGridHead.Columns("Pozn2").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            DataGridHead.Columns("VarSym").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGridHead.Columns("Tel").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Chyba formátování KD1")
        End Try


        Try
            'Then change column name
            If CisloZasilkyEmail.ToString <> "false" Then
                ' With the "false" setting Pozn2 keeps its own header text.
                DataGridHead.Columns(CisloZasilkyEmail.ToString).HeaderText = "Číslo zásilky"
            End If

            DataGridHead.Columns("Utvar2").HeaderText = "Stav doručení"
            DataGridHead.Columns("Jmeno2").HeaderText = "Jméno"
            ' Datum and Cislo get headers although they were hidden above.
            DataGridHead.Columns("Datum").HeaderText = "Datum"
            DataGridHead.Columns("Cislo").HeaderText = "Číslo FA"
            DataGridHead.Columns("KcCelkem").HeaderText = "Celkem Kč"
            DataGridHead.Columns("Pozn").HeaderText = "Poznámka"
            DataGridHead.Columns("VarSym").HeaderText = "Variabilní symbol"
            DataGridHead.Columns("Firma2").HeaderText = "Firma"
            DataGridHead.Columns("PSC2").HeaderText = "Psč"
            DataGridHead.Columns("Obec2").HeaderText = "Obec"

            'Text alignment  Center only in headings sheet
            DataGridHead.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            ' The format "0" shows KcCelkem without decimals.
            DataGridHead.Columns("KcCelkem").DefaultCellStyle.Format = "0"

            'And then add additional Kc Zaloha 
            For i = 0 To DataGridHead.Rows.Count - 1
                ' CType to Integer rounds the amounts, with halves going to the even number. For
                ' example, KcCelkem 1000 and KcZaloha 250 show 1250, and the bound row receives
                ' the same value.
                Dim KcZaloha As Integer = CType(DataGridHead.Rows(i).Cells("KcZaloha").Value, Integer)
                Dim KcCelkem As Integer = CType(DataGridHead.Rows(i).Cells("KcCelkem").Value, Integer)

                If KcZaloha <> 0 Then DataGridHead.Rows(i).Cells("KcCelkem").Value = KcCelkem + KcZaloha

            Next

            ' Every row starts as untested on a grey background, and PridejEmaily writes over this
            ' text with an email.
            For Each row As DataGridViewRow In DataGridHead.Rows
                row.Cells("Utvar2").Value = "Netestováno"
                row.Cells("Utvar2").Style.BackColor = Color.LightGray
            Next
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Chyba formátování KD2")
        End Try
        If DataGridHead.RowCount < 1 Then
            MsgBox("V zadaném rozsahu datumů nebyly nalezeny žádné záznamy.", MsgBoxStyle.Information, "Výsledky vyhledávání")
        End If
        ' The label shows the grid's row count, so it reads "Počet zásilek: 0" when nothing was
        ' found.
        LblPocetZasilek.Text = "Počet zásilek: " & DataGridHead.RowCount.ToString
    End Sub

End Class
