Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.IO
Imports WelraTix
Imports WelraTix.Shapes

' A sheet's drawings through DccEngine's own Save and Load of a layout file.
<TestFixture>
Public Class ShapesFileTests

    Private Shared Function Pt(x As Integer, y As Integer) As RelativePoint
        Dim p As New RelativePoint()
        p.X = x
        p.Y = y
        Return p
    End Function

    <Test>
    Public Sub Save_Load_KeepsShapesAndTheirChangesMarkTheLayout()
        Dim e As New DccEngine()
        e.Init(New NoLog, True)
        Dim shapes As ShapeList = e.Sheets(0).Shapes
        Dim line As New Shape_Lines(False)
        line.BorderColor = Color.Red
        line.Points.Add(Pt(1, 1))
        line.Points.Add(Pt(4, 1))
        line.Points.Add(Pt(4, 3))
        shapes.Add(line)
        Dim rect As New Shape_Rect()
        rect.Points.Add(Pt(5, 5))
        rect.Points.Add(Pt(8, 7))
        rect.Filled = True
        rect.FillColor1 = Color.Yellow
        rect.FillColor2 = Color.Blue
        rect.FillMode = LinearGradientMode.ForwardDiagonal
        shapes.Add(rect)
        Dim circle As New Shape_Circle()
        circle.Points.Add(Pt(10, 10))
        circle.Points.Add(Pt(11, 11))
        shapes.Add(circle)
        Dim text As New Shape_Text()
        text.Text = "Station"
        text.Points.Add(Pt(2, 8))
        shapes.Add(text)
        shapes.Add(New Shape_Rect(New Bitmap(60, 30)))
        shapes(4).Points.Add(Pt(12, 1))
        shapes(4).Points.Add(Pt(14, 2))

        Dim file = Path.Combine(Path.GetTempPath(), "ShapesFileTests_" & Guid.NewGuid().ToString("N") & ".plansza")
        Dim e2 As DccEngine
        Try
            e.Save(file)
            e2 = DccEngine.Load(file)
        Finally
            System.IO.File.Delete(file)
        End Try

        Dim sh2 As Sheet = e2.Sheets(0)
        Dim shapes2 As ShapeList = sh2.Shapes
        Assert.That(shapes2.Select(Function(s) s.GetType().Name & ":" & String.Join(" ", s.Points.Select(Function(p) p.X & "," & p.Y))),
                    [Is].EqualTo({"Shape_Lines:1,1 4,1 4,3", "Shape_Rect:5,5 8,7", "Shape_Circle:10,10 11,11", "Shape_Text:2,8", "Shape_Rect:12,1 14,2"}))
        Assert.That(shapes2(0).BorderColor.ToArgb(), [Is].EqualTo(Color.Red.ToArgb()))
        Dim rect2 = CType(shapes2(1), Shape_Rect)
        Assert.That({rect2.Filled, rect2.FillColor1.ToArgb() = Color.Yellow.ToArgb(), rect2.FillColor2.ToArgb() = Color.Blue.ToArgb()}, [Is].All.True)
        Assert.That(rect2.FillMode, [Is].EqualTo(LinearGradientMode.ForwardDiagonal))
        Assert.That(CType(shapes2(3), Shape_Text).Text, [Is].EqualTo("Station"))
        Assert.That(CType(shapes2(4), Shape_Rect).Picture.Size, [Is].EqualTo(New Size(60, 30)))

        ' Moving a loaded point reaches the sheet once through the point list and the shape list.
        Dim refreshes As Integer = 0
        AddHandler sh2.Shape_RefreshEvent, Sub(s, shp) refreshes += 1
        Assert.That(e2.Dirty, [Is].False)
        shapes2(0).Points(2).X = 6
        Assert.That(e2.Dirty, [Is].True)
        Assert.That(refreshes, [Is].EqualTo(2))
    End Sub

    ' A line is hit (PlanszaCtrl.ZnajdzShape, whose result the delete tool removes) only by a 7x7
    ' square on the segment, not by one on the line's extension beyond its end.
    <Test>
    Public Sub Line_HitTest_OnlyOnTheSegment()
        Dim e As New DccEngine()
        e.Init(New NoLog, True)
        Dim line As New Shape_Lines(True)
        line.Points.Add(Pt(1, 1))
        line.Points.Add(Pt(4, 2))
        Using bmp As New Bitmap(10, 10), g As Graphics = Graphics.FromImage(bmp)
            Dim par As New Sheet_DrawParam(e.Sheets(0), g)
            Dim c As Integer = par.CellSizeInPixels
            Assert.That(line.IsInside(New Rectangle(5 * c \ 2 - 3, 3 * c \ 2 - 3, 7, 7), par), [Is].True)
            Assert.That(line.IsInside(New Rectangle(7 * c - 3, 3 * c - 3, 7, 7), par), [Is].False)
        End Using
    End Sub

End Class
