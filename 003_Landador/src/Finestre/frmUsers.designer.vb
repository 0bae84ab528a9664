Imports System
Imports System.Text
Imports System.Windows.Forms
Imports System.Data
Imports System.ComponentModel
Imports Landador.ModbusSlave.Applications
Imports Landador.Controlli
Imports Landador.OPCUA
Imports System.Drawing
Imports Landador.Security


Namespace Finestre

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class frmUsers
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblNome As System.Windows.Forms.Label
    Friend WithEvents txtNome As Landador.Controlli.RegExTextBox2
    Friend WithEvents txtDescrizione As System.Windows.Forms.TextBox
    Friend WithEvents lblDescrizione As System.Windows.Forms.Label
    Friend WithEvents chkIsReadonly As CheckBox
    Friend WithEvents lblUserType As Label
    Friend WithEvents TT As ToolTip
    Friend WithEvents MyImageList1 As IconImageList

#Region "Windows Form Designer generated code "

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUsers))
        Me.lblNome = New System.Windows.Forms.Label()
        Me.txtNome = New Landador.Controlli.RegExTextBox2()
        Me.txtDescrizione = New System.Windows.Forms.TextBox()
        Me.lblDescrizione = New System.Windows.Forms.Label()
        Me.chkIsReadonly = New System.Windows.Forms.CheckBox()
        Me.lblUserType = New System.Windows.Forms.Label()
        Me.TT = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtPassword = New Landador.Controlli.RegExTextBox2()
        Me.cmbUsers = New Landador.Controlli.ImageComboBox()
        Me.il = New System.Windows.Forms.ImageList(Me.components)
        Me.NavigationBar = New Landador.Controlli.NavigationBar()
        Me.lblTipoUtente = New System.Windows.Forms.Label()
        Me.lblReadonly = New System.Windows.Forms.Label()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.btnUserEdit = New Landador.Controlli.ButtonEx2()
        Me.lblCaption = New System.Windows.Forms.Label()
        Me.MyImageList1 = New Landador.Controlli.IconImageList()
        Me.SuspendLayout()
        '
        'lblNome
        '
        resources.ApplyResources(Me.lblNome, "lblNome")
        Me.lblNome.Name = "lblNome"
        '
        'txtNome
        '
        resources.ApplyResources(Me.txtNome, "txtNome")
        Me.txtNome.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNome.Name = "txtNome"
        Me.txtNome.Pattern = "^((\w{1,32}))$"
        Me.txtNome.RegExMsgType = Landador.RegularExpressions.RegExp.Patterns.Var
        Me.txtNome.RegExType = Landador.RegularExpressions.RegExp.Patterns.Var
        Me.TT.SetToolTip(Me.txtNome, resources.GetString("txtNome.ToolTip"))
        '
        'txtDescrizione
        '
        resources.ApplyResources(Me.txtDescrizione, "txtDescrizione")
        Me.txtDescrizione.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDescrizione.Name = "txtDescrizione"
        '
        'lblDescrizione
        '
        resources.ApplyResources(Me.lblDescrizione, "lblDescrizione")
        Me.lblDescrizione.Name = "lblDescrizione"
        '
        'chkIsReadonly
        '
        resources.ApplyResources(Me.chkIsReadonly, "chkIsReadonly")
        Me.chkIsReadonly.Name = "chkIsReadonly"
        '
        'lblUserType
        '
        resources.ApplyResources(Me.lblUserType, "lblUserType")
        Me.lblUserType.Name = "lblUserType"
        '
        'txtPassword
        '
        Me.txtPassword.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtPassword, "txtPassword")
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Pattern = "^((\w{1,32}))$"
        Me.txtPassword.RegExMsgType = Landador.RegularExpressions.RegExp.Patterns.Var
        Me.txtPassword.RegExType = Landador.RegularExpressions.RegExp.Patterns.Var
        Me.TT.SetToolTip(Me.txtPassword, resources.GetString("txtPassword.ToolTip"))
        Me.txtPassword.UseSystemPasswordChar = True
        '
        'cmbUsers
        '
        Me.cmbUsers.Flat = False
        Me.cmbUsers.FormattingEnabled = True
        Me.cmbUsers.ImageList = Me.il
        resources.ApplyResources(Me.cmbUsers, "cmbUsers")
        Me.cmbUsers.Name = "cmbUsers"
        Me.TT.SetToolTip(Me.cmbUsers, resources.GetString("cmbUsers.ToolTip"))
        '
        'il
        '
        Me.il.ImageStream = CType(resources.GetObject("il.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.il.TransparentColor = System.Drawing.Color.Transparent
        Me.il.Images.SetKeyName(0, "User")
        Me.il.Images.SetKeyName(1, "Users")
        '
        'NavigationBar
        '
        resources.ApplyResources(Me.NavigationBar, "NavigationBar")
        Me.NavigationBar.Name = "NavigationBar"
        '
        'lblTipoUtente
        '
        Me.lblTipoUtente.BackColor = System.Drawing.SystemColors.Window
        Me.lblTipoUtente.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblTipoUtente, "lblTipoUtente")
        Me.lblTipoUtente.Name = "lblTipoUtente"
        '
        'lblReadonly
        '
        resources.ApplyResources(Me.lblReadonly, "lblReadonly")
        Me.lblReadonly.Name = "lblReadonly"
        '
        'lblPassword
        '
        resources.ApplyResources(Me.lblPassword, "lblPassword")
        Me.lblPassword.Name = "lblPassword"
        '
        'btnUserEdit
        '
        resources.ApplyResources(Me.btnUserEdit, "btnUserEdit")
        Me.btnUserEdit.Name = "btnUserEdit"
        Me.btnUserEdit.UseVisualStyleBackColor = True
        '
        'lblCaption
        '
        Me.lblCaption.BackColor = System.Drawing.SystemColors.Window
        Me.lblCaption.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblCaption, "lblCaption")
        Me.lblCaption.Name = "lblCaption"
        '
        'frmUsers
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.cmbUsers)
        Me.Controls.Add(Me.btnUserEdit)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.lblPassword)
        Me.Controls.Add(Me.lblReadonly)
        Me.Controls.Add(Me.lblTipoUtente)
        Me.Controls.Add(Me.NavigationBar)
        Me.Controls.Add(Me.txtNome)
        Me.Controls.Add(Me.lblNome)
        Me.Controls.Add(Me.lblDescrizione)
        Me.Controls.Add(Me.txtDescrizione)
        Me.Controls.Add(Me.chkIsReadonly)
        Me.Controls.Add(Me.lblUserType)
        Me.Controls.Add(Me.lblCaption)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmUsers"
        Me.ShowInTaskbar = False
        Me.Tag = "UA\ConfigServer.htm"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NavigationBar As Landador.Controlli.NavigationBar
    Friend WithEvents lblTipoUtente As Label
    Friend WithEvents lblReadonly As Label
    Friend WithEvents txtPassword As RegExTextBox2
    Friend WithEvents lblPassword As Label
    Friend WithEvents cmbUsers As ImageComboBox
    Friend WithEvents btnUserEdit As ButtonEx2
    Friend WithEvents lblCaption As Label
    Friend WithEvents il As ImageList
#End Region
End Class
End Namespace
