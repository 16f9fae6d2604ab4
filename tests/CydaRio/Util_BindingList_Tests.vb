Imports System.IO
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports CydaRio

<TestFixture>
Public Class Util_BindingList_Tests

    <Serializable>
    Public Class Wagon
        Implements ICloneable
        Public Nazwa As String
        Public Sub New(ByVal n As String)
            Nazwa = n
        End Sub
        Public Function Clone() As Object Implements ICloneable.Clone
            Return New Wagon(Nazwa)
        End Function
    End Class

    ' Records IsInMoving of this list and of the source list at each insert, as ItemValue_List does.
    <Serializable>
    Public Class WagonList
        Inherits Util_BindingList2(Of Wagon)
        Public Wstawienia As New List(Of Boolean)
        Public Sub New()
        End Sub
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
            Wstawienia = New List(Of Boolean)
            Nazwa = info.GetString("Wersja2")
        End Sub
        Public Nazwa As String
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
            info.AddValue("Wersja2", Nazwa)
        End Sub
        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Wagon)
            Wstawienia.Add(IsInMoving)
            MyBase.InsertItem(index, item)
        End Sub
    End Class

    Private Shared Function Lista(ParamArray n() As String) As WagonList
        Dim l As New WagonList()
        For Each s In n
            l.Add(New Wagon(s))
        Next
        l.Wstawienia.Clear()
        Return l
    End Function

    Private Shared Function Nazwy(ByVal l As WagonList) As String
        Return String.Join(",", l.Select(Function(w) w.Nazwa))
    End Function

    <Test>
    Public Sub MoveItem_WithinTheList_CountsTheTargetBeforeTheRemoval()
        Dim l = Lista("A", "B", "C", "D", "E")
        l.MoveItem(2, 1)
        Assert.AreEqual("A,C,B,D,E", Nazwy(l))
        l.MoveItem(1, 3)
        Assert.AreEqual("A,B,C,D,E", Nazwy(l))
        l.MoveItem(4, 0)
        Assert.AreEqual("E,A,B,C,D", Nazwy(l))
        l.MoveItem(0, 5)
        Assert.AreEqual("A,B,C,D,E", Nazwy(l))
        Assert.IsTrue(l.MoveUp(l(1)))
        Assert.IsFalse(l.MoveUp(l(0)))
        Assert.IsFalse(l.MoveDown(l(4)))
        Assert.AreEqual("B,A,C,D,E", Nazwy(l))
        Assert.IsTrue(l.Wstawienia.All(Function(b) b))
        Assert.IsFalse(l.IsInMoving)
    End Sub

    <Test>
    Public Sub MoveItem_ToAnotherList_InsertsThereWhileBothAreMoving()
        Dim l = Lista("A", "B", "C")
        Dim inna = Lista("X", "Y")
        Dim w = l.MoveItem(1, 1, inna)
        Assert.AreEqual("B", w.Nazwa)
        Assert.AreEqual("A,C", Nazwy(l))
        Assert.AreEqual("X,B,Y", Nazwy(inna))
        Assert.AreEqual({True}, inna.Wstawienia.ToArray())
        Assert.IsFalse(l.IsInMoving OrElse inna.IsInMoving)
    End Sub

    <Test>
    Public Sub SaveTo_LoadFrom_SurviveABinaryFormatterRoundTrip()
        Dim l = Lista("A", "B")
        l.Nazwa = "pociag"
        Dim ms As New MemoryStream()
        Dim bf As New BinaryFormatter()
        bf.Serialize(ms, l)
        ms.Position = 0
        Dim l2 As WagonList = bf.Deserialize(ms)
        Assert.AreEqual("A,B", Nazwy(l2))
        Assert.AreEqual("pociag", l2.Nazwa)
    End Sub

    <Test>
    Public Sub CloneTo_GivesEqualButSeparateItems()
        Dim l = Lista("A", "B")
        Dim kopia = Lista()
        l.CloneTo(kopia)
        Assert.AreEqual("A,B", Nazwy(kopia))
        Assert.AreNotSame(l(0), kopia(0))
    End Sub

End Class
