Imports Landador.Controlli
Imports Landador.Controlli.Drawing
Imports Landador.Risorse

Namespace OPCUA.Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ServerCtl
    Inherits System.Windows.Forms.UserControl

    'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ServerCtl))
        Me.splitCont = New System.Windows.Forms.SplitContainer()
        Me.grdSession = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.bsSessionRow = New System.Windows.Forms.BindingSource(Me.components)
        Me.lblSessioni = New System.Windows.Forms.Label()
        Me.grdSubscription = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.bsSubscription = New System.Windows.Forms.BindingSource(Me.components)
        Me.lblSottoscrizioni = New System.Windows.Forms.Label()
        Me.pnlAddress = New System.Windows.Forms.Panel()
        Me.btnToClipboard = New Landador.Controlli.ButtonEx2()
        Me.lblEndpoints = New System.Windows.Forms.Label()
        Me.cmbUrl = New Landador.Controlli.ComboBoxEx2()
        CType(Me.splitCont, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitCont.Panel1.SuspendLayout()
        Me.splitCont.Panel2.SuspendLayout()
        Me.splitCont.SuspendLayout()
        CType(Me.grdSession, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsSessionRow, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdSubscription, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsSubscription, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlAddress.SuspendLayout()
        Me.SuspendLayout()
        '
        'splitCont
        '
        Me.splitCont.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.splitCont, "splitCont")
        Me.splitCont.Name = "splitCont"
        '
        'splitCont.Panel1
        '
        Me.splitCont.Panel1.Controls.Add(Me.grdSession)
        Me.splitCont.Panel1.Controls.Add(Me.lblSessioni)
        resources.ApplyResources(Me.splitCont.Panel1, "splitCont.Panel1")
        '
        'splitCont.Panel2
        '
        Me.splitCont.Panel2.Controls.Add(Me.grdSubscription)
        Me.splitCont.Panel2.Controls.Add(Me.lblSottoscrizioni)
        resources.ApplyResources(Me.splitCont.Panel2, "splitCont.Panel2")
        '
        'grdSession
        '
        Me.grdSession.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.grdSession.AllowEditing = False
        Me.grdSession.AutoGenerateColumns = False
        Me.grdSession.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        resources.ApplyResources(Me.grdSession, "grdSession")
        Me.grdSession.DataSource = Me.bsSessionRow
        Me.grdSession.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.Solid
        Me.grdSession.Name = "grdSession"
        Me.grdSession.Rows.Count = 1
        Me.grdSession.Rows.DefaultSize = 18
        Me.grdSession.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.grdSession.StyleInfo = resources.GetString("grdSession.StyleInfo")
        Me.grdSession.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'bsSessionRow
        '
        Me.bsSessionRow.DataSource = GetType(Landador.OPCUA.Server.SessionRow)
        '
        'lblSessioni
        '
        resources.ApplyResources(Me.lblSessioni, "lblSessioni")
        Me.lblSessioni.ForeColor = System.Drawing.Color.Blue
        Me.lblSessioni.Name = "lblSessioni"
        '
        'grdSubscription
        '
        Me.grdSubscription.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.grdSubscription.AllowEditing = False
        Me.grdSubscription.AutoGenerateColumns = False
        Me.grdSubscription.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        resources.ApplyResources(Me.grdSubscription, "grdSubscription")
        Me.grdSubscription.DataSource = Me.bsSubscription
        Me.grdSubscription.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.Solid
        Me.grdSubscription.Name = "grdSubscription"
        Me.grdSubscription.Rows.Count = 1
        Me.grdSubscription.Rows.DefaultSize = 18
        Me.grdSubscription.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.grdSubscription.StyleInfo = resources.GetString("grdSubscription.StyleInfo")
        Me.grdSubscription.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'bsSubscription
        '
        Me.bsSubscription.DataSource = GetType(Opc.Ua.Server.Subscription)
        '
        'lblSottoscrizioni
        '
        resources.ApplyResources(Me.lblSottoscrizioni, "lblSottoscrizioni")
        Me.lblSottoscrizioni.ForeColor = System.Drawing.Color.Blue
        Me.lblSottoscrizioni.Name = "lblSottoscrizioni"
        '
        'pnlAddress
        '
        Me.pnlAddress.Controls.Add(Me.btnToClipboard)
        Me.pnlAddress.Controls.Add(Me.lblEndpoints)
        Me.pnlAddress.Controls.Add(Me.cmbUrl)
        resources.ApplyResources(Me.pnlAddress, "pnlAddress")
        Me.pnlAddress.Name = "pnlAddress"
        '
        'btnToClipboard
        '
        resources.ApplyResources(Me.btnToClipboard, "btnToClipboard")
        Me.btnToClipboard.Name = "btnToClipboard"
        Me.btnToClipboard.UseVisualStyleBackColor = True
        '
        'lblEndpoints
        '
        resources.ApplyResources(Me.lblEndpoints, "lblEndpoints")
        Me.lblEndpoints.Name = "lblEndpoints"
        '
        'cmbUrl
        '
        resources.ApplyResources(Me.cmbUrl, "cmbUrl")
        Me.cmbUrl.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbUrl.FormattingEnabled = True
        Me.cmbUrl.Name = "cmbUrl"
        '
        'ServerCtl
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.splitCont)
        Me.Controls.Add(Me.pnlAddress)
        Me.Name = "ServerCtl"
        Me.splitCont.Panel1.ResumeLayout(False)
        Me.splitCont.Panel2.ResumeLayout(False)
        CType(Me.splitCont, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitCont.ResumeLayout(False)
        CType(Me.grdSession, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsSessionRow, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdSubscription, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsSubscription, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlAddress.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents pnlAddress As Panel
    Private WithEvents lblEndpoints As Label
    Private WithEvents cmbUrl As ComboBoxEx2
    Private WithEvents splitCont As SplitContainer
    Friend WithEvents btnToClipboard As ButtonEx2
    Friend WithEvents grdSession As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents bsSessionRow As BindingSource
    Friend WithEvents grdSubscription As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents bsSubscription As BindingSource
    Friend WithEvents lblSessioni As Label
    Friend WithEvents lblSottoscrizioni As Label
End Class
End Namespace
