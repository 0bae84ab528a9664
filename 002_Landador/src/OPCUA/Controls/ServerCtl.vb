' Shows a live view of a running OPC UA server: its distinct endpoint URLs, which can be copied to
' the clipboard, and two grids that list the current sessions and subscriptions. Initialize must
' be called first. It stores the server, binds the grids to in-memory lists and hooks the server's
' session and subscription manager events. Those events can arrive on server threads, so each
' handler moves its work onto the UI thread before it touches the lists. After each change the
' handler tells the binding source to refresh its grid.
Imports System.Security.Cryptography.X509Certificates

Imports C1.Win.C1FlexGrid
Imports Landador.Controlli.Utili
Imports Landador.OPCUA
Imports Landador.OPCUA.Server
Imports Landador.Risorse
Imports Opc.Ua
Imports Opc.Ua.Server

Namespace OPCUA.Controls
Public Class ServerCtl
    Private mServer As StandardServer
    Private mConfiguration As ApplicationConfiguration
    Private WithEvents mSessionManager As ISessionManager
    Private WithEvents mSubscriptionManager As ISubscriptionManager
    Private mSessionRows As New List(Of SessionRow)
    Private mSubscriptionList As New List(Of Opc.Ua.Server.Subscription)

    Public Overrides Property BackColor As Color
        Get
            Return MyBase.BackColor
        End Get
            Set(value As Color)
                MyBase.BackColor = value
                Landador.Controlli.Drawing.Colors.DarkColor(value, 15)
                grdSession.Styles.EmptyArea.BackColor = SystemColors.Window
                grdSubscription.Styles.EmptyArea.BackColor = SystemColors.Window
            End Set
    End Property
    ''' <summary>
    ''' When the colour differs from the system Control colour, the empty grid areas take the
    ''' control's colour so the grids blend into the control.
    ''' </summary>
    Protected Overrides Sub OnBackColorChanged(e As EventArgs)
        MyBase.OnBackColorChanged(e)
        If BackColor <> SystemColors.Control Then
            grdSession.Styles.EmptyArea.BackColor = BackColor
            grdSubscription.Styles.EmptyArea.BackColor = BackColor
        End If
    End Sub

    ''' <summary>
    ''' Assigning the WithEvents manager fields is what attaches the Handles clauses below, so no
    ''' event reaches this control before this call.
    ''' </summary>
    Public Sub Initialize(server As Opc.Ua.Server.StandardServer, configuration As ApplicationConfiguration)
        mServer = server
        mSessionManager = mServer.CurrentInstance.SessionManager
        mSubscriptionManager = mServer.CurrentInstance.SubscriptionManager
        mConfiguration = configuration
        cmbUrl.Items.Clear()
        ' Several endpoints can share one URL with different security settings, and
        ' FindStringExact returns -1 only for a URL not yet listed, so each URL appears once.
        For Each endpoint As Opc.Ua.EndpointDescription In mServer.GetEndpoints
            If cmbUrl.FindStringExact(endpoint.EndpointUrl) = -1 Then
                cmbUrl.Items.Add(endpoint.EndpointUrl)
            End If
        Next
        If cmbUrl.Items.Count > 0 Then
            cmbUrl.SelectedIndex = 0
        End If
        bsSessionRow.DataSource = mSessionRows
        bsSubscription.DataSource = mSubscriptionList
        updateSession()
        ' The subscription list is filled after it is bound, so ResetBindings is needed to make
        ' the grid show the items.
        For Each Sottoscrizione In mServer.CurrentInstance.SubscriptionManager.GetSubscriptions
            mSubscriptionList.Add(Sottoscrizione)
        Next
        bsSubscription.ResetBindings(false)
    End Sub
    Private Sub btnToClipboard_Click(sender As Object, e As EventArgs) Handles btnToClipboard.Click
        Clipboard.SetDataObject(cmbUrl.Text)
    End Sub

    ''' <summary>
    ''' BeginInvoke queues the refresh on the UI thread without blocking the server thread that
    ''' raised the event.
    ''' </summary>
    Private Sub mSessionManager_Events(session As ISession, reason As SessionEventReason) Handles mSessionManager.SessionActivated, mSessionManager.SessionClosing
        If Me.InvokeRequired Then
            Dim u As New updateSessionHandler(AddressOf updateSession)
            Me.BeginInvoke(u, Nothing)
        Else
            updateSession()
        End If
    End Sub
   
    ''' <summary>
    ''' The session list is rebuilt in full from the manager's current sessions rather than updated
    ''' one item at a time, so activations and closings need no separate handling.
    ''' </summary>
    Private Sub updateSession()
        With mSessionRows
            .Clear()
            For Each sessione As Opc.Ua.Server.Session In mSessionManager.GetSessions()
                .Add(New SessionRow(mServer, sessione))
            Next
        End With
        bsSessionRow.ResetBindings(false)
    End Sub
    ''' <summary>
    ''' When called off the UI thread, the method posts itself back to the UI thread with the same
    ''' arguments, so the add or remove runs only on the UI thread.
    ''' </summary>
    Private Sub mSubscriptionManager_Events(subscription As ISubscription, deleted As Boolean) Handles mSubscriptionManager.SubscriptionDeleted, mSubscriptionManager.SubscriptionCreated
        If Me.InvokeRequired Then
            Dim u As New SubscriptionManagerEvent(AddressOf mSubscriptionManager_Events)
            Me.BeginInvoke(u, {subscription, deleted})
        Else
            Dim Sottoscrizione As Opc.Ua.Server.Subscription
            ' The interface is narrowed to the server's Subscription class, which is the element
            ' type of the bound list.
            Sottoscrizione = subscription
            If deleted Then
                mSubscriptionList.Remove(Sottoscrizione)
            Else
                mSubscriptionList.Add(Sottoscrizione)
            End If
            bsSubscription.ResetBindings(false)
        End If
    End Sub
    ' Fix Caption columns
    Private Sub grd_Paint(sender As Object, e As PaintEventArgs) Handles grdSession.Paint
        ' Static keeps the flag between calls, so the captions and height change run on the first
        ' paint only, after binding has created the columns.
        Static doSetCaption As Boolean = True
        If doSetCaption Then
            setGridCaptionName()

            'Fix a bug che a volte non fa visualizzare nulla nel primo dato della griglia
            Dim H As Integer = CInt(grdSession.Rows(0).HeightDisplay * 1.2)
            ' For example, a height of 20 becomes CInt(24.0) = 24, and the subscription grid gets
            ' the same height.
            grdSession.Rows(0).HeightDisplay = H
            grdSubscription.Rows(0).HeightDisplay = H

            doSetCaption = False
        End If
    End Sub
    ' Assegna i Caption alle colonne
    Private Sub setGridCaptionName()
        ' Columns are found by the names of the bound properties, so renaming a property in
        ' SessionRow breaks this lookup.
        With grdSession
            .Cols("ID").Caption = TestiOpcUa.IdSessione
            .Cols("Name").Caption = TestiComuni.Nome
            .Cols("User").Caption = TestiComuni.Utente
            .Cols("LastContactTimeToString").Caption = TestiOpcUa.UltimoContatto
            .Cols("AppName").Caption = TestiOpcUa.NomeApplicazione
        End With

        With grdSubscription
            .Cols("Id").Caption = TestiOpcUa.IsSottoscrizione
            .Cols("Session.Name").Caption = TestiOpcUa.Sessione
            .Cols("PublishingInterval").Caption = TestiOpcUa.PublishingInterval
            .Cols("MonitoredItemCount").Caption = TestiOpcUa.MonitoredItemCount
            .Cols("NextSequenceNumber").Caption = TestiOpcUa.NextSequenceNumber
        End With

    End Sub

    Private Sub grdSubscription_GetUnboundValue(sender As Object, e As UnboundValueEventArgs) Handles grdSubscription.GetUnboundValue
        With grdSubscription
            ' Columns 2 and 5 are filled here because their values come from nested diagnostics
            ' objects; all other columns come straight from the binding.
            If e.Col = 2 OrElse e.Col = 5 Then
                Dim Row = CType(.Rows(e.Row).DataSource, Opc.Ua.Server.Subscription)
                If e.Col = 2 Then
                    e.Value = Row.Session.SessionDiagnostics.SessionName
                Else
                    e.Value = Row.Diagnostics.NextSequenceNumber
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' These delegate signatures match the handler methods, so BeginInvoke can call them on the UI
    ''' thread.
    ''' </summary>
    Private Delegate Sub updateSessionHandler()
    Private Delegate Sub SubscriptionManagerEvent(subscription As Opc.Ua.Server.Subscription, deleted As Boolean)

End Class
End Namespace
