' Serializable binding list of RouteNode items that belongs to exactly one CellBase, fixed at
' construction and restored on deserialization. The base list's contents go through
' SaveTo/LoadFrom on the same SerializationInfo, and this class adds its owner cell and a version
' key next to them. The binding list's AddNew path is refused; the RouteNode.Cell setter adds and
' removes nodes directly.
Imports System.ComponentModel

<Serializable()> _
Public Class CellBase_RouteNodeList
    Inherits CydaRio.Util_BindingList(Of RouteNode)
    Implements Runtime.Serialization.ISerializable

#Region " Init "

    Private m_Cell As CellBase
    ''' <summary>
    ''' Element wlasciciel organizera
    ''' </summary>
    Public ReadOnly Property Cell() As CellBase
        Get
            Return m_Cell
        End Get
    End Property

    ''' <summary>
    ''' new
    ''' </summary>
    ''' <param name="Cell">Element wlasciciel</param>
    Public Sub New(ByVal Cell As CellBase)
        ' Every instance must have an owner, so a null cell is rejected before anything is stored.
        If Cell Is Nothing Then Throw New ArgumentException("Cell can't be null!")
        m_Cell = Cell
    End Sub

#End Region

#Region " Load/Save"

    ''' <summary>
    ''' Wczytywanie z Formatter
    ''' </summary>
    Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)

        ' The base list reads its own keys first; the owner cell and version follow from the same
        ' info.
        MyBase.LoadFrom(info)

        Dim Wersja2 As Integer = info.GetInt32("Wersja2")
        m_Cell = DirectCast(info.GetValue("Cell", GetType(CellBase)), CellBase)

    End Sub

    ''' <summary>
    ''' Zapis do formattera
    ''' </summary>
    <Security.Permissions.SecurityPermission( _
        Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData

        SaveTo(info)

        info.AddValue("Cell", m_Cell)

        info.AddValue("Wersja2", 1)

    End Sub

#End Region

    ''' <summary>
    ''' AddNew cannot build a node here, because a RouteNode needs a route and a cell. Any AddNew
    ''' through the binding list therefore fails with NotSupportedException.
    ''' </summary>
    Protected Overrides Sub OnAddingNew(ByVal e As System.ComponentModel.AddingNewEventArgs)
        Throw New NotSupportedException("AddNew")
    End Sub


End Class
