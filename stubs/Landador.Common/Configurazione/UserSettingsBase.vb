' Working replacement for the maker's Landador.Common library (settings files), written from its callers.
Imports System.IO
Imports System.Reflection
Imports System.Runtime.Serialization
Imports System.Xml
Imports System.Xml.Serialization

Namespace Configurazione

    ''' <summary>
    ''' Base of every settings/project file: the public read/write members of the runtime type are
    ''' written with XmlSerializer (element names = member names). Members XmlSerializer cannot write
    ''' (dictionaries, interfaces, delegates, types without a parameterless constructor) are skipped.
    ''' The bound file and BackupFile are not data, neither in XML nor over WCF.
    ''' </summary>
    Public MustInherit Class UserSettingsBase

        Private mFile As String = String.Empty
        Private mBackupFile As Boolean = True

        Private Shared ReadOnly mSerializers As New Dictionary(Of Type, XmlSerializer)

        Public Sub New()
        End Sub

        Public Sub New(file As String)
            mFile = file
        End Sub

        Public Sub New(backupFile As Boolean)
            mBackupFile = backupFile
        End Sub

        Public Sub New(file As String, backupFile As Boolean)
            mFile = file
            mBackupFile = backupFile
        End Sub

        ''' <summary>True: Save keeps the previous file as "file.bak".</summary>
        <XmlIgnore, IgnoreDataMember>
        Public Property BackupFile As Boolean
            Get
                Return mBackupFile
            End Get
            Set(value As Boolean)
                mBackupFile = value
            End Set
        End Property

        ''' <summary>Reads the file; throws if it is missing or not valid. The file is bound for Save().</summary>
        Public Shared Function Restore(Of T As {UserSettingsBase, New})(file As String) As T
            If String.IsNullOrEmpty(file) Then Throw New ArgumentException("No settings file given.", NameOf(file))
            Dim result As T
            Using fs As New FileStream(file, FileMode.Open, FileAccess.Read, FileShare.Read)
                result = DirectCast(GetSerializer(GetType(T)).Deserialize(fs), T)
            End Using
            If result Is Nothing Then Throw New InvalidDataException("Empty settings file: " & file)
            result.mFile = file
            Return result
        End Function

        ''' <summary>Reads the application's default settings file (App.FileImpostazioni).</summary>
        Public Shared Function Restore(Of T As {UserSettingsBase, New})() As T
            Return Restore(Of T)(App.FileImpostazioni)
        End Function

        Public Sub Save()
            If String.IsNullOrEmpty(mFile) Then Throw New InvalidOperationException("No settings file bound.")
            Save(mFile)
        End Sub

        ''' <summary>Writes to file (creating its folder) and binds it for later Save().</summary>
        Public Sub Save(file As String)
            If String.IsNullOrEmpty(file) Then Throw New ArgumentException("No settings file given.", NameOf(file))
            ' Serialize first, so a failure leaves the old file intact.
            Dim data As Byte()
            Using ms As New MemoryStream()
                Using w As XmlWriter = XmlWriter.Create(ms, New XmlWriterSettings With {.Indent = True})
                    GetSerializer(Me.GetType()).Serialize(w, Me)
                End Using
                data = ms.ToArray()
            End Using
            Dim dir As String = IO.Path.GetDirectoryName(IO.Path.GetFullPath(file))
            If Not IO.Directory.Exists(dir) Then IO.Directory.CreateDirectory(dir)
            If mBackupFile AndAlso IO.File.Exists(file) Then IO.File.Copy(file, file & ".bak", True)
            IO.File.WriteAllBytes(file, data)
            mFile = file
        End Sub

        Private Shared Function GetSerializer(t As Type) As XmlSerializer
            SyncLock mSerializers
                Dim s As XmlSerializer = Nothing
                If Not mSerializers.TryGetValue(t, s) Then
                    Dim ov As New XmlAttributeOverrides()
                    IgnoreUnwritable(t, ov, New HashSet(Of Type), New HashSet(Of String))
                    s = New XmlSerializer(t, ov)
                    mSerializers(t) = s
                End If
                Return s
            End SyncLock
        End Function

        ''' <summary>Walks the types reachable through serialized members and marks the unwritable members XmlIgnore.</summary>
        Private Shared Sub IgnoreUnwritable(t As Type, ov As XmlAttributeOverrides, seen As HashSet(Of Type), done As HashSet(Of String))
            If t Is Nothing OrElse t.IsPrimitive OrElse t.IsEnum OrElse t Is GetType(String) OrElse Not seen.Add(t) Then Return
            If t.IsArray Then IgnoreUnwritable(t.GetElementType(), ov, seen, done) : Return
            If t.IsGenericType Then
                For Each a As Type In t.GetGenericArguments() : IgnoreUnwritable(a, ov, seen, done) : Next
            End If
            If t.BaseType IsNot Nothing AndAlso t.BaseType.IsGenericType Then IgnoreUnwritable(t.BaseType, ov, seen, done)
            If t.Namespace IsNot Nothing AndAlso t.Namespace.StartsWith("System") Then Return
            For Each m As MemberInfo In t.GetMembers(BindingFlags.Public Or BindingFlags.Instance)
                Dim mt As Type
                If TypeOf m Is FieldInfo Then
                    Dim f As FieldInfo = DirectCast(m, FieldInfo)
                    If f.IsInitOnly Then Continue For
                    mt = f.FieldType
                ElseIf TypeOf m Is PropertyInfo Then
                    Dim p As PropertyInfo = DirectCast(m, PropertyInfo)
                    If Not p.CanRead Then Continue For
                    If p.GetIndexParameters().Length > 0 Then IgnoreUnwritable(p.PropertyType, ov, seen, done) : Continue For
                    mt = p.PropertyType
                    If Not p.CanWrite AndAlso Not GetType(Collections.IEnumerable).IsAssignableFrom(mt) Then Continue For
                Else
                    Continue For
                End If
                If m.IsDefined(GetType(XmlIgnoreAttribute), True) Then Continue For
                If Unwritable(mt) Then
                    For Each owner As Type In {t, m.DeclaringType}
                        If done.Add(owner.AssemblyQualifiedName & "|" & m.Name) Then ov.Add(owner, m.Name, New XmlAttributes With {.XmlIgnore = True})
                    Next
                Else
                    IgnoreUnwritable(mt, ov, seen, done)
                End If
            Next
        End Sub

        Private Shared Function Unwritable(t As Type) As Boolean
            If t.IsInterface OrElse GetType([Delegate]).IsAssignableFrom(t) OrElse GetType(Collections.IDictionary).IsAssignableFrom(t) Then Return True
            If t.GetInterfaces().Any(Function(i) i.IsGenericType AndAlso i.GetGenericTypeDefinition() Is GetType(IDictionary(Of ,))) Then Return True
            Return t.IsClass AndAlso Not t.IsAbstract AndAlso Not t.IsArray AndAlso t IsNot GetType(String) AndAlso
                t.GetConstructor(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, Type.EmptyTypes, Nothing) Is Nothing
        End Function

    End Class

End Namespace
