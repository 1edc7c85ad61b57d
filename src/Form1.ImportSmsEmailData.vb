' Loads invoice rows into the DataGridHead grid for three views (an import list, an SMS list and
' an email list) and sets which columns each view shows, along with their headers, widths and
' alignment. Each button handler moves a progress bar through fixed steps, connects, loads and
' formats the grid, then updates the count label and calls a licence routine. The SMS and email
' views add any deposit back into the total. The SMS view also writes a phone number into each
' row's Pozn2 cell, found through the RefAD column in DataGridViewAD or read from another column,
' as the TelefonFromAD settings choose. Entering a row shows its phone and email in two labels,
' found by the same RefAD lookup. Settings are compared as the lowercase strings "true" and
' "false".
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Text


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Proměné"

#End Region


#Region "Datagrid převzetí emailu a telefonu"
    ''' <summary>
    ''' Runs each time a cell of DataGridHead becomes current. It shows the current row's phone in
    ''' LblTelefon and its email in LblEmail, then enables the delete button. The phone source
    ''' follows TelefonFromAD: "true" looks up the DataGridViewAD row whose ID equals this row's
    ''' RefAD value, and "Utvar2", "Pozn" or "Tel" reads that column of the current row. A failure
    ''' inside either Try block hides that block's label instead of raising.
    ''' </summary>
    Private Sub DataGridView_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridHead.CellEnter

        ' If both settings are "false", neither lookup runs and both labels keep whatever the
        ' previous row left in them.
        If TelefonFromAD.ToString() = "false" And EmailFromAD.ToString() = "false" Then Exit Sub

        Dim TelefonBack As String
        Dim EmailBack As String

        Dim MyCurrentRow As Integer
        MyCurrentRow = DataGridHead.CurrentCell.RowIndex
        Dim Myref As String
        ' If the RefAD cell's Value is Nothing, ToString raises here, outside both Try blocks, so
        ' the exception leaves the handler before either label changes. A DBNull value gives an
        ' empty string instead.
        Myref = DataGridHead.Rows(MyCurrentRow).Cells("RefAD").Value.ToString()

        Try
            If TelefonFromAD.ToString() = "true" Then
                Dim i As Integer
                ' Exit For below stops at the first DataGridViewAD row with a matching ID, so only
                ' that row supplies the number.
                For i = 0 To DataGridViewAD.Rows.Count - 1

                    If (DataGridViewAD.Rows(i).Cells("ID").Value = Myref) = True Then

                        ' The flags are applied in order, so GSM overwrites Tel when both are set.
                        ' Tel_GSM falls back to GSM only while the result is still empty. For
                        ' example, with Tel and Tel_GSM set, Tel "123" and GSM "456" give "123",
                        ' and an empty Tel gives "456".
                        If TelefonFromAD_Tel.ToString() = "true" Then TelefonBack = DataGridViewAD.Rows(i).Cells("Tel").Value.ToString()
                        If TelefonFromAD_GSM.ToString() = "true" Then TelefonBack = DataGridViewAD.Rows(i).Cells("GSM").Value.ToString()
                        If TelefonFromAD_Tel_GSM.ToString() = "true" Then
                            If TelefonBack = "" Then
                                TelefonBack = DataGridViewAD.Rows(i).Cells("GSM").Value.ToString()
                            End If
                        End If
                        Exit For
                    End If
                Next
            ElseIf TelefonFromAD.ToString() = "Utvar2" Then
                TelefonBack = DataGridHead.Rows(MyCurrentRow).Cells("Utvar2").Value.ToString()
            ElseIf TelefonFromAD.ToString() = "Pozn" Then
                TelefonBack = DataGridHead.Rows(MyCurrentRow).Cells("Pozn").Value.ToString()
            ElseIf TelefonFromAD.ToString() = "Tel" Then
                TelefonBack = DataGridHead.Rows(MyCurrentRow).Cells("Tel").Value.ToString()
            ElseIf TelefonFromAD.ToString() = "false" Then
                TelefonBack = ""
            End If

            ' An empty result hides the label rather than showing a bare "Telefon: ".
            If TelefonBack <> "" Then
                LblTelefon.Text = "Telefon: " & TelefonBack
                LblTelefon.Visible = True
            Else
                LblTelefon.Visible = False
            End If
        Catch ex As Exception
            LblTelefon.Visible = False
        End Try

        ' The email always comes from DataGridViewAD, whatever EmailFromAD holds; that setting is
        ' read only in the early-exit check. If no ID matches, LblEmail keeps the text and
        ' visibility left by the previous row.
        Try
            Dim MyrefEmail As String
            MyrefEmail = DataGridHead.Rows(MyCurrentRow).Cells("RefAD").Value.ToString()
            Dim i As Integer
            For i = 0 To DataGridViewAD.Rows.Count - 1

                If (DataGridViewAD.Rows(i).Cells("ID").Value = MyrefEmail) = True Then
                    EmailBack = DataGridViewAD.Rows(i).Cells("Email").Value.ToString()
                    If EmailBack <> "" Then
                        LblEmail.Text = "Email: " & EmailBack
                        LblEmail.Visible = True
                    Else
                        LblEmail.Visible = False
                    End If
                    Exit For
                End If
            Next
        Catch ex As Exception
            LblEmail.Visible = False
        End Try

        BtnDeleteLine.Enabled = True

    End Sub
#End Region


#Region "Button nahrání dat z Importu"
    ''' <summary>
    ''' Shows the import view: a read-only grid of FA rows, resized with DataGridHeadSmallSize, with
    ''' the invoice count in LblPocetZasilek. The four PerformStep calls take the bar from 1 to its
    ''' maximum of 5.
    ''' </summary>
    Private Sub BtnLoadDataImport_Click(sender As Object, e As EventArgs) Handles BtnLoadDataImport.Click
        Me.Cursor = Cursors.WaitCursor

        ToolStripProgressBar1.Minimum = 1
        ToolStripProgressBar1.Maximum = 5
        ToolStripProgressBar1.Value = 1
        ToolStripProgressBar1.Step = 1

        ConnectionToDatabase()
        ToolStripProgressBar1.PerformStep()

        LoadDataImport()
        ToolStripProgressBar1.PerformStep()

        DataGridHead.Visible = True
        DataGridHead.ReadOnly = True
        DataGridHead.ColumnHeadersDefaultCellStyle.Font = Font8
        DataGridHead.DefaultCellStyle.Font = Font8

        ToolStripProgressBar1.PerformStep()

        ' Stays disabled after a reload until DataGridView_CellEnter enables it again.
        BtnDeleteLine.Enabled = False

        DataGridHeadSmallSize()
        PocetFakturImport()
        ToolStripProgressBar1.PerformStep()

        LicenceImport()
        Me.Cursor = Cursors.Arrow

    End Sub
