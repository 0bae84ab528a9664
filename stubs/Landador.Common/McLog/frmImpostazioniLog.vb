' Working replacement for the maker's McLog library, written from its callers.
Namespace McLog

    ''' <summary>Log settings dialog (built in code) behind Log.ShowSettingForm.</summary>
    Friend Class frmImpostazioniLog
        Inherits Form

        Private ReadOnly mOpz As OpzioniLog()
        Private ReadOnly mChk(1)() As CheckBox
        Private ReadOnly mNum(1) As NumericUpDown

        ''' <param name="flags">file group, display group, information, errors, exceptions, trace: enabled</param>
        Friend Sub New(imp As ImpostazioniLog, name As String, help As Configurazione.HTMLHelp, helpPrefix As String, flags As Boolean())
            Dim it As Boolean = Threading.Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName = "it"
            mOpz = {imp.OpzioniLogFile, imp.OpzioniLogVideo}
            Text = If(it, "Opzioni log", "Log options") & If(String.IsNullOrEmpty(name), "", " - " & name)
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False : MinimizeBox = False : ShowInTaskbar = False
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Size(430, 240)
            Dim titoli = If(it, {"File di log", "Visualizzazione"}, {"Log file", "Display"})
            Dim massimi = If(it, {"Dimensione massima (KB)", "Righe massime"}, {"Maximum size (KB)", "Maximum rows"})
            Dim voci = If(it, {"Abilitato", "Informazioni", "Errori", "Eccezioni", "Trace"}, {"Enabled", "Information", "Errors", "Exceptions", "Trace"})
            For g As Integer = 0 To 1
                Dim o As OpzioniLog = mOpz(g)
                Dim gb As New GroupBox With {.Text = titoli(g), .Bounds = New Rectangle(10 + g * 210, 8, 200, 190), .Enabled = flags(g)}
                Dim valori = {o.Abilitato, o.Informazioni, o.Errori, o.Eccezioni, o.Trace}
                mChk(g) = New CheckBox(4) {}
                For i As Integer = 0 To 4
                    mChk(g)(i) = New CheckBox With {.Text = voci(i), .Checked = valori(i), .Bounds = New Rectangle(12, 20 + i * 24, 180, 22),
                                                    .Enabled = i = 0 OrElse flags(i + 1)}
                    gb.Controls.Add(mChk(g)(i))
                Next
                gb.Controls.Add(New Label With {.Text = massimi(g), .Bounds = New Rectangle(12, 142, 180, 16)})
                mNum(g) = New NumericUpDown With {.Maximum = 1000000, .Value = Math.Max(0, o.Massimo), .Bounds = New Rectangle(12, 160, 100, 22)}
                gb.Controls.Add(mNum(g))
                Controls.Add(gb)
            Next
            Dim ok As New Button With {.Text = "OK", .Bounds = New Rectangle(180, 207, 75, 23)}
            Dim annulla As New Button With {.Text = If(it, "Annulla", "Cancel"), .DialogResult = DialogResult.Cancel, .Bounds = New Rectangle(262, 207, 75, 23)}
            Dim aiuto As New Button With {.Text = If(it, "Aiuto", "Help"), .Bounds = New Rectangle(344, 207, 75, 23), .Visible = help IsNot Nothing}
            AddHandler ok.Click, Sub() applica()
            AddHandler aiuto.Click, Sub() help.VisualizzaTopic(helpPrefix & "OpzioniLog.htm", Nothing)
            Controls.AddRange({ok, annulla, aiuto})
            AcceptButton = ok
            CancelButton = annulla
        End Sub

        Private Sub applica()
            For g As Integer = 0 To 1
                With mOpz(g)
                    .Abilitato = mChk(g)(0).Checked
                    .Informazioni = mChk(g)(1).Checked
                    .Errori = mChk(g)(2).Checked
                    .Eccezioni = mChk(g)(3).Checked
                    .Trace = mChk(g)(4).Checked
                    .Massimo = CInt(mNum(g).Value)
                End With
            Next
            DialogResult = DialogResult.OK
        End Sub

    End Class

End Namespace
