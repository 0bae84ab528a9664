' Working replacement for the maker's McLog library, written from its callers.
Namespace McLog

    ''' <summary>List of log entries (date/time, type, message); newest first when the Log's OrderInverted.</summary>
    Public Class LoggerControl
        Inherits UserControl
        Implements ILogControl

        Private ReadOnly lv As New Controlli.ListViewEx With {.View = View.Details, .FullRowSelect = True,
            .Dock = DockStyle.Fill, .HideSelection = False, .HeaderStyle = ColumnHeaderStyle.Nonclickable}
        Private ReadOnly chkAutoscroll As New CheckBox With {.Dock = DockStyle.Bottom, .Checked = True, .Visible = False, .Height = 22}

        Public Sub New()
            lv.Columns.Add("", 150)
            lv.Columns.Add("", 90)
            lv.Columns.Add("", 600)
            SetTexts()
            chkAutoscroll.Text = "Autoscroll"
            Controls.Add(lv)
            Controls.Add(chkAutoscroll)
        End Sub

        ''' <summary>Column captions in the current UI language; CultureManager calls it again on a language switch.</summary>
        Friend Sub SetTexts()
            Dim it As Boolean = Threading.Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName = "it"
            lv.Columns(0).Text = If(it, "Data/Ora", "Date/Time")
            lv.Columns(1).Text = If(it, "Tipo", "Type")
            lv.Columns(2).Text = If(it, "Messaggio", "Message")
        End Sub

        ''' <summary>Shows the "Autoscroll" check box (checked: the newest entry is kept in view).</summary>
        Public Property ShowAutoscroll As Boolean
            Get
                Return chkAutoscroll.Visible
            End Get
            Set(value As Boolean)
                chkAutoscroll.Visible = value
            End Set
        End Property

        Public Property Log As Log Implements ILogControl.Log

        Public Property ColumnsWidth As List(Of Integer) Implements ILogControl.ColumnsWidth
            Get
                Return (From c As ColumnHeader In lv.Columns Select c.Width).ToList
            End Get
            Set(value As List(Of Integer))
                If value Is Nothing Then Return
                For i As Integer = 0 To Math.Min(value.Count, lv.Columns.Count) - 1
                    If value(i) > 0 Then lv.Columns(i).Width = value(i)
                Next
            End Set
        End Property

        Public Property HeaderBackColor As Color Implements ILogControl.HeaderBackColor
            Get
                Return lv.HeaderBackColor
            End Get
            Set(value As Color)
                lv.HeaderBackColor = value
            End Set
        End Property

        Public Sub AddLog(time As DateTime, tipo As TipoLog, msg As String) Implements ILogControl.AddLog
            If IsDisposed Then Return
            If IsHandleCreated AndAlso InvokeRequired Then
                Try
                    BeginInvoke(New Action(Of DateTime, TipoLog, String)(AddressOf AddLog), time, tipo, msg)
                Catch
                End Try
                Return
            End If
            Dim lg As Log = Log
            Dim it As New ListViewItem({If(lg Is Nothing, time.ToString, lg.FormatTime(time)), Log.TipoText(tipo),
                                        If(msg, "").Replace(vbCrLf, " ").Replace(vbLf, " ")})
            Select Case tipo
                Case TipoLog.Errore, TipoLog.Eccezione : it.ForeColor = Color.Red
                Case TipoLog.Trace : it.ForeColor = Color.Gray
                Case TipoLog.Avviso : it.ForeColor = Color.DarkOrange
            End Select
            Dim inv As Boolean = lg IsNot Nothing AndAlso lg.OrderInverted
            Dim max As Integer = If(lg Is Nothing, 0, lg.Impostazioni.OpzioniLogVideo.Massimo)
            lv.BeginUpdate()
            If inv Then lv.Items.Insert(0, it) Else lv.Items.Add(it)
            While max > 0 AndAlso lv.Items.Count > max
                lv.Items.RemoveAt(If(inv, lv.Items.Count - 1, 0))
            End While
            lv.EndUpdate()
            If chkAutoscroll.Checked Then it.EnsureVisible()
        End Sub

    End Class

End Namespace