#End Region


#Region "DataHead větší"
    ''' <summary>
    ''' Sets the grid to a fixed 1584 by 279 pixels and makes DataGridCsvImport visible.
    ''' </summary>
    Private Sub DataGridHeadSmallSize()
        DataGridHead.Size = New System.Drawing.Size(1584, 279)
        DataGridCsvImport.Visible = True
    End Sub
#End Region


#Region "Načtení dat z Importu DataGrid"
    ''' <summary>
    ''' Reads FA rows with RelTPFak = 1, newest Datum first. It uses OleDb when Type is "TURC" and
    ''' SqlClient for the other recognised Type value. Any other Type leaves bindingSource1 on its
    ''' previous data source. The table is then bound to DataGridHead and formatted for the import
    ''' view.
    ''' </summary>
    Private Sub LoadDataImport()

        If [Type].ToString() = "TURC" Then
            Dim Connection As New OleDb.OleDbConnection(ConnectString)

            Dim sqlRead As String
            sqlRead = "SELECT * FROM FA WHERE RelTPFak = 1 ORDER BY Datum DESC"

            ' The adapter is kept in a field, and the command builder lets it generate insert,
            ' update and delete commands from this SELECT. Fill opens and closes the connection
            ' itself.
            dataAdapter = New OleDb.OleDbDataAdapter(sqlRead, Connection)
            Dim commandBuilder As New OleDb.OleDbCommandBuilder(dataAdapter)

            ' Populate a new data table and bind it to the BindingSource.
            Dim table As New DataTable
            table.Locale = CultureInfo.InvariantCulture
            dataAdapter.Fill(table)
            bindingSource1.DataSource = table

        ElseIf [Type].ToString() = "U1FMRTE=" Then
            Dim Connection As New SqlConnection(ConnectString)

            Dim sqlRead As String
            sqlRead = "SELECT * FROM FA WHERE RelTPFak = 1 ORDER BY Datum DESC"

            dataAdapterSQL = New SqlDataAdapter(sqlRead, Connection)
            Dim commandBuilder As New SqlCommandBuilder(dataAdapterSQL)

            ' Populate a new data table and bind it to the BindingSource.
            Dim table As New DataTable
            table.Locale = CultureInfo.InvariantCulture
            dataAdapterSQL.Fill(table)
            bindingSource1.DataSource = table

        End If


        DataGridHead.DataSource = bindingSource1
        DataGridHead.Visible = True
        DataGridHead.ColumnHeadersDefaultCellStyle.Font = Font8
        DataGridHead.DefaultCellStyle.Font = Font8
        DataGridHead.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGridHead.ColumnHeadersDefaultCellStyle.Font = Font8b

        ' A missing column name raises at its line. The remaining formatting is skipped and "Chyba
        ' 322" is shown.
        Try
            Dim k As Integer
            ' Hiding every column first means only the columns listed below appear, whatever other
            ' columns FA has.
            For k = 0 To DataGridHead.Columns.Count - 1
                DataGridHead.Columns.Item(k).Visible = False
            Next

            ' ZasilkaPostaPole names the column shown as the parcel number. If it names one of the
            ' fixed columns, later lines for that column replace what is set here. For example,
            ' "Pozn" gets the header "Poznámka" from the later line, while the parcel alignment
            ' line comes last and leaves it centred.
            DataGridHead.Columns.Item(ZasilkaPostaPole.ToString()).Visible = True
            DataGridHead.Columns.Item("Firma2").Visible = True
            DataGridHead.Columns.Item("Jmeno2").Visible = True
            DataGridHead.Columns.Item("Utvar2").Visible = True
            DataGridHead.Columns.Item("Datum").Visible = True
            DataGridHead.Columns.Item("KcCelkem").Visible = True
            DataGridHead.Columns.Item("Cislo").Visible = True
            DataGridHead.Columns.Item("Pozn").Visible = True
            DataGridHead.Columns.Item("Pozn2").Visible = True
            DataGridHead.Columns.Item("VarSym").Visible = True

            ' Puts these four first, in the order VarSym, Pozn, Jmeno2, Firma2. Setting a
            ' DisplayIndex shifts the other columns to keep the indexes unique.
            DataGridHead.Columns.Item("VarSym").DisplayIndex = 0
            DataGridHead.Columns.Item("Pozn").DisplayIndex = 1
            DataGridHead.Columns.Item("Jmeno2").DisplayIndex = 2
            DataGridHead.Columns.Item("Firma2").DisplayIndex = 3

            DataGridHead.Columns.Item(ZasilkaPostaPole.ToString()).HeaderText = "Číslo zásilky"
            DataGridHead.Columns.Item("Firma2").HeaderText = "Firma"
            DataGridHead.Columns.Item("Jmeno2").HeaderText = "Jméno"
            DataGridHead.Columns.Item("Utvar2").HeaderText = "Oddělení"
            DataGridHead.Columns.Item("Datum").HeaderText = "Datum"
            DataGridHead.Columns.Item("Cislo").HeaderText = "Číslo FA"
            DataGridHead.Columns.Item("KcCelkem").HeaderText = "Celkem"
            DataGridHead.Columns.Item("Pozn").HeaderText = "Poznámka"
            DataGridHead.Columns.Item("Pozn2").HeaderText = "Interní poznámka"
            DataGridHead.Columns.Item("VarSym").HeaderText = "Variabilní symbol"

            DataGridHead.Columns.Item(ZasilkaPostaPole.ToString()).Width = 190
            DataGridHead.Columns.Item("Firma2").Width = 190
            DataGridHead.Columns.Item("Jmeno2").Width = 190
            DataGridHead.Columns.Item("Utvar2").Width = 190
            DataGridHead.Columns.Item("Datum").Width = 95
            DataGridHead.Columns.Item("KcCelkem").Width = 95
            DataGridHead.Columns.Item("Cislo").Width = 95
            DataGridHead.Columns.Item("Pozn").Width = 190
            DataGridHead.Columns.Item("Pozn2").Width = 190
            DataGridHead.Columns.Item("VarSym").Width = 150

            DataGridHead.Columns.Item("Datum").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            DataGridHead.Columns.Item("KcCelkem").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGridHead.Columns.Item("Pozn").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGridHead.Columns.Item("Jmeno2").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGridHead.Columns.Item("Firma2").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGridHead.Columns.Item(ZasilkaPostaPole.ToString()).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            DataGridHead.Columns.Item("VarSym").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGridHead.Columns.Item("Cislo").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' When the parcel number lives in Pozn, Pozn2 or Utvar2, CisloObj is shown as well.
            If ZasilkaPostaPole.ToString() = "Pozn" Or ZasilkaPostaPole.ToString() = "Pozn2" Or ZasilkaPostaPole.ToString() = "Utvar2" Then
                DataGridHead.Columns.Item("CisloObj").Visible = True
                DataGridHead.Columns.Item("CisloObj").Width = 190
                DataGridHead.Columns.Item("CisloObj").HeaderText = "Číslo objednávky"
            End If

            ' Hide cents.
            DataGridHead.Columns("KcCelkem").DefaultCellStyle.Format = "0"

            DataGridHead.ReadOnly = True

        Catch ex As Exception
            MsgBox("Došlo k chybě! " & ex.Message, MsgBoxStyle.Exclamation, "Chyba 322")
        End Try

    End Sub
#End Region


#Region "PočetFaktur Zobrazení"
    Private Sub PocetFakturImport()
        ' RowCount of the grid as bound now, read after LoadDataImport has run.
        LblPocetZasilek.Text = "Počet faktur: " & DataGridHead.RowCount.ToString()
    End Sub
#End Region


#Region "Button nahrání dat pro SMS"
    ''' <summary>
    ''' Shows the SMS view. LoadDataSMS formats the columns that LoadDataDatagridHead has just
    ''' bound. PridejTelefon reads DataGridViewAD, so it runs after LoadDataAD. Unlike the import
    ''' view, the grid is left editable. Four steps bring the bar from 1 to 5.
    ''' </summary>
    Private Sub BtnLoadDataSMS_Click(sender As Object, e As EventArgs) Handles BtnLoadDataSMS.Click

        Me.Cursor = Cursors.WaitCursor

        ToolStripProgressBar1.Minimum = 1
        ToolStripProgressBar1.Maximum = 5
        ToolStripProgressBar1.Value = 1
        ToolStripProgressBar1.Step = 1

        ConnectionToDatabase()
        ToolStripProgressBar1.PerformStep()

        LoadDataDatagridHead()
        LoadDataSMS()
        LoadDataAD()

        PridejTelefon()

        DatagridHeadSizeNormal()

        DataGridHead.Visible = True
        DataGridHead.ReadOnly = False

        ToolStripProgressBar1.PerformStep()
        DataGridHead.ColumnHeadersDefaultCellStyle.Font = Font8
        DataGridHead.DefaultCellStyle.Font = Font8

        ToolStripProgressBar1.PerformStep()

        BtnDeleteLine.Enabled = False
        PocetSMS()
        ToolStripProgressBar1.PerformStep()


        LicenceSMS()

        Me.Cursor = Cursors.Arrow
    End Sub
