Namespace Finestre

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVariabili
    Inherits System.Windows.Forms.Form

    'The form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents lblNome As System.Windows.Forms.Label
    Friend WithEvents txtNome As Landador.Controlli.RegExTextBox2
    Friend WithEvents txtDescrizione As System.Windows.Forms.TextBox
    Friend WithEvents lblDescrizione As System.Windows.Forms.Label
    Friend WithEvents lblIndirizzo As System.Windows.Forms.Label
    Friend WithEvents cmbTipoDati As Landador.Controlli.ComboBoxEx2
    Friend WithEvents lblTipoDati As System.Windows.Forms.Label
    Friend WithEvents TT As System.Windows.Forms.ToolTip
    Friend WithEvents txtIndirizzo As Landador.Controlli.NumericUpDownEx
    Friend WithEvents lblBit As System.Windows.Forms.Label
    Friend WithEvents cmbBit As Landador.Controlli.ComboBoxEx2
    Friend WithEvents NavigationBar As Landador.Controlli.NavigationBar
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmVariabili))
        Me.lblNome = New System.Windows.Forms.Label()
        Me.txtNome = New Landador.Controlli.RegExTextBox2()
        Me.txtDescrizione = New System.Windows.Forms.TextBox()
        Me.lblDescrizione = New System.Windows.Forms.Label()
        Me.lblIndirizzo = New System.Windows.Forms.Label()
        Me.cmbTipoDati = New Landador.Controlli.ComboBoxEx2()
        Me.lblTipoDati = New System.Windows.Forms.Label()
        Me.TT = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmbSimulazione = New Landador.Controlli.ComboBoxEx2()
        Me.txtIndirizzo = New Landador.Controlli.NumericUpDownEx()
        Me.txtLunghezza = New Landador.Controlli.NumericUpDownEx()
        Me.lblBit = New System.Windows.Forms.Label()
        Me.cmbBit = New Landador.Controlli.ComboBoxEx2()
        Me.NavigationBar = New Landador.Controlli.NavigationBar()
        Me.btnDuplica = New Landador.Controlli.ButtonEx2()
        Me.lblLunghezza = New System.Windows.Forms.Label()
        Me.chkWritable = New System.Windows.Forms.CheckBox()
        Me.lblWritable = New System.Windows.Forms.Label()
        Me.txtMax = New Landador.Controlli.NumericUpDownEx()
        Me.lblMax = New System.Windows.Forms.Label()
        Me.txtMin = New Landador.Controlli.NumericUpDownEx()
        Me.lblMin = New System.Windows.Forms.Label()
        Me.txtStep = New System.Windows.Forms.NumericUpDown()
        Me.lblStep = New System.Windows.Forms.Label()
        Me.lblSimulazione = New System.Windows.Forms.Label()
        Me.gbSimulazione = New Landador.Controlli.GroupBoxEx()
        CType(Me.txtIndirizzo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtLunghezza, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtMax, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtMin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtStep, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbSimulazione.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblNome
        '
        resources.ApplyResources(Me.lblNome, "lblNome")
        Me.lblNome.Name = "lblNome"
        '
        'txtNome
        '
        Me.txtNome.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtNome, "txtNome")
        Me.txtNome.Name = "txtNome"
        Me.txtNome.Pattern = "^((\w{1,32}))$"
        Me.txtNome.RegExMsgType = Landador.RegularExpressions.RegExp.Patterns.Variabile
        Me.txtNome.RegExType = Landador.RegularExpressions.RegExp.Patterns.Variabile
        Me.TT.SetToolTip(Me.txtNome, resources.GetString("txtNome.ToolTip"))
        '
        'txtDescrizione
        '
        resources.ApplyResources(Me.txtDescrizione, "txtDescrizione")
        Me.txtDescrizione.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDescrizione.Name = "txtDescrizione"
        Me.TT.SetToolTip(Me.txtDescrizione, resources.GetString("txtDescrizione.ToolTip"))
        '
        'lblDescrizione
        '
        resources.ApplyResources(Me.lblDescrizione, "lblDescrizione")
        Me.lblDescrizione.Name = "lblDescrizione"
        '
        'lblIndirizzo
        '
        resources.ApplyResources(Me.lblIndirizzo, "lblIndirizzo")
        Me.lblIndirizzo.Name = "lblIndirizzo"
        '
        'cmbTipoDati
        '
        Me.cmbTipoDati.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cmbTipoDati, "cmbTipoDati")
        Me.cmbTipoDati.Name = "cmbTipoDati"
        Me.TT.SetToolTip(Me.cmbTipoDati, resources.GetString("cmbTipoDati.ToolTip"))
        '
        'lblTipoDati
        '
        resources.ApplyResources(Me.lblTipoDati, "lblTipoDati")
        Me.lblTipoDati.Name = "lblTipoDati"
        '
        'cmbSimulazione
        '
        Me.cmbSimulazione.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cmbSimulazione, "cmbSimulazione")
        Me.cmbSimulazione.Name = "cmbSimulazione"
        Me.TT.SetToolTip(Me.cmbSimulazione, resources.GetString("cmbSimulazione.ToolTip"))
        '
        'txtIndirizzo
        '
        resources.ApplyResources(Me.txtIndirizzo, "txtIndirizzo")
        Me.txtIndirizzo.Maximum = New Decimal(New Integer() {247, 0, 0, 0})
        Me.txtIndirizzo.Name = "txtIndirizzo"
        '
        'txtLunghezza
        '
        resources.ApplyResources(Me.txtLunghezza, "txtLunghezza")
        Me.txtLunghezza.Maximum = New Decimal(New Integer() {254, 0, 0, 0})
        Me.txtLunghezza.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtLunghezza.Name = "txtLunghezza"
        Me.txtLunghezza.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblBit
        '
        resources.ApplyResources(Me.lblBit, "lblBit")
        Me.lblBit.Name = "lblBit"
        '
        'cmbBit
        '
        Me.cmbBit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cmbBit, "cmbBit")
        Me.cmbBit.Items.AddRange(New Object() {resources.GetString("cmbBit.Items"), resources.GetString("cmbBit.Items1"), resources.GetString("cmbBit.Items2"), resources.GetString("cmbBit.Items3"), resources.GetString("cmbBit.Items4"), resources.GetString("cmbBit.Items5"), resources.GetString("cmbBit.Items6"), resources.GetString("cmbBit.Items7"), resources.GetString("cmbBit.Items8"), resources.GetString("cmbBit.Items9"), resources.GetString("cmbBit.Items10"), resources.GetString("cmbBit.Items11"), resources.GetString("cmbBit.Items12"), resources.GetString("cmbBit.Items13"), resources.GetString("cmbBit.Items14"), resources.GetString("cmbBit.Items15")})
        Me.cmbBit.Name = "cmbBit"
        '
        'NavigationBar
        '
        resources.ApplyResources(Me.NavigationBar, "NavigationBar")
        Me.NavigationBar.Name = "NavigationBar"
        '
        'btnDuplica
        '
        resources.ApplyResources(Me.btnDuplica, "btnDuplica")
        Me.btnDuplica.Name = "btnDuplica"
        '
        'lblLunghezza
        '
        resources.ApplyResources(Me.lblLunghezza, "lblLunghezza")
        Me.lblLunghezza.Name = "lblLunghezza"
        '
        'chkWritable
        '
        resources.ApplyResources(Me.chkWritable, "chkWritable")
        Me.chkWritable.Name = "chkWritable"
        Me.chkWritable.UseVisualStyleBackColor = True
        '
        'lblWritable
        '
        resources.ApplyResources(Me.lblWritable, "lblWritable")
        Me.lblWritable.Name = "lblWritable"
        '
        'txtMax
        '
        resources.ApplyResources(Me.txtMax, "txtMax")
        Me.txtMax.Name = "txtMax"
        Me.txtMax.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'lblMax
        '
        resources.ApplyResources(Me.lblMax, "lblMax")
        Me.lblMax.Name = "lblMax"
        '
        'txtMin
        '
        resources.ApplyResources(Me.txtMin, "txtMin")
        Me.txtMin.Name = "txtMin"
        '
        'lblMin
        '
        resources.ApplyResources(Me.lblMin, "lblMin")
        Me.lblMin.Name = "lblMin"
        '
        'txtStep
        '
        Me.txtStep.DecimalPlaces = 3
        resources.ApplyResources(Me.txtStep, "txtStep")
        Me.txtStep.Name = "txtStep"
        '
        'lblStep
        '
        resources.ApplyResources(Me.lblStep, "lblStep")
        Me.lblStep.Name = "lblStep"
        '
        'lblSimulazione
        '
        resources.ApplyResources(Me.lblSimulazione, "lblSimulazione")
        Me.lblSimulazione.Name = "lblSimulazione"
        '
        'gbSimulazione
        '
        Me.gbSimulazione.Controls.Add(Me.cmbSimulazione)
        Me.gbSimulazione.Controls.Add(Me.txtMax)
        Me.gbSimulazione.Controls.Add(Me.lblSimulazione)
        Me.gbSimulazione.Controls.Add(Me.lblMax)
        Me.gbSimulazione.Controls.Add(Me.lblStep)
        Me.gbSimulazione.Controls.Add(Me.txtMin)
        Me.gbSimulazione.Controls.Add(Me.txtStep)
        Me.gbSimulazione.Controls.Add(Me.lblMin)
        resources.ApplyResources(Me.gbSimulazione, "gbSimulazione")
        Me.gbSimulazione.Name = "gbSimulazione"
        Me.gbSimulazione.TabStop = False
        '
        'frmVariabili
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.cmbTipoDati)
        Me.Controls.Add(Me.gbSimulazione)
        Me.Controls.Add(Me.lblWritable)
        Me.Controls.Add(Me.chkWritable)
        Me.Controls.Add(Me.txtLunghezza)
        Me.Controls.Add(Me.lblLunghezza)
        Me.Controls.Add(Me.btnDuplica)
        Me.Controls.Add(Me.NavigationBar)
        Me.Controls.Add(Me.lblBit)
        Me.Controls.Add(Me.cmbBit)
        Me.Controls.Add(Me.txtIndirizzo)
        Me.Controls.Add(Me.lblTipoDati)
        Me.Controls.Add(Me.txtDescrizione)
        Me.Controls.Add(Me.txtNome)
        Me.Controls.Add(Me.lblIndirizzo)
        Me.Controls.Add(Me.lblDescrizione)
        Me.Controls.Add(Me.lblNome)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmVariabili"
        Me.ShowInTaskbar = False
        Me.Tag = "Variabili.htm"
        CType(Me.txtIndirizzo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtLunghezza, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtMax, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtMin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtStep, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbSimulazione.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnDuplica As Landador.Controlli.ButtonEx2
    Friend WithEvents txtLunghezza As Landador.Controlli.NumericUpDownEx
    Friend WithEvents lblLunghezza As System.Windows.Forms.Label
    Friend WithEvents chkWritable As System.Windows.Forms.CheckBox
    Friend WithEvents lblWritable As System.Windows.Forms.Label
    Friend WithEvents txtMax As Landador.Controlli.NumericUpDownEx
    Friend WithEvents lblMax As System.Windows.Forms.Label
    Friend WithEvents txtMin As Landador.Controlli.NumericUpDownEx
    Friend WithEvents lblMin As System.Windows.Forms.Label
    Friend WithEvents txtStep As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblStep As System.Windows.Forms.Label
    Friend WithEvents lblSimulazione As System.Windows.Forms.Label
    Friend WithEvents cmbSimulazione As Landador.Controlli.ComboBoxEx2
    Friend WithEvents gbSimulazione As Landador.Controlli.GroupBoxEx
End Class
End Namespace
