' Holds the time-table blocks that belong to one Block. The Block must be given at construction
' and is saved through binary serialization along with the list contents and a version number. An
' entry can only be removed after its own Block reference has been cleared, so the link must be
' undone from the block side first.
Imports CydaRio

<Serializable()> _
Public Class Block_TimeTableBlock_List
  Inherits Util_BindingList(Of TimeTableBlock)
  Implements System.Runtime.Serialization.ISerializable

  Private _Block As Block
  Public ReadOnly Property Block() As Block
    Get
      Return _Block
    End Get
  End Property

#Region " New "

  Public Sub New(ByVal Parent As Block)
    If Parent Is Nothing Then Throw New ArgumentException("Parent can't be null!")
    _Block = Parent
  End Sub

  Protected Sub New( _
    ByVal info As System.Runtime.Serialization.SerializationInfo, _
    ByVal context As System.Runtime.Serialization.StreamingContext)

    MyBase.LoadFrom(info)

    Dim Wersja As Integer = CType(info.GetInt32("Wersja2"), Integer)

    Me._Block = CType(info.GetValue("Block", GetType(Block)), Block)
  End Sub

  Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
    MyBase.SaveTo(info)
    info.AddValue("Block", Me.Block)
    info.AddValue("Wersja2", 1)
  End Sub

#End Region

  Protected Overrides Sub RemoveItem(ByVal index As Integer)
    ' An out-of-range index skips the check and goes straight to the base call. An entry whose
    ' Block is still set is refused.
    If index < Me.Count AndAlso Me.Item(index).Block IsNot Nothing Then Throw New ApplicationException("Can't remove directly from Block_TimeTableBlock_List! First remove Block from TimeTableBlock!")
    MyBase.RemoveItem(index)
  End Sub
End Class
