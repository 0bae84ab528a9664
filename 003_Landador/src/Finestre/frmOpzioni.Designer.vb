Namespace Finestre
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOpzioni
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TT As System.Windows.Forms.ToolTip

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOpzioni))
        Me.TT = New System.Windows.Forms.ToolTip(Me.components)
        Me.NavigationBar = New Landador.Controlli.NavigationBar()
        Me.lblDateTimeFormatIndex = New System.Windows.Forms.Label()
        Me.cmbDateTimeFormatIndex = New Landador.Controlli.ComboBoxEx2()
        Me.SuspendLayout()
        '
        'NavigationBar
        '
        resources.ApplyResources(Me.NavigationBar, "NavigationBar")
        Me.NavigationBar.Name = "NavigationBar"
        Me.NavigationBar.NavigationBarVisible = False
        '
        'lblDateTimeFormatIndex
        '
        resources.ApplyResources(Me.lblDateTimeFormatIndex, "lblDateTimeFormatIndex")
        Me.lblDateTimeFormatIndex.Name = "lblDateTimeFormatIndex"
        '
        'cmbDateTimeFormatIndex
        '
        Me.cmbDateTimeFormatIndex.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cmbDateTimeFormatIndex, "cmbDateTimeFormatIndex")
        Me.cmbDateTimeFormatIndex.FormattingEnabled = True
        Me.cmbDateTimeFormatIndex.Name = "cmbDateTimeFormatIndex"
        '
        'frmOpzioni
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.cmbDateTimeFormatIndex)
        Me.Controls.Add(Me.lblDateTimeFormatIndex)
        Me.Controls.Add(Me.NavigationBar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOpzioni"
        Me.ShowInTaskbar = False
        Me.Tag = "OpzioniOPC.htm"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents NavigationBar As Landador.Controlli.NavigationBar
    Friend WithEvents lblDateTimeFormatIndex As Label
    Friend WithEvents cmbDateTimeFormatIndex As Landador.Controlli.ComboBoxEx2
End Class
End Namespace