#End Region


#Region "Zobrazení počtu SMS"
    Private Sub PocetSMS()
        ' Counted after PridejTelefon, so every row, including those marked as lacking a number,
        ' is counted.
        LblPocetZasilek.Text = "Počet SMS: " & DataGridHead.RowCount.ToString()
    End Sub
#End Region


#Region "Načtení a naformatování dat SMS"
    ''' <summary>
    ''' Formats the SMS view: hides all columns, shows a fixed set, and relabels Pozn2 "Telefonní
    ''' číslo" because PridejTelefon writes the numbers there. It then adds KcZaloha into KcCelkem
    ''' row by row. A missing column shows a message and resets the cursor.
    ''' </summary>
    Private Sub LoadDataSMS()

        Try
            Dim k As Integer

            For k = 0 To DataGridHead.Columns.Count - 1
                DataGridHead.Columns.Item(k).Visible = False
            Next

            DataGridHead.Columns.Item("Pozn2").Visible = True
            DataGridHead.Columns.Item("Firma2").Visible = True
            DataGridHead.Columns.Item("Jmeno2").Visible = True
            DataGridHead.Columns.Item("Ulice2").Visible = True
            DataGridHead.Columns.Item("Obec2").Visible = True
            DataGridHead.Columns.Item("PSC2").Visible = True
            DataGridHead.Columns.Item("Utvar2").Visible = True
            DataGridHead.Columns.Item("RelForUh").Visible = True
            DataGridHead.Columns.Item("KcCelkem").Visible = True
            DataGridHead.Columns.Item("Pozn").Visible = True
            DataGridHead.Columns.Item("CisloObj").Visible = True

            DataGridHead.Columns.Item("CisloObj").DisplayIndex = 0
            DataGridHead.Columns.Item("Pozn").DisplayIndex = 1
            DataGridHead.Columns.Item("Jmeno2").DisplayIndex = 2
            DataGridHead.Columns.Item("Firma2").DisplayIndex = 3

            DataGridHead.Columns.Item("Pozn2").HeaderText = "Telefonní číslo"
            DataGridHead.Columns.Item("Firma2").HeaderText = "Firma"
            DataGridHead.Columns.Item("Jmeno2").HeaderText = "Jméno"
            DataGridHead.Columns.Item("Ulice2").HeaderText = "Ulice"
            DataGridHead.Columns.Item("Obec2").HeaderText = "Obec"
            DataGridHead.Columns.Item("PSC2").HeaderText = "PSČ"
            DataGridHead.Columns.Item("Utvar2").HeaderText = "Oddělení"
            DataGridHead.Columns.Item("RelForUh").HeaderText = "Forma úhrady"
            DataGridHead.Columns.Item("KcCelkem").HeaderText = "Celkem Kč"
            DataGridHead.Columns.Item("Pozn").HeaderText = "Poznámka"
            DataGridHead.Columns.Item("CisloObj").HeaderText = "Číslo objednávky"

            DataGridHead.Columns.Item("Pozn2").Width = 160
            DataGridHead.Columns.Item("Firma2").Width = 180
            DataGridHead.Columns.Item("Jmeno2").Width = 180
            DataGridHead.Columns.Item("Ulice2").Width = 180
            DataGridHead.Columns.Item("Obec2").Width = 180
            DataGridHead.Columns.Item("PSC2").Width = 80
            DataGridHead.Columns.Item("Utvar2").Width = 120
            DataGridHead.Columns.Item("RelForUh").Width = 80
            DataGridHead.Columns.Item("KcCelkem").Width = 80
            DataGridHead.Columns.Item("Pozn").Width = 220
            DataGridHead.Columns.Item("VarSym").Width = 120
            DataGridHead.Columns.Item("CisloObj").Width = 120

            DataGridHead.Columns.Item("PSC2").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            DataGridHead.Columns.Item("RelForUh").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            DataGridHead.Columns.Item("KcCelkem").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGridHead.Columns.Item("Pozn").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            DataGridHead.Columns.Item("Pozn2").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            DataGridHead.Columns.Item("VarSym").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            DataGridHead.Columns.Item("KcCelkem").DefaultCellStyle.Format = "0"

            ' A value that can't be converted to Integer ends this loop quietly. Rows processed
            ' before it keep their new totals.
            Try
                Dim r As Integer

                For r = 0 To DataGridHead.Rows.Count - 1
                    ' Conversion to Integer rounds, so 1000.60 becomes 1001 before adding. A total
                    ' of 1000 with a deposit of 500 shows 1500. A row with a null amount is left as
                    ' it is.
                    If IsDBNull(DataGridHead.Rows(r).Cells("KcZaloha").Value) Or IsDBNull(DataGridHead.Rows(r).Cells("KcCelkem").Value) Then Continue For
                    Dim Zaloha As Integer = DataGridHead.Rows(r).Cells("KcZaloha").Value
                    Dim Total As Integer = DataGridHead.Rows(r).Cells("KcCelkem").Value

                    ' The grid is bound, so the new total goes into the bound row as well as onto
                    ' the screen. A zero deposit leaves the stored value untouched, so it is not
                    ' rounded.
                    If Zaloha <> 0 Then DataGridHead.Rows(r).Cells("KcCelkem").Value = Total + Zaloha
                Next

            Catch ex As Exception

            End Try

        Catch ex As Exception
            MsgBox("Došlo k chybě! " & ex.Message, MsgBoxStyle.Exclamation, "Chyba!")
            Me.Cursor = Cursors.Arrow
        End Try

    End Sub
#End Region


#Region "Přidání telefonu"
    ''' <summary>
    ''' Writes a phone number, or the text "chybí tel. číslo", into Pozn2 for every row. With
    ''' "true", unlike DataGridView_CellEnter, the DataGridViewAD loop has no Exit For, so the last
    ''' row with a matching ID decides the number.
    ''' </summary>
    Private Sub PridejTelefon()
        Dim PhoneNumber As String
        Try

            Dim radek As Integer
            For radek = 0 To DataGridHead.RowCount - 1
                ' Reset for each row so one row's number never carries over to the next.
                PhoneNumber = ""

                If TelefonFromAD.ToString() = "true" Then
                    Dim Myref As String
                    Myref = DataGridHead.Rows(radek).Cells("RefAD").Value.ToString()

                    Dim i As Integer
                    For i = 0 To DataGridViewAD.Rows.Count - 1

                        If (DataGridViewAD.Rows(i).Cells("ID").Value = Myref) = True Then

                            If TelefonFromAD_Tel.ToString() = "true" Then PhoneNumber = DataGridViewAD.Rows(i).Cells("Tel").Value.ToString()
                            If TelefonFromAD_GSM.ToString() = "true" Then PhoneNumber = DataGridViewAD.Rows(i).Cells("GSM").Value.ToString()
                            If TelefonFromAD_Tel_GSM.ToString() = "true" Then
                                If PhoneNumber = "" Then
                                    PhoneNumber = DataGridViewAD.Rows(i).Cells("GSM").Value.ToString()
                                End If
                            End If
                        End If
                    Next

                ElseIf TelefonFromAD.ToString() = "false" Then
                    PhoneNumber = ""
                ElseIf TelefonFromAD.ToString() <> "true" Then
                    ' Any setting other than "true" or "false" is taken as a column name in
                    ' DataGridHead. An unknown name raises, ends the whole loop and is reported.
                    PhoneNumber = DataGridHead.Rows(radek).Cells(TelefonFromAD.ToString()).Value.ToString()
                End If

                ' Removes spaces, then cuts a leading "420" or "+420" by keeping the last nine
                ' characters. For example, "+420 123 456 789" becomes "+420123456789". Its first
                ' three characters "+42" don't match, its first four do, and the result is
                ' "123456789".
                If TelefonEditFormat.ToString() = "true" Then
                    PhoneNumber = PhoneNumber.Replace(" ", "")

                    If Strings.Left(PhoneNumber, 3) = "420" Then PhoneNumber = Strings.Right(PhoneNumber, 9)
                    If Strings.Left(PhoneNumber, 4) = "+420" Then PhoneNumber = Strings.Right(PhoneNumber, 9)

                End If

                ' An empty result writes the placeholder text into Pozn2 instead of leaving the
                ' cell blank.
                If PhoneNumber <> "" Then
                    DataGridHead.Rows(radek).Cells("Pozn2").Value = PhoneNumber.ToString()
                Else
                    DataGridHead.Rows(radek).Cells("Pozn2").Value = "chybí tel. číslo"
                End If

            Next

        Catch ex As Exception
            ' A failure on any row ends the whole loop. Later rows keep their loaded Pozn2 value.
            MsgBox("Došlo k chybě! " & ex.Message, MsgBoxStyle.Exclamation, "Chyba!")
        End Try

    End Sub
