Imports SysThread = System.Threading

Public Class EndOfJobCallbackMulti
  ''' <summary>
  ''' Single callback that fires once every child handed out by GetNewCallback has completed. When
  ''' it is Nothing, no children are created.
  ''' </summary>
  Private m_OrgCallback As EndOfJobCallback
  ''' <summary>
  ''' Children still outstanding; InternalCallback removes each one as it completes.
  ''' </summary>
  Private m_List As New System.Collections.Generic.List(Of EndOfJobCallback)
  Private m_FirstException As Exception
  Private m_WaitingForEoj As Boolean

  Public Sub New(ByVal org As EndOfJobCallback)
    m_OrgCallback = org
  End Sub

  ''' <summary>
  ''' Must be called before CallCallbackIfRequired. It returns Nothing when there is no original
  ''' callback, so callers must accept a Nothing child.
  ''' </summary>
  Public Function GetNewCallback() As EndOfJobCallback
    SyncLock Me
      If m_WaitingForEoj Then Throw New ApplicationException("Can call GetNewCallback after CallCallbackIfRequired!")
      If m_OrgCallback Is Nothing Then Return Nothing
      Dim RetCb As New EndOfJobCallback(AddressOf InternalCallback, Nothing)
      m_List.Add(RetCb)
      Return RetCb
    End SyncLock
  End Function

  Public Sub CallCallbackIfRequired()
    SyncLock Me
      If m_WaitingForEoj Then Throw New ApplicationException("CallCallbackIfRequired can't be called twice!")
      ' From here on, the child that empties m_List fires the original callback. If no children
      ' were issued, the original fires right away.
      m_WaitingForEoj = True
      If m_List.Count = 0 AndAlso m_OrgCallback IsNot Nothing Then m_OrgCallback.CallCallback()
    End SyncLock
  End Sub

  Private Sub InternalCallback(ByVal RetParam As Object, ByVal arg As EndOfJobCallback)
    SyncLock Me
      ' Only the first child exception is kept, and it is passed to the original callback.
      If m_FirstException Is Nothing AndAlso arg.WasException IsNot Nothing Then m_FirstException = arg.WasException
      m_List.Remove(arg)
      If m_WaitingForEoj AndAlso m_List.Count = 0 AndAlso m_OrgCallback IsNot Nothing Then
        m_OrgCallback.CallCallback(Nothing, m_FirstException)
      End If
    End SyncLock
  End Sub
End Class
