''' <summary>
''' Walks the cells of the engine's sheets in order and resynchronises them one at a time, moving on
''' through completion callbacks. Start refuses when power is above Status_1EmergencyStop or another
''' such task runs, then Nastepny finds the cell after AktElem and AktMatryca and calls
''' Synchronise_OneCell. Cells it cannot handle are skipped within the same loop. An accepted cell
''' ends in AfterChange, which logs and stops with failure on an exception, or otherwise calls
''' Nastepny again. Switches pass through AfterFirstSwitchChange, so a TreeWay switch gets a second
''' move. After the last sheet, Etap 2 stops the task and reports success.
''' </summary>
Public Class TaskOne_SynchUrzadzen
    Inherits TaskBase

    Private Etap As Integer

    Private AktElem As CellBase

    Private AktMatryca As Sheet

    Public Property SynchSignals() As Boolean = True

    Public Property SynchSwitchesAndDevices() As Boolean = True

    Public Sub New(ByVal engine As DccEngine)
        MyBase.New(engine)
    End Sub

    Public Overrides Sub Start()
        ' Refuses to start unless the power status is Status_1EmergencyStop or lower.
        If Me.Engine.PowerStatus > DccEngine.PowerStatuses.Status_1EmergencyStop Then Throw New ApplicationException(My.Resources.Resources.Zadanie_SynchUrzadzen_NoConn)
        If Me.Engine.RunningTask_Find(Of TaskOne_SynchUrzadzen)() IsNot Nothing Then Throw New ApplicationException(My.Resources.Resources.Zadanie_SynchUrzadzen_NoRerun)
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
        Dim elem As CellBase = AktElem, matryca As Sheet = AktMatryca
        Dim idx As Integer
        Odlacz()

        If Etap = 0 Then
            elem = Nothing
            matryca = Nothing
            Etap = 1
        End If

        If Etap = 1 Then
            Do
                'szukam następnego poprawnego elementu
                'jesli mam elem to szukam jego następcy
                If elem IsNot Nothing Then
                    idx = matryca.Cells_List.IndexOf(elem)
                    If idx < 0 Then
                        elem = Nothing
                    ElseIf idx = matryca.Cells_List.Count - 1 Then
                        elem = Nothing
                    Else
                        elem = DirectCast(matryca.Cells_List(idx + 1), CellBase)
                    End If
                Else
                    'jeśli nie mam komurki to szukam pierwszego elementu nastepnej matrycy
                    If matryca Is Nothing Then
                        matryca = Me.Engine.Sheets(0)
                    Else
                        idx = Array.IndexOf(Me.Engine.Sheets, matryca)
                        If idx < 0 Then
                            Etap += 1
                            Exit Do
                        ElseIf idx = UBound(Me.Engine.Sheets) Then
                            Etap += 1
                            Exit Do
                        Else
                            matryca = Me.Engine.Sheets(idx + 1)
                        End If
                    End If

                    If matryca.Cells_List.Count > 0 Then
                        elem = DirectCast(matryca.Cells_List(0), CellBase)
                    Else
                        elem = Nothing
                    End If

                End If
                If elem IsNot Nothing Then
                    'synch
                    Me.AktMatryca = matryca
                    Me.AktElem = elem
                    Dim e As New EndOfJobCallback(Nothing, AddressOf AfterChange)
                    e.Param = elem
                    If Me.Synchronise_OneCell(elem, e) Then Exit Sub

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
        If arg.WasException IsNot Nothing AndAlso Me.IsRunning Then
            Dim cell As CellBase = DirectCast(arg.Param, CellBase)
            Odlacz()
            If Me.Engine IsNot Nothing Then
                Me.Engine.Log_Exception(arg.WasException, cell.Name)
            End If 'log
            MyBase.StopTask()
            OnFinish(True)
            Exit Sub
        End If 'exc

        'czy nastepny
        If Me.IsRunning Then
            Nastepny()
        End If 'arg
    End Sub

    Private Sub Odlacz()
        If AktElem IsNot Nothing Then
            AktElem = Nothing 'wpierw aktelem bo tu jest event
            AktMatryca = Nothing
        End If 'aktelem
    End Sub

    Public Function Synchronise_OneCell(ByVal elem As CellBase, ByVal callback As EndOfJobCallback) As Boolean
        If elem Is Nothing Then Return False

        'Switch
        If Me.SynchSwitchesAndDevices AndAlso TypeOf elem Is Switch Then
            Dim sw As Switch = DirectCast(elem, Switch)
            Dim e As New EndOfJobCallback(callback, AddressOf AfterFirstSwitchChange)
            e.Param = sw
            sw.Wykonaj_ZmienStany(sw.Status(0), sw.Status(1), True, Nothing, e)
            Return True
        End If 'sw

        'device
        If Me.SynchSwitchesAndDevices AndAlso TypeOf elem Is Device Then
            Dim d As Device = DirectCast(elem, Device)
            d.ChangeState(CType(d.Status, Device.Statuses), callback, Nothing, True)
            Return True
        End If 'd

        'signals
        If Me.SynchSignals AndAlso TypeOf elem Is ISemaphore Then
            DirectCast(elem, ISemaphore).SetSignal(ISemaphore.UISignalTypes.SynchOperation, callback, 0)
            Return True
        End If 'sem

        'nie skombinowano
        Return False
    End Function

    Private Sub AfterFirstSwitchChange(ByVal RetParam As Object, ByVal arg As EndOfJobCallback)
        Dim sw As Switch = DirectCast(arg.Param, Switch)

        If arg.WasException IsNot Nothing Then
            If arg.PrevCallback IsNot Nothing Then
                arg.PrevCallback.CallCallback(Nothing, arg.WasException)
            ElseIf Me.Engine IsNot Nothing Then
                Me.Engine.Log_Exception(arg.WasException, sw.Name)
            End If 'logging
            Exit Sub
        End If 'exc

        If sw.Type = Switch.Types.TreeWay Then
            'drugi move
            sw.ChangeSwitch(sw.Status(1), 1, True, Nothing, arg.PrevCallback, Nothing)
        ElseIf arg.PrevCallback IsNot Nothing Then
            arg.PrevCallback.CallCallback()
        End If 'arg
    End Sub

End Class
