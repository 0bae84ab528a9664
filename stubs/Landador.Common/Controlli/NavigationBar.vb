' Working replacement for the maker's Controlli library, written from its callers.
Namespace Controlli

    ''' <summary>
    ''' Dialog button bar: record navigation (first, previous, next, last) on the left; OK, Cancel,
    ''' Apply, Help on the right. Cancel closes the form with DialogResult.Cancel; the others raise
    ''' events. A navigation click calls PerformScroll when it is set, else raises its event.
    ''' </summary>
    Public Class NavigationBar
        Inherits UserControl

        Public Enum PerformScrollType
            First
            Previous
            [Next]
            Last
        End Enum

        Public Delegate Sub PerformScrollDelegate(type As PerformScrollType)

        Public btnFirst, btnPrevious, btnNext, btnLast, btnOK, btnCancel, btnApply, btnHelp As Button

        Public Property PerformScroll As PerformScrollDelegate

        Public Event ButtonOkClick As EventHandler
        Public Event ButtonApplyClick As EventHandler
        Public Event ButtonHelpClick As EventHandler
        Public Event ButtonFirstClick As EventHandler
        Public Event ButtonPreviousClick As EventHandler
        Public Event ButtonNextClick As EventHandler
        Public Event ButtonLastClick As EventHandler

        Private mNavVisible As Boolean = True

        Public Sub New()
            Dim it As Boolean = Threading.Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName = "it"
            SuspendLayout()
            btnFirst = newButton("|<", 30, Sub() nav(PerformScrollType.First))
            btnPrevious = newButton("<", 30, Sub() nav(PerformScrollType.Previous))
            btnNext = newButton(">", 30, Sub() nav(PerformScrollType.Next))
            btnLast = newButton(">|", 30, Sub() nav(PerformScrollType.Last))
            btnOK = newButton("OK", 75, Sub() RaiseEvent ButtonOkClick(Me, EventArgs.Empty))
            btnCancel = newButton(If(it, "Annulla", "Cancel"), 75, AddressOf cancel)
            btnCancel.DialogResult = DialogResult.Cancel
            btnApply = newButton(If(it, "Applica", "Apply"), 75, Sub() RaiseEvent ButtonApplyClick(Me, EventArgs.Empty))
            btnApply.Enabled = False
            btnHelp = newButton(If(it, "Aiuto", "Help"), 75, Sub() RaiseEvent ButtonHelpClick(Me, EventArgs.Empty))
            Size = New Size(420, 32)
            ResumeLayout()
        End Sub

        Private Function newButton(text As String, width As Integer, click As Action) As Button
            Dim b As New Button With {.Text = text, .Size = New Size(width, 23), .UseVisualStyleBackColor = True}
            AddHandler b.Click, Sub() click()
            Controls.Add(b)
            Return b
        End Function

        ''' <summary>False hides the four navigation buttons.</summary>
        Public Property NavigationBarVisible As Boolean
            Get
                Return mNavVisible
            End Get
            Set(value As Boolean)
                mNavVisible = value
                For Each b As Button In {btnFirst, btnPrevious, btnNext, btnLast}
                    b.Visible = value
                Next
            End Set
        End Property

        ''' <summary>Enables the buttons for record index of count, valid input and pending changes.</summary>
        Public Sub UpdateNavButtons(index As Integer, count As Integer, isOK As Boolean, modified As Boolean)
            btnFirst.Enabled = isOK AndAlso index > 0
            btnPrevious.Enabled = btnFirst.Enabled
            btnNext.Enabled = isOK AndAlso index >= 0 AndAlso index < count - 1
            btnLast.Enabled = btnNext.Enabled
            btnOK.Enabled = isOK
            btnApply.Enabled = isOK AndAlso modified
        End Sub

        Private Sub nav(t As PerformScrollType)
            If PerformScroll IsNot Nothing Then
                PerformScroll.Invoke(t)
                Return
            End If
            Select Case t
                Case PerformScrollType.First : RaiseEvent ButtonFirstClick(Me, EventArgs.Empty)
                Case PerformScrollType.Previous : RaiseEvent ButtonPreviousClick(Me, EventArgs.Empty)
                Case PerformScrollType.Next : RaiseEvent ButtonNextClick(Me, EventArgs.Empty)
                Case PerformScrollType.Last : RaiseEvent ButtonLastClick(Me, EventArgs.Empty)
            End Select
        End Sub

        Private Sub cancel()
            Dim f As Form = FindForm()
            If f IsNot Nothing AndAlso Not f.Modal Then f.Close()
        End Sub

        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            MyBase.OnLayout(e)
            If btnHelp Is Nothing Then Return
            Dim y As Integer = Math.Max(0, (ClientSize.Height - 23) \ 2)
            Dim x As Integer = 3
            For Each b As Button In {btnFirst, btnPrevious, btnNext, btnLast}
                b.Location = New Point(x, y)
                x += b.Width + 2
            Next
            x = ClientSize.Width - 3
            For Each b As Button In {btnHelp, btnApply, btnCancel, btnOK}
                x -= b.Width
                b.Location = New Point(x, y)
                x -= 4
            Next
        End Sub
    End Class

End Namespace
