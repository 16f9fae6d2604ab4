Public Class TaskOne_AllLightsOnSignals
  Inherits TaskBase

  Private Etap As Int32
  Private AktElem As CellBase
  Private AktMatryca As Sheet

  Public Sub New(ByVal engine As DccEngine)
    MyBase.New(engine)
  End Sub

  Public Overrides Sub Start()
    If Engine.PowerStatus > 1 Then
      Throw New ApplicationException(My.Resources.Zadanie_SynchUrzadzen_NoConn)
    End If
    If Engine.RunningTask_Find(Of TaskOne_AllLightsOnSignals)() IsNot Nothing Then
      Throw New ApplicationException(My.Resources.Zadanie_SynchUrzadzen_NoRerun)
    End If
    MyBase.Start()
    Etap = 0
    Nastepny()
  End Sub

  Public Overrides Sub StopTask()
    Odlacz()
    MyBase.StopTask()
    OnFinish(True)
  End Sub

  Private Sub Nastepny()
    Dim Elem As CellBase, Matryca As Sheet, i As Int32
    Elem = AktElem : Matryca = AktMatryca
    Odlacz()
    If Etap = 0 Then
      Elem = Nothing : Matryca = Nothing
      Etap += 1
    End If
    If Etap = 1 Then
      Do
        If Elem Is Nothing Then
          If Matryca Is Nothing Then
            Matryca = Engine.Sheets(0)
          Else
            i = Array.IndexOf(Engine.Sheets, Matryca)
            If i < 0 Then
              Etap += 1
              Exit Do
            End If
            If i = UBound(Engine.Sheets) Then
              Etap += 1
              Exit Do
            End If
            Matryca = Engine.Sheets(i + 1)
          End If
          If Matryca.Cells_List.Count > 0 Then
            Elem = DirectCast(Matryca.Cells_List(0), CellBase)
          Else
            Elem = Nothing
          End If
        Else
          i = Matryca.Cells_List.IndexOf(Elem)
          If i < 0 Then
            Elem = Nothing
          Else
            If i = Matryca.Cells_List.Count - 1 Then
              Elem = Nothing
            Else
              Elem = DirectCast(Matryca.Cells_List(i + 1), CellBase)
            End If
          End If
        End If
        If Elem IsNot Nothing Then
          AktMatryca = Matryca : AktElem = Elem
          If TypeOf Elem Is Semaphore2 Then
            Dim EndCb As New EndOfJobCallback(Nothing, AddressOf AfterChange)
            EndCb.Param = Elem
            DirectCast(Elem, Semaphore2).SetSignal(ISemaphore.UISignalTypes.SwitchAllLightsOn, EndCb, 0)
            Exit Sub
          End If
        End If
      Loop
    End If
    If Etap = 2 Then
      Odlacz()
      MyBase.StopTask()
      OnFinish(False)
    End If
  End Sub

  Private Sub AfterChange(ByVal RetParam As Object, ByVal arg As EndOfJobCallback)
    If arg.WasException IsNot Nothing AndAlso IsRunning Then
      Dim xcb As CellBase = DirectCast(arg.Param, CellBase)
      Odlacz()
      If Engine IsNot Nothing Then Engine.Log_Exception(arg.WasException, xcb.Name)
      MyBase.StopTask()
      OnFinish(True)
      Return
    End If
    If IsRunning Then Nastepny()
  End Sub

  Private Sub Odlacz()
    If AktElem IsNot Nothing Then
      AktElem = Nothing : AktMatryca = Nothing
    End If
  End Sub
End Class
