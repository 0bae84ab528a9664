Namespace Finestre
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents CultureManager1 As Landador.Utils.CultureManager
    Friend WithEvents Timer1Secondo As System.Windows.Forms.Timer
    Friend WithEvents cmsTV As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmTaglia As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmCopia As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmIncolla As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmElimina As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmProprietà As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmConnessione As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmDispositivo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmVariabile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmrUpdateVar As System.Windows.Forms.Timer
    Friend WithEvents ctlMA As Landador.ModbusUI.ctlMemoryArea
    Friend WithEvents tsCmbView As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents bsVariable As System.Windows.Forms.BindingSource
    Friend WithEvents msAddVariabili As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsVariabili As System.Windows.Forms.ToolStripButton
    Friend WithEvents msAddSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MyImageList1 As Landador.Controlli.IconImageList
End Class
End Namespace
