' Working replacement for the maker's McLog library, written from its callers.
Imports System.IO
Imports System.Text

Namespace McLog

    ''' <summary>
    ''' A named log. Each entry goes (filtered by Impostazioni) to the file, one line
    ''' "timestamp TAB type TAB message", appended and closed at once; and to the control, to
    ''' SendLogDelegate and, with the echo flag, to the console.
    ''' </summary>
    Public Class Log
        Implements IDisposable

        Private ReadOnly mName As String
        Private ReadOnly mFile As String
        Private ReadOnly mEcho As Boolean
        Private mCtl As ILogControl
        Private mImp As New ImpostazioniLog
        Private ReadOnly mLock As New Object

        Public Sub New(name As String, file As String)
            Me.New(name, file, Nothing, False)
        End Sub

        Public Sub New(name As String, file As String, ctl As ILogControl)
            Me.New(name, file, ctl, False)
        End Sub

        Public Sub New(name As String, ctl As ILogControl)
            Me.New(name, Nothing, ctl, False)
        End Sub

        ''' <param name="echo">True: the shown entries are also written to the console.</param>
        Public Sub New(name As String, file As String, echo As Boolean)
            Me.New(name, file, Nothing, echo)
        End Sub

        Public Sub New(name As String, echo As Boolean)
            Me.New(name, Nothing, Nothing, echo)
        End Sub

        Private Sub New(name As String, file As String, ctl As ILogControl, echo As Boolean)
            mName = name
            mFile = file
            mEcho = echo
            mCtl = ctl
            If ctl IsNot Nothing Then ctl.Log = Me
        End Sub

        ''' <summary>Live settings; assigning Nothing restores the defaults.</summary>
        Public Property Impostazioni As ImpostazioniLog
            Get
                Return mImp
            End Get
            Set(value As ImpostazioniLog)
                mImp = If(value, New ImpostazioniLog)
                If mImp.OpzioniLogFile Is Nothing Then mImp.OpzioniLogFile = New OpzioniLog
                If mImp.OpzioniLogVideo Is Nothing Then mImp.OpzioniLogVideo = New OpzioniLog With {.Massimo = 1000}
            End Set
        End Property

        ''' <summary>True: the control shows the newest entry first.</summary>
        Public Property OrderInverted As Boolean
        Public Property DateTimeFormat As String = "dd/MM/yyyy HH:mm:ss.fff"
        Public Property SendLogDelegate As SendLogCallback

        Public ReadOnly Property LogControl As ILogControl
            Get
                Return mCtl
            End Get
        End Property

        Public Sub WriteInfo(msg As String, show As Boolean)
            Write(msg, TipoLog.Informazioni, show)
        End Sub

        Public Sub WriteError(msg As String, show As Boolean)
            Write(msg, TipoLog.Errore, show)
        End Sub

        Public Sub WriteException(msg As String, show As Boolean)
            Write(msg, TipoLog.Eccezione, show)
        End Sub

        Public Sub WriteTrace(msg As String, show As Boolean)
            Write(msg, TipoLog.Trace, show)
        End Sub

        ''' <param name="show">True: the entry is also shown (control, SendLogDelegate, console); False: file only.</param>
        Public Sub Write(msg As String, tipo As TipoLog, show As Boolean)
            Dim t As DateTime = Now
            Dim imp As ImpostazioniLog = mImp
            If Not String.IsNullOrEmpty(mFile) AndAlso imp.OpzioniLogFile.Accetta(tipo) Then
                writeFile(FormatTime(t) & vbTab & TipoText(tipo) & vbTab & msg, imp.OpzioniLogFile.Massimo)
            End If
            If show AndAlso imp.OpzioniLogVideo.Accetta(tipo) Then
                Dim ctl As ILogControl = mCtl
                If ctl IsNot Nothing Then ctl.AddLog(t, tipo, msg)
                Dim d As SendLogCallback = SendLogDelegate
                If d IsNot Nothing Then
                    Try
                        d(msg, tipo)
                    Catch
                    End Try
                End If
                If mEcho Then Console.WriteLine(FormatTime(t) & " " & mName & " " & TipoText(tipo) & ": " & msg)
            End If
        End Sub

        ''' <summary>Entries are written to the file as they come; this only waits for a write in progress.</summary>
        Public Sub Flush()
            SyncLock mLock
            End SyncLock
        End Sub

        Private Sub writeFile(line As String, maxKB As Integer)
            SyncLock mLock
                Try
                    Dim dir As String = Path.GetDirectoryName(Path.GetFullPath(mFile))
                    If Not Directory.Exists(dir) Then Directory.CreateDirectory(dir)
                    If maxKB > 0 AndAlso File.Exists(mFile) AndAlso New FileInfo(mFile).Length > maxKB * 1024L Then
                        File.Copy(mFile, mFile & ".old", True)
                        File.Delete(mFile)
                    End If
                    Using fs As New FileStream(mFile, FileMode.Append, FileAccess.Write, FileShare.ReadWrite Or FileShare.Delete),
                          sw As New StreamWriter(fs, Encoding.UTF8)
                        sw.WriteLine(line)
                    End Using
                Catch
                    ' A log that cannot be written must not stop the program.
                End Try
            End SyncLock
        End Sub

        Friend Function FormatTime(t As DateTime) As String
            Try
                Return t.ToString(DateTimeFormat)
            Catch
                Return t.ToString("dd/MM/yyyy HH:mm:ss.fff")
            End Try
        End Function

        Friend Shared Function TipoText(tipo As TipoLog) As String
            Dim it As Boolean = Threading.Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName = "it"
            Dim n As String() = If(it, {"Informazioni", "Errore", "Eccezione", "Trace", "Avviso"},
                                       {"Information", "Error", "Exception", "Trace", "Warning"})
            Return If(tipo >= 0 AndAlso tipo < n.Length, n(tipo), tipo.ToString)
        End Function

        ''' <summary>Modal dialog editing Impostazioni; OK writes the values into it and returns OK.</summary>
        ''' <param name="b1">file options enabled</param><param name="b2">display options enabled</param>
        ''' <param name="b3">information</param><param name="b4">errors</param><param name="b5">exceptions</param><param name="b6">trace</param>
        Public Function ShowSettingForm(owner As IWin32Window, help As Configurazione.HTMLHelp, b1 As Boolean, b2 As Boolean,
                                        b3 As Boolean, b4 As Boolean, b5 As Boolean, b6 As Boolean) As DialogResult
            Return ShowSettingForm(owner, help, b1, b2, b3, b4, b5, b6, String.Empty)
        End Function

        Public Function ShowSettingForm(owner As IWin32Window, help As Configurazione.HTMLHelp, b1 As Boolean, b2 As Boolean,
                                        b3 As Boolean, b4 As Boolean, b5 As Boolean, b6 As Boolean, helpPrefix As String) As DialogResult
            Using f As New frmImpostazioniLog(mImp, mName, help, helpPrefix, {b1, b2, b3, b4, b5, b6})
                Return f.ShowDialog(owner)
            End Using
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            SendLogDelegate = Nothing
            mCtl = Nothing
        End Sub

    End Class

End Namespace
