' Example for SymeDor: a small collection of model locomotives with two property groups, saved,
' loaded back, filtered and exported to XML, CSV and Excel (the stand-in in stubs/Excel saves the
' sheet as CSV). Files go to the folder given as argument 0, or to SymeDorExample in the temp
' folder. Without a licence the demo limit of 100 items applies.
Imports SymeDor

Module Program

    Sub Main(ByVal args() As String)
        Dim dir As String = If(args.Length > 0, args(0), IO.Path.Combine(IO.Path.GetTempPath(), "SymeDorExample"))
        IO.Directory.CreateDirectory(dir)

        ' Kolekcja z dwiema grupami własności
        Dim col As New Collector
        Dim gMain As ItemPropertyGroup = col.ItemPropertyGroups(0)
        gMain.Name = "General"
        Dim gTech As ItemPropertyGroup = col.ItemPropertyGroups.AddNew()
        gTech.Name = "Technical"
        Dim pMaker As ItemProperty = NewProperty(gMain, "Maker", ItemPropertyTypes.Type_String)
        Dim pScale As ItemProperty = NewProperty(gMain, "Scale", ItemPropertyTypes.Type_String)
        Dim pYear As ItemProperty = NewProperty(gTech, "Year", ItemPropertyTypes.Type_Integer)
        Dim pPrice As ItemProperty = NewProperty(gTech, "Price", ItemPropertyTypes.Type_Money)

        ' Przedmioty z wartościami (nowe wartości dodają się same: AutoAddNewValues)
        AddItem(col, "BR 01", "Express steam engine", pMaker, "Roco", pScale, "H0", pYear, 1926, pPrice, 249.9D)
        AddItem(col, "Class 66", "Diesel; ""Shed""", pMaker, "Hornby", pScale, "00", pYear, 1998, pPrice, 139D)
        AddItem(col, "BR 218", "Diesel-hydraulic", pMaker, "Roco", pScale, "N", pYear, 1971, pPrice, 119.5D)
        For Each p As ItemPropertyGroup In col.ItemPropertyGroups
            Console.WriteLine("Group {0}: {1}", p.Name, String.Join(", ", p.Properties.Select(Function(x) x.Name & " (" & x.Type.ToString() & ")")))
        Next
        Console.WriteLine("Created a collection of {0} items", col.Items.Count)

        ' Zapis i odczyt
        Dim file As String = IO.Path.Combine(dir, "locomotives.gbb")
        Using s As New IO.FileStream(file, IO.FileMode.Create)
            col.SaveToStream(s)
        End Using
        col = Collector.LoadFromFile(file)
        Console.WriteLine("Saved to {0} and loaded back: {1} items, {2} groups", file, col.Items.Count, col.ItemPropertyGroups.Count)
        For Each itm As Item In col.Items
            Console.WriteLine("  {0} {1}: {2}", itm.Id, itm.Name, String.Join(", ", itm.Assocations.Select(Function(a) a.ItemValue.ItemProperty.Name & "=" & a.ItemValue.ValueToString)))
        Next

        ' Filtrowanie: po wartości własności i po tekście
        pMaker = col.ItemPropertyGroups(0).Properties(0)
        Dim sel As New ItemValuesSelected
        sel.Prop = pMaker
        sel.Values.AddRange(pMaker.Values.Where(Function(v) v.ValueToString = "Roco"))
        Dim roco As List(Of Item) = col.Items_GetFiltered(New List(Of ItemValuesSelected) From {sel}, Nothing, Collector.FilterOptions.All)
        Console.WriteLine("Filter Maker=Roco: {0}", String.Join(", ", roco))
        Dim br As List(Of Item) = col.Items_GetFiltered(Nothing, "br", Collector.FilterOptions.Name)
        Console.WriteLine("Filter name with 'br': {0}", String.Join(", ", br))

        ' Eksport
        Dim items() As Item = col.Items.ToArray()
        Dim xmlProps As String = IO.Path.Combine(dir, "properties.xml")
        col.SaveXML_Properties(xmlProps)
        Console.WriteLine("XML properties: {0} ({1} bytes)", xmlProps, New IO.FileInfo(xmlProps).Length)
        Dim xmlItems As String = IO.Path.Combine(dir, "items.xml")
        col.SaveXML_Items(xmlItems, items, False)
        Console.WriteLine("XML items: {0} ({1} bytes)", xmlItems, New IO.FileInfo(xmlItems).Length)
        Dim csv As String = IO.Path.Combine(dir, "items.csv")
        col.SaveCSV_Items(csv, items)
        Console.WriteLine("CSV: {0}", csv)
        Console.Write(IO.File.ReadAllText(csv, Text.Encoding.Default))
        Dim xls As String = IO.Path.Combine(dir, "items-excel.csv")
        col.SaveExcel_Items(xls, items, False)
        Console.WriteLine("Excel (stand-in, sheet saved as CSV): {0}", xls)
        Console.Write(IO.File.ReadAllText(xls))
    End Sub

    Private Function NewProperty(ByVal g As ItemPropertyGroup, ByVal name As String, ByVal t As ItemPropertyTypes) As ItemProperty
        Dim p As ItemProperty = g.Properties.AddNew()
        p.Name = name
        p.Type = t
        p.AutoAddNewValues = True
        Return p
    End Function

    ' values: pary (własność, wartość)
    Private Sub AddItem(ByVal col As Collector, ByVal name As String, ByVal desc As String, ByVal ParamArray values() As Object)
        Dim itm As Item = col.Items.AddNew()
        itm.Name = name
        itm.Description = desc
        For i As Integer = 0 To values.Length - 1 Step 2
            itm.SetValue_One_FromObject(CType(values(i), ItemProperty), values(i + 1))
        Next
    End Sub

End Module
