' Prepares the DataGridHead export grid. It reloads the grid's data, then sets which columns show,
' their order, headers, widths and alignment from form-level settings such as MultiZasilkyPole,
' OrderVariant, InputHmotnost, InputType, HmotnostPole, MultiZasilky, AutoHmotnost and ICO, and
' rewrites cell values for the total, the shipment type and the weight. LoadDataAD then refills
' the AD grid, and RealHmotnost can sum a row's weight from FApol item lines and SKz records into
' the shared Kg field. The Type setting picks either OleDb or SqlClient for every query, and each
' result is filled into a table named "Kolo" and bound to a grid. BtnDeleteLine removes the
' current row and refreshes the count label through PocetZasilekExport.
Imports System.Data.OleDb
Imports System.Data.SqlClient

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Functions"
    ''' <summary>
    ''' Runs in a fixed order: reload, layout, value rewrites, the AD reload, then the weight pass.
    ''' The value steps overwrite one another, so the last step that writes a column wins.
    ''' </summary>
    Private Sub LoadDataExport()
        ' The grid is unbound and dsHead is cleared before LoadDataDatagridHead refills it. Every
        ' column named below must exist after that call, because a missing name throws and ends
        ' the method in one of the catch blocks.
        DataGridHead.ReadOnly = False
        DataGridHead.DataSource = Nothing
        dsHead.Clear()
        DataGridHead.Refresh()
        LoadDataDatagridHead()
        Dim i As Integer 'iterace sloupců

        'Podminka vypoctu
        Dim ii As Integer 'iterace řádků
        Dim pre As Integer
        Dim post As Integer
        Dim sum As Integer

        '---
        Dim ZasilkyTypeAll As String 'hodnota zásilek vložená do všech řádků bez ohledu na data

        ' Any failure not handled by an inner block shows "Chyba 140", resets the cursor and
        ' returns before LoadDataAD and the weight pass run.
        Try
            'nastavení viditelnosti
            For i = 0 To DataGridHead.Columns.Count - 1
                ' Every column is hidden first, so only the ones named below become visible.
                ' KcZaloha and ID stay hidden but are still read later.
                DataGridHead.Columns(i).Visible = False
            Next
            'určení viditelných sloupců
            Try
                ' MultiZasilkyPole is either "false" or the name of a column that holds the
                ' shipment type. When it names a column, that column takes the place of Pozn2 in
                ' visibility, order, header and width.
                If MultiZasilkyPole.ToString <> "false" Then
                    DataGridHead.Columns(MultiZasilkyPole.ToString).Visible = True
                Else
                    DataGridHead.Columns("Pozn2").Visible = True
                End If
                DataGridHead.Columns("Firma2").Visible = True
                DataGridHead.Columns("Jmeno2").Visible = True
                DataGridHead.Columns("Ulice2").Visible = True
                DataGridHead.Columns("Obec2").Visible = True
                DataGridHead.Columns("PSC2").Visible = True
                DataGridHead.Columns("Utvar2").Visible = True
                DataGridHead.Columns("RelForUh").Visible = True
                DataGridHead.Columns("KcCelkem").Visible = True
                DataGridHead.Columns("Pozn").Visible = True
                DataGridHead.Columns("VarSym").Visible = True
                DataGridHead.Columns("Email").Visible = True
                DataGridHead.Columns("Tel").Visible = True
                DataGridHead.Columns("GSM").Visible = True

                'změna pořadí sloupců
                If OrderVariant.ToString = "1" Then
                    ' OrderVariant "1" puts VarSym, Pozn, the type column, Jmeno2 and Firma2 at
                    ' positions 0 to 4. "2" places VarSym, Utvar2 and Jmeno2 first, "3" keeps the
                    ' order from the data source, and any other value uses VarSym, Pozn, Jmeno2,
                    ' Firma2.
                    DataGridHead.Columns("VarSym").DisplayIndex = 0
                    DataGridHead.Columns("Pozn").DisplayIndex = 1
                    If MultiZasilkyPole.ToString <> "false" Then
                        DataGridHead.Columns(MultiZasilkyPole.ToString).DisplayIndex = 2
                    Else
                        DataGridHead.Columns("Pozn2").DisplayIndex = 2
                    End If
                    DataGridHead.Columns("Jmeno2").DisplayIndex = 3
                    DataGridHead.Columns("Firma2").DisplayIndex = 4
                ElseIf OrderVariant.ToString = "2" Then
                    DataGridHead.Columns("VarSym").DisplayIndex = 0
                    DataGridHead.Columns("Utvar2").DisplayIndex = 1
                    DataGridHead.Columns("Jmeno2").DisplayIndex = 2
                ElseIf OrderVariant.ToString = "3" Then
                Else
                    DataGridHead.Columns("VarSym").DisplayIndex = 0
                    DataGridHead.Columns("Pozn").DisplayIndex = 1
                    DataGridHead.Columns("Jmeno2").DisplayIndex = 2
                    DataGridHead.Columns("Firma2").DisplayIndex = 3
                End If

                ' These are only base headers. The InputHmotnost and InputType checks below can
                ' replace them, for example turning "Poznámka" back into "Hmotnost".
                If MultiZasilkyPole.ToString = "false" Then
                    DataGridHead.Columns("Pozn").HeaderText = "Hmotnost"
                    DataGridHead.Columns("Pozn2").HeaderText = "Typ zásilky"
                Else
                    DataGridHead.Columns("Pozn").HeaderText = "Poznámka"
                    DataGridHead.Columns("Pozn2").HeaderText = "Interní poznámka"
                    DataGridHead.Columns(MultiZasilkyPole.ToString).HeaderText = "Typ zásilky"
                End If


                ' With InputHmotnost "manual" or "auto", Pozn is labelled as weight even when a
                ' separate type column is in use.
                If InputHmotnost.ToString = "manual" Or InputHmotnost.ToString = "auto" Then
                    DataGridHead.Columns("Pozn").HeaderText = "Hmotnost"
                End If
                ' A failure here shows "Chyba 140A1" and leaves the whole method, not only this
                ' block.
                Try
                    If InputType.ToString = "manual" Or InputType.ToString = "false" Then
                        DataGridHead.Columns("Pozn2").HeaderText = "Typ zásilky"
                        If MultiZasilkyPole.ToString <> "false" Then DataGridHead.Columns(MultiZasilkyPole.ToString).HeaderText = "Typ zásilky"
                    End If
                Catch ex As Exception
                    MsgBox("Došlo k chybě! " & ex.Message, MsgBoxStyle.Exclamation, "Chyba 140A1")
                    Me.Cursor = Cursors.Arrow
                    Exit Sub
                End Try

            Catch ex As Exception
                MsgBox("Došlo k chybě! " & ex.Message, MsgBoxStyle.Exclamation, "Chyba 140A")
                Me.Cursor = Cursors.Arrow
                Exit Sub
            End Try

            'popisky sloupců
            DataGridHead.Columns("Firma2").HeaderText = "Firma"
            ' These headers are set outside the inner Try, so an error here falls through to the
            ' outer "Chyba 140" handler.
            DataGridHead.Columns("Jmeno2").HeaderText = "Jméno"
            DataGridHead.Columns("Ulice2").HeaderText = "Ulice"
            DataGridHead.Columns("Obec2").HeaderText = "Obec"
            DataGridHead.Columns("PSC2").HeaderText = "PSČ"
            DataGridHead.Columns("Utvar2").HeaderText = "Oddělení"
            DataGridHead.Columns("RelForUh").HeaderText = "Forma úhrady"
            DataGridHead.Columns("KcCelkem").HeaderText = "Celkem Kč"
            DataGridHead.Columns("VarSym").HeaderText = "Variabilní symbol"
            DataGridHead.Columns("GSM").HeaderText = "Mobil"
            DataGridHead.Columns("Tel").HeaderText = "Telefon"

            'šířky sloupců
            If MultiZasilkyPole.ToString <> "false" Then
                ' The type column starts 125 wide and is narrowed to 105 below when the grid holds
                ' more than 20 rows.
                DataGridHead.Columns(MultiZasilkyPole.ToString).Width = 125
            Else
                DataGridHead.Columns("Pozn2").Width = 125
            End If

            If DataGridHead.RowCount.ToString > 20 Then
                'při více řádcích užší sloupec typu zásilky
                If MultiZasilkyPole.ToString <> "false" Then
                    DataGridHead.Columns(MultiZasilkyPole.ToString).Width = 105
                Else
                    DataGridHead.Columns("Pozn2").Width = 105
                End If
            End If

            DataGridHead.Columns("Firma2").Width = 145
            DataGridHead.Columns("Jmeno2").Width = 145
            DataGridHead.Columns("Ulice2").Width = 155
            DataGridHead.Columns("Obec2").Width = 155
            DataGridHead.Columns("PSC2").Width = 50
            DataGridHead.Columns("Utvar2").Width = 99
            DataGridHead.Columns("RelForUh").Width = 50
            DataGridHead.Columns("KcCelkem").Width = 60
            DataGridHead.Columns("Pozn").Width = 100
            DataGridHead.Columns("VarSym").Width = 100
            DataGridHead.Columns("Email").Width = 155
            DataGridHead.Columns("Tel").Width = 120
            DataGridHead.Columns("GSM").Width = 120
            Try
                ' When HmotnostPole is "Utvar2", the weight lives in the Utvar2 column. For the
                ' listed ICO values that column is relabelled "Hmotnost", narrowed to 57 and
                ' right-aligned, and for the first value Pozn and Pozn2 are also relabelled.
                If HmotnostPole.ToString = "Utvar2" Then

                    If ICO = 27812669 Then

                        DataGridHead.Columns("Pozn").HeaderText = "Telefon"
                        DataGridHead.Columns("Pozn2").HeaderText = "Email"
                        DataGridHead.Columns("Utvar2").HeaderText = "Hmotnost"

                        DataGridHead.Columns("Utvar2").Width = 57
                        DataGridHead.Columns("Pozn").Width = 78

                        'zarovnání textu v buňkách DataGridHead
                        DataGridHead.Columns("Utvar2").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End If

                    If ICO = 12477052 Or ICO = 12345678 Then

                        DataGridHead.Columns("Utvar2").HeaderText = "Hmotnost"

                        DataGridHead.Columns("Utvar2").Width = 57
                        DataGridHead.Columns("Pozn").Width = 78

                        'zarovnání textu v buňkách DataGridHead
                        DataGridHead.Columns("Utvar2").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End If

                End If

                'Zarovnání textu
                DataGridHead.Columns("PSC2").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                DataGridHead.Columns("RelForUh").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                DataGridHead.Columns("KcCelkem").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                DataGridHead.Columns("Pozn").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                DataGridHead.Columns("Pozn2").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                DataGridHead.Columns("VarSym").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                ' The format string "0" shows KcCelkem as a whole number with no decimals.
                DataGridHead.Columns("KcCelkem").DefaultCellStyle.Format = "0"
            Catch ex As Exception
                MsgBox("Došlo k chybě! " & ex.Message, MsgBoxStyle.Exclamation, "Chyba 140B")
                Me.Cursor = Cursors.Arrow
                Exit Sub
            End Try

            'Přičtení zálohy - úprava sloupce "Celkem Kč"
            Try
                ' The deposit KcZaloha is added onto KcCelkem. For example, a total of 1200 with a
                ' deposit of 300 shows 1500. Both values are converted to Integer with banker's
                ' rounding, so 1200.5 becomes 1200. A row with an empty deposit or total is left as
                ' it is.
                For ii = 0 To DataGridHead.Rows.Count - 1 'Řádek
                    If IsDBNull(DataGridHead.Rows(ii).Cells("KcZaloha").Value) Or IsDBNull(DataGridHead.Rows(ii).Cells("KcCelkem").Value) Then Continue For
                    ' pre and post are Integer, so each cell value is converted on assignment. Any
                    ' exception ends the loop in the empty catch, and the rows after it keep their
                    ' original total.
                    pre = DataGridHead.Rows(ii).Cells("KcZaloha").Value
                    post = DataGridHead.Rows(ii).Cells("KcCelkem").Value
                    If pre <> 0 Then
                        sum = post + pre
                        DataGridHead.Rows(ii).Cells("KcCelkem").Value = sum
                    End If
                Next
            Catch ex As Exception

            End Try

            Try
                ' With MultiZasilky "false", every row gets the same shipment type in Pozn2:
                ' SingleZasilkyType when it is set, otherwise "DR". Except for the one listed ICO,
                ' Pozn is blanked as well. The "true" and "DR" values change nothing.
                If MultiZasilky.ToString = "false" Then
                    If SingleZasilkyType.ToString <> "false" Then
                        ZasilkyTypeAll = SingleZasilkyType.ToString
                    Else
                        ZasilkyTypeAll = "DR"
                    End If


                    For ii = 0 To DataGridHead.Rows.Count - 1 'Řádek

                        If ICO = "25025104" Then
                            DataGridHead.Rows(ii).Cells("Pozn2").Value = ZasilkyTypeAll
                        Else

                            DataGridHead.Rows(ii).Cells("Pozn").Value = ""

                            'typ zásilky není zaznamenán v adresáři, vyplní se zde
                            DataGridHead.Rows(ii).Cells("Pozn2").Value = ZasilkyTypeAll

                        End If
                    Next
                    ' ID is hidden again here; only this branch does so, although it is already
                    ' hidden from the first loop.
                    DataGridHead.Columns("ID").Visible = False
                ElseIf MultiZasilky.ToString = "true" Then
                    'dočasně neřešeno
                ElseIf MultiZasilky.ToString = "DR" Then
                    'bez podmínky
                End If
            Catch ex As Exception
                MsgBox("Došlo k chybě! " & ex.Message, MsgBoxStyle.Exclamation, "Chyba 140C")
                Me.Cursor = Cursors.Arrow
                Exit Sub
            End Try

            Try
                ' Manual weight entry blanks Pozn in every row, replacing the values filled in by
                ' LoadDataDatagridHead or by the type step above.
                If InputHmotnost.ToString = "manual" Then
                    For ii = 0 To DataGridHead.Rows.Count - 1 'Řádek
                        DataGridHead.Rows(ii).Cells("Pozn").Value = ""
                    Next
                End If

                'Smazání hmotnosti pokud je ukládána v jiné položce než Pozn1
                If HmotnostPole.ToString = "Utvar2" Then

                    ' The two listed ICO values keep Utvar2 as their weight column. For every
                    ' other ICO, Utvar2 is blanked in all rows whenever HmotnostPole is "Utvar2".
                    If ICO = 12477052 Or ICO = 12345678 Then

                    Else

                        For ii = 0 To DataGridHead.Rows.Count - 1 'Řádek

                            DataGridHead.Rows(ii).Cells("Utvar2").Value = ""
                        Next
                    End If

                End If

                ' AutoHmotnost other than "false" is written as a fixed weight to every row. It
                ' goes to Pozn2 for the listed ICO and to Pozn otherwise. Because it runs after
                ' the manual blanking, this value wins over it.
                If AutoHmotnost.ToString <> "false" Then


                    For ii = 0 To DataGridHead.Rows.Count - 1 'Řádek
                        If ICO = 28798805 Then

                            DataGridHead.Rows(ii).Cells("Pozn2").Value = AutoHmotnost.ToString

                        Else

                            DataGridHead.Rows(ii).Cells("Pozn").Value = AutoHmotnost.ToString

                        End If
                    Next
                End If


                ' Manual type entry clears Pozn2 in all rows, overwriting the shipment type filled
                ' in by the MultiZasilky step.
                If InputType.ToString = "manual" Then
                    For ii = 0 To DataGridHead.Rows.Count - 1
                        DataGridHead.Rows(ii).Cells("Pozn2").Value = ""
                    Next
                End If

                ' The grid becomes visible only when every layout and value step above has
                ' finished without an exception.
                DataGridHead.Visible = True

            Catch ex As Exception
                MsgBox("Došlo k chybě! " & ex.Message, MsgBoxStyle.Exclamation, "Chyba 140D")
                Me.Cursor = Cursors.Arrow
                Exit Sub
            End Try

        Catch ex As Exception
            MsgBox("Došlo k chybě! " & ex.Message, MsgBoxStyle.Exclamation, "Chyba 140")
            Me.Cursor = Cursors.Arrow
            Exit Sub
        End Try

        ' A failure while loading AD shows the full exception text but does not stop the weight
        ' pass below.
        Try
            LoadDataAD()
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Chyba při přenosu dat z adresáře Pohody")
        End Try
        '-----------------------------------------------Real Hmotnost
        For i = 0 To DataGridHead.Rows.Count - 1 'Řádek

            ' For "real", each row's ID goes to RealHmotnost. That method resets and fills the
            ' shared Kg field, so Kg must be read right after the call, before the next row. Each
            ' row costs one FApol query plus one SKz query per item line.
            If HmotnostPole.ToString = "real" Then
                Dim ID As String = DataGridHead.Rows(i).Cells("ID").Value.ToString
                RealHmotnost(ID)
                DataGridHead.Rows(i).Cells("Pozn").Value = Kg.ToString
            End If
            If HmotnostPole.ToString = "math1" Then


                ' VB's "/" divides as floating point on the total that already includes the
                ' deposit. For example, 1500 becomes 1.5.
                DataGridHead.Rows(i).Cells("Pozn").Value = DataGridHead.Rows(i).Cells("KcCelkem").Value / 1000

            End If

        Next i

    End Sub
    ''' <summary>
    ''' Refills dsAD's "Kolo" table with ID, Tel, Email and GSM from AD and binds it to
    ''' DataGridViewAD. Type "TURC" uses OleDb and "U1FMRTE=" uses SqlClient. Any other Type leaves
    ''' the grid unbound and empty.
    ''' </summary>
    Public Sub LoadDataAD()
        DataGridViewAD.DataSource = Nothing
        dsAD.Clear()
        DataGridViewAD.Refresh()
        If Type.ToString = "TURC" Then
            Try
                Dim query As String = "SELECT ID, Tel, Email, GSM FROM AD"
                conAD = New OleDb.OleDbConnection(ConnectString)
                daAD.SelectCommand = New OleDb.OleDbCommand(query, conAD)
                cbAD = New OleDb.OleDbCommandBuilder(da)
                daAD.InsertCommand = cbAD.GetInsertCommand()
                daAD.DeleteCommand = cbAD.GetDeleteCommand()
                daAD.UpdateCommand = cbAD.GetUpdateCommand()
                ' AddWithKey makes Fill also read the primary key into the table schema.
                daAD.MissingSchemaAction = MissingSchemaAction.AddWithKey
            Catch ex As Exception
                MsgBox("Došlo k chybě! " & ex.Message, MsgBoxStyle.Exclamation, "Chyba!")
                Exit Sub
            End Try
            Try
                ' A setup error exits before this Fill runs. A Fill error only shows a message and
                ' leaves DataGridViewAD without a data source.
                daAD.Fill(dsAD, "Kolo")
                With DataGridViewAD
                    .DataSource = dsAD
                    .DataMember = "Kolo"
                End With
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        ElseIf Type.ToString = "U1FMRTE=" Then
            Try
                Dim query As String = "SELECT ID, Tel, Email, GSM FROM AD"
                conADSQL = New SqlConnection(ConnectString)
                ' Same sequence as the OleDb branch, using the SQL adapter, connection and builder
                ' fields but the same dsAD table name.
                daADSQL.SelectCommand = New SqlCommand(query, conADSQL)
                cbADSQL = New SqlCommandBuilder(daSQL)
                daADSQL.InsertCommand = cbADSQL.GetInsertCommand()
                daADSQL.DeleteCommand = cbADSQL.GetDeleteCommand()
                daADSQL.UpdateCommand = cbADSQL.GetUpdateCommand()
                daADSQL.MissingSchemaAction = MissingSchemaAction.AddWithKey
            Catch ex As Exception
                MsgBox("Došlo k chybě SQL - " & ex.Message, MsgBoxStyle.Exclamation, "Chyba!")
                Exit Sub
            End Try
            Try
                daADSQL.Fill(dsAD, "Kolo")
                With DataGridViewAD
                    .DataSource = dsAD
                    .DataMember = "Kolo"
                End With
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Sums the weight of one document into Kg. It loads the FApol lines whose RefAg equals
    ''' FaPolID, then for each line with a non-empty RefSKz looks up SKz.Hmotnost by ID and adds
    ''' Hmotnost × Mnozstvi. For example, lines of 0.5 kg × 2 and 1.2 kg × 1 give Kg = 2.2.
    ''' </summary>
    Private Sub RealHmotnost(FaPolID As String)
        '------------------ FaPol Load data --------------
        DataGridViewFaPol.DataSource = Nothing
        dsFaPol.Clear()
        DataGridViewFaPol.Refresh()
        ' Kg is reset before any query, so an early Exit Sub leaves only the sum gathered up to
        ' that point, and a failed FApol load leaves 0.
        Kg = 0

        If Type.ToString = "TURC" Then
            Try
                ' OleDb binds "?" placeholders by position, so the name "@RefAg" given below is
                ' ignored. The SqlClient query binds by the name @RefAg instead.
                Dim query As String = "SELECT RefSKz, Mnozstvi FROM FApol WHERE RefAg = ?"
                conFaPol = New OleDb.OleDbConnection(ConnectString)
                daFaPol.SelectCommand = New OleDb.OleDbCommand(query, conFaPol)
                daFaPol.SelectCommand.Parameters.AddWithValue("@RefAg", FaPolID)
            Catch ex As Exception
                MsgBox("Došlo k chybě! " & ex.Message, MsgBoxStyle.Exclamation, "Chyba!")
                Exit Sub
            End Try
            Try
                ' The rows are later read back through DataGridViewFaPol, so the grid must be
                ' bound to the table for the loop to see any lines.
                daFaPol.Fill(dsFaPol, "Kolo")
                With DataGridViewFaPol
                    .DataSource = dsFaPol
                    .DataMember = "Kolo"
                    .Refresh()
                End With

            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        ElseIf Type.ToString = "U1FMRTE=" Then
            Try
                Dim query As String = "SELECT RefSKz, Mnozstvi FROM FApol WHERE RefAg = @RefAg"
                conFaPolSQL = New SqlConnection(ConnectString)
                daFaPolSQL.SelectCommand = New SqlCommand(query, conFaPolSQL)
                daFaPolSQL.SelectCommand.Parameters.AddWithValue("@RefAg", FaPolID)
            Catch ex As Exception
                MsgBox("Došlo k chybě SQL - " & ex.Message, MsgBoxStyle.Exclamation, "Chyba!")
                Exit Sub
            End Try
            Try
                daFaPolSQL.Fill(dsFaPol, "Kolo")
                With DataGridViewFaPol
                    .DataSource = dsFaPol
                    .DataMember = "Kolo"
                    .Refresh()
                End With

            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If
        '-------------------konec Fapol -----------------------------------
        '-------------------- SKz Hmotnost -------------------
        Try
            For iCou = 0 To DataGridViewFaPol.Rows.Count - 1
                Dim SKz As String = DataGridViewFaPol.Rows(iCou).Cells("RefSkz").Value.ToString
                ' A null quantity becomes 0, which the Mnoz >= 1 test below then skips.
                Dim Mnoz As Integer = If(IsDBNull(DataGridViewFaPol.Rows(iCou).Cells("Mnozstvi").Value), 0, DataGridViewFaPol.Rows(iCou).Cells("Mnozstvi").Value)

                If SKz = "" Then
                    'Nic se neupravuje
                Else
                    ' dsSkz is cleared before each lookup because Fill adds rows to an existing
                    ' table. Without this, weights from earlier lines would be counted again for
                    ' every later line.
                    DataGridViewSkz.DataSource = Nothing
                    dsSkz.Clear()
                    DataGridViewSkz.Refresh()

                    If Type.ToString = "TURC" Then
                        Try
                            Dim query2 As String = "SELECT Hmotnost FROM SKz WHERE ID = ?"
                            conSkz = New OleDb.OleDbConnection(ConnectString)
                            daSkz.SelectCommand = New OleDb.OleDbCommand(query2, conSkz)
                            daSkz.SelectCommand.Parameters.AddWithValue("@ID", SKz)
                        Catch ex As Exception
                            MsgBox("Došlo k chybě! " & ex.Message, MsgBoxStyle.Exclamation, "Chyba!")
                            Exit Sub
                        End Try
                        Try
                            daSkz.Fill(dsSkz, "Kolo")
                            With DataGridViewSkz
                                .DataSource = dsSkz
                                .DataMember = "Kolo"
                            End With
                        Catch ex As Exception
                            MsgBox(ex.Message, , "Real-01")
                        End Try
                    ElseIf Type.ToString = "U1FMRTE=" Then
                        Try
                            Dim query2 As String = "SELECT Hmotnost FROM SKz WHERE ID = @ID"
                            conSkzSQL = New SqlConnection(ConnectString)
                            daSkzSQL.SelectCommand = New SqlCommand(query2, conSkzSQL)
                            daSkzSQL.SelectCommand.Parameters.AddWithValue("@ID", SKz)
                        Catch ex As Exception
                            MsgBox("Došlo k chybě SQL - " & ex.Message, MsgBoxStyle.Exclamation, "Chyba!")
                            Exit Sub
                        End Try
                        Try
                            daSkzSQL.Fill(dsSkz, "Kolo")
                            With DataGridViewSkz
                                .DataSource = dsSkz
                                .DataMember = "Kolo"
                            End With
                        Catch ex As Exception
                            MsgBox(ex.Message, , "Real-01")
                        End Try
                    End If

                    '-----Zpet do FaPol ----

                    'Pro zjištění váhy je nutný cyklus
                    Try
                        ' Each row returned for this SKz ID adds its weight, and an empty Hmotnost
                        ' adds nothing. An exception skips the rest of this line's rows but keeps
                        ' what has already been added to Kg.
                        For iCou2 = 0 To DataGridViewSkz.Rows.Count - 1
                            Dim Testovani As String = DataGridViewSkz.Rows(iCou2).Cells("Hmotnost").Value.ToString
                            If Testovani = "" Then
                            Else
                                ' Quantity is converted to Integer, so 2.5 becomes 2, and below 1,
                                ' or empty, nothing is added. Example: 0.4 kg × 3 adds 1.2.
                                If Mnoz >= 1 Then
                                    Kg = Kg + (DataGridViewSkz.Rows(iCou2).Cells("Hmotnost").Value * Mnoz)
                                End If
                            End If
                        Next
                    Catch ex As Exception

                    End Try
                End If

            Next

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' The count is the grid's RowCount when called, so it must be called again after rows are
    ''' removed.
    ''' </summary>
    Private Sub PocetZasilekExport()
        'LABEL - pocet zásilek
        LblPocetZasilek.Text = "Počet zásilek: " & DataGridHead.RowCount.ToString
    End Sub
    Private Sub DatagridHeadSizeNormal()
        ' Restores the fixed grid size of 1584 × 554 and hides the CSV import grid shown beside
        ' it.
        DataGridHead.Size = New System.Drawing.Size(1584, 554)
        DataGridCsvImport.Visible = False
    End Sub
#End Region

    Private Sub BtnDeleteLine_Click(sender As Object, e As EventArgs) Handles BtnDeleteLine.Click
        If DataGridHead.CurrentRow Is Nothing Then
            MsgBox("Klikněte prosím nejdříve na řádek, který chcete smazat.", MsgBoxStyle.Information)
        Else
            ' EndEdit commits a pending cell edit before the removal, so the edit is not left open
            ' on a row that is about to go.
            DataGridHead.EndEdit()
            ' The row is removed through the binding manager of the grid's DataSource and
            ' DataMember, at the current row's index, so the bound list changes, not only the
            ' display.
            BindingContext(DataGridHead.DataSource, DataGridHead.DataMember).RemoveAt(DataGridHead.CurrentRow.Index)

            ' Refreshes the count label so it matches the grid after the removal.
            PocetZasilekExport()
        End If
    End Sub

End Class
