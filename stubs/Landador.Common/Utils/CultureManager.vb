' Working replacement for the maker's Landador.Common library (run-time language switch), written from its callers.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Reflection
Imports System.Resources
Imports System.Threading

Namespace Utils

    ''' <summary>
    ''' One per form. Setting ApplicationUICulture changes the thread's UI culture and re-reads the
    ''' texts (Text-like properties and ToolTips) of every managed form from its localized resources;
    ''' layout is left as it is.
    ''' </summary>
    Public Class CultureManager
        Inherits Component

        Private Shared ReadOnly mManagers As New List(Of CultureManager)
        Private mManagedControl As Control

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        ''' <summary>Property names never re-applied (e.g. "ColumnInfo").</summary>
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
        Public ReadOnly Property ExcludeProperties As New List(Of String)

        Public Property ManagedControl As Control
            Get
                Return mManagedControl
            End Get
            Set(value As Control)
                mManagedControl = value
                SyncLock mManagers
                    If value Is Nothing Then mManagers.Remove(Me) Else If Not mManagers.Contains(Me) Then mManagers.Add(Me)
                End SyncLock
            End Set
        End Property

        Public Shared Property ApplicationUICulture As CultureInfo
            Get
                Return Thread.CurrentThread.CurrentUICulture
            End Get
            Set(value As CultureInfo)
                Thread.CurrentThread.CurrentUICulture = value
                Dim list As CultureManager()
                SyncLock mManagers
                    list = mManagers.ToArray()
                End SyncLock
                For Each m As CultureManager In list
                    m.ApplyCulture(value)
                Next
            End Set
        End Property

        Protected Overrides Sub Dispose(disposing As Boolean)
            SyncLock mManagers
                mManagers.Remove(Me)
            End SyncLock
            MyBase.Dispose(disposing)
        End Sub

        Private Sub ApplyCulture(culture As CultureInfo)
            Dim form As Control = mManagedControl
            If form Is Nothing OrElse form.IsDisposed Then Return
            Dim rm As New ComponentResourceManager(form.GetType())
            Dim neutral As ResourceSet = rm.GetResourceSet(CultureInfo.InvariantCulture, True, True)
            If neutral Is Nothing Then Return
            ' Designer objects by resource name: the form's fields (WithEvents fields start with "_").
            Dim objects As New Dictionary(Of String, Object)(StringComparer.Ordinal) From {{"$this", form}}
            Dim t As Type = form.GetType()
            Do While t IsNot Nothing AndAlso t IsNot GetType(Form) AndAlso t IsNot GetType(UserControl)
                For Each f As FieldInfo In t.GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
                    Dim v As Object = f.GetValue(form)
                    If TypeOf v Is Component Then objects(f.Name.TrimStart("_"c)) = v
                Next
                t = t.BaseType
            Loop
            Dim tips As ToolTip() = objects.Values.OfType(Of ToolTip)().ToArray()
            For Each de As DictionaryEntry In neutral
                Dim key As String = CStr(de.Key)
                Dim dot As Integer = key.LastIndexOf("."c)
                If Not TypeOf de.Value Is String OrElse key.StartsWith(">>") OrElse dot <= 0 Then Continue For
                Dim prop As String = key.Substring(dot + 1)
                Dim target As Object = Nothing
                If ExcludeProperties.Contains(prop) OrElse Not objects.TryGetValue(key.Substring(0, dot), target) Then Continue For
                Dim text As String = rm.GetString(key, culture)
                If prop = "ToolTip" Then
                    If TypeOf target Is Control Then
                        For Each tt As ToolTip In tips
                            If tips.Length = 1 OrElse tt.GetToolTip(DirectCast(target, Control)) <> "" Then tt.SetToolTip(DirectCast(target, Control), text)
                        Next
                    End If
                ElseIf prop.EndsWith("Text") Then
                    Dim p As PropertyInfo = target.GetType().GetProperties().FirstOrDefault(Function(x) x.Name = prop AndAlso x.CanWrite AndAlso x.PropertyType Is GetType(String))
                    p?.SetValue(target, text, Nothing)
                End If
            Next
            For Each lc As McLog.LoggerControl In objects.Values.OfType(Of McLog.LoggerControl)()
                lc.SetTexts()
            Next
        End Sub

    End Class

End Namespace
