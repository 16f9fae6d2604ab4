''' <summary>
''' Contract for objects bound to DCC items: each exposes a bind list, a description and bind names,
''' receives state feedback tagged with a reason, and maps a sub-item number and bind type to a DCC
''' item type.
''' </summary>
Public Interface IBindToDCCItem

  ReadOnly Property BindList() As ArrayList

  Enum FeedbackReason
    DccItemStateRead
    NormalFeedback
    Autofeedback
  End Enum

  ''' <summary>feedback from DCCItem (Step)</summary>
  ''' <param name="par">Optional (only in block system; not in ASP/AUT)</param>
  Sub FeedbackFromDCCItem(ByVal Stan As Integer, ByVal wiez As WiezSystemAPulpit, ByVal powod As FeedbackReason, ByVal elem As SystemElementBaza, ByVal par As Object)
  Function GetDescription() As String
  Function GetBindName(ByVal w As WiezSystemAPulpit) As String
  Function GetListOfBindNames() As List(Of BindNameWithType)

  ''' <summary>
  ''' Implementers choose the item type from both arguments together.
  ''' </summary>
  Function GetDccItemType(ByVal SubItemNumber As Integer, ByVal BindType As Integer) As SystemBaza.DccItemTypes
End Interface
