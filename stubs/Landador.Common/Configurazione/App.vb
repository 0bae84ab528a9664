' Working replacement for the maker's Landador.Common library (application info), written from its callers.
Imports System.Reflection
Imports System.Runtime.InteropServices

Namespace Configurazione

    ''' <summary>
    ''' Facts about the running program, read from the entry assembly's attributes (title, description,
    ''' company, copyright, version, GUID). Folders end with the directory separator and are created if missing.
    ''' </summary>
    Public Module App

        Private ReadOnly mAssembly As System.Reflection.Assembly = FindEntryAssembly()

        Private Function FindEntryAssembly() As System.Reflection.Assembly
            Dim a As System.Reflection.Assembly = System.Reflection.Assembly.GetEntryAssembly()
            If a IsNot Nothing Then Return a
            ' mono-service runs the program's Main in a new AppDomain without an entry assembly.
            a = AppDomain.CurrentDomain.GetAssemblies().FirstOrDefault(
                Function(x) x.EntryPoint IsNot Nothing AndAlso Not x.GetName().Name.StartsWith("mono-service", StringComparison.OrdinalIgnoreCase))
            Return If(a, GetType(App).Assembly)
        End Function

        Private Function Attr(Of T As Attribute)() As T
            Return DirectCast(System.Attribute.GetCustomAttribute(mAssembly, GetType(T)), T)
        End Function

        Private ReadOnly Property Ver As Version
            Get
                Return mAssembly.GetName().Version
            End Get
        End Property

        Private Function Folder(special As Environment.SpecialFolder) As String
            Dim f As String = IO.Path.Combine(Environment.GetFolderPath(special), Azienda, Nome)
            IO.Directory.CreateDirectory(f)
            Return f.TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
        End Function

        ''' <summary>Program file name without extension (e.g. "ModbusSlaveUA").</summary>
        Public ReadOnly Property Assembly As String
            Get
                Return mAssembly.GetName().Name
            End Get
        End Property

        Public ReadOnly Property Azienda As String
            Get
                Return If(Attr(Of AssemblyCompanyAttribute)()?.Company, String.Empty)
            End Get
        End Property

        Public ReadOnly Property Copyright As String
            Get
                Return If(Attr(Of AssemblyCopyrightAttribute)()?.Copyright, String.Empty)
            End Get
        End Property

        ''' <summary>Product name: the assembly title, else the assembly name.</summary>
        Public ReadOnly Property Nome As String
            Get
                Dim t As String = Attr(Of AssemblyTitleAttribute)()?.Title
                Return If(String.IsNullOrEmpty(t), Assembly, t)
            End Get
        End Property

        ''' <summary>Product description (caption, tray text): the assembly description, else the title.</summary>
        Public ReadOnly Property Descrizione As String
            Get
                Dim d As String = Attr(Of AssemblyDescriptionAttribute)()?.Description
                Return If(String.IsNullOrEmpty(d), Nome, d)
            End Get
        End Property

        ''' <summary>The assembly GuidAttribute value as written there.</summary>
        Public ReadOnly Property GUID As String
            Get
                Return If(Attr(Of GuidAttribute)()?.Value, String.Empty)
            End Get
        End Property

        ''' <summary>Full path of the program file.</summary>
        Public ReadOnly Property Path As String
            Get
                Return mAssembly.Location
            End Get
        End Property

        ''' <summary>Program folder, with trailing separator.</summary>
        Public ReadOnly Property Directory As String
            Get
                Return IO.Path.GetDirectoryName(mAssembly.Location).TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
            End Get
        End Property

        ''' <summary>Per-user settings folder: ApplicationData/company/product/.</summary>
        Public ReadOnly Property CartellaImpostazioni As String
            Get
                Return Folder(Environment.SpecialFolder.ApplicationData)
            End Get
        End Property

        ''' <summary>Machine-wide settings folder: CommonApplicationData/company/product/ (per-user folder if that cannot be created).</summary>
        Public ReadOnly Property CartellaImpostazioniGlobali As String
            Get
                Try
                    Return Folder(Environment.SpecialFolder.CommonApplicationData)
                Catch ex As UnauthorizedAccessException
                    Return CartellaImpostazioni
                End Try
            End Get
        End Property

        Public ReadOnly Property FileImpostazioni As String
            Get
                Return CartellaImpostazioni & Assembly & ".ini"
            End Get
        End Property

        Public ReadOnly Property FileLog As String
            Get
                Return CartellaImpostazioni & Assembly & ".log"
            End Get
        End Property

        ''' <summary>Licence file, in the machine-wide folder so the service reads it too.</summary>
        Public ReadOnly Property FileLicenza As String
            Get
                Return CartellaImpostazioniGlobali & Assembly & ".lic"
            End Get
        End Property

        Public ReadOnly Property VersioneMaggiore As Integer
            Get
                Return Ver.Major
            End Get
        End Property

        Public ReadOnly Property VersioneMinore As Integer
            Get
                Return Ver.Minor
            End Get
        End Property

        ''' <summary>Major.Minor.Build, e.g. "2.19.2026".</summary>
        Public ReadOnly Property Versione As String
            Get
                Return Ver.ToString(3)
            End Get
        End Property

        ''' <summary>Major.Minor.Build.Revision, e.g. "2.19.2026.925".</summary>
        Public ReadOnly Property VersioneConRevisione As String
            Get
                Return Ver.ToString(4)
            End Get
        End Property

        ''' <summary>Short version, e.g. "2.19".</summary>
        Public ReadOnly Property VersioneFormattata As String
            Get
                Return Ver.Major & "." & Ver.Minor.ToString("00")
            End Get
        End Property

        ''' <summary>Full version, e.g. "2.19.2026.0925".</summary>
        Public ReadOnly Property FullVersionFormatted As String
            Get
                Return VersioneFormattata & "." & Ver.Build & "." & Math.Max(Ver.Revision, 0).ToString("0000")
            End Get
        End Property

    End Module

End Namespace
