' Handles the main window's commands: saving and restoring the window layout, sending toolbar
' clicks to menu items, creating, opening and saving project files, adding connections, devices
' and variables through modal dialogs, and the cut, copy, paste, delete and properties commands on
' the tree and the variable grid. The toolbar and the menu share one set of handlers, because each
' toolbar button triggers the matching menu item. File commands go through checkModificato before
' the current project is replaced. mNomeFile, compared with NO_NAME, decides whether saving asks
' for a name. mAppunti holds deep clones that copy, cut and paste share, and ActiveControl decides
' whether an edit command works on the tree or on the grid.
Imports Landador.Driver
Imports System.IO
Imports Landador.Extensions
Imports Landador.Modbus
Imports Landador.ModbusUI
Imports Landador.Utility
Imports Landador.Application
Imports Landador.Risorse
Imports Landador.McLog
Imports Landador.Configurazione
Imports Landador.Win32
Imports Landador.ModbusSlaveUI
Imports Landador.ModbusSlave
Imports C1.Win.C1FlexGrid


Namespace Finestre
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form
    Implements ILandadorFormMain
    Implements IModbusSlaveForm

    ''' <summary>
    ''' Get builds a new ImpostazioniFinestra snapshot on each call, and Set applies one back to the
    ''' form, the splitter, the log control and the grid columns.
    ''' </summary>
    Public Property Impostazioni() As ImpostazioniFinestra
        Get
            Dim imp As New ImpostazioniFinestra
            With imp
                .WindowState = Me.WindowState
                ' The bounds come from the stored mLeft to mHeight fields, not from the form's
                ' live bounds.
                .Left = mLeft
                .Top = mTop
                .Width = mWidth
                .Height = mHeight

                .PosSplitter = Splitter.SplitPosition

                .LogColumnsWidths.Clear()
                ' The log list is cleared before AddRange, so it holds only the log control's
                ' current widths.
                .LogColumnsWidths.AddRange(mLandadorApplication.Logger.LogControl.ColumnsWidth)

                Dim i As Integer
                ' Grid widths are stored by column index, one entry for each column the grid has
                ' now.
                .VarColumnsWidths.Clear()
                For i = 0 To grdVariabili.Cols.Count - 1
                    .VarColumnsWidths.Add(grdVariabili.Cols(i).Width)
                Next i

            End With
            Return imp
        End Get
        Set(value As ImpostazioniFinestra)
            With value
                Me.WindowState = .WindowState
                Me.SetBounds(.Left, .Top, .Width, .Height)

                Splitter.SplitPosition = .PosSplitter

                ' The saved list is handed to the log control as the list object itself, without
                ' copying its elements here.
                mLandadorApplication.Logger.LogControl.ColumnsWidth = .LogColumnsWidths

                Dim i As Integer
                ' Only the overlapping columns are set, so a saved list of a different length
                ' still works: with 5 saved widths and 7 columns, columns 0 to 4 are set and 5 and
                ' 6 keep their widths.
                For i = 0 To Math.Min(grdVariabili.Cols.Count, .VarColumnsWidths.Count) - 1
                    grdVariabili.Cols(i).Width = .VarColumnsWidths(i)
                Next i

            End With
        End Set
    End Property

    ''' <summary>
    ''' Each toolbar button calls PerformClick on its menu counterpart, so all command logic stays
    ''' in the menu handlers. Items with no counterpart here do nothing.
    ''' </summary>
    Private Sub ts_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ts.ItemClicked
        If e.ClickedItem Is tsNuovo Then
            msFileNuovo.PerformClick()
        End If
        If e.ClickedItem Is tsApri Then
            msFileApri.PerformClick()
        End If
        If e.ClickedItem Is tsSalva Then
            msFileSalva.PerformClick()
        End If
        If e.ClickedItem Is tsConnessione Then
            msAddConnessione.PerformClick()
        End If
        If e.ClickedItem Is tsDispositivo Then
            msAddDispositivo.PerformClick()
        End If
        If e.ClickedItem Is tsVariabile Then
            msAddVariabile.PerformClick()
        End If
        If e.ClickedItem Is tsTaglia Then
            msEditTaglia.PerformClick()
        End If
        If e.ClickedItem Is tsCopia Then
            msEditCopia.PerformClick()
        End If
        If e.ClickedItem Is tsIncolla Then
            msEditIncolla.PerformClick()
        End If
        If e.ClickedItem Is tsElimina Then
            msEditElimina.PerformClick()
        End If
        If e.ClickedItem Is tsProperty Then
            msEditProprietà.PerformClick()
        End If
        If e.ClickedItem Is tsStart Then
            msStart.PerformClick()
        End If
        If e.ClickedItem Is tsStop Then
            msStop.PerformClick()
        End If

        If e.ClickedItem Is tsEsci Then
            msFileEsci.PerformClick()
        End If

        If e.ClickedItem Is tsHelp Then
            msAiutoGuida.PerformClick()
        End If

    End Sub

    ''' <summary>
    ''' Every error box in this file goes through here, titled with App.Descrizione and showing only
    ''' an OK button.
    ''' </summary>
    Private Sub showError(ByVal s As String)
        MessageBox.Show(s, App.Descrizione, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    ''' <summary>
    ''' Creates the ModbusSlaveApplication on first use, with MainForm set to this form. Later reads
    ''' return the same instance.
    ''' </summary>
    Private ReadOnly Property modbusSlaveApplication() As ModbusSlaveApplication
        Get
            If mModbusSlaveApplication Is Nothing Then
                mModbusSlaveApplication = New ModbusSlaveApplication(mLandadorApplication) With {.MainForm = Me}
            End If
            Return mModbusSlaveApplication
        End Get
    End Property

    Private Sub msAddConnessione_Click(ByVal sender As Object, ByVal e As EventArgs) Handles msAddConnessione.Click
        Dim frm As New frmConnessioni(modbusSlaveApplication)
        ' The dialog is modal, and the form is disposed explicitly afterwards because a form shown
        ' with ShowDialog is not disposed when it closes.
        frm.ShowDialog(Me)
        frm.Dispose()
    End Sub

    Private Sub msAddDispositivo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles msAddDispositivo.Click
        ' A device needs a connection. If a memory area node is selected, its parent is used as
        ' the connection node. Any other selection, including none, shows an error.
        If IsNodoConnessione(TV.SelectedNode) Then
            Dim frm As New frmMemoryArea(modbusSlaveApplication, CType(TV.SelectedNode, NodoSlave))
            frm.ShowDialog(Me)
            frm.Dispose()
        ElseIf IsNodoMemoryArea(TV.SelectedNode) Then
            Dim frm As New frmMemoryArea(modbusSlaveApplication, CType(TV.SelectedNode.Parent, NodoSlave))
            frm.ShowDialog(Me)
            frm.Dispose()
        Else
            showError(TestiCommon.mnuAddDispositivo_Click)
        End If
    End Sub

    Private Sub msAddVariabile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles msAddVariabile.Click
        addVariabile()
    End Sub

    Private Sub addVariabile()
        ' aggiunge una variabile al dispositivo selezionato
        If TV.SelectedNode Is Nothing Then
            showError(TestiCommon.mnuAddDispositivo_Click)
            Exit Sub
        End If

        Dim frm As frmVariabili
        ' A connection node is accepted only when it has exactly one memory area, which then
        ' becomes the target. Zero areas and several areas show two different errors. Any other
        ' selected node is cast directly to NodoMemoryArea.
        If IsNodoConnessione(TV.SelectedNode) Then
            If TV.SelectedNode.Nodes.Count = 0 Then
                showError(TestiLoc.mnuAddVariabile_Click)
                Exit Sub
            ElseIf TV.SelectedNode.Nodes.Count = 1 Then
                frm = New frmVariabili(mLandadorApplication, CType(TV.SelectedNode.Nodes(0), NodoMemoryArea))
            Else
                showError(TestiLoc.mnuAddVariabile_Click2)
                Exit Sub
            End If
        Else
            frm = New frmVariabili(mLandadorApplication, CType(TV.SelectedNode, NodoMemoryArea))
        End If

        frm.ShowDialog(Me)
        frm.Dispose()

        ' Refreshes the grid bound through bsVariable so that variables added in the dialog
        ' appear. False refreshes values only, not the schema.
        bsVariable.ResetBindings(False)
    End Sub

    Private Sub msAiutoAbout_Click(ByVal sender As Object, ByVal e As EventArgs) Handles msAiutoAbout.Click
        ShowAbout(50)
    End Sub

    ''' <summary>
    ''' Builds an OpenFileDialog/SaveFileDialog filter from a semicolon-separated extension list.
    ''' Substring(1) drops the leading dot. With ".mosX" the loop produces "File mosX
    ''' (*.mosX)|*.mosX|", and the last pipe is then cut off.
    ''' </summary>
    Private Function getExtensionFilter() As String
        Dim allExtensions As String() = ".mosX".Split(";"c)
        Dim i As Integer
        Dim s As String = String.Empty
        For i = 0 To allExtensions.Length - 1
            s &= "File " & allExtensions(i).Substring(1) & " (*" & allExtensions(i) & ")|*" & allExtensions(i) & "|"
        Next
        ' rimuove "|" finale 
        s = s.Substring(0, s.Length - 1)

        Return s
    End Function

    Private Sub msFileApri_Click(ByVal sender As Object, ByVal e As EventArgs) Handles msFileApri.Click

        Dim frm As New OpenFileDialog
        With frm
            .Filter = getExtensionFilter()
            .Multiselect = False
            .FilterIndex = 2
            .RestoreDirectory = True
            ' When a file is already known, the dialog starts in that file's folder.
            ' RestoreDirectory puts the process's working directory back after the dialog closes.
            If mNomeFile.IsNotEmptyOrWhiteSpace() Then
                .InitialDirectory = Path.GetDirectoryName(mNomeFile)
            End If

            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Opening goes through fileApri, which asks about unsaved changes first.
                fileApri(.FileName)
            End If
        End With

    End Sub
    Private Sub msFileImporta_Click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Private Sub msFileEsporta_Click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub


    Private Sub fileNuovo()
        With mLandadorApplication

            ' And does not short-circuit, so isValuesToSave runs even when checkModificato returns
            ' False. The project is reset only when both return True.
            If checkModificato() And isValuesToSave() Then
                ' The old project is disposed and the tree and grids are emptied before the new
                ' Project is assigned. The modified flag is then cleared and the tree is rebuilt
                ' from the empty project.
                .Progetto.Dispose()
                mNomeFile = NO_NAME
                .VariableProjectName.Value = TestiCommon.SenzaNome
                TV.Nodes.Clear()
                AggiornaGrids(False)
                .Progetto = New Landador.Driver.Project
                .Modificato = False
                updateTV()
            End If
        End With
    End Sub

    ''' <summary>
    ''' Returns False when the dialog is cancelled. When a name is already set, the dialog is preset
    ''' with its folder and its name without the extension. mNomeFile takes the chosen path before
    ''' saving, so it keeps that path even if the save then fails.
    ''' </summary>
    Private Function fileSalvaConNome() As Boolean
        With New SaveFileDialog

            .Filter = getExtensionFilter()
            .FilterIndex = 2
            .RestoreDirectory = True

            If Not mNomeFile = NO_NAME Then
                .InitialDirectory = Path.GetDirectoryName(mNomeFile)
                .FileName = Path.GetFileNameWithoutExtension(mNomeFile)
            End If

            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                mNomeFile = .FileName
                Return fileSalva(mNomeFile)
            End If
        End With

        Return False

    End Function

    ''' <summary>
    ''' A project that has never been named is sent to the Save As path. Otherwise it is written to
    ''' mNomeFile.
    ''' </summary>
    Private Function fileSalva() As Boolean
        If mNomeFile = NO_NAME Then
            Return fileSalvaConNome()
        Else
            Return fileSalva(mNomeFile)
        End If

    End Function

    ''' <summary>
    ''' On success the project-name variable becomes the path, the modified flag is cleared and the
    ''' recent-files list is updated. Any exception is logged, an error is shown and False is
    ''' returned, with the modified flag left as it was.
    ''' </summary>
    Private Function fileSalva(ByVal file As String) As Boolean
        Try
            With mLandadorApplication
                .Progetto.Save(file)
                .VariableProjectName.Value = file
            End With
            mLandadorApplication.Modificato = False
            aggiornaFileRecenti(file)

        Catch ex As Exception
            mLandadorApplication.Logger.WriteException(ex.ToString, True)
            showError(TestiCommon.ErrorWriteFile)
            Return False
        End Try
        Return True
    End Function


    ''' <summary>
    ''' Returns True when nothing is modified or the user answers No, because the No case falls
    ''' through to the final Return. Cancel returns False. Yes returns the save result, so a failed
    ''' or cancelled save also stops the caller.
    ''' </summary>
    Private Function checkModificato() As Boolean
        If mLandadorApplication.Modificato Then
            Select Case (MsgBox(TestiCommon.strModifiche, vbYesNoCancel + vbInformation, TestiCommon.strModifiche2))
                Case MsgBoxResult.No
                Case MsgBoxResult.Cancel
                    Return False
                Case MsgBoxResult.Yes
                    Return fileSalva()
            End Select
        End If
        Return True
    End Function

    Private Function isValuesToSave() As Boolean

        ' At the first memory area of any slave with SaveValues set, the project is saved and that
        ' save result is returned. If no area has it, the function returns True without saving.
        For Each slave As Modbus.ModbusSlave In mLandadorApplication.Progetto.Slaves
            For Each area As MemoryArea In slave.MemoryAreas
                If area.SaveValues Then
                    Return fileSalva()
                End If
            Next
        Next

        Return True
    End Function

    Private Sub fileApri(ByVal f As String)
        ' The flag is cleared once the user has decided, so fileNuovo's own checkModificato does
        ' not ask a second time.
        If checkModificato() Then
            mLandadorApplication.Modificato = False
            Cursor.Current = Cursors.WaitCursor
            ' The project is emptied before loading so the tree and grids do not keep the old
            ' contents.
            fileNuovo()
            ' legge files
            If Not leggiFileConfigurazione(f) Then
                mLandadorApplication.Modificato = False
                fileNuovo()
            End If
            updateTV()
            Cursor.Current = Cursors.Default

        End If
    End Sub

    Private Function leggiFileConfigurazione(ByVal file As String) As Boolean
        Try
            With mLandadorApplication
                ' legge files
                .Progetto = Landador.Driver.Project.Restore(file)
                mNomeFile = file
                .VariableProjectName.Value = file
                .Modificato = False

                aggiornaFileRecenti(file)

                .Logger.WriteInfo(TestiCommon.ProjectLoad.FormatWith(file), True)
            End With
            Return True

        Catch ex As Exception
            ' Read errors are logged with WriteError, while write errors in fileSalva use
            ' WriteException.
            mLandadorApplication.Logger.WriteError(ex.ToString, True)
            showError(TestiCommon.ErrorReadFile)
            Return False
        End Try

    End Function

    Private Sub msEditProprietà_Click(ByVal sender As Object, ByVal e As EventArgs) Handles msEditProprietà.Click
        ' The command works on whichever control has focus. In the grid it opens the variable on
        ' the top row of the selection.
        If ActiveControl Is TV Then
            TV_Proprietà()
        ElseIf ActiveControl Is grdVariabili Then
            varPropertyFromRow(grdVariabili.Selection.TopRow)
        End If
    End Sub

    Private Sub msEditElimina_Click(ByVal sender As Object, ByVal e As EventArgs) Handles msEditElimina.Click
        Try
            If ActiveControl Is TV Then
                ' elimina nodo solo in progetto
                Dim nodo As TreeNode = TV.SelectedNode
                If nodo Is Nothing Then
                    Exit Sub
                End If

                ' Memory area nodes are removed as areas. Any other selected node is treated as a
                ' slave.
                If IsNodoMemoryArea(nodo) Then
                    eliminaMemoryArea(CType(nodo, NodoMemoryArea))
                    mLandadorApplication.Modificato = True
                Else
                    eliminaSlave(CType(nodo, NodoSlave))
                    mLandadorApplication.Modificato = True
                End If
                '' rimuove la variabile nella griglia

                AggiornaGrids(True)

            ElseIf ActiveControl Is grdVariabili Then

                ' recupera la selezione
                Dim rng As CellRange = grdVariabili.Selection
                If rng.IsValid Then
                    Dim i As Integer
                    ' Going from BottomRow up to TopRow means a removal can only affect rows
                    ' already handled. With rows 3 to 5 selected, the order is 5, 4, 3.
                    For i = rng.BottomRow To rng.TopRow Step -1
                        ' variabile relativa
                        Dim v As Variable = CType(grdVariabili.Rows(i).DataSource, Variable)
                        eliminaVariabile(v)
                    Next
                End If
                rng = Nothing
                AggiornaGrids(True)
                mLandadorApplication.Modificato = True

            End If

        Catch ex As Exception
            ' Exceptions are only logged, with no message box, and the modified flag may already
            ' have been set before the failure.
            mLandadorApplication.Logger.WriteException(ex.ToString, True)
        End Try
    End Sub

    Private Sub msEditCopia_Click(ByVal sender As Object, ByVal e As EventArgs) Handles msEditCopia.Click
        ' The clipboard is emptied first, so copying with nothing selected leaves it empty. When
        ' no tree node is selected, the Exit Sub also skips aggiornaMenuEdit.
        mAppunti.Clear()

        If ActiveControl Is TV Then
            Dim nodo As TreeNode = TV.SelectedNode
            If nodo Is Nothing Then
                Exit Sub
            End If
            If IsNodoMemoryArea(nodo) Then
                ' Deep clones keep the clipboard independent of later edits to the project.
                mAppunti.Add(CType(nodo, NodoMemoryArea).MemoryArea.DeepClone())
            Else
                mAppunti.Add(CType(nodo, NodoSlave).Slave.DeepClone())
            End If
        ElseIf ActiveControl Is grdVariabili Then
            ' recupera la selezione
            Dim rng As CellRange = grdVariabili.Selection
            If rng.IsValid Then
                Dim i As Integer
                For i = rng.TopRow To rng.BottomRow
                    ' variabile relativa
                    Dim v As Variable = CType(grdVariabili.Rows(i).DataSource, Variable)
                    mAppunti.Add(v.DeepClone)
                Next
            End If
            rng = Nothing
        End If

        aggiornaMenuEdit()

    End Sub

    Private Sub msEditTaglia_Click(ByVal sender As Object, ByVal e As EventArgs) Handles msEditTaglia.Click

        ' The check looks only at the grid selection, while the copy and delete handlers it
        ' triggers act on ActiveControl. Cut reuses those two handlers in that order, so the data
        ' is in the clipboard before it is deleted.
        If grdVariabili.Selection.IsValid Then
            msEditCopia.PerformClick()
            msEditElimina.PerformClick()
        End If

    End Sub

    Private Sub msEditIncolla_Click(ByVal sender As Object, ByVal e As EventArgs) Handles msEditIncolla.Click
        If mAppunti.Count = 0 Then
            Exit Sub
        End If

        If TV.SelectedNode Is Nothing Then
            Exit Sub
        End If

        If ActiveControl Is TV Then

            ' The type of the first clipboard item decides what is pasted.
            If mAppunti(0).GetType Is GetType(MemoryArea) Then
                Dim area As MemoryArea = CType(mAppunti(0), MemoryArea)
                Dim nodoSlave As NodoSlave

                If IsNodoMemoryArea(TV.SelectedNode) Then
                    nodoSlave = CType(TV.SelectedNode.Parent, NodoSlave)
                Else
                    nodoSlave = CType(TV.SelectedNode, NodoSlave)
                End If

                ' The clipboard item is cloned again, so the same content can be pasted several
                ' times. GetUniqueMemoryAreaName then gives each copy a name that does not clash
                ' within the slave.
                area = area.DeepClone()
                area.Name = mLandadorApplication.Progetto.GetUniqueMemoryAreaName(nodoSlave.Slave, area.Name)
                ' finalmente aggiunge il nodo
                AddMemoryArea(nodoSlave, area)

            End If

            If mAppunti(0).GetType Is GetType(Modbus.ModbusSlave) Then
                Dim slv As Modbus.ModbusSlave = CType(mAppunti(0), Modbus.ModbusSlave)
                slv = slv.DeepClone()
                ' The slave name is made unique across the project before the slave is added.
                slv.Name = mLandadorApplication.Progetto.GetUniqueSlaveName(slv.Name)
                ' finalmente aggiunge il nodo
                AddSlave(slv)
            End If

        ElseIf ActiveControl Is grdVariabili Then

            If mAppunti(0).GetType Is GetType(Variable) Then
                If Not IsNodoMemoryArea(TV.SelectedNode) Then
                    Exit Sub
                End If
                Dim n As NodoMemoryArea = CType(TV.SelectedNode(), NodoMemoryArea)
                ' Each variable is cloned and named against the area as it grows, so pasting the
                ' same variable twice still gives two different names. Every clipboard item is
                ' treated as a Variable here.
                For Each v As Variable In mAppunti
                    v = v.DeepClone()
                    v.Name = n.MemoryArea.GetUniqueVarName(v.Name)
                    n.MemoryArea.Variables.Add(v)
                Next

                bsVariable.ResetBindings(False)
            End If

        End If

        ' The flag is set whenever the clipboard and the tree selection are both non-empty, even
        ' if nothing matched and nothing was pasted.
        mLandadorApplication.Modificato = True
    End Sub


End Class

End Namespace
