' Tracks which devices a device depends on, and keeps the reverse "used in" lists of the
' referenced devices in step. Each insert is checked for self-reference and for cycles by walking
' the added device's dependency graph recursively. Inserts and removals then update the referenced
' device's m_UsedInDevices and mark the owning device dirty. Device_DepRef wraps one device
' reference for binary serialization and writes it to XML as that device's X and Y values.
Imports System.Xml
Imports System.ComponentModel

#Region " Deklaracje "

<Serializable()> _
Public Class Device_DepDevices
  Inherits CydaRio.Util_BindingList(Of Device_DepRef)
  Implements System.Runtime.Serialization.ISerializable

  ''' <summary>
  ''' Owning device, which inserts, removals and the cycle check all compare against.
  ''' </summary>
  Private m_Device As Device

  Public Sub New(ByVal d As Device)
    m_Device = d
  End Sub

  Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Device_DepRef)
    If item.DeviceRef Is m_Device Then Throw New ApplicationException(My.Resources.PlanszaUrzadzenie_LoopError)
    LoopTest(item.DeviceRef, m_Device)
    MyBase.InsertItem(index, item)
    ' The owner is added to the back list only when it is absent, so it appears there once.
    If item.DeviceRef.m_UsedInDevices.IndexOf(m_Device) < 0 Then item.DeviceRef.m_UsedInDevices.Add(m_Device)
    m_Device.SetDirty()
  End Sub

  ''' <summary>
  ''' Depth-first walk over dev's dependencies. Finding meDev anywhere means meDev is already
  ''' reachable from dev, so adding dev would close a cycle. Example: if A lists B and B lists C,
  ''' inserting A into C's list calls LoopTest(A, C), which descends through B, finds C and throws.
  ''' </summary>
  Private Shared Sub LoopTest(ByVal dev As Device, ByVal meDev As Device)
    For Each d1 As Device_DepRef In dev.m_DependentDevices
      If d1.DeviceRef Is meDev Then Throw New ApplicationException(My.Resources.PlanszaUrzadzenie_LoopError)
      If Not d1.DeviceRef Is Nothing Then
        If d1.DeviceRef.m_DependentDevices.Count > 0 Then
          LoopTest(d1.DeviceRef, meDev)
        End If
      End If
    Next
  End Sub

  Protected Overrides Sub RemoveItem(ByVal index As Integer)
    ' The entry is read before removal, because afterwards the index no longer refers to it.
    Dim Item As Device_DepRef = Me.Item(index)
    MyBase.RemoveItem(index)
    Item.DeviceRef.m_UsedInDevices.Remove(m_Device)
    m_Device.SetDirty()
  End Sub

  Protected Sub New( _
    ByVal info As System.Runtime.Serialization.SerializationInfo, _
    ByVal context As System.Runtime.Serialization.StreamingContext)

    MyBase.LoadFrom(info)

    Dim Wersja As Integer = CType(info.GetInt32("Wersja2"), Integer)

    Me.m_Device = CType(info.GetValue("Device", GetType(Device)), Device)
  End Sub

  <Security.Permissions.SecurityPermissionAttribute(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
  Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
    MyBase.SaveTo(info)
    info.AddValue("Device", m_Device, GetType(Device))
    info.AddValue("Wersja2", 1)
  End Sub

End Class

<Serializable()> _
Public Class Device_DepRef
  Implements System.Runtime.Serialization.ISerializable

  Private ReadOnly m_DeviceRef As Device
  Public ReadOnly Property DeviceRef() As Device
    Get
      Return m_DeviceRef
    End Get
  End Property

  Public Sub New(ByVal d As Device)
    m_DeviceRef = d
  End Sub

  Protected Sub New( _
        ByVal info As System.Runtime.Serialization.SerializationInfo, _
        ByVal context As System.Runtime.Serialization.StreamingContext)
    Dim Wersja As Integer = info.GetInt32("Wersja")
    m_DeviceRef = CType(info.GetValue("DeviceRef", GetType(Device)), Device)
  End Sub

  <Security.Permissions.SecurityPermissionAttribute(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
  Public Overridable Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
    info.AddValue("DeviceRef", DeviceRef)
    info.AddValue("Wersja", 1)
  End Sub

  Public Sub SaveToXML(ByVal x As Xml.XmlWriter)
    x.WriteStartElement("DeviceRef")
    ' Only coordinates are written, so a reader has to find the device again by its X and Y. A
    ' null reference yields an element with just the Version attribute.
    x.WriteAttributeString("Version", XmlConvert.ToString(1))
    If DeviceRef IsNot Nothing Then
      x.WriteAttributeString("DeviceRef_X", CStr(DeviceRef.X))
      x.WriteAttributeString("DeviceRef_Y", CStr(DeviceRef.Y))
    End If
    x.WriteEndElement()
  End Sub

  Public Overrides Function ToString() As String
    If DeviceRef Is Nothing Then Return "??"
    Return DeviceRef.ToString
  End Function

End Class

#End Region
