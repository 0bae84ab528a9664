' Implements the main window's project tree of Modbus slaves and their memory areas, the variables
' grid beside it, and the start/stop, menu, title-bar and closing logic around them. The tree is
' kept in step with the project model: each add or delete changes the model's collection and the
' matching node together. Selecting a tree node drives AggiornaGrids, which binds the selected
' memory area's variable list (kept in mVariables) to bsVariable, and VariablesUpdate later
' rebinds it at most every 400 ms while values change. DriverAvviato, set by start and cleared by
' StopRunning, is read by the menus, the editable value column and unbound writes, so those steps
' follow every change of it. Form-level fields mClicks, mSortingCol, mIsColumnResizing and
' mTimeRefresh carry state between the event handlers.
Imports Landador.Modbus
Imports Landador.ModbusUI
Imports Landador.Risorse
Imports Landador.Utility
Imports Landador.Controlli.Renderer
Imports Landador.Controlli
Imports Landador.Controlli.Drawing
Imports C1.Win.C1FlexGrid

Namespace Finestre
Partial Friend Class frmMain
    Inherits Form
    Implements ILandadorFormMain
    Implements IModbusSlaveForm

    ''' <summary>
    ''' Deletes every variable of the area, then the area from its slave's collection, then the tree
    ''' node, so model and tree stay in step.
    ''' </summary>
    Private Sub eliminaMemoryArea(ByVal nodo As NodoMemoryArea)
        ' The upper bound is evaluated once, so the loop runs Count times and always removes the
        ' current first item; with 3 variables it removes index 0 three times and leaves the list
        ' empty.
        For c As Integer = 0 To nodo.MemoryArea.Variables.Count - 1
            eliminaVariabile(nodo.MemoryArea.Variables(0))
        Next

        nodo.MemoryArea.ModbusSlave.MemoryAreas.Remove(nodo.MemoryArea)
        nodo.Remove()
    End Sub
    Private Sub eliminaVariabile(ByVal var As Variable)
        var.MemoryArea.Variables.Remove(var)
    End Sub
    ''' <summary>
    ''' Walks child nodes backwards because eliminaMemoryArea removes each node from nodo.Nodes;
    ''' counting upward would skip every other area. Each child is passed on as a NodoMemoryArea, so
    ''' the slave node must hold only memory area nodes.
    ''' </summary>
    Private Sub eliminaSlave(ByVal nodo As NodoSlave)
        For i As Integer = nodo.Nodes.Count - 1 To 0 Step -1
            eliminaMemoryArea(nodo.Nodes(i))
        Next
        ' The slave is removed from the project by its Name, not by reference.
        mLandadorApplication.Progetto.Slaves.Remove(nodo.Slave.Name)
        nodo.Remove()
    End Sub

#Region "Aggiunta Connessioni, Dispositivi, Variabili"
    ''' <summary>
    ''' Registers the slave in the project first, then builds its tree node with one child per
    ''' existing memory area and expands it.
    ''' </summary>
    Public Sub AddSlave(slave As Landador.Modbus.ModbusSlave) Implements Landador.ModbusUI.IModbusSlaveForm.AddSlave
        mLandadorApplication.Progetto.Slaves.Add(slave)
        Dim nodoSlave As New NodoSlave(Me, slave)
        TV.Nodes.Add(nodoSlave)

        For Each ma As MemoryArea In slave.MemoryAreas
            Dim nodoMA As New NodoMemoryArea(ma)
            nodoSlave.Nodes.Add(nodoMA)
        Next
        nodoSlave.Expand()
    End Sub
    ''' <summary>
    ''' Adds the area to the slave's model collection before creating its node, so the tree never
    ''' shows an area the slave does not own.
    ''' </summary>
    Public Sub AddMemoryArea(nodoSlave As NodoSlave, ma As MemoryArea) Implements IModbusSlaveForm.AddMemoryArea
        nodoSlave.Slave.MemoryAreas.Add(ma)

        Dim nodoMA As New NodoMemoryArea(ma)
        nodoSlave.Nodes.Add(nodoMA)
        nodoMA.Expand()

    End Sub

#End Region

#Region "Avvio/Arresto dei dispositivi"
    ''' <summary>
    ''' Start order: license check, connect all slaves, set DriverAvviato, start the simulation,
    ''' then refresh menus and grids. The flag must be set before AggiornaGrids because that call
    ''' shows the new-value column only while the driver is running.
    ''' </summary>
    Private Sub msStart_Click(sender As Object, e As EventArgs) Handles msStart.Click
        Cursor.Current = Cursors.WaitCursor
        With mLandadorApplication
            .Logger.WriteInfo(TestiCommon.strOPCServer2 & Configurazione.App.VersioneConRevisione, True)
            .License.LicenseControl(True)

            .Progetto.ConnectAll()
            .DriverAvviato = True
            .Simulazione.StartSimulation()

            aggiornaMenu()

            AggiornaGrids()

        End With

        Cursor.Current = Cursors.Default
    End Sub
    Private Sub msStop_Click(sender As Object, e As EventArgs) Handles msStop.Click
        StopRunning()
    End Sub
    ''' <summary>
    ''' Reverse of start: the simulation is stopped and the flag cleared before the slaves are
    ''' disconnected, then menus and grids are refreshed so editing is re-enabled and the new-value
    ''' column hidden. Also reached from msStop and when the form closes with the driver running.
    ''' </summary>
    Public Sub StopRunning() Implements ILandadorFormMain.StopRunning, IModbusSlaveForm.StopRunning
        Cursor.Current = Cursors.WaitCursor
        With mLandadorApplication
            .License.LicenseControl(False)
            .Logger.WriteInfo(TestiCommon.strOPCServer4, True)

            .Simulazione.StopSimulation()
            .DriverAvviato = False
            .Progetto.DisconnectAll()

            aggiornaMenu()

            AggiornaGrids()

        End With

        Cursor.Current = Cursors.Default
    End Sub
#End Region

#Region "Utilities per TreeView"
    Public Function IsNodoConnessione(ByVal n As TreeNode) As Boolean
        ' Compares the exact runtime type, so a subclass of NodoSlave would not count; Nothing
        ' gives False.
        Return Not n Is Nothing AndAlso n.[GetType]() Is GetType(NodoSlave)
    End Function
    Public Function IsNodoMemoryArea(ByVal n As TreeNode) As Boolean
        Return Not n Is Nothing AndAlso n.[GetType]() Is GetType(NodoMemoryArea)
    End Function
#End Region

#Region "Form"
    ''' <summary>
    ''' Rebuilds the whole tree from the project's slaves; BeginUpdate/EndUpdate suppress repainting
    ''' while nodes are added, and ExpandAll runs afterwards so every slave shows its areas.
    ''' </summary>
    Private Sub updateTV()
        TV.BeginUpdate()
        TV.Nodes.Clear()

        For Each slave As Modbus.ModbusSlave In mLandadorApplication.Progetto.Slaves
            Dim nodoSlave As New NodoSlave(Me, slave)
            TV.Nodes.Add(nodoSlave)

            Dim nodoMA As NodoMemoryArea
            For Each ma As MemoryArea In slave.MemoryAreas
                nodoMA = New NodoMemoryArea(ma)
                nodoSlave.Nodes.Add(nodoMA)
            Next
        Next

        TV.EndUpdate()
        TV.ExpandAll()

    End Sub

    ' Premuto proprietà
    Private Sub TV_Proprietà()
        ' Any selected node that is not a slave node is taken to be a memory area whose parent is
        ' a NodoSlave, which relies on the tree holding only these two levels.
        Dim node As TreeNode = TV.SelectedNode
        If Not (node Is Nothing) Then
            If IsNodoConnessione(node) Then
                Dim frmConn As New Landador.ModbusUI.frmConnessioni(modbusSlaveApplication, node)
                frmConn.ShowDialog(Me)
                frmConn.Dispose()
            Else
                Dim frmMA As New Landador.ModbusUI.frmMemoryArea(modbusSlaveApplication, DirectCast(node.Parent, NodoSlave), DirectCast(node, NodoMemoryArea))
                frmMA.ShowDialog(Me)
                frmMA.Dispose()
            End If
        End If
    End Sub
#End Region

#Region "TreeView"
    ''' <summary>
    ''' Changing the tree selection rebinds the grid to the newly selected area and recomputes which
    ''' edit commands apply.
    ''' </summary>
    Private Sub TV_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles TV.AfterSelect
        AggiornaGrids()
        aggiornaMenuEdit()
    End Sub
    Private Sub TV_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles TV.DoubleClick
        TV_Proprietà()
    End Sub
    Private Sub tv_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles TV.MouseDown
        ' The click count is kept so the expand/collapse handlers can tell a double-click, which
        ' opens properties, from a plain toggle.
        mClicks = e.Clicks
        ActiveControl = TV

        ' Evidenzia elemento su cui è stato premuto il tasto destro
        If TV.Nodes.Count <> 0 Then
            ' A right-click selects the node under the pointer, so the context menu and the edit
            ' commands act on that node rather than on the previous selection.
            If e.Button = MouseButtons.Right Then
                Dim pt As Point
                pt.X = e.X : pt.Y = e.Y
                Dim n As TreeNode = TV.GetNodeAt(pt)
                If Not n Is Nothing Then
                    TV.SelectedNode = n
                End If
            End If
        End If
    End Sub
    Private Sub tv_BeforeCollapse(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs) Handles TV.BeforeCollapse
        ' On a double-click the collapse is cancelled and the counter reset, so the double-click
        ' only opens the properties dialog and the next single toggle works normally.
        If mClicks = 2 Then
            mClicks = 0
            e.Cancel = True
        End If
    End Sub

    Private Sub tv_BeforeExpand(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs) Handles TV.BeforeExpand
        ' Same double-click guard as for collapsing, applied to expanding.
        If mClicks = 2 Then
            mClicks = 0
            e.Cancel = True
        End If
    End Sub
#End Region

#Region "Grids"


    ''' <summary>
    ''' Rebinds mVariables only when a different memory area is selected or forceUpdate is True;
    ''' reselecting the same area keeps the current list and its sort. Selecting a slave node or
    ''' nothing clears both the area control and the grid.
    ''' </summary>
    Public Sub AggiornaGrids(Optional ByVal forceUpdate As Boolean = False) Implements IModbusSlaveForm.AggiornaGrids
        Dim node As TreeNode = TV.SelectedNode

        Dim colVisibleBackColor As Color = Color.LemonChiffon

        ' Colore riga frozen
        Dim FrozenBackColor As Color = grdVariabili.Cols(0).Style.BackColor

        'Nodo selezionato è una MemoryArea
        If IsNodoMemoryArea(node) Then
            Dim MA_SelectedInTV As NodoMemoryArea = DirectCast(node, NodoMemoryArea)
            If (ctlMA.NodoMemoryArea IsNot MA_SelectedInTV) OrElse forceUpdate = True Then
                ctlMA.NodoMemoryArea = MA_SelectedInTV

                mVariables = MA_SelectedInTV.MemoryArea.Variables

            End If
        Else ' nodo non è una MemoryArea
            'Clear
            ctlMA.NodoMemoryArea = Nothing 'pulisce il campo DataType

            mVariables = Nothing
        End If

        ' The new-value column is writable input for running slaves, so it is shown only while the
        ' driver is running and tinted to set it apart.
        grdVariabili.Cols(grdVariabiliCols.NuovoValore).Visible = mLandadorApplication.DriverAvviato
        grdVariabili.Cols(grdVariabiliCols.NuovoValore).Style.BackColor = colVisibleBackColor

        bsVariable.DataSource = mVariables
        ' ResetBindings(False) re-reads the item values without rebuilding the column schema.
        bsVariable.ResetBindings(False)
    End Sub

    ' Evento MouseDown per griglia variabili
    Private Sub grdVariabili_MouseDown(sender As Object, e As MouseEventArgs) Handles grdVariabili.MouseDown
        Dim g As C1FlexGrid = DirectCast(sender, C1FlexGrid)
        Dim hti As HitTestInfo
        ' On right-click the grid takes focus and, if the clicked data row is not already in the
        ' selection, moves the cursor to it; a row inside an existing multi-row selection keeps
        ' that selection for the context menu. Rows below Rows.Fixed are headers and are ignored.
        If e.Button = MouseButtons.Right Then
            With g
                ' la rende la griglia corrente in modo da fine
                ' evidenziare la riga selezionata con il tasto destro
                .Focus()
                hti = .HitTest(e.X, e.Y)
                ' cerca di evidenziare solo la riga corrente nella griglia di Variabili
                ' hti.Row >= numero di righe fisse
                If hti.Row >= .Rows.Fixed Then
                    If Not .Selection.ContainsRow(hti.Row) Then
                        .Col = hti.Column
                        .Row = hti.Row
                    End If
                End If
            End With
        End If
    End Sub

    ' Evento BeforeDoubleClick per la griglia delle variabili
    ' PERMETTE DI MODIFICARE LE PROPRIETA DELLA VARIABILE SELEZIONATA
    Private Sub grdVariabili_BeforeDoubleClick(sender As Object, e As BeforeMouseDownEventArgs) Handles grdVariabili.BeforeDoubleClick
        Dim flex As C1FlexGrid = DirectCast(sender, C1FlexGrid)

        Dim hti As HitTestInfo

        hti = flex.HitTest(e.X, e.Y)

        ' A double-click on a cell is cancelled so the grid does not start its own editing, and
        ' the variable's properties dialog opens instead.
        If hti.Type = HitTestTypeEnum.Cell Then
            e.Cancel = True

            If flex Is grdVariabili Then
                varPropertyFromRow(hti.Row)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Redraws the sort glyph on the column the grid reports as sorted.
    ''' </summary>
    Private Sub grdVariabili_AfterSort(sender As Object, e As SortColEventArgs) Handles grdVariabili.AfterSort
        grdVariabili.ShowSortAt(e.Order, e.Col)
    End Sub
    Private Sub grdVariabili_BeforeSort(sender As Object, e As SortColEventArgs) Handles grdVariabili.BeforeSort
        ' Only name, address, type and value columns map to a comparer mode; any other column
        ' cancels the sort. mSortingCol is kept so gridShowSort can redraw the glyph after a
        ' rebind.
        mSortingCol = e.Col 'Salva quale colonna viene ordinata

        With VariableComparer.Default
            Select Case e.Col
                Case grdVariabiliCols.Name : .SortBy(VariableComparer.ComparerType.Name)
                Case grdVariabiliCols.Address : .SortBy(VariableComparer.ComparerType.Address)
                Case grdVariabiliCols.DataTypeToString : .SortBy(VariableComparer.ComparerType.Tipo)
                Case grdVariabiliCols.ValueToString : .SortBy(VariableComparer.ComparerType.Value)
                Case Else : e.Cancel = True : Exit Sub
            End Select
        End With

        ' The underlying list is sorted with the shared comparer instead of relying on the grid's
        ' sort, so the order survives ResetBindings. With no memory area selected there is no list.
        If mVariables IsNot Nothing Then mVariables.Sort(VariableComparer.Default)
        grdVariabili.Refresh()

    End Sub
    ''' <summary>
    ''' Restores the sort glyph after VariablesUpdate rebinds the grid, using the shared comparer's
    ''' direction; while mSortingCol is still 0 no glyph is drawn.
    ''' </summary>
    Private Sub gridShowSort()
        If mSortingCol > 0 Then
            If VariableComparer.Default.IsAscending Then
                grdVariabili.ShowSortAt(SortFlags.Ascending, mSortingCol)
            Else
                grdVariabili.ShowSortAt(SortFlags.Descending, mSortingCol)
            End If
        End If
    End Sub


    Private Sub grdVariabili_SetUnboundValue(sender As Object, e As UnboundValueEventArgs) Handles grdVariabili.SetUnboundValue
        ' Values typed into the grid are written to the variable only while the driver runs;
        ' otherwise input is dropped.
        If Not mLandadorApplication.DriverAvviato Then Exit Sub

        Dim v As Modbus.Variable = DirectCast(grdVariabili.Rows(e.Row).DataSource, Modbus.Variable)
        ' Input is split on ';'. For an array variable the parts are assigned only when their
        ' count equals Length, so "1;2;3" is written to a 3-element array and ignored for a
        ' 4-element one. A scalar takes only the first part, so "5;6" writes "5".
        Dim s As String() = e.Value.ToString.Split(";"c)

        If v.IsArrayType Then
            If v.Length = s.Length Then
                v.Value = s
            End If
        Else
            v.Value = s(0)
        End If
    End Sub
    Private Sub grdVariabili_GetUnboundValue(sender As Object, e As UnboundValueEventArgs) Handles grdVariabili.GetUnboundValue
        If e.Row >= Me.grdVariabili.Rows.Fixed Then
            Dim v As Modbus.Variable = DirectCast(Me.grdVariabili.Rows(e.Row).DataSource, Modbus.Variable)
        End If
    End Sub


    ''' <summary>
    ''' Cleared when a resize ends, letting VariablesUpdate refresh again.
    ''' </summary>
    Private Sub grdVariabili_AfterResizeColumn(sender As Object, e As RowColEventArgs) Handles grdVariabili.AfterResizeColumn
        mIsColumnResizing = False
    End Sub

    ''' <summary>
    ''' Set while a column is being resized so periodic rebinding does not disturb the drag.
    ''' </summary>
    Private Sub grdVariabili_BeforeResizeColumn(sender As Object, e As RowColEventArgs) Handles grdVariabili.BeforeResizeColumn
        mIsColumnResizing = True
    End Sub

    'Gestisce l'aggiornamento dei valori delle variabili presenti 
    'nella MemoryArea istanziata dentro ctlMemoryArea1
    Public Sub VariablesUpdate(ByVal nodoDispositivo As NodoSlave) Implements IModbusSlaveForm.VariablesUpdate
        ' Nothing is refreshed without a selection or during a column resize.
        If TV.SelectedNode Is Nothing Then Exit Sub
        If mIsColumnResizing Then Exit Sub

        Dim nodoSelezionato As TreeNode = TV.SelectedNode
        ' Refreshes only when the updated slave is the selected node or the parent of the selected
        ' memory area; updates from other slaves leave the grid alone.
        If nodoSelezionato Is nodoDispositivo OrElse (nodoSelezionato.Parent IsNot Nothing AndAlso nodoSelezionato.Parent Is nodoDispositivo) Then
            Dim dtNow As Date = Now
            ' Throttles rebinding to once per 400 ms: after a refresh at t=0, a call at t=250 is
            ' skipped and one at t=450 refreshes. mTimeRefresh moves only when a refresh happens,
            ' so skipped calls do not push the next one back.
            If (dtNow - mTimeRefresh).TotalMilliseconds > 400 Then

                bsVariable.ResetBindings(False)
                gridShowSort()
                mTimeRefresh = dtNow
            End If
        End If
    End Sub


    Private Sub varPropertyFromRow(ByVal row As Integer)
        ' The row's bound object is the Variable itself; the dialog receives the current tree node
        ' as context.
        Dim var As Modbus.Variable = DirectCast(grdVariabili.Rows(row).DataSource, Modbus.Variable)
        Dim f As New Landador.Finestre.frmVariabili(mLandadorApplication, TV.SelectedNode, var)
        f.ShowDialog(Me)
        f.Dispose()

        ' The forced rebind makes the grid show the variable list again even though the selected
        ' area is unchanged.
        AggiornaGrids(True)

    End Sub

#End Region

#Region "Gestione Testo Form"
    ''' <summary>
    ''' Title is a leading space, the application description, " - " and the file name, or the
    ''' untitled text when no name is set; a trailing "*" marks unsaved changes, e.g. " App -
    ''' plant.xml*".
    ''' </summary>
    Public Sub SetText() Implements ILandadorFormMain.SetText, IModbusSlaveForm.SetText
        Dim s As String
        If mNomeFile = NO_NAME Then
            s = Landador.Risorse.TestiCommon.SenzaNome
        Else
            s = mNomeFile
        End If
        Me.Text = " " & Landador.Configurazione.App.Descrizione & " - " & s
        If mLandadorApplication.Modificato Then
            Text = Text & "*"
        End If
    End Sub