#End Region


#Region "Button nahrání dat pro Emaily"
    ''' <summary>
    ''' Shows the email view in the same order as the SMS view. LoadDataEmaily formats the freshly
    ''' bound columns, LoadDataAD runs before PridejEmaily, the grid is left editable, and four
    ''' steps bring the bar to 5.
    ''' </summary>
    Private Sub BtnLoadDataEmail_Click(sender As Object, e As EventArgs) Handles BtnLoadDataEmail.Click
        Me.Cursor = Cursors.WaitCursor

        ToolStripProgressBar1.Minimum = 1
        ToolStripProgressBar1.Maximum = 5
        ToolStripProgressBar1.Value = 1
        ToolStripProgressBar1.Step = 1

        ConnectionToDatabase()
        ToolStripProgressBar1.PerformStep()

        LoadDataDatagridHead()
        LoadDataEmaily()
        LoadDataAD()

        PridejEmaily()

        DatagridHeadSizeNormal()

        DataGridHead.Visible = True
        DataGridHead.ReadOnly = False

        ToolStripProgressBar1.PerformStep()
        DataGridHead.ColumnHeadersDefaultCellStyle.Font = Font8
        DataGridHead.DefaultCellStyle.Font = Font8


        ToolStripProgressBar1.PerformStep()

        BtnDeleteLine.Enabled = False
        PocetEmailu()
        ToolStripProgressBar1.PerformStep()

        LicenceEmaily()

        Me.Cursor = Cursors.Arrow
    End Sub
#End Region


#Region "Načtení a naformatování dat"
    ''' <summary>
    ''' Formats the email view in three guarded stages: visibility, order, then headers, widths and
    ''' alignment. The first stage to fail shows its own code (LDE1, LDE2 or LDE3), resets the
    ''' cursor and leaves the method, so later stages and the deposit step are skipped. Utvar2 is
    ''' labelled "Email" here.
    ''' </summary>
    Private Sub LoadDataEmaily()

        Try
            Dim k As Integer
            For k = 0 To DataGridHead.Columns.Count - 1
                DataGridHead.Columns.Item(k).Visible = False
            Next

            Try
                ' CisloZasilkyEmail is either "false", which shows Pozn2 as an internal note, or
                ' the name of the column to show as the parcel number. An unknown name fails this
                ' stage as LDE1.
                If CisloZasilkyEmail.ToString() <> "false" Then
                    DataGridHead.Columns.Item(CisloZasilkyEmail.ToString()).Visible = True
                Else
                    DataGridHead.Columns.Item("Pozn2").Visible = True
                End If                                                                          'Číslo zásilky pro email

                DataGridHead.Columns.Item("Firma2").Visible = True
                DataGridHead.Columns.Item("Jmeno2").Visible = True
                DataGridHead.Columns.Item("Ulice2").Visible = True
                DataGridHead.Columns.Item("Obec2").Visible = True
                DataGridHead.Columns.Item("PSC2").Visible = True
                DataGridHead.Columns.Item("Utvar2").Visible = True
                DataGridHead.Columns.Item("RelForUh").Visible = True
                DataGridHead.Columns.Item("KcCelkem").Visible = True
                DataGridHead.Columns.Item("Pozn").Visible = True
                DataGridHead.Columns.Item("CisloObj").Visible = True

            Catch ex As Exception
                ' A missing column ends the method with a message. The columns hidden above stay
                ' hidden.
                MsgBox("Došlo k chybě! " & ex.Message, MsgBoxStyle.Exclamation, "Chyba LDE1")
                Me.Cursor = Cursors.Arrow
                Exit Sub
            End Try

            ' Puts CisloObj, Pozn, Jmeno2 and Firma2 first, in that order.
            Try
                DataGridHead.Columns.Item("CisloObj").DisplayIndex = 0
                DataGridHead.Columns.Item("Pozn").DisplayIndex = 1
                DataGridHead.Columns.Item("Jmeno2").DisplayIndex = 2
                DataGridHead.Columns.Item("Firma2").DisplayIndex = 3

            Catch ex As Exception
                MsgBox("Došlo k chybě! " & ex.Message, MsgBoxStyle.Exclamation, "Chyba LDE2")
                Me.Cursor = Cursors.Arrow
                Exit Sub
            End Try

            Try

                ' The same choice as in the visibility stage, so the header, and the width below,
                ' land on whichever column was made visible.
                If CisloZasilkyEmail.ToString() <> "false" Then
                    DataGridHead.Columns.Item(CisloZasilkyEmail.ToString()).HeaderText = "Číslo zásilky"
                Else
                    DataGridHead.Columns.Item("Pozn2").HeaderText = "Poznámka interní"
                End If                                                                          'Číslo zásilky pro email

                DataGridHead.Columns.Item("Firma2").HeaderText = "Firma"
                DataGridHead.Columns.Item("Jmeno2").HeaderText = "Jméno"
                DataGridHead.Columns.Item("Ulice2").HeaderText = "Ulice"
                DataGridHead.Columns.Item("Obec2").HeaderText = "Obec"
                DataGridHead.Columns.Item("PSC2").HeaderText = "PSČ"
                DataGridHead.Columns.Item("Utvar2").HeaderText = "Email"
                DataGridHead.Columns.Item("RelForUh").HeaderText = "Forma úhrady"
                DataGridHead.Columns.Item("KcCelkem").HeaderText = "Celkem Kč"
                DataGridHead.Columns.Item("Pozn").HeaderText = "Poznámka"
                DataGridHead.Columns.Item("CisloObj").HeaderText = "Číslo objednávky"

                If CisloZasilkyEmail.ToString() <> "false" Then
                    DataGridHead.Columns.Item(CisloZasilkyEmail.ToString()).Width = 160
                Else
                    DataGridHead.Columns.Item("Pozn2").Width = 160
                End If                                                                           'Číslo zásilky pro email

                DataGridHead.Columns.Item("Firma2").Width = 160
                DataGridHead.Columns.Item("Jmeno2").Width = 160
                DataGridHead.Columns.Item("Ulice2").Width = 160
                DataGridHead.Columns.Item("Obec2").Width = 160
                DataGridHead.Columns.Item("PSC2").Width = 60
                DataGridHead.Columns.Item("Utvar2").Width = 220
                DataGridHead.Columns.Item("RelForUh").Width = 60
                DataGridHead.Columns.Item("KcCelkem").Width = 60
                DataGridHead.Columns.Item("Pozn").Width = 220
                DataGridHead.Columns.Item("CisloObj").Width = 160


                DataGridHead.Columns.Item("PSC2").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                DataGridHead.Columns.Item("RelForUh").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                DataGridHead.Columns.Item("KcCelkem").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                DataGridHead.Columns.Item("Pozn").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                DataGridHead.Columns.Item("Pozn2").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                DataGridHead.Columns.Item("VarSym").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            Catch ex As Exception
                MsgBox("Došlo k chybě! " & ex.Message, MsgBoxStyle.Exclamation, "Chyba LDE3")
                Me.Cursor = Cursors.Arrow
                Exit Sub
            End Try

            DataGridHead.Columns.Item("KcCelkem").DefaultCellStyle.Format = "0"

            ' The same deposit addition as in LoadDataSMS. A conversion failure ends the loop
            ' quietly, and rows already processed keep their new totals.
            Try
                Dim r As Integer

                For r = 0 To DataGridHead.Rows.Count - 1
                    ' The deposit is added back as in the SMS view. The same rounding applies, and
                    ' a row with a null amount is left as it is.
                    If IsDBNull(DataGridHead.Rows(r).Cells("KcZaloha").Value) Or IsDBNull(DataGridHead.Rows(r).Cells("KcCelkem").Value) Then Continue For
                    Dim Zaloha As Integer = DataGridHead.Rows(r).Cells("KcZaloha").Value
                    Dim Total As Integer = DataGridHead.Rows(r).Cells("KcCelkem").Value

                    If Zaloha <> 0 Then DataGridHead.Rows(r).Cells("KcCelkem").Value = Total + Zaloha
                Next

            Catch

            End Try


        Catch ex As Exception
            ' Catches failures outside the three staged blocks, such as hiding the columns at the
            ' start, and reports them as LDE0.
            MsgBox("Došlo k chybě! " & ex.Message, MsgBoxStyle.Exclamation, "Chyba LDE0")
            Me.Cursor = Cursors.Arrow
        End Try

    End Sub
#End Region

End Class
