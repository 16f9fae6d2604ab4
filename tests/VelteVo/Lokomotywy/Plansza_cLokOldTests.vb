Imports System.Windows.Forms
Imports WelraTix
Imports VelteVo

' The engine list of the main window (Plansza_Lokomotywy, one Plansza_cLokOld per engine) as
' Form_Start shows it: every part the engine's ShowUI options leave shown lies inside its box,
' apart from the others, and the name line carries the engine's name.
<TestFixture>
Public Class Plansza_cLokOldTests

    <Test>
    Public Sub EngineBoxes_ShowEveryPartInsideAndApart()
        Dim e As New DccEngine()
        e.Init(New NoLog, True)
        Dim zwykla = e.Trains.AddNew() : zwykla.Name = "BR 01"
        Dim wszystko = e.Trains.AddNew() : wszystko.Name = "ET 22"
        For i = 1 To 5 : wszystko.ShowUI(CType(i, Train.ShowUIType)) = True : Next
        wszystko.ShowUI(Train.ShowUIType.ShowUI_Picture) = False
        wszystko.DistanceShow = True : wszystko.CoalShow = True
        Dim f As New Form With {.Size = New Drawing.Size(300, 800)}
        Dim lista As New Plansza_Lokomotywy With {.Dock = DockStyle.Fill}
        f.Controls.Add(lista)
        f.Show()
        lista.Engine = e
        Application.DoEvents()

        Dim boxes = lista.Controls(0).Controls(0).Controls(0).Controls.Cast(Of Plansza_cLokOld)().ToList()
        Assert.That(boxes.Count, [Is].EqualTo(2))
        For Each box In boxes
            Dim shown = box.Controls.Cast(Of Control)().Where(Function(c) c.Visible AndAlso c.Left >= 0).ToList()
            For Each c In shown
                Assert.That(box.ClientRectangle.Contains(c.Bounds), box.OurTrain.Name & ": " & c.Name & " " & c.Bounds.ToString())
                For Each d In shown.Where(Function(x) x IsNot c)
                    Assert.That(c.Bounds.IntersectsWith(d.Bounds), [Is].False, box.OurTrain.Name & ": " & c.Name & " / " & d.Name)
                Next
            Next
        Next
        Assert.That(boxes(0).Controls("Label_Nazwa").Text, [Is].EqualTo("BR 01"))
        Assert.That(boxes(1).Controls("Label_NazwaGorna").Text, [Is].EqualTo("ET 22"))
        Assert.That(boxes(1).Controls.Cast(Of Control)().Count(Function(c) c.Visible AndAlso c.Name Like "Button_F*"), [Is].EqualTo(29))
        f.Dispose()
        e.Shutdown()
    End Sub

End Class