#End Region

#Region "Metodi di inizializzazione da form_Load e setLanguage"
    ''' <summary>
    ''' With update False this copies texts and images from the main menu items to the context menu
    ''' and wires each to the same click handler; with update True it only refreshes the texts, as
    ''' after a language change. Each False call adds the handlers again, so a second one would make
    ''' every context command run twice.
    ''' </summary>
    Private Sub loadMenuIcons(Optional ByVal update As Boolean = False)
        TV.ImageKey = "Disconnesso"

        If update Then
            cmTaglia.Text = msEditTaglia.Text
            cmCopia.Text = msEditCopia.Text
            cmIncolla.Text = msEditIncolla.Text
            cmElimina.Text = msEditElimina.Text


            cmProprietà.Text = msEditProprietà.Text

            cmConnessione.Text = msAddConnessione.Text
            cmDispositivo.Text = msAddDispositivo.Text
            cmVariabile.Text = msAddVariabile.Text

        Else
            TV.ImageList = MyImageList1.ImageList

            With cmTaglia
                .Text = msEditTaglia.Text : .Image = msEditTaglia.Image
                AddHandler .Click, AddressOf Me.msEditTaglia_Click
            End With

            With cmCopia
                .Text = msEditCopia.Text : .Image = msEditCopia.Image
                AddHandler .Click, AddressOf Me.msEditCopia_Click
            End With

            With cmIncolla
                .Text = msEditIncolla.Text : .Image = msEditIncolla.Image
                AddHandler .Click, AddressOf Me.msEditIncolla_Click
            End With

            With cmElimina
                .Text = msEditElimina.Text : .Image = msEditElimina.Image
                AddHandler .Click, AddressOf Me.msEditElimina_Click
            End With

            With cmProprietà
                .Text = msEditProprietà.Text : .Image = msEditProprietà.Image
                AddHandler .Click, AddressOf Me.msEditProprietà_Click
            End With

            With cmConnessione
                .Text = msAddConnessione.Text : .Image = msAddConnessione.Image
                AddHandler .Click, AddressOf msAddConnessione_Click
            End With

            With cmDispositivo
                .Text = msAddDispositivo.Text : .Image = msAddDispositivo.Image
                AddHandler .Click, AddressOf msAddDispositivo_Click
            End With

            With cmVariabile
                .Text = msAddVariabile.Text : .Image = msAddVariabile.Image
                AddHandler .Click, AddressOf Me.msAddVariabile_Click
            End With

        End If
    End Sub
    Private Sub init()
        Me.Icon = AssemblyVersion.Icon
        Me.NI.Icon = Me.Icon
        Me.MyImageList1.ImageList.Images.Add("AppIcon", Me.Icon)

        Me.slVer.Text = Configurazione.App.VersioneFormattata

        ' The header row is made 20% taller: a 20-pixel row becomes 24 after truncation by CInt.
        Dim frozenRowH As Integer = grdVariabili.Rows(0).HeightDisplay
        grdVariabili.Rows(0).HeightDisplay = CInt(frozenRowH * 1.2)


        Me.msStrumentiExitWithNoClient.Visible = False
        'Rimuove il tab generale
        TabControl.TabPages.Remove(tpGenerale)

        ' Inizializzazione del controllo delle Memory Areas
        ctlMA.ModbusSlaveApplication = modbusSlaveApplication

        ' The title is set only after ctlMA is wired and before the language is applied.
        SetText()

        Me.NI.Text = Configurazione.App.Descrizione

        Me.msStrumentiOpzioniOPC.Visible = False

        ' Controllo Stato Server OPCUA
        mServerControl = New OPCUA.Controls.ServerCtl()
        Me.tpStato.Controls.Add(mServerControl)
        mServerControl.Dock = DockStyle.Fill

        setLanguage(mLandadorApplication.Setting.Language)

    End Sub
