Imports System.IO
Imports WelraTix

' Layout files through DccEngine as Form_Start uses it: New DccEngine + Init, Save, DccEngine.Load,
' and the engine export/import (SaveToXML_Trains / LoadFromXML_Trains). All inside the demo limits.
<TestFixture>
Public Class DccEngineFileTests


    Private m_Dir As String

    <SetUp>
    Public Sub SetUp()
        m_Dir = Path.Combine(Path.GetTempPath(), "WelraTixTests_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(m_Dir)
    End Sub

    <TearDown>
    Public Sub TearDown()
        Directory.Delete(m_Dir, True)
    End Sub

    Private Shared Function NewEngine() As DccEngine
        Dim e As New DccEngine()
        e.Init(New NoLog, True)
        Return e
    End Function

    Private Shared Function AddTrain(e As DccEngine, name As String) As Train
        Dim t As Train = e.Trains.AddNew()
        t.Name = name
        Return t
    End Function

    <Test>
    Public Sub Save_Load_KeepsCellsAndTrains()
        Dim e = NewEngine()
        Dim sh As Sheet = e.Sheets(0)
        sh.Cells_Set(0, 0, New PlanszaTor(Corners.Corner7_Left, Corners.Corner3_Right))
        sh.Cells_Set(1, 0, New Switch(Corners.Corner7_Left, Corners.Corner3_Right, Corners.Corner2_RightTop))
        sh.Cells_Set(2, 0, New PlanszaTor(Corners.Corner7_Left, Corners.Corner3_Right))
        Dim b As New Block()
        b.Engine = e
        sh.Cells_Get(2, 0).Block = b
        AddTrain(e, "BR 52").Address = 52
        AddTrain(e, "ET 22").Address = 22

        Dim file = Path.Combine(m_Dir, "layout.plansza")
        e.Save(file)
        Dim e2 = DccEngine.Load(file)

        Dim sh2 As Sheet = e2.Sheets(0)
        Assert.That(sh2.Cells_Get(0, 0), [Is].TypeOf(Of PlanszaTor)())
        Assert.That(sh2.Cells_Get(1, 0), [Is].TypeOf(Of Switch)())
        Assert.That(e2.Blocks.Count, [Is].EqualTo(1))
        Dim b2 = CType(e2.Blocks(0), Block)
        Assert.That(b2.Name, [Is].EqualTo(b.Name))
        Assert.That(sh2.Cells_Get(2, 0).Block, [Is].SameAs(b2))
        Assert.That(e2.Trains.Select(Function(t) t.Name & "/" & t.Address), [Is].EqualTo({"BR 52/52", "ET 22/22"}))
    End Sub

    <Test>
    Public Sub Save_SixTrains_RefusedInDemo()
        Dim e = NewEngine()
        For i = 1 To 6
            AddTrain(e, "T" & i)
        Next
        Dim file = Path.Combine(m_Dir, "six.plansza")
        Dim ex = Assert.Throws(Of ApplicationException)(Sub() e.Save(file))
        StringAssert.Contains("5", ex.Message)
        Assert.That(System.IO.File.Exists(file), [Is].False)
    End Sub

    <Test>
    Public Sub SaveToXMLTrains_LoadFromXMLTrains_SameTrains()
        Dim e = NewEngine()
        Dim a = AddTrain(e, "BR 52")
        a.Address = 52
        a.Speed_MaximumKmH = 80
        AddTrain(e, "ET 22").Address = 22

        Dim file = Path.Combine(m_Dir, "engines.xml")
        e.SaveToXML_Trains(file, Nothing)
        Dim e2 = NewEngine()
        e2.LoadFromXML_Trains(file, Nothing)

        Assert.That(e2.Trains.Select(Function(t) t.Name & "/" & t.Address & "/" & t.Speed_MaximumKmH),
                    [Is].EqualTo({"BR 52/52/80", "ET 22/22/0"}))
    End Sub

    <Test>
    Public Sub Trains_MoveUp_KeepsTheTrainsGroups()
        Dim e = NewEngine()
        AddTrain(e, "BR 52")
        Dim t = AddTrain(e, "ET 22")
        Dim g As New TrainGroup("Towarowe")
        e.TrainGroups.Add(g)
        t.TrainGroups.Add(g)

        Assert.That(e.Trains.MoveUp(t), [Is].True)
        Assert.That(e.Trains.IndexOf(t), [Is].EqualTo(0))
        Assert.That(t.TrainGroups.Count, [Is].EqualTo(1))
    End Sub

End Class
