Imports SymeDor

<TestFixture>
Public Class Collector_Tests

    ' Kolekcja: grupy General (Maker, Scale) i Technical (Year); przedmioty z wartościami
    Private Shared Function MakeCollector(ByVal ParamArray items()() As Object) As Collector
        Dim col As New Collector
        col.ItemPropertyGroups(0).Name = "General"
        Dim tech As ItemPropertyGroup = col.ItemPropertyGroups.AddNew()
        tech.Name = "Technical"
        Dim props() As ItemProperty = {NewProp(col.ItemPropertyGroups(0), "Maker", ItemPropertyTypes.Type_String),
                                       NewProp(col.ItemPropertyGroups(0), "Scale", ItemPropertyTypes.Type_String),
                                       NewProp(tech, "Year", ItemPropertyTypes.Type_Integer)}
        For Each v() As Object In items
            Dim itm As Item = col.Items.AddNew()
            itm.Name = CStr(v(0))
            itm.Description = CStr(v(1))
            For i As Integer = 2 To v.Length - 1
                itm.SetValue_One_FromObject(props(i - 2), v(i))
            Next
        Next
        Return col
    End Function

    Private Shared Function NewProp(ByVal g As ItemPropertyGroup, ByVal name As String, ByVal t As ItemPropertyTypes) As ItemProperty
        Dim p As ItemProperty = g.Properties.AddNew()
        p.Name = name
        p.Type = t
        p.AutoAddNewValues = True
        Return p
    End Function

    Private Shared Function Values(ByVal itm As Item) As String
        Return String.Join(",", itm.Assocations.Select(Function(a) a.ItemValue.ItemProperty.Name & "=" & a.ItemValue.ValueToString))
    End Function

    <Test>
    Public Sub SaveLoad_RoundTrip()
        Dim col As Collector = MakeCollector({"BR 01", "Steam", "Roco", "H0", 1926}, {"Class 66", "Diesel", "Hornby", "00", 1998})
        Dim ms As New IO.MemoryStream
        col.SaveToStream(ms)
        ms.Position = 0
        Dim c2 As Collector = Collector.LoadFromStream(ms)

        Assert.That(c2.ItemPropertyGroups.Select(Function(g) g.Name & ":" & String.Join("+", g.Properties.Select(Function(p) p.Name & "/" & p.Type.ToString()))),
                    [Is].EqualTo({"General:Maker/Type_String+Scale/Type_String", "Technical:Year/Type_Integer"}))
        Assert.That(c2.Items.Select(Function(i) i.Id & " " & i.Name & " " & i.Description & " " & Values(i)),
                    [Is].EqualTo({"1 BR 01 Steam Maker=Roco,Scale=H0,Year=1926", "2 Class 66 Diesel Maker=Hornby,Scale=00,Year=1998"}))
        Dim year As ItemProperty = c2.ItemPropertyGroups(1).Properties(0)
        Assert.That(c2.Items(1).GetValue(year).Value, [Is].EqualTo(1998))
        Assert.That(year.Collector, [Is].SameAs(c2))
        Assert.That(c2.IsReadOnly, [Is].True)
    End Sub

    <Test>
    Public Sub LoadFromStream_RefusesForeignType()
        Dim ms As New IO.MemoryStream
        Dim fmt As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
        fmt.Serialize(ms, New SortedSet(Of String) From {"BR 01"})
        ms.Position = 0

        Assert.Throws(Of Runtime.Serialization.SerializationException)(Sub() Collector.LoadFromStream(ms))
    End Sub

    <Test>
    Public Sub Items_GetFiltered_WithAndWithoutMatch()
        Dim col As Collector = MakeCollector({"BR 01", "", "Roco", "H0", 1926}, {"Class 66", "", "Hornby", "00", 1998}, {"BR 218", "", "Roco", "N", 1971})
        Dim maker As ItemProperty = col.ItemPropertyGroups(0).Properties(0)
        Dim sel As New ItemValuesSelected With {.Prop = maker}
        sel.Values.Add(maker.Values.First(Function(v) v.ValueToString = "Roco"))

        Assert.That(col.Items_GetFiltered(New List(Of ItemValuesSelected) From {sel}, Nothing, Collector.FilterOptions.All).Select(Function(i) i.Name),
                    [Is].EqualTo({"BR 01", "BR 218"}))
        Assert.That(col.Items_GetFiltered(New List(Of ItemValuesSelected) From {sel}, "1998", Collector.FilterOptions.Properties), [Is].Empty)
    End Sub

    <Test>
    Public Sub SaveCSV_Items_QuotesSemicolonAndQuote()
        Dim col As Collector = MakeCollector({"Class 66", "Diesel; ""Shed""", "Hornby", "00", 1998})
        Dim f As String = IO.Path.GetTempFileName()
        Try
            col.SaveCSV_Items(f, col.Items.ToArray())
            Assert.That(IO.File.ReadAllLines(f, Text.Encoding.Default),
                        [Is].EqualTo({"LP;Id;Name;Description;Maker;Scale;Year", "1;1;Class 66;""Diesel; """"Shed"""""";Hornby;00;1998"}))
        Finally
            IO.File.Delete(f)
        End Try
    End Sub

    <Test>
    Public Sub DemoLimit_RefusesToSave101Items()
        Dim col As Collector = MakeCollector()
        For i As Integer = 1 To 100
            col.Items.AddNew()
        Next
        col.SaveToStream(New IO.MemoryStream)
        col.Items.AddNew()
        Dim ex As ApplicationException = Assert.Throws(Of ApplicationException)(Sub() col.SaveToStream(New IO.MemoryStream))
        Assert.That(ex.Message, Does.StartWith("Collector:"))
    End Sub

    <Test>
    Public Sub UrlString_UnknownValue_IsLeftOut()
        Dim col As Collector = MakeCollector({"BR 01", "", "Roco", "H0", 1926}, {"Class 66", "", "Hornby", "00", 1998})
        Dim sel As List(Of ItemValuesSelected) = ItemValuesSelected.FromUrlString("Maker:Roco|Maker:Fleischmann", col)

        Assert.That(ItemValuesSelected.ToUrlString(sel, col), [Is].EqualTo("Maker:Roco"))
        Assert.That(col.Items_GetFiltered(sel, Nothing, Collector.FilterOptions.All).Select(Function(i) i.Name), [Is].EqualTo({"BR 01"}))
    End Sub

    <Test>
    Public Sub SetValue_Colour_MatchesExistingValueWithoutAutoAdd()
        Dim col As New Collector
        Dim colour As ItemProperty = col.ItemPropertyGroups(0).Properties.AddNew()
        colour.Type = ItemPropertyTypes.Type_Color
        Dim red As ItemValue = colour.ValuesMain.AddNew()
        red.Value = Drawing.Color.Red
        Dim itm As Item = col.Items.AddNew()
        itm.SetValue_One_FromObject(colour, Drawing.Color.Red)

        Assert.That(itm.GetValue(colour), [Is].SameAs(red))
    End Sub

    <Test>
    Public Sub RemoveProperty_DropsItsShownColumn()
        Dim col As Collector = MakeCollector()
        Dim scale As ItemProperty = col.ItemPropertyGroups(0).Properties(1)
        col.ShowProperties.Add(New ShowProperty(col, scale))
        col.ItemPropertyGroups(0).Properties.Remove(scale)

        Assert.That(col.ShowProperties, [Is].Empty)
    End Sub

    <Test>
    Public Sub SubDir_RenameAndClear_WithMissingOrExistingFolder()
        Dim col As Collector = MakeCollector({"BR 01", "", "Roco", "H0", 1926})
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "SymeDorTest_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Try
            col.BasePath = dir
            Dim itm As Item = col.Items(0)
            itm.SubDir = "a"
            itm.SubDir = "b"                                  ' folder "a" was never created
            col.BasePath = IO.Path.Combine(dir, "new")        ' folder "b" neither
            Assert.That(itm.SubDir_FullPath(), [Is].EqualTo(IO.Path.Combine(dir, "new", "b")))
            IO.Directory.CreateDirectory(itm.SubDir_FullPath())
            itm.SubDir = ""
            Assert.That(itm.SubDir, [Is].Empty)
        Finally
            IO.Directory.Delete(dir, True)
        End Try
    End Sub

    <Test>
    Public Sub SaveCSV_Items_QuotesValueWithSemicolon()
        Dim col As Collector = MakeCollector({"BR 01", "", "Roco; Fleischmann", "H0", 1926})
        Dim f As String = IO.Path.GetTempFileName()
        Try
            col.SaveCSV_Items(f, col.Items.ToArray())
            Assert.That(IO.File.ReadAllLines(f, Text.Encoding.Default)(1), [Is].EqualTo("1;1;BR 01;;""Roco; Fleischmann"";H0;1926"))
        Finally
            IO.File.Delete(f)
        End Try
    End Sub

End Class