#End Region

#Region "Grafica e Tema"
    ''' <summary>
    ''' Sets the Office 2007 toolstrip renderer and derives the window colours from its toolstrip
    ''' background, using two progressively darker shades for the splitter.
    ''' </summary>
    Private Sub rendering()
        Renderer.Utils.SetManagerRenderer(Renderer.Utils.RendererType.Office2007)
        Dim backfiller As Color = DirectCast(ToolStripManager.Renderer, Office2007Renderer).Toolstrip.BackgroundTop
        Dim backB As Color = Colors.DarkColor(backfiller, 15)
        Dim backD As Color = Colors.DarkColor(backfiller, 30)

        Splitter.BackColor = backD
        grdVariabili.Styles.EmptyArea.BackColor = SystemColors.Window
        Me.BackColor = backfiller
        mnuStrip.BackColor = backfiller
        ss.BackColor = backfiller

        LogControl.HeaderBackColor = ListViewEx.DefaultHeaderBackColor

        mServerControl.BackColor = backfiller

    End Sub
#End Region

#Region "Form Events"
    Private Sub frm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.FormClosing
        ' checkModificato returning False cancels the close and nothing is saved.
        If Not checkModificato() Then
            e.Cancel = True
            Exit Sub
        End If

        'Flags di memorizzazione dati su impostazioni finestra
        With mLandadorApplication.Setting
            .SettingsLog = mLandadorApplication.Logger.Impostazioni
            ' Window settings are stored only when they were read earlier, so defaults never
            ' overwrite saved ones.
            If mSettingsReaded Then .SettingsFinestra = Impostazioni

            .FileRecenti = Me.FileRecenti
            .Avviato = msStrumentiAvvio.Checked
            .CaricaUltimaConf = Me.msStrumentiUltimoProgetto.Checked
            .AvviaRidotto = Me.msStrumentiRidotto.Checked
            .TopMost = Me.msStrumentiTopMost.Checked
            'Salvataggio proprietà
            .Save(mLandadorApplication.FileImpostazioni)
        End With

        ' Interrompe il driver se chiude l'applicazione e il driver è in funzione
        If mLandadorApplication.DriverAvviato Then
            ' Stopping through the menu item runs StopRunning, so a close while running
            ' disconnects the slaves just as the Stop command would.
            Me.msStop.PerformClick()
        End If

    End Sub


    Private Sub frm_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        ' Keeps both panes at least their minimum size: a too-narrow tab area moves the splitter
        ' left, and a too-narrow tree resets it to MinSize.
        If TabControl.Width < Splitter.MinExtra Then
            Splitter.SplitPosition = Width - Splitter.MinExtra
        End If
        If TV.Width < Splitter.MinSize Then
            Splitter.SplitPosition = Splitter.MinSize
        End If
    End Sub

    Private Sub Timer1Secondo_Tick(sender As Object, e As EventArgs) Handles Timer1Secondo.Tick
        ' Time and date use the project's formats when a project is loaded and the system
        ' long-time and short-date formats otherwise.
        Dim formato As DateTimeFormats
        If Not mLandadorApplication.Progetto Is Nothing Then
            formato = mLandadorApplication.Progetto.OpzioniProgetto.DateTimeFormat
            slOra.Text = Now.ToString(formato.Time)
            slData.Text = Now.ToString(formato.Date)
        Else 'Progetto non ancora definito
            slOra.Text = Now.ToLongTimeString()
            slData.Text = Now.ToShortDateString()
        End If


        With mLandadorApplication
            ' Tag counters are recomputed every tick; the labels are updated only once
            ' VariableUsedTags exists.
            .UpdateVariableTags()

            If (.VariableUsedTags IsNot Nothing) Then

                Me.lblUsedPoint.Text = .VariableUsedTags.Value.ToString

                Dim l = CInt(.VariableLicenseTags.Value)
                ' A licence count of Integer.MaxValue is shown as the unlimited-points text rather
                ' than the number.
                If l = Integer.MaxValue Then
                    Me.lblLicensePoint.Text = TestiCommon.PuntiIllimitati
                Else
                    Me.lblLicensePoint.Text = l.ToString()
                End If

                Me.lblOpcClient.Text = .ServerOPC.VariableClientConnected.Value.ToString()

            End If

        End With

    End Sub

