' Keeps the list of trains that belong to one DccEngine, binds them to it and can be serialized
' with it. Inserting a train makes its name unique and fills in a missing DCC system and scale
' from the engine. Removing a train checks that it belongs to this engine, frees any turntable
' holding it and calls its BeforeDelete. The removal notification then carries the removed train.
' Replacing items and clearing the list both throw, and each insert or removal sets the engine's
' Dirty flag.
Option Explicit On
Option Strict On

<Serializable()> _
Public Class Train_List
    Inherits CydaRio.Util_BindingList2(Of Train)

    ''' <summary>
    ''' A plain ItemDeleted notification gives only the index, so this type also carries the Train
    ''' that was removed.
    ''' </summary>
    Public Class ListChangedEventArgs_LocDeleted
        Inherits System.ComponentModel.ListChangedEventArgs
        Public ReadOnly Loc As Train

        Public Sub New(ByVal e As System.ComponentModel.ListChangedEventArgs, ByVal lok As Train)
            MyBase.New(e.ListChangedType, e.NewIndex, e.OldIndex)
            Loc = lok
        End Sub
    End Class


    Private ReadOnly m_Engine As DccEngine
    ''' <summary>
    ''' Holds a value only while MyBase.RemoveItem runs, so OnListChanged can attach the removed
    ''' train to the deletion event.
    ''' </summary>
    Private m_LastDeletedLoc As Train = Nothing
    Friend Sub New(ByVal Engine As DccEngine)
        If Engine Is Nothing Then
            Throw New System.ArgumentNullException("Engine")
        End If
        Me.m_Engine = Engine
    End Sub

    Protected Sub New( _
       ByVal info As System.Runtime.Serialization.SerializationInfo, _
       ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
        ' Reads the version number that GetObjectData writes as 1.
        Dim wersja2 As Integer = info.GetInt32("Wersja2")
        Me.m_Engine = CType(info.GetValue("Engine", GetType(DccEngine)), DccEngine)
    End Sub

    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Overrides Sub GetObjectData( _
            ByVal info As System.Runtime.Serialization.SerializationInfo, _
            ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)

        info.AddValue("Engine", Me.m_Engine)
        info.AddValue("Wersja2", 1)
    End Sub

    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Engine() As DccEngine
        Get
            Return Me.m_Engine
        End Get
    End Property

    Protected Overrides Sub OnListChanged(ByVal e As System.ComponentModel.ListChangedEventArgs)
        ' The removed train is known only inside RemoveItem, so a deletion raised anywhere else
        ' carries Nothing.
        If e.ListChangedType = System.ComponentModel.ListChangedType.ItemDeleted Then
            MyBase.OnListChanged(New ListChangedEventArgs_LocDeleted(e, Me.m_LastDeletedLoc))
        Else
            MyBase.OnListChanged(e)
        End If
    End Sub


    ''' <summary>
    ''' The new train gets the highest address in the list plus one. With addresses 3 and 7 it gets
    ''' 8; with an empty list, or only addresses of zero or less, it gets 3.
    ''' </summary>
    Protected Overrides Sub OnAddingNew(ByVal ee As System.ComponentModel.AddingNewEventArgs)
        Dim k As New Train(Me.Engine)
        Dim maxadr As Integer = 0
        For Each item As Train In Me
            If item.Address > maxadr Then
                maxadr = item.Address
            End If
        Next
        If maxadr <= 0 Then
            k.Address = 3
        Else
            k.Address = maxadr + 1
        End If

        ee.NewObject = k
        MyBase.OnAddingNew(ee)
    End Sub

    Protected Overrides Sub RemoveItem(ByVal index As Integer)

        Dim item As Train = Me(index)

        ' The ownership check runs only when both the train and the list have an engine.
        If Not item.Engine Is Nothing Then
            If Not Me.Engine Is Nothing Then
                If Not item.Engine Is Me.Engine Then
                    Throw New System.ApplicationException(String.Format("Loc '{0}' isn't in this list!", item.ToString))
                End If
            End If
        End If

        ' Turntables holding this train are released before removal; a train that MoveItem only
        ' moves keeps them, and its events and groups.
        If Not Me.IsInMoving Then
            For Each turn As Turntable In Me.Engine.Turntables
                If turn.Train Is item Then
                    turn.Train = Nothing
                End If
            Next
        End If

        Try
            If Not Me.IsInMoving Then item.BeforeDelete()


            ' This must be set before the base removal, because that call raises ListChanged and
            ' OnListChanged reads the field.
            Me.m_LastDeletedLoc = item
            MyBase.RemoveItem(index)

        Finally
            ' The field is cleared even if the removal throws; the engine is marked dirty only
            ' after a removal that succeeds.
            Me.m_LastDeletedLoc = Nothing
        End Try

        UstawDirty()
    End Sub

    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Train)
        If Not Me.IsInMoving Then
            If Not item.Engine Is Nothing Then
                If Not item.Engine Is Me.Engine Then
                    Throw New System.ApplicationException("Item in other list!")
                End If
            End If
        End If

        If Not Me.IsInMoving Then
            'Pilnujemy aby nazwy się nie dublowały
            Dim OrgName As String = item.Name
            Dim name As String
            Dim nameIsOk As Boolean
            ' The first pass tries the name unchanged, so suffixes start at 2. If "Loco" and
            ' "Loco2" are already taken, the train becomes "Loco3".
            Dim i As Integer = 1

            Do
                If i <> 1 Then
                    name = OrgName & CStr(i)
                Else
                    name = OrgName
                End If
                nameIsOk = True
                Dim lok1 As Train
                For Each lok1 In Me
                    If name = lok1.Name Then
                        nameIsOk = False
                        Exit For
                    End If
                Next
                If nameIsOk Then Exit Do
                i += 1
            Loop
            item.Name = name
        End If

        ' A train without a DCC system gets the engine's first system, or stays without one if the
        ' engine has none.
        If item.SystemDCC Is Nothing Then
            If Me.Engine.Systemy.Count > 0 Then
                item.SystemDCC = CType(Me.Engine.Systemy(0), WelraTix.SystemBaza)
            End If
        End If

        If item.Scale Is Nothing Then
            item.Scale = Me.Engine.DefaultScale
        End If


        MyBase.InsertItem(index, item)
        UstawDirty()
    End Sub

    ' You can selectively disable adds, sets, and removes like this:
    Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As Train)
        Throw New NotSupportedException("SetItem")
    End Sub

    ''' <summary>
    ''' Because setting and clearing throw, trains leave the list only one at a time through
    ''' RemoveItem and its cleanup.
    ''' </summary>
    Protected Overrides Sub ClearItems()
        Throw New NotSupportedException("ClearItems")
    End Sub

    Public Sub UstawDirty()
        ' Skips the flag when the engine is Nothing, for example if deserialization restored none.
        If Not Me.m_Engine Is Nothing Then
            Me.m_Engine.Dirty = True
        End If
    End Sub
End Class
