' Form-level state for Form1, a Windows Forms class split across partial files: database
' connection and command-builder fields, public settings strings and a Win32 declaration for
' reading INI-format files. Only declarations appear here, so how and in what order the fields get
' filled happens elsewhere in the class.
Imports System.Text
Imports System.Net.Mail 'mail
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Data.SqlClient 'SQL
Imports System.Net.WebRequestMethods


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Connections come in seven suffixes, each declared twice: one OleDb field here and one
    ''' SqlClient field below.
    ''' </summary>
    Dim con As OleDbConnection
    Dim conAD As OleDbConnection
    Dim conSYS As OleDbConnection
    Dim conImport As OleDbConnection
    Dim conKD As OleDbConnection
    Dim conFaPol As OleDbConnection
    Dim conSkz As OleDbConnection
    Dim conSQL As SqlConnection
    Dim conADSQL As SqlConnection
    Dim conSYSSQL As SqlConnection
    Dim conImportSQL As SqlConnection
    Dim conKDSQL As SqlConnection
    Dim conFaPolSQL As SqlConnection
    Dim conSkzSQL As SqlConnection

    ''' <summary>
    ''' Command builders follow the same fourteen suffixes as the connections; each generates
    ''' insert, update and delete commands for whatever data adapter it is attached to.
    ''' </summary>
    Dim cb As OleDbCommandBuilder
    Dim cbAD As OleDbCommandBuilder
    Dim cbSYS As OleDbCommandBuilder
    Dim cbImport As OleDbCommandBuilder
    Dim cbKD As OleDbCommandBuilder
    Dim cbFaPol As OleDbCommandBuilder
    Dim cbSkz As OleDbCommandBuilder
    Dim cbSQL As SqlCommandBuilder
    Dim cbADSQL As SqlCommandBuilder
    Dim cbSYSSQL As SqlCommandBuilder
    Dim cbImportSQL As SqlCommandBuilder
    Dim cbKDSQL As SqlCommandBuilder
    Dim cbFaPolSQL As SqlCommandBuilder
    Dim cbSkzSQL As SqlCommandBuilder

    Public ConnectString As String 'retezec pro napojeni na SQLserver
    Public ICO As String
    Public PoznamkaFakturaOriginalText As String
    Public Firma As String

    'Export
    Public POexport As String
    Public PPLexport As String
    Public TopTransExport As String
    Public GLSexport As String
    Public IntimeExport As String
    Public GeisExport As String
    Public DPDexport As String
    Public UlozenkaExport As String
    Public ZasilkovnaExport As String
    Public ZasilkomatExport As String
    Public PplParcelShopExport As String
    'Import
    Public POimport As String
    Public PPLimport As String
    Public TopTransImport As String
    Public GLSimport As String
    Public IntimeImport As String
    Public GeisImport As String
    Public DPDimport As String
    Public UlozenkaImport As String
    Public ZasilkovnaImport As String
    Public ZasilkomatImport As String
    Public PplParcelShopImport As String
    ''' <summary>
    ''' These three fields have no As clause, so their type is Object and they take any assigned
    ''' value without conversion.
    ''' </summary>
    Public SMSlicence
    Public EmailyLicence
    Public KontrolaDoruceniLicence

    Public Kg As Decimal

    'Requis par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Ansi alias of the Win32 INI reader: if the key is missing it copies lpDefault, writes at
    ''' most nSize characters into the StringBuilder and returns the number copied. The caller must
    ''' size the StringBuilder's capacity to at least nSize beforehand.
    ''' </summary>
    Private Declare Ansi Function GetPrivateProfileString Lib "kernel32.dll" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
End Class
