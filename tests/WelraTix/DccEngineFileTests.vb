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

End Class
