' Declares the state and designer-managed controls of the main window, and how it releases them.
' The window has a left panel holding a tree and a splitter, a tab control with variable, log and
' status pages, a menu strip, a status strip, and a server information panel with licensed-point
' and used-point labels. The class implements ILandadorFormMain and IModbusSlaveForm. The only
' logic shown is the Dispose override, which frees the designer component container before handing
' off to the base Form.
Imports Landador.Controlli
Imports Landador.ModbusUI
Imports C1.Win.C1FlexGrid
Imports Landador.OPCUA
Imports Landador.OPCUA.Controls
Imports Landador.OPCUA.Configuration
Imports Landador.McLog
Imports Landador.Utility

Imports System.IO
Imports Landador.Finestre
Imports Landador.Utils
Imports Landador.Account


Namespace Finestre
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form
    Implements ILandadorFormMain
    Implements IModbusSlaveForm

    Private Const NO_NAME As String = "__NO_NAME__"

    Private mLandadorApplication As LandadorApplication
    Private mNomeFile As String
    ''' <summary>
    ''' An ArrayList stores items as Object, so anything read back from it must be cast to its real
    ''' type before use.
    ''' </summary>
    Private mAppunti As New ArrayList 'Elemento degli appunti o delle property

    ''' <summary>
    ''' An Integer field starts at 0 until it is assigned.
    ''' </summary>
    Private mClicks As Integer

    Private mIsColumnResizing As Boolean 'Resizing gerarchie

    ''' <summary>
    ''' A Date field starts at Date.MinValue, so any comparison against it passes as "long ago"
    ''' until the first assignment.
    ''' </summary>
    Private mTimeRefresh As Date 'Ultimo aggiornamento della griglia variabili

    Private mImgVariableMap As Hashtable

    Private Const MAX_FILE_RECENTI As Integer = 20

    ''' <summary>
    ''' The delegate is created once, when the field is initialized, and is bound to
    ''' msFileRecentiClick on this form instance, so one EventHandler object can be shared by many
    ''' menu items.
    ''' </summary>
    Private mEventHandlerFileRecenti As EventHandler = AddressOf msFileRecentiClick

    '########################################################################################################
    '################################ VARIABILI PER SALVATAGGIO SETTING #####################################
    '########################################################################################################
    Private mLeft As Integer
    Private mTop As Integer
    Private mWidth As Integer
    Private mHeight As Integer
    '########################################################################################################
    '########################################################################################################
    '########################################################################################################


#Region "Override dei metodi"

    ''' <summary>
    ''' Pulisce le risorse usate
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only when disposing is True. When called from a
        ' finalizer (False), other managed objects may already be finalized, so only the base
        ' cleanup runs.
        If disposing Then
            ' The container can be Nothing when the designer created no components that need
            ' disposal, and calling Dispose on it would then throw.
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        ' This call runs on both paths, so the Form's own window handle and base resources are
        ' released whether or not managed cleanup happened.
        MyBase.Dispose(disposing)
    End Sub


#End Region


#Region "Form designer variables"

    ''' <summary>
    ''' Disposing this IContainer disposes every component that was added to it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    Friend WithEvents pnlSX As System.Windows.Forms.Panel
    ''' <summary>
    ''' WithEvents lets methods attach through Handles clauses, and assigning a new control to the
    ''' field moves those handlers to the new instance automatically.
    ''' </summary>
    Friend WithEvents TV As Landador.Controlli.TreeViewEx
    Friend WithEvents Splitter As System.Windows.Forms.Splitter
    Friend WithEvents TabControl As Landador.Controlli.TabControlEx
    Friend WithEvents tpVariabili As System.Windows.Forms.TabPage
    Friend WithEvents tpLog As System.Windows.Forms.TabPage

    Friend WithEvents mnuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents msFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msFileNuovo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msFileApri As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msFileSalva As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msFileSalvaConNome As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msFileSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents msFileProgettiRecenti As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msFileSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents msFileImporta As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msFileSep3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents msFileEsci As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msEditTaglia As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msEditCopia As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msEditIncolla As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msEditSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents msEditProprietà As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msEditElimina As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msAddConnessione As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msAddDispositivo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msAddVariabile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msStrumenti As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msStrumentiOpzioni As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ss As System.Windows.Forms.StatusStrip
    Friend WithEvents slSimulation As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents slData As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents slOra As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents pnlInfoServer As System.Windows.Forms.Panel
    Friend WithEvents lblOpcClient As System.Windows.Forms.Label
    Friend WithEvents lblOpcClientLbl As System.Windows.Forms.Label
    Friend WithEvents lblLicensePoint As System.Windows.Forms.Label
    Friend WithEvents lblUsedPoint As System.Windows.Forms.Label
    Friend WithEvents lblLicensePointLbl As System.Windows.Forms.Label
    Friend WithEvents lblUsedPointLbl As System.Windows.Forms.Label
    Friend WithEvents tpStato As System.Windows.Forms.TabPage
    Friend WithEvents msStrumentiConfigServer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ctlLogger As Landador.McLog.LoggerControl
    Friend WithEvents msStrumentiTopMost As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msAiutoUpdate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msStrumentiSep3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents msStrumentiSimulation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents slVer As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents msStrumentiOpzioniOPC As System.Windows.Forms.ToolStripMenuItem

#End Region

    Private Const IntervalTimerChiusura As Integer = 200
    Private mServerControl As Landador.OPCUA.Controls.ServerCtl
    Private mModbusSlaveApplication As Landador.ModbusSlaveApplication
    ''' <summary>
    ''' A file dialog filter is a description and a wildcard pattern joined by a pipe, so this
    ''' string offers a single CSV choice.
    ''' </summary>
    Private Const FilterCSV As String = "File CSV (*.csv)|*.csv"
    ''' <summary>
    ''' The header has eight fields joined by semicolons. It must use the same character as
    ''' IMP_EXP_SEP, otherwise header and data columns would split differently.
    ''' </summary>
    Private Const IMP_EXP_INTESTAZIONE As String = "Name;RefreshTime;Tipo;Indirizzo;TipoDati;Bit;Attivo;Description"
    Private Const IMP_EXP_SEP As String = ";"
    ''' <summary>
    ''' The list is declared without New, so it stays Nothing until an instance is assigned, and
    ''' reading it before then throws.
    ''' </summary>
    Private mVariables As List(Of Landador.Modbus.Variable)
    ''' <summary>
    ''' This starts at 0, which refers to the first column until it is changed.
    ''' </summary>
    Private mSortingCol As Integer

End Class

End Namespace