#End Region

#Region "Menu e Toolbar"
    ''' <summary>
    ''' While the driver runs, every command that changes the project structure or loads another
    ''' project is disabled; the edit commands are recomputed afterwards by aggiornaMenuEdit.
    ''' </summary>
    Private Sub aggiornaMenu()
        With mLandadorApplication
            msStart.Visible = Not .DriverAvviato
            msStop.Visible = .DriverAvviato

            tsStart.Enabled = Not .DriverAvviato
            tsStop.Enabled = .DriverAvviato


            'File
            msFileNuovo.Enabled = Not .DriverAvviato
            msFileApri.Enabled = Not .DriverAvviato
            msFileProgettiRecenti.Enabled = Not .DriverAvviato

            tsNuovo.Enabled = Not .DriverAvviato
            tsApri.Enabled = Not .DriverAvviato

            'Dati
            tsConnessione.Enabled = Not .DriverAvviato
            tsDispositivo.Enabled = Not .DriverAvviato
            cmConnessione.Enabled = Not .DriverAvviato
            cmDispositivo.Enabled = Not .DriverAvviato
            tsVariabile.Enabled = Not .DriverAvviato
            cmVariabile.Enabled = Not .DriverAvviato

            msAddConnessione.Enabled = Not .DriverAvviato
            msAddDispositivo.Enabled = Not .DriverAvviato
            msAddVariabile.Enabled = Not .DriverAvviato

        End With


        aggiornaMenuEdit()
    End Sub

    Private Sub aggiornaMenuEdit()
        'Stacco un eventuale exception che avvisa la imposibilità di poter inizializzare il registro riservato per la gestione dei MenuSebd e degli appunti
        Try

            'Gestione Abilitazione degli elementi del menu
            Dim Selezionato As Boolean
            ' A selection counts only in the control that has focus: a selected tree node, or a
            ' valid grid selection.
            If Me.ActiveControl Is TV Then
                Selezionato = Not (TV.SelectedNode Is Nothing)

            ElseIf Me.ActiveControl Is grdVariabili Then
                Selezionato = grdVariabili.Selection.IsValid

            Else
                Selezionato = False
            End If

            ' While running, cut, copy, paste and delete are disabled in menu, toolbar and context
            ' menu alike. Import is disabled in both branches, and export copies import's state.
            If mLandadorApplication.DriverAvviato Then
                msFileImporta.Enabled = False
                msFileEsporta.Enabled = False

                msEditTaglia.Enabled = False
                msEditCopia.Enabled = False
                msEditIncolla.Enabled = False
                msEditElimina.Enabled = False

                tsTaglia.Enabled = False
                tsCopia.Enabled = False
                tsIncolla.Enabled = False
                tsElimina.Enabled = False

                cmTaglia.Enabled = False
                cmCopia.Enabled = False
                cmIncolla.Enabled = False
                cmElimina.Enabled = False

            Else
                msFileImporta.Enabled = False
                msFileEsporta.Enabled = msFileImporta.Enabled

                msEditTaglia.Enabled = Selezionato
                tsTaglia.Enabled = Selezionato
                cmTaglia.Enabled = Selezionato

                msEditCopia.Enabled = Selezionato
                tsCopia.Enabled = Selezionato
                cmCopia.Enabled = Selezionato

                Dim incollaAbilitato As Boolean = False
                ' Paste depends on the type of the first clipboard item and the focused control: a
                ' memory area needs a selected tree node, a slave can always be pasted into the
                ' tree, and a variable needs a memory area selected when the grid has focus.
                If mAppunti.Count > 0 Then
                    If Me.ActiveControl Is TV Then
                        If mAppunti(0).[GetType]() Is GetType(MemoryArea) Then incollaAbilitato = Not (TV.SelectedNode Is Nothing)
                        If mAppunti(0).[GetType]() Is GetType(Modbus.ModbusSlave) Then incollaAbilitato = True

                    ElseIf Me.ActiveControl Is grdVariabili Then
                        If mAppunti(0).[GetType]() Is GetType(Variable) Then incollaAbilitato = IsNodoMemoryArea(TV.SelectedNode)

                    End If
                End If
                msEditIncolla.Enabled = incollaAbilitato
                tsIncolla.Enabled = incollaAbilitato
                cmIncolla.Enabled = incollaAbilitato

                msEditElimina.Enabled = Selezionato
                tsElimina.Enabled = msEditElimina.Enabled
                cmElimina.Enabled = msEditElimina.Enabled
            End If

            'below items
            msEditProprietà.Enabled = Selezionato
            tsProperty.Enabled = Selezionato
            cmProprietà.Enabled = Selezionato


        Catch ex As Exception
            'preveniamo le eccezzioni non gestite togliendo di mezzo questa 
        End Try
    End Sub

    ''' <summary>
    ''' The enabled state depends on ActiveControl and selection, so it is recomputed on focus
    ''' changes and just before the edit menu or tree context menu opens.
    ''' </summary>
    Private Sub eventiRicalcolaMenuEdit(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles TV.Enter, TV.Leave, grdVariabili.Enter, tpVariabili.Enter, tpGenerale.Enter, tpModbus.Enter, msEdit.DropDownOpening, cmsTV.Opening
        aggiornaMenuEdit()
    End Sub
#End Region

End Class
End Namespace
