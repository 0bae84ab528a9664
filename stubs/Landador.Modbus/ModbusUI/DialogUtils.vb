' Working replacement for the maker's Landador.ModbusUI library (layout of its dialogs), written from its callers.
Imports System.Drawing
Imports System.Windows.Forms

Namespace ModbusUI

    Friend Module DialogUtils

        Private Const X_CTL As Integer = 160, W_CTL As Integer = 200, RIGA As Integer = 30

        ''' <summary>The English text when the UI language is English, else the Italian one (the neutral language).</summary>
        Friend Function Txt(it As String, en As String) As String
            Return If(Threading.Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName = "en", en, it)
        End Function

        ''' <summary>
        ''' Lays out a fixed dialog: one labelled row per label/control pair of fields, a line for error
        ''' messages (returned), then the buttons OK (btnOK, the caller handles Click), Cancel and Help.
        ''' </summary>
        Friend Function BuildDialog(frm As Form, app As IModbusSlaveApplication, title As String, btnOK As Button, ParamArray fields() As Object) As Label
            frm.Text = title
            frm.FormBorderStyle = FormBorderStyle.FixedDialog
            frm.MaximizeBox = False
            frm.MinimizeBox = False
            frm.ShowInTaskbar = False
            frm.StartPosition = FormStartPosition.CenterParent
            If app.Icon IsNot Nothing Then frm.Icon = app.Icon
            Dim y As Integer = 12
            For i As Integer = 0 To fields.Length - 1 Step 2
                Dim c As Control = DirectCast(fields(i + 1), Control)
                frm.Controls.Add(New Label With {.Text = CStr(fields(i)), .Location = New Point(12, y + 3), .Size = New Size(X_CTL - 16, 20)})
                c.Location = New Point(X_CTL, y)
                c.Width = W_CTL
                frm.Controls.Add(c)
                y += RIGA
            Next
            Dim lblErrore As New Label With {.ForeColor = Color.Firebrick, .Location = New Point(12, y), .Size = New Size(X_CTL + W_CTL - 12, 32)}
            frm.Controls.Add(lblErrore)
            y += 38
            Dim btnAnnulla As New Button With {.Text = Txt("Annulla", "Cancel"), .DialogResult = DialogResult.Cancel}
            Dim btnAiuto As New Button With {.Text = Txt("Aiuto", "Help")}
            btnOK.Text = "OK"
            Dim x As Integer = X_CTL + W_CTL - 3 * 80 - 12
            For Each b As Button In {btnOK, btnAnnulla, btnAiuto}
                b.SetBounds(x, y, 75, 25)
                frm.Controls.Add(b)
                x += 86
            Next
            AddHandler btnAiuto.Click, Sub() app.HTMLHelp?.VisualizzaTopic(frm.Name, Nothing)
            frm.AcceptButton = btnOK
            frm.CancelButton = btnAnnulla
            frm.ClientSize = New Size(X_CTL + W_CTL + 12, y + 37)
            Return lblErrore
        End Function

    End Module

End Namespace
