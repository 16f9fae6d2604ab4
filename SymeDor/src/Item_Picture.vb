' Holds one picture reference for an Item and a binding list of such pictures. At present the
' reference is only a URL. Changing the URL marks the owning Item dirty. It then asks the Item's
' AdditionalPictures list to raise an ItemChanged notification for this picture, so bound views
' refresh. The picture serializes its fields by hand, together with a version key.
Imports System
Imports System.ComponentModel

<Serializable()> _
Public Class ItemPicture
    Implements System.Runtime.Serialization.ISerializable

#Region " Enumeracje "
    '' te wartosci sa utrwalane w plikach kolekcji, nie zmieniac
    Public Enum Types
        typeUrlToPicture = 0
    End Enum

#End Region

#Region " Pola "
    Private m_Item As Item
    Friend m_Type As Types
    Private m_Url As String

#End Region

#Region " Properties "
    <Browsable(False)> _
    Public ReadOnly Property Item() As Item
        Get
            Return m_Item
        End Get
    End Property

    <Browsable(False)> _
    Public ReadOnly Property Type() As Types
        Get
            Return m_Type
        End Get
    End Property

    <Browsable(False)> _
    Public Property Url() As String
        Get
            Return m_Url
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and "" as equal, so switching between them
            ' stores nothing and does not mark the Item dirty.
            If Value <> m_Url Then
                m_Url = Value
                UstawDirty()
            End If
        End Set
    End Property

#End Region

#Region " Konstruktory "
    ''' <summary>
    ''' None of the constructors mark the Item dirty; only the Url setter does.
    ''' </summary>
    Public Sub New(ByVal Itm As Item, ByVal type As Types)
        m_Item = Itm
        m_Type = type
    End Sub

    Public Sub New(ByVal Itm As Item, ByVal type As Types, ByVal Url As String)
        m_Item = Itm
        m_Type = type
        m_Url = Url
    End Sub

    ''' <summary>
    ''' Copies the type and URL from another picture, but the copy belongs to the new owner Itm
    ''' rather than to org's Item.
    ''' </summary>
    Public Sub New(ByVal Itm As Item, ByVal org As ItemPicture)
        m_Item = Itm
        m_Type = org.Type
        m_Url = org.Url
    End Sub

#End Region

#Region "Serialization"
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' The version, written as 1 by GetObjectData, is read but nothing branches on it yet;
        ' guard new keys here when they are added.
        Dim wersja As Int32 = info.GetInt32("Wersja")

        m_Type = CType(info.GetInt32("Type"), Types)
        m_Item = CType(info.GetValue("Item", GetType(Item)), Item)
        m_Url = info.GetString("Url")
    End Sub

    <System.Security.Permissions.SecurityPermission( _
    System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        info.AddValue("Type", m_Type)
        info.AddValue("Item", m_Item, GetType(Item))
        info.AddValue("Url", m_Url)

        info.AddValue("Wersja", 1)

    End Sub
#End Region

#Region " Publiczne "
    Public Overrides Function ToString() As String
        Return m_Url
    End Function

    ''' <summary>
    ''' Does nothing without an owning Item; otherwise it dirties the Item first and then raises the
    ''' list notification.
    ''' </summary>
    Public Sub UstawDirty()
        If m_Item IsNot Nothing Then
            m_Item.UstawDirty(True)
            InformujOZmianiach()
        End If
    End Sub

    Public Sub InformujOZmianiach()
        If m_Item IsNot Nothing Then
            ' Goes through the owner's AdditionalPictures list, which raises ListChanged of type
            ' ItemChanged at this picture's index in that list.
            m_Item.AdditionalPictures.OnItemChanged(Me)
        End If
    End Sub

#End Region

End Class

<Serializable()> _
Public Class ItemPicture_List
    Inherits BindingList(Of ItemPicture)

#Region " Pola "
    Private m_Item As Item
    Private m_ItemRef As Item
#End Region

#Region " Konstruktory "
    Public ReadOnly Property ItemRef() As Item
        Get
            Return m_Item
        End Get
    End Property

    ''' <summary>
    ''' A parent Item is required; passing Nothing throws ArgumentNullException.
    ''' </summary>
    Public Sub New(ByVal parent As Item)
        MyBase.New()
        If parent Is Nothing Then
            Throw New ArgumentNullException("Parent")
        End If
        m_Item = parent
    End Sub

#End Region
   


#Region " Public "
    Friend Sub OnItemChanged(ByVal Itm As ItemPicture)
        OnListChanged(New ListChangedEventArgs(ListChangedType.ItemChanged, Me.IndexOf(Itm)))
    End Sub

#End Region

#Region " Protected "
    Protected Overrides Sub OnAddingNew(ByVal e As System.ComponentModel.AddingNewEventArgs)
        ' Blocks BindingList.AddNew, so pictures must be built with an owning Item and added
        ' directly.
        Throw New NotSupportedException("OnAddingNew")
    End Sub
#End Region
End Class
