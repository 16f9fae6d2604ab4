' Links a system element to a board element, and each link object is registered in both elements'
' lists. Constructing a link adds it to both lists and marks the engine dirty, and Odlacz detaches
' it from both sides. Custom serialization writes a version number of 3 and reads versions 1 to 3.
Imports System.Runtime.Serialization
Imports System.Security.Permissions
Imports CydaRio

<Serializable()>
Public Class WiezSystemAPulpit
    Implements ISerializable

    Private _ElementSystemu As SystemElementBaza
    Private _ElementPlanszy As IBindToDCCItem
    Public CellSubItemNo_1Base As Integer
    Public BindType As Integer
    Public Tag As Object

    Public ReadOnly Property ElementSystemu() As SystemElementBaza
        Get
            Return _ElementSystemu
        End Get
    End Property

    Public ReadOnly Property ElementPlansz() As IBindToDCCItem
        Get
            Return _ElementPlanszy
        End Get
    End Property

    Public Sub New(ByVal pElementSystemu As SystemElementBaza, ByVal pElementPlanszy As IBindToDCCItem, ByVal NrPodelementuPlanszy As Integer, ByVal RodzajWiezi As Integer)
        CellSubItemNo_1Base = NrPodelementuPlanszy
        BindType = RodzajWiezi
        _ElementSystemu = pElementSystemu
        _ElementPlanszy = pElementPlanszy
        ' Registration on both sides happens before the engine is marked dirty; Odlacz is the
        ' counterpart that removes the link from both lists.
        _ElementSystemu.WieziDoElementowPulpitow.Add(Me)
        _ElementPlanszy.BindList.Add(Me)
        If _ElementSystemu.System IsNot Nothing AndAlso _ElementSystemu.System.Engine IsNot Nothing Then
            _ElementSystemu.System.Engine.Dirty = True
        End If
    End Sub

    ''' <summary>
    ''' Unlike the public constructor, this one neither registers the link in either list nor marks
    ''' the engine dirty.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Dim Wersja As Integer = info.GetInt32("Wersja")
        _ElementSystemu = DirectCast(info.GetValue("ElementSystemu", GetType(SystemElementBaza)), SystemElementBaza)
        If Wersja = 1 Then
            ' Version 1 data is read with CellBase as the declared type, and later versions with
            ' the interface; Tag is present only from version 3.
            _ElementPlanszy = DirectCast(info.GetValue("ElementPlanszy", GetType(CellBase)), IBindToDCCItem)
        Else
            _ElementPlanszy = DirectCast(info.GetValue("ElementPlanszy", GetType(IBindToDCCItem)), IBindToDCCItem)
        End If
        CellSubItemNo_1Base = info.GetInt32("NrPodelementuPlanszy")
        BindType = info.GetInt32("RodzajWiezi")
        If Wersja >= 3 Then
            Tag = info.GetValue("Tag", GetType(Object))
        End If
    End Sub

    <SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True)>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        info.AddValue("ElementSystemu", _ElementSystemu)
        info.AddValue("ElementPlanszy", _ElementPlanszy)
        info.AddValue("NrPodelementuPlanszy", CellSubItemNo_1Base)
        info.AddValue("RodzajWiezi", BindType)
        info.AddValue("Tag", Tag, GetType(Object))
        ' The version is always written as 3, so the next read takes the version 3 path, including
        ' Tag.
        info.AddValue("Wersja", 3)
    End Sub

    ''' <summary>
    ''' Safe to call twice, because each side is cleared after it is detached.
    ''' </summary>
    Public Sub Odlacz()
        If _ElementSystemu IsNot Nothing Then
            Dim el As SystemElementBaza = _ElementSystemu
            el.WieziDoElementowPulpitow.Remove(Me)
            _ElementSystemu = Nothing
            ' When Parameters is missing or KasujNiepotrzebneElemDCC is set, a system element that
            ' has no links left is detached from its System.
            If el.System IsNot Nothing AndAlso el.System.Engine IsNot Nothing AndAlso (el.System.Engine.Parameters Is Nothing OrElse el.System.Engine.Parameters.KasujNiepotrzebneElemDCC) Then
                If el.WieziDoElementowPulpitow.Count = 0 Then
                    el.System = Nothing
                End If
            End If
        End If
        If _ElementPlanszy IsNot Nothing Then
            If _ElementPlanszy.BindList IsNot Nothing Then
                _ElementPlanszy.BindList.Remove(Me)
            End If
            _ElementPlanszy = Nothing
        End If
    End Sub

    Public Overrides Function ToString() As String
        ' After Odlacz the board element is gone, so the base type name is returned.
        If _ElementPlanszy Is Nothing Then
            Return MyBase.ToString()
        Else
            Dim s As String = _ElementPlanszy.GetDescription()
            Dim BindName As String = _ElementPlanszy.GetBindName(Me)
            If BindName <> "" Then
                s = s & " (" & BindName & ")"
            End If
            Return s
        End If
    End Function
End Class
