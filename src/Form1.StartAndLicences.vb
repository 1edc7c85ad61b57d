' Builds the main form's shared state and switches its feature buttons on or off by licence. The
' fields hold OleDb and SqlClient adapters, datasets, report fonts and StringBuilder settings that
' the rest of the form shares. On load the form calls RefreshOptions, picks a window title from
' the Type setting, disables four load buttons for the demo ICO, fills the status bar, runs
' Timer1_Tick once and calls SMSindikace and EmailIndikace. Each Licence routine enables its own
' group's buttons only when ICO is in a hard-coded list and stores a status text for that group.
' It then disables every other group's buttons, so after any one call only that group can have
' enabled buttons.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Data.SqlTypes
Imports System.Security.Cryptography
Imports System.Drawing.Printing
Imports System.Text
Imports System.Drawing

Imports System.Net.Mail

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' InitializeComponent creates the designer controls, so the buttons and status labels used
    ''' below exist only after it has run.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    '----MDB----
    Dim da As New OleDbDataAdapter
    ''' <summary>
    ''' The OleDb adapters and the SqlClient adapters below form two parallel sets, one per storage
    ''' mode chosen by the Type setting. All are created empty when the form is constructed and
    ''' carry no commands or connections until they are configured.
    ''' </summary>
    Dim daAD As New OleDbDataAdapter
    Dim daSYS As New OleDbDataAdapter
    Dim daImport As New OleDbDataAdapter
    Dim daPPL As New OleDbDataAdapter
    Dim daKD As New OleDbDataAdapter
    Dim daFaPol As New OleDbDataAdapter
    Dim daSkz As New OleDbDataAdapter
    '----SQL----
    Dim daSQL As New SqlDataAdapter
    ''' <summary>
    ''' Each SqlClient adapter mirrors an OleDb adapter above (daAD and daADSQL, daImport and
    ''' daImportSQL, and so on), so code for the two modes can fill the same datasets.
    ''' </summary>
    Dim daADSQL As New SqlDataAdapter
    Dim daImportSQL As New SqlDataAdapter
    Dim daKDSQL As New SqlDataAdapter
    Dim daFaPolSQL As New SqlDataAdapter
    Dim daSkzSQL As New SqlDataAdapter
    ''' <summary>
    ''' The datasets are shared by both adapter sets. Each one starts with no tables, so any code
    ''' that reads a table must run after the matching Fill.
    ''' </summary>
    Dim dsHead As New DataSet
    Dim dsAD As New DataSet
    Dim dsSYS As New DataSet
    Dim dsPolozkyFA As New DataSet
    Dim dsImport As New DataSet
    Dim dsPPL As New DataSet
    Dim dsKD As New DataSet
    Dim dsFaPol As New DataSet
    Dim dsSkz As New DataSet
    ''' <summary>
    ''' The form has a single BindingSource, so binding it to a new source replaces whatever it was
    ''' showing before.
    ''' </summary>
    Dim bindingSource1 As New BindingSource

    ''' <summary>
    ''' This is a second pair of general adapters, one per provider, kept apart from the named ones
    ''' above.
    ''' </summary>
    Dim dataAdapter As New OleDbDataAdapter
    Dim dataAdapterSQL As New SqlDataAdapter

    '----------------------------------------------------------------------------------------
    'specifikace fontu reportu
    '----------------------------------------------------------------------------------------
    Public Font6 As New System.Drawing.Font("arial", 6, FontStyle.Regular)
    ''' <summary>
    ''' The fonts are created once per form instance and shared by all report drawing, so code that
    ''' prints should reuse them rather than create new Font objects.
    ''' </summary>
    Public Font6B As New System.Drawing.Font("arial", 6, FontStyle.Bold)
    Public Font8 As New System.Drawing.Font("arial", 8, FontStyle.Regular)
    Public Font8b As New System.Drawing.Font("arial", 8, FontStyle.Bold)
    Public Font10 As New System.Drawing.Font("arial", 10, FontStyle.Regular)
    Public Font10U As New System.Drawing.Font("arial", 10, FontStyle.Underline)
    Public Font10B As New System.Drawing.Font("arial", 10, FontStyle.Bold)
    Public Font12 As New System.Drawing.Font("arial", 12, FontStyle.Regular)
    Public Font12U As New System.Drawing.Font("arial", 12, FontStyle.Underline)
    Public Font12B As New System.Drawing.Font("arial", 12, FontStyle.Bold)
    Public Font14 As New System.Drawing.Font("arial", 14, FontStyle.Regular)
    Public Font14B As New System.Drawing.Font("arial", 14, FontStyle.Bold)
    Public Font16B As New System.Drawing.Font("arial", 16, FontStyle.Bold)

    '----------------------------------------------------------------------------------------
    'parametry použité v runtimu
    '----------------------------------------------------------------------------------------
    Dim Cesta_Data As New System.Text.StringBuilder(255)
    ''' <summary>
    ''' The 255 passed to each StringBuilder is only its starting capacity, not a limit. A longer
    ''' value still fits because the builder grows. Each builder starts empty, so a setting read
    ''' before it is filled gives an empty string.
    ''' </summary>
    Dim Cesta_CSV As New System.Text.StringBuilder(255)
    Dim Rok As New System.Text.StringBuilder(255)
    Dim StringStart As New System.Text.StringBuilder(255)
    Dim StringEnd As New System.Text.StringBuilder(255)
    Dim Type As New System.Text.StringBuilder(255)
    Dim Login As New System.Text.StringBuilder(255)
    Dim Password As New System.Text.StringBuilder(255)
    ''' <summary>
    ''' Type is compared against two fixed marker values in Form1_Load, and the window title is
    ''' chosen from it.
    ''' </summary>
    Dim SQLserver As New System.Text.StringBuilder(255)
    '-----------------------------------------------------------------------
    Dim MultiZasilky As New System.Text.StringBuilder(255)
    Dim SingleZasilkyType As New System.Text.StringBuilder(255)
    Dim MultiZasilkyPole As New System.Text.StringBuilder(255)
    Dim DeliveryFirm As New System.Text.StringBuilder(255)
    Dim HmotnostPole As New System.Text.StringBuilder(255)
    '-----------------------------------------------------------------------


    '-------------------------------------------------------------------------------------
    'tel-email-AD
    '-------------------------------------------------------------------------------------
    Dim TelefonFromAD As New System.Text.StringBuilder(255)
    Dim EmailFromAD As New System.Text.StringBuilder(255)
    Dim TelefonFromAD_GSM As New System.Text.StringBuilder(255)
    Dim TelefonFromAD_Tel As New System.Text.StringBuilder(255)
    Dim TelefonFromAD_Tel_GSM As New System.Text.StringBuilder(255)
    Dim TelefonEditFormat As New System.Text.StringBuilder(255)

    '----------------------------------------------------------------------------------------
    'nove
    '----------------------------------------------------------------------------------------
    Dim PoznamkaAS As New System.Text.StringBuilder(255)
    Dim InputHmotnost As New System.Text.StringBuilder(255)
    Dim AutoHmotnost As New System.Text.StringBuilder(255)
    Dim InputType As New System.Text.StringBuilder(255)
    Dim OrderVariant As New System.Text.StringBuilder(255)
    Dim ZasilkaPostaPole As New System.Text.StringBuilder(255)

    Dim Cesta_CSV_PPL As New System.Text.StringBuilder(255)
    Dim ZasilkaPPLpole As New System.Text.StringBuilder(255)
    Dim Cesta_CSV_GLS As New System.Text.StringBuilder(255)
    Dim Cesta_CSV_INTIME As New System.Text.StringBuilder(255)
    Dim Cesta_CSV_GEIS As New System.Text.StringBuilder(255)
    Dim Cesta_CSV_DPD As New System.Text.StringBuilder(255)
    Dim Cesta_CSV_VydejniMista As New System.Text.StringBuilder(255)

    '-------------------------------------------------------------------------------------
    'SMS
    '-------------------------------------------------------------------------------------
    Dim SenderSMS As New System.Text.StringBuilder(255)
    Dim UserSMS As New System.Text.StringBuilder(255)
    Dim PasswordSMS As New System.Text.StringBuilder(255)
    ''' <summary>
    ''' Unlike the neighbouring settings this is a plain String with a default of "ascii", so it has
    ''' a value even before any options are read.
    ''' </summary>
    Dim EncodingSMS As String = "ascii"
    Dim TestSMS As New System.Text.StringBuilder(255)
    ''' <summary>
    ''' TextSMS starts with a 1024-character capacity instead of 255. Like the others, it can still
    ''' grow past that.
    ''' </summary>
    Dim TextSMS As New System.Text.StringBuilder(1024)

    '-------------------------------------------------------------------------------------
    'Emaily
    '-------------------------------------------------------------------------------------
    Dim EmailFrom As New System.Text.StringBuilder(255)
    Dim EmailJmeno As New System.Text.StringBuilder(255)
    Dim EmailHeslo As New System.Text.StringBuilder(255)
    Dim EmailSMTP As New System.Text.StringBuilder(255)
    Dim EmailPort As New System.Text.StringBuilder(255)
    Dim EmailSSL As New System.Text.StringBuilder(255)
    Dim EmailAdresaTest As New System.Text.StringBuilder(255)
    Dim CisloZasilkyEmail As New System.Text.StringBuilder(255)

    '-------------------------------------------------------------------------------------
    'Datumy na FORMu
    '-------------------------------------------------------------------------------------
    Dim DatumPPLmin As New System.Text.StringBuilder(255)
    Dim DatumPPLmax As New System.Text.StringBuilder(255)
    Dim DatumDRmax As New System.Text.StringBuilder(255)
    Dim DatumDRmin As New System.Text.StringBuilder(255)
    Dim DatumRRmax As New System.Text.StringBuilder(255)
    Dim DatumRRmin As New System.Text.StringBuilder(255)

    '-------------------------------------------------------------------------------------
    'ICO a nazev firmy z options
    '-------------------------------------------------------------------------------------
    Dim ICO_Code As New System.Text.StringBuilder(255)
    Dim Firma_Code As New System.Text.StringBuilder(255)

    '-------------------------------------------------------------------------------------
    'PPL EXPORT - cizi mena
    '-------------------------------------------------------------------------------------
    Dim PplExport_CiziMena As New System.Text.StringBuilder(255)

    ''' <summary>
    ''' ImportSaveID starts as an empty string rather than Nothing, so string operations on it do
    ''' not need a null check.
    ''' </summary>
    Dim ImportSaveID As String = ""

    ''' <summary>
    ''' The order of steps matters. The options are refreshed first, then the title and the demo
    ''' lock are set, then the status bar, the timer handler and the indicator routines run.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Type, Rok and the other settings are read only after this call, so the title and status
        ' bar reflect whatever RefreshOptions leaves in them.
        RefreshOptions()

        ' The header grid is hidden when the form loads.
        Me.DataGridHead.Visible = False

        ' The title is chosen only when Type matches one of the two markers. If Type matches
        ' neither, for example an empty builder giving "", both branches are skipped and the
        ' designer title stays.
        If Type.ToString = "TURC" Then '-----TABULKY
            Me.Text = "TelvoTix " & Application.ProductVersion.ToString & " - MDB"
            ' The demo suffix is added only inside the first branch. The SQL branch does not check
            ' ICO, so a demo ICO there gets the plain SQL title.
            If ICO = 12345678 Then
                Me.Text = "TelvoTix " & Application.ProductVersion.ToString & " - MDB (DEMOVERZE)"
            End If

        ElseIf Type.ToString = "U1FMRTE=" Then '-----SQL SERVER
            ' The version part comes from Application.ProductVersion, so it follows the assembly's
            ' version attribute.
            Me.Text = "TelvoTix " & Application.ProductVersion.ToString & " - SQL"

        End If

        '--------------------------------------------------------------------------------------------------------------------------------------------------
        'DEMOVERZE
        '--------------------------------------------------------------------------------------------------------------------------------------------------
        'import
        If ICO = 12345678 Then
            ' This demo check is independent of Type, so the four load buttons are disabled for
            ' ICO 12345678 in either storage mode. The Licence routines do not touch these four
            ' buttons.
            BtnLoadDataImport.Enabled = False
            BtnLoadDataSMS.Enabled = False
            BtnLoadDataEmail.Enabled = False
            BtnLoadDataKD.Enabled = False
        End If
        '--------------------------------------------------------------------------------------------------------------------------------------------------

        ToolStripStatusLabel1.Text = "Licencovaný uživatel: " & Firma & "  IČO: " & ICO & "  Rok: " & Rok.ToString
        ' DateTime.Now is assigned to a Text property and converted to a string with the current
        ' culture's format. It shows the load time until something writes the label again.
        ToolStripStatusLabel2.Text = DateTime.Now

        ' The tick handler is called directly with the load event's sender and arguments, so its
        ' work runs once right away instead of waiting for the first timer interval.
        Timer1_Tick(sender, e)

        ' The SMS and email indicator routines run last, after the settings have been refreshed.
        Call SMSindikace()
        Call EmailIndikace()

    End Sub
    ''' <summary>
    ''' Each section enables one export button when ICO appears in that section's fixed list, and
    ''' disables it otherwise. It also records an active or inactive text. For example, with ICO
    ''' 90000011 all eleven export buttons are enabled. With the demo ICO 12345678 only the first
    ''' two sections match, so only two buttons are enabled.
    ''' </summary>
    Private Sub LicenceExport()
        '----------------------------------------------------------------------------------------------------
        'podání online EXPORT
        '----------------------------------------------------------------------------------------------------
        If ICO = "12345678" Or ICO = "90000001" Or ICO = "90000002" Or ICO = "90000003" Or ICO = "90000004" Or ICO = "90000005" Or ICO = "90000006" Or ICO = "90000007" Or ICO = "90000008" Or ICO = "90000009" Or
               ICO = "90000010" Or ICO = "90000011" Or ICO = "90000012" Or ICO = "90000013" Or ICO = "90000014" Or ICO = "90000015" Or ICO = "90000016" Or ICO = "90000017" Or ICO = "90000018" Or ICO = "90000019" Or
               ICO = "90000020" Or ICO = "90000021" Or ICO = "90000022" Or ICO = "90000023" Or ICO = "90000024" Or ICO = "90000025" Or ICO = "90000026" Or ICO = "90000027" Or ICO = "90000028" Or ICO = "90000029" Or
               ICO = "90000030" Or ICO = "90000031" Or ICO = "90000032" Or ICO = "90000033" Or ICO = "90000034" Or ICO = "90000035" Or ICO = "90000036" Or ICO = "90000037" Or ICO = "90000038" Then
            ' VB's Or evaluates every comparison in the list rather than stopping at the first
            ' match. The result is the same as OrElse, just with more comparisons.
            Me.BtnPodaniOnlineExport.Enabled = True
            ' The status text is written in both branches, so after this routine every export
            ' status variable holds the outcome for the current ICO.
            POexport = "Licence Podání online Export aktivní"
        Else
            ' In the else branch the button is disabled explicitly, so a button left enabled by an
            ' earlier call is turned off when ICO is not listed.
            Me.BtnPodaniOnlineExport.Enabled = False
            POexport = "Licence Podání online Export neaktivní"
        End If

        '----------------------------------------------------------------------------------------------------
        'PPL EXPORT
        '----------------------------------------------------------------------------------------------------
        If ICO = "12345678" Or ICO = "90000001" Or ICO = "90000011" Or ICO = "90000039" Or ICO = "90000002" Or ICO = "90000008" Or ICO = "90000040" Or ICO = "90000017" Or ICO = "90000041" Or ICO = "90000020" Or ICO = "90000042" Or ICO = "90000043" Or
               ICO = "90000044" Or ICO = "90000022" Or ICO = "90000024" Or ICO = "90000045" Or ICO = "90000028" Or ICO = "90000029" Or ICO = "90000031" Or ICO = "90000032" Or ICO = "90000046" Or ICO = "90000034" Or ICO = "90000047" Or
               ICO = "90000048" Or ICO = "90000049" Or ICO = "90000050" Or ICO = "90000051" Or ICO = "90000052" Or ICO = "90000052" Or ICO = "90000053" Or ICO = "90000054" Then
            ' This list differs from the first section's list. Being licensed for one export does
            ' not imply any other, so each section must be edited on its own when a customer is
            ' added.
            Me.BtnPPLexport.Enabled = True
            PPLexport = "Licence PPL export aktivní"
        Else
            Me.BtnPPLexport.Enabled = False
            PPLexport = "Licence PPL export neaktivní"
        End If

        '----------------------------------------------------------------------------------------------------
        'TOPTRANS EXPORT
        '----------------------------------------------------------------------------------------------------
        If ICO = "90000001" Or ICO = "90000011" Then
            ' This section has the shortest list, only two ICO values. Any other ICO, including
            ' the demo one, leaves the button disabled.
            Me.BtnToptransExport.Enabled = True
            TopTransExport = "Licence TopTrans Export aktivní"
        Else
            Me.BtnToptransExport.Enabled = False
            TopTransExport = "Licence TopTrans Export neaktivní"
        End If

        '----------------------------------------------------------------------------------------------------
        'GLS EXPORT
        '----------------------------------------------------------------------------------------------------
        If ICO = "90000001" Or ICO = "90000011" Or ICO = "90000041" Or ICO = "90000055" Or ICO = "90000044" Or ICO = "90000037" Or ICO = "90000056" Or ICO = "90000013" Then
            Me.BtnGLSexport.Enabled = True
            GLSexport = "Licence GLS Export aktivní"
        Else
            Me.BtnGLSexport.Enabled = False
            GLSexport = "Licence GLS Export neaktivní"
        End If

        '----------------------------------------------------------------------------------------------------
        'INTIME EXPORT
        '----------------------------------------------------------------------------------------------------
        If ICO = "90000001" Or ICO = "90000011" Or ICO = "90000051" Or ICO = "90000034" Then
            Me.BtnINTIMEexport.Enabled = True
            IntimeExport = "Licence IN TIME Export aktivní"
        Else
            Me.BtnINTIMEexport.Enabled = False
            IntimeExport = "Licence IN TIME Export neaktivní"
        End If

        '----------------------------------------------------------------------------------------------------
        'GEIS EXPORT
        '----------------------------------------------------------------------------------------------------
        If ICO = "90000001" Or ICO = "90000011" Or ICO = "90000057" Then
            Me.BtnGEISexport.Enabled = True
            GeisExport = "Licence GEIS Export aktivní"
        Else
            Me.BtnGEISexport.Enabled = False
            GeisExport = "Licence GEIS Export neaktivní"
        End If

        '----------------------------------------------------------------------------------------------------
        'DPD EXPORT
        '----------------------------------------------------------------------------------------------------
        If ICO = "90000001" Or ICO = "90000011" Or ICO = "90000036" Then
            Me.BtnDPDexport.Enabled = True
            DPDexport = "Licence DPD Export aktivní"
        Else
            Me.BtnDPDexport.Enabled = False
            DPDexport = "Licence DPD Export neaktivní"
        End If

        '----------------------------------------------------------------------------------------------------
        'ULOZENKA EXPORT
        '----------------------------------------------------------------------------------------------------
        If ICO = "90000011" Or ICO = "90000031" Or ICO = "90000034" Then
            Me.BtnUlozenkaExport.Enabled = True
            UlozenkaExport = "Licence Uloženka Export aktivní"
        Else
            Me.BtnUlozenkaExport.Enabled = False
            UlozenkaExport = "Licence Uloženka Export neaktivní"
        End If

        '----------------------------------------------------------------------------------------------------
        'ZASILKOVNA EXPORT
        '----------------------------------------------------------------------------------------------------
        If ICO = "90000011" Or ICO = "90000031" Or ICO = "90000049" Then
            Me.BtnZasilkovnaExport.Enabled = True
            ZasilkovnaExport = "Licence Zásilkovna Export aktivní"
        Else
            Me.BtnZasilkovnaExport.Enabled = False
            ZasilkovnaExport = "Licence Zásilkovna Export neaktivní"
        End If

        '----------------------------------------------------------------------------------------------------
        'ZASILKOMAT EXPORT
        '----------------------------------------------------------------------------------------------------
        If ICO = "90000001" Or ICO = "90000011" Then
            Me.BtnZasilkomatExport.Enabled = True
            ZasilkomatExport = "Licence Zásilkomat Export aktivní"
        Else
            Me.BtnZasilkomatExport.Enabled = False
            ZasilkomatExport = "Licence Zásilkomat Export neaktivní"
        End If

        '----------------------------------------------------------------------------------------------------
        'PPL PARCEL SHOP EXPORT
        '----------------------------------------------------------------------------------------------------
        If ICO = "90000001" Or ICO = "90000011" Then
            Me.BtnPPLParcelShopExport.Enabled = True
            PplParcelShopExport = "Licence PPL Parcel Shop Export aktivní"
        Else
            Me.BtnPPLParcelShopExport.Enabled = False
            PplParcelShopExport = "Licence PPL Parcel Shop Export neaktivní"
        End If
        '----------------------------------------------------------------------------------------------------

        '----------------------------------------------------------------------------------------------------
        'VYPNI IMPORT && SMS && Emaily
        '----------------------------------------------------------------------------------------------------
        Call ButtonsImporttOFF()
        ' The other four groups are switched off only after all export buttons are set. None of
        ' these routines touch export buttons, so the export state just set survives, while any
        ' import, SMS, email or delivery-check buttons are forced off.
        Call ButtonsSMSOFF()
        Call ButtonsEmailOFF()
        Call ButtonsCheckDeliveryOFF()
        '----------------------------------------------------------------------------------------------------

    End Sub
    ''' <summary>
    ''' This works like LicenceExport but for the six import buttons. For example, ICO 90000031
    ''' matches four sections and is absent from the last two, so four import buttons end up
    ''' enabled.
    ''' </summary>
    Private Sub LicenceImport()
        '----------------------------------------------------------------------------------------------------
        'podání online IMPORT
        '----------------------------------------------------------------------------------------------------
        If ICO = "90000001" Or ICO = "90000011" Or ICO = "90000013" Or ICO = "90000020" Or ICO = "90000017" Or ICO = "90000030" Or ICO = "90000031" Then
            ' The import list is separate from the export list, so an ICO licensed for one
            ' direction of the same service is not automatically licensed for the other.
            Me.BtnPodaniOnlineImport.Enabled = True
            POimport = "Licence Podání online import aktivní"
        Else
            Me.BtnPodaniOnlineImport.Enabled = False
            POimport = "Licence Podání online import neaktivní"
        End If


        '----------------------------------------------------------------------------------------------------
        'PPL IMPORT
        '----------------------------------------------------------------------------------------------------
        If ICO = "90000001" Or ICO = "90000011" Or ICO = "90000041" Or ICO = "90000020" Or ICO = "90000042" Or ICO = "90000044" Or ICO = "90000046" Or
               ICO = "90000031" Or ICO = "90000051" Or ICO = "90000053" Then
            ' This condition is split over two lines with an explicit Or before the line break.
            ' Adding an ICO needs one more Or term in the same form.
            Me.BtnPPLimport.Enabled = True
            PPLimport = "Licence PPL import aktivní"
        Else
            Me.BtnPPLimport.Enabled = False
            PPLimport = "Licence PPL import neaktivní"
        End If

        '----------------------------------------------------------------------------------------------------
        'ULOZENKA IMPORT
        '----------------------------------------------------------------------------------------------------
        If ICO = "90000011" Or ICO = "90000031" Or ICO = "90000031" Then
            Me.BtnUlozenkaImport.Enabled = True
            UlozenkaImport = "Licence Uloženka Import aktivní"
        Else
            Me.BtnUlozenkaImport.Enabled = False
            UlozenkaImport = "Licence Uloženka Import neaktivní"
        End If

        '----------------------------------------------------------------------------------------------------
        'ZASILKOVNA IMPORT
        '----------------------------------------------------------------------------------------------------
        If ICO = "90000011" Or ICO = "90000031" Then
            Me.BtnZasilkovnaImport.Enabled = True
            ZasilkovnaImport = "Licence Zásilkovna Import aktivní"
        Else
            Me.BtnZasilkovnaImport.Enabled = False
            ZasilkovnaImport = "Licence Zásilkovna Import neaktivní"
        End If

        '----------------------------------------------------------------------------------------------------
        'ZASILKOMAT IMPORT
        '----------------------------------------------------------------------------------------------------
        If ICO = "90000001" Or ICO = "90000011" Then
            Me.BtnZasilkomatImport.Enabled = True
            ZasilkomatImport = "Licence Zásilkomat Import aktivní"
        Else
            Me.BtnZasilkomatImport.Enabled = False
            ZasilkomatImport = "Licence Zásilkomat Import neaktivní"
        End If

        '----------------------------------------------------------------------------------------------------
        'PPL PARCEL SHOP IMPORT
        '----------------------------------------------------------------------------------------------------
        If ICO = "90000001" Or ICO = "90000011" Then
            Me.BtnPPLParcelShopImport.Enabled = True
            PplParcelShopImport = "Licence PPL Parcel Shop Import aktivní"
        Else
            Me.BtnPPLParcelShopImport.Enabled = False
            PplParcelShopImport = "Licence PPL Parcel Shop Import neaktivní"
        End If

        '----------------------------------------------------------------------------------------------------
        'VYPNI EXPORT && SMS & EMAILS
        '----------------------------------------------------------------------------------------------------
        Call ButtonsExportOFF()
        ' BtnSaveImport is not set by this routine. It is only switched off by ButtonsImporttOFF,
        ' which this routine does not call, so it keeps whatever state it already had.
        Call ButtonsSMSOFF()
        Call ButtonsEmailOFF()
        Call ButtonsCheckDeliveryOFF()
        '----------------------------------------------------------------------------------------------------

    End Sub
    ''' <summary>
    ''' Only three ICO values unlock SMS. For example, ICO 90000003 enables the send button, while
    ''' 90000013 leaves it disabled and stores the inactive text.
    ''' </summary>
    Private Sub LicenceSMS()
        '----------------------------------------------------------------------------------------------------
        'SMS
        '----------------------------------------------------------------------------------------------------
        If ICO = "90000001" Or ICO = "90000011" Or ICO = "90000003" Then
            ' Only the send button depends on the licence. The SMS settings fields are read
            ' regardless of it.
            Me.BtnSendSMS.Enabled = True
            SMSlicence = "Licence SMS zprávy aktivní"
        Else
            Me.BtnSendSMS.Enabled = False
            SMSlicence = "Licence SMS zprávy neaktivní"
        End If

        '----------------------------------------------------------------------------------------------------
        'VYPNI EXPORT & IMPORT
        '----------------------------------------------------------------------------------------------------
        Call ButtonsImporttOFF()
        ' The SMS button is set before the other groups are switched off, and none of those
        ' routines touch it, so the result of the licence check survives.
        Call ButtonsExportOFF()
        Call ButtonsEmailOFF()
        Call ButtonsCheckDeliveryOFF()
        '----------------------------------------------------------------------------------------------------

    End Sub
    ''' <summary>
    ''' The email licence list has seven entries. For example, ICO 90000042 enables sending even
    ''' though it is absent from the SMS list.
    ''' </summary>
    Private Sub LicenceEmaily()
        '----------------------------------------------------------------------------------------------------
        'Emaily
        '----------------------------------------------------------------------------------------------------
        If ICO = "90000001" Or ICO = "90000011" Or ICO = "90000013" Or ICO = "90000020" Or ICO = "90000042" Or ICO = "90000017" Or ICO = "90000030" Then
            Me.BtnSendEmail.Enabled = True
            EmailyLicence = "Licence Emaily aktivní"
        Else
            Me.BtnSendEmail.Enabled = False
            EmailyLicence = "Licence Emaily neaktivní"
        End If

        '----------------------------------------------------------------------------------------------------
        'VYPNI EXPORT & IMPORT
        '----------------------------------------------------------------------------------------------------
        Call ButtonsImporttOFF()
        ' ButtonsEmailOFF is left out here. If it were called after the licence check, it would
        ' undo the enable just made.
        Call ButtonsExportOFF()
        Call ButtonsSMSOFF()
        Call ButtonsCheckDeliveryOFF()
        '----------------------------------------------------------------------------------------------------

    End Sub
    ''' <summary>
    ''' The delivery-check list has seven ICO values. For example, 90000051 enables the button and
    ''' 90000042 does not.
    ''' </summary>
    Private Sub LicenceKontrolaDoruceni()
        '----------------------------------------------------------------------------------------------------
        'KontrolaDoruceni
        '----------------------------------------------------------------------------------------------------
        If ICO = "90000001" Or ICO = "90000011" Or ICO = "90000020" Or ICO = "90000017" Or ICO = "90000030" Or ICO = "90000031" Or ICO = "90000051" Then
            Me.BtnCheckDelivery.Enabled = True
            KontrolaDoruceniLicence = "Licence Kontrola doručení aktivní"
        Else
            Me.BtnCheckDelivery.Enabled = False
            KontrolaDoruceniLicence = "Licence Kontrola doručení neaktivní"
        End If

        '----------------------------------------------------------------------------------------------------
        'VYPNI EXPORT & IMPORT
        '----------------------------------------------------------------------------------------------------
        Call ButtonsImporttOFF()
        ' The call to ButtonsCheckDeliveryOFF is left out for the same reason: it would disable
        ' the button that was just enabled.
        Call ButtonsExportOFF()
        Call ButtonsSMSOFF()
        Call ButtonsEmailOFF()
        '----------------------------------------------------------------------------------------------------

    End Sub
    ''' <summary>
    ''' All eleven export buttons are disabled regardless of licence. Re-enabling them needs another
    ''' call to LicenceExport, because the status texts are not changed here.
    ''' </summary>
    Private Sub ButtonsExportOFF()

        '----------------------------------------------------------------------------------------------------
        'VYPNI EXPORT
        '----------------------------------------------------------------------------------------------------
        Me.BtnPodaniOnlineExport.Enabled = False
        ' A new export button added to the form must also be added to this list, or it will stay
        ' enabled while another group is active.
        Me.BtnPPLexport.Enabled = False
        Me.BtnGEISexport.Enabled = False
        Me.BtnGLSexport.Enabled = False
        Me.BtnINTIMEexport.Enabled = False
        Me.BtnToptransExport.Enabled = False
        Me.BtnDPDexport.Enabled = False
        Me.BtnZasilkovnaExport.Enabled = False
        Me.BtnZasilkomatExport.Enabled = False
        Me.BtnUlozenkaExport.Enabled = False
        Me.BtnPPLParcelShopExport.Enabled = False

    End Sub
    ''' <summary>
    ''' This list also covers BtnSaveImport, which LicenceImport never enables, so any
    ''' import-related group switch leaves saving disabled.
    ''' </summary>
    Private Sub ButtonsImporttOFF()

        '----------------------------------------------------------------------------------------------------
        'VYPNI IMPORT
        '----------------------------------------------------------------------------------------------------
        Me.BtnPodaniOnlineImport.Enabled = False
        Me.BtnPPLimport.Enabled = False
        Me.BtnUlozenkaImport.Enabled = False
        Me.BtnZasilkomatImport.Enabled = False
        Me.BtnZasilkovnaImport.Enabled = False
        Me.BtnPPLParcelShopImport.Enabled = False
        ' BtnSaveImport is cleared here together with the licensed import buttons, so a previous
        ' import cannot be saved after the user switches to another group.
        Me.BtnSaveImport.Enabled = False

    End Sub
    ''' <summary>
    ''' This only clears Enabled. SMSlicence keeps the last text set by LicenceSMS.
    ''' </summary>
    Private Sub ButtonsSMSOFF()

        '----------------------------------------------------------------------------------------------------
        'VYPNI SMS
        '----------------------------------------------------------------------------------------------------
        Me.BtnSendSMS.Enabled = False

    End Sub
    ''' <summary>
    ''' Like the SMS version, this changes only the button and leaves EmailyLicence as it was.
    ''' </summary>
    Private Sub ButtonsEmailOFF()

        '----------------------------------------------------------------------------------------------------
        'VYPNI EMAILY
        '----------------------------------------------------------------------------------------------------
        Me.BtnSendEmail.Enabled = False

    End Sub
    ''' <summary>
    ''' This clears the delivery-check button without resetting KontrolaDoruceniLicence, so the
    ''' status text can say active while the button is off.
    ''' </summary>
    Private Sub ButtonsCheckDeliveryOFF()

        '----------------------------------------------------------------------------------------------------
        'VYPNI CONTROL DELIVERY
        '----------------------------------------------------------------------------------------------------
        Me.BtnCheckDelivery.Enabled = False

    End Sub

End Class
