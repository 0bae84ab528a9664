' Working replacement for the maker's Finestre library (About dialog), written from its callers.
Imports System.IO

Namespace Finestre

    ''' <summary>About dialog built in code: logo, product data, web/e-mail links and the licence terms RTF.</summary>
    Public Class frmAbout
        Inherits Form

        Public Property LogoImage As Image
        Public Property Web As String
        Public Property Email As String
        Public Property ApplicationName As String
        Public Property Version As String
        Public Property Company As String
        Public Property Copyright As String
        ''' <summary>True adds the "by Landador" line.</summary>
        Public Property ByLandador As Boolean = True
        ''' <summary>Path of an RTF file (licence terms) shown in the text box when it exists; a relative name is in the program folder.</summary>
        Public Property FileInfo As String

        Private ReadOnly mIt As Boolean = Threading.Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName = "it"
        Private ReadOnly pic As New PictureBox With {.Bounds = New Rectangle(12, 12, 96, 96), .SizeMode = PictureBoxSizeMode.Zoom}
        Private ReadOnly lblName As New Label With {.Bounds = New Rectangle(120, 12, 328, 22)}
        Private ReadOnly lblVersion As New Label With {.Bounds = New Rectangle(120, 36, 328, 18)}
        Private ReadOnly lblCompany As New Label With {.Bounds = New Rectangle(120, 56, 328, 18)}
        Private ReadOnly lblCopyright As New Label With {.Bounds = New Rectangle(120, 76, 328, 18)}
        Private ReadOnly lblBy As New Label With {.Bounds = New Rectangle(120, 96, 328, 18), .Text = "by Landador"}
        Private ReadOnly lnkWeb As New LinkLabel With {.Bounds = New Rectangle(120, 116, 328, 18)}
        Private ReadOnly lnkEmail As New LinkLabel With {.Bounds = New Rectangle(120, 136, 328, 18)}
        Private ReadOnly rtb As New RichTextBox With {.Bounds = New Rectangle(12, 160, 436, 130), .ReadOnly = True, .BackColor = SystemColors.Window}
        Private ReadOnly btnOK As New Button With {.Bounds = New Rectangle(373, 298, 75, 23), .Text = "OK", .DialogResult = DialogResult.OK}

        Public Sub New()
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False : MinimizeBox = False : ShowInTaskbar = False
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Size(460, 332)
            lblName.Font = New Font(Font.FontFamily, 11, FontStyle.Bold)
            For Each c As Control In {lblName, lblVersion, lblCompany, lblCopyright, lblBy, lnkWeb, lnkEmail}
                c.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            Next
            rtb.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            btnOK.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            AddHandler lnkWeb.LinkClicked, Sub() open(Web)
            AddHandler lnkEmail.LinkClicked, Sub() open("mailto:" & Email)
            Controls.AddRange({pic, lblName, lblVersion, lblCompany, lblCopyright, lblBy, lnkWeb, lnkEmail, rtb, btnOK})
            AcceptButton = btnOK
            CancelButton = btnOK
        End Sub

        Public Sub ShowAbout(owner As IWin32Window)
            ShowDialog(owner)
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            Text = If(mIt, "Informazioni su ", "About ") & ApplicationName
            pic.Image = LogoImage
            lblName.Text = ApplicationName
            lblVersion.Text = If(mIt, "Versione ", "Version ") & Version
            lblCompany.Text = Company
            lblCopyright.Text = Copyright
            lblBy.Visible = ByLandador
            lnkWeb.Text = Web
            lnkEmail.Text = Email
            Dim f As String = If(String.IsNullOrEmpty(FileInfo), Nothing, Path.Combine(Configurazione.App.Directory, FileInfo))
            If f IsNot Nothing AndAlso File.Exists(f) Then
                Try
                    rtb.LoadFile(f, RichTextBoxStreamType.RichText)
                Catch
                    rtb.Text = File.ReadAllText(f)
                End Try
            Else
                rtb.Visible = False
            End If
            ActiveControl = btnOK
            MyBase.OnLoad(e)
        End Sub

        Private Shared Sub open(target As String)
            Try
                Process.Start(target)
            Catch
            End Try
        End Sub
    End Class

End Namespace
