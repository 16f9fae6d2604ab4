' Keeps the turntables belonging to one DccEngine in a binding list. Every successful insert or
' remove marks that engine dirty. An item that is already in the list is ignored rather than added
' twice. AddNew, MoveItem, SetItem and ClearItems all throw, so changes can only come through
' insert and remove. Serialization stores the list contents together with the owning engine.
Option Strict Off
Imports System.Runtime.Serialization

<System.Serializable()> _
Public Class TurntableList
    Inherits CydaRio.Util_BindingList(Of Turntable)
    Implements ISerializable

    Private ReadOnly m_Engine As DccEngine

    Public ReadOnly Property Engine() As DccEngine
        Get
            Return m_Engine
        End Get
    End Property

    ''' <summary>
    ''' The engine is required here, so lists built in code always have an owner to mark dirty.
    ''' </summary>
    Friend Sub New(ByVal eng As DccEngine)
        If eng Is Nothing Then
            Throw New ArgumentNullException("eng")
        End If
        Me.m_Engine = eng
    End Sub

    ''' <summary>
    ''' Loads the items first through LoadFrom and then the engine reference, mirroring the keys
    ''' written by GetObjectData.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

        LoadFrom(info)

        Dim Wersja2 As Int32 = info.GetInt32("Wersja2")

        Me.m_Engine = DirectCast(info.GetValue("Engine", GetType(DccEngine)), DccEngine)
    End Sub

    <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData

        SaveTo(info)

        info.AddValue("Engine", Me.m_Engine, GetType(DccEngine))
        info.AddValue("Wersja2", 1)
    End Sub

    ''' <summary>
    ''' Returns the first turntable whose Name equals n, or Nothing when none matches.
    ''' </summary>
    Public Function FindByName(ByVal n As String) As Turntable


        For Each i In Me
            If i.Name = n Then
                Return i
            End If
        Next

        Return Nothing
    End Function

    Protected Overrides Sub OnAddingNew(ByVal e As System.ComponentModel.AddingNewEventArgs)
        Throw New NotSupportedException("AddNew")
    End Sub

    ''' <summary>
    ''' The engine is marked dirty after the removal attempt.
    ''' </summary>
    Protected Overrides Sub RemoveItem(ByVal index As Integer)
        Dim t As Turntable = Me.Item(index)
        If Me.IndexOf(t) >= 0 Then
            MyBase.RemoveItem(index)
        End If

        SetDirty()
    End Sub

    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Turntable)
        ' Re-inserting the same instance returns early without marking the engine dirty.
        If Me.IndexOf(item) >= 0 Then
            Exit Sub ' Juz jest na liscie
        End If
        MyBase.InsertItem(index, item)

        SetDirty()
    End Sub

    Public Overrides Function MoveItem(ByVal oldIndex As Int32, ByVal InsertBeforeIndex As Int32, Optional ByVal NewList As CydaRio.Util_BindingList(Of Turntable) = Nothing) As Turntable
        Throw New NotSupportedException("MoveItem")
    End Function

    Protected Overrides Sub SetItem(ByVal index As Int32, ByVal item As Turntable)
        Throw New NotSupportedException("SetItem")
    End Sub

    ''' <summary>
    ''' Because this throws, calling Clear on the list fails. Turntables must be removed one at a
    ''' time.
    ''' </summary>
    Protected Overrides Sub ClearItems()
        Throw New NotSupportedException("ClearItems")
    End Sub

    ''' <summary>
    ''' Checks for a missing engine so that marking dirty never dereferences Nothing.
    ''' </summary>
    Public Sub SetDirty()
        If Me.Engine IsNot Nothing Then
            Me.Engine.Dirty = True
        End If
    End Sub
End Class
