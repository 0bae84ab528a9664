' Represents a single internal server tag that holds its own value in memory and builds its dotted
' item id from a parent object. Setting Value stores it, pushes it to the OPC server with Good
' quality once a positive handle is assigned, and then raises Updated. WriteValue instead
' delegates to the parent, which decides whether the write succeeds. The data type is recomputed
' from the current value on every read, so it follows whatever type was last stored.
Imports System.Xml.Serialization
Imports Landador.Extensions


Namespace Driver
''' <summary>
''' Classe di appoggio per gestire i tags interi associati al server
''' </summary>
''' <remarks></remarks>
Public Class VarInternal
    Implements IVariable

    Private ReadOnly mName As String
    Private mDescription As String
    Private mHandle As Integer
    Private mValue As Object
    Private ReadOnly mIsWritable As Boolean

    Protected mDynamic As Boolean
    Dim mSottoscritta As Boolean

    ''' <summary>
    ''' Held as Object but assigned only from an IParentObject in the constructor, so the casts in
    ''' ItemID and WriteValue always succeed.
    ''' </summary>
    Dim mParent As Object = Nothing
    Private ReadOnly mIsRoot As Boolean

    Sub New(name As String, description As String, isWritable As Boolean, initialValue As Object, parent As IParentObject)
        Me.New(name, description, isWritable, initialValue, parent, False)
    End Sub

    ''' <summary>
    ''' When isRoot is True, ItemID is the bare name and the parent is ignored.
    ''' </summary>
    Sub New(name As String, description As String, isWritable As Boolean, initialValue As Object, parent As IParentObject, isRoot As Boolean)
        mName = name
        mDescription = description
        mValue = initialValue
        mIsWritable = isWritable
        mParent = parent
        mIsRoot = isRoot
    End Sub

    ''' <summary>
    ''' Declared with Overloads rather than Overrides, so only calls made through a VarInternal
    ''' reference get the item id; calls through Object get the default ToString.
    ''' </summary>
    Public Overloads Function ToString() As String
        Return ItemID
    End Function

    Public Event Updated As IVariable.UpdatedEventHandler Implements IVariable.Updated

    Friend Sub OnUpdated()
        RaiseEvent Updated(Me, EventArgs.Empty)
    End Sub


    Public ReadOnly Property Name As String
        Get
            Return mName
        End Get
    End Property

    Public Property Description As String Implements IVariable.Description
        Get
            Return mDescription
        End Get
        Set(value As String)
            mDescription = value
        End Set
    End Property

    ''' <summary>
    ''' Handle stays 0 until it is assigned. While it is not positive, the Value setter skips the
    ''' push to the OPC server.
    ''' </summary>
    Friend Property Handle As Integer Implements IVariable.Handle
        Get
            Return mHandle
        End Get
        Set(Value As Integer)
            mHandle = Value
        End Set
    End Property

    Public Property Value As Object Implements IVariable.Value
        Get
            Return mValue
        End Get
        Set(ByVal value As Object)
            mValue = value
            If Handle > 0 Then
                LandadorApplicationOpc.UpdateTag(Me, Quality.Good)
            End If
            ' Updated is raised whether or not the value was pushed to the server.
            OnUpdated()
        End Set
    End Property

    Public ReadOnly Property IsWritable As Boolean Implements IVariable.IsWritable
        Get
            Return mIsWritable
        End Get

    End Property

    ''' <summary>
    ''' For example, parent id "Plant.Line1" and name "Speed" give "Plant.Line1.Speed". A missing
    ''' parent, or one whose id is empty or whitespace, yields an empty id rather than ".Speed".
    ''' </summary>
    Friend ReadOnly Property ItemID() As String Implements IVariable.ItemID
        Get
            If mIsRoot Then
                'se è root non cambia niente
                Return mName
            ElseIf mParent Is Nothing Then
                Return String.Empty
            Else
                Dim p = CType(mParent, IParentObject)
                If p.ItemID.IsEmptyOrWhiteSpace Then
                    Return String.Empty
                Else
                    Return p.ItemID & "." & mName
                End If
            End If
        End Get
    End Property

    <XmlIgnore()> Public Property Subscribed As Boolean
        Get
            Return mSottoscritta
        End Get
        Set(ByVal value As Boolean)
            mSottoscritta = value
        End Set
    End Property
    ''' <summary>
    ''' Always reports False, and the setter discards whatever is assigned.
    ''' </summary>
    <XmlIgnore()> Public Property Dynamic As Boolean Implements IVariable.Dynamic
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Public ReadOnly Property Datatype As ProtocolDataType
        Get
            'nb qui riconverte il tipo di dato in base a quello che contiene nella sorgente dati
            Return modMain.LandadorApplication.GetDataType(mValue)
        End Get
    End Property
    Public ReadOnly Property TipoDatiToString As String Implements IVariable.TipoDatiToString
        Get
            'nb qui riconverte il tipo di dato in base a quello che contiene nella sorgente dati
            Return modMain.LandadorApplication.GetDataType(mValue).ToString
        End Get
    End Property

    Public ReadOnly Property Length As Integer
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Returns False when there is no parent, otherwise the parent's result. It never touches
    ''' mValue itself. Because newValue is passed ByRef, any change the parent makes to it reaches
    ''' the caller.
    ''' </summary>
    Friend Function WriteValue(ByRef newValue As Object) As Boolean
        If mParent Is Nothing Then
            Return False
        End If
        Dim p = CType(mParent, IParentObject)
        Return p.WriteVarInternal(Me, newValue)
    End Function

    ''' <summary>
    ''' Private explicit implementation that routes the interface's WriteValue call to the Friend
    ''' method.
    ''' </summary>
    Private Function WriteValueIVF(ByRef newValue As Object) As Boolean Implements IVariable.WriteValue
        Return WriteValue(newValue)
    End Function

End Class
End Namespace
