Imports System.ComponentModel
Imports System.Xml
Imports System.Drawing

<Serializable()> _
Public Class Collector
    Implements Runtime.Serialization.ISerializable

    Friend Const DEMO_LIMIT_ITEMS = 100
    Public Bob As BobEngine

    Private m_WersjaGlobalna As Integer = 1

    ' Wersja 0.... kolekcja prototypostwowa.
    ' Wersja 0.11 -> Wszystkie sprawdzone i idące na produkcję kolekcje mają wersję 0.11
    Private Const _Wersja As Integer = 11

    Public Event OnIsReadOnlyChanged(ByVal sender As Object)
    Private m_BasePath As String
    Private m_IsReadOnly As Boolean
    Private m_Name_Width As Integer = 200 ' Szerokoœæ kolumny Name
    Private m_NoOfPictures_Width As Integer = 50 ' Szerokoœæ kolumny NoOfPictures
    Private m_Dirty As Boolean
    Private m_ColorBack As Color = Drawing.Color.FromArgb(192, 192, 0)
    Private m_ColorA As Color = Drawing.Color.Yellow
    Private m_ColorB As Color = Drawing.Color.FromArgb(255, 255, 128)
    Friend m_ItemPropertyGroups As New ItemPropertyGroup_List(Me)
    Private m_Items As New Item_List(Me)
    Private m_UI_SplitterDistance1, m_UI_SplitterDistance2, m_UI_SplitterDistance3, m_UI_SplitterDistance4 As Integer ' Pozycjonowanie tego co user wyciupcia² ostatnio

    Public ReadOnly ShowProperties As New ShowProperty_List(Me)

    Private m_ShowNoOfPictures As Boolean = True

    Private m_Reports As New Report_List(Me)

    Public Property BasePath() As String
        Get
            BasePath = m_BasePath
        End Get
        Set(Value As String)
            If Value = m_BasePath Then Exit Property

            Dim BackUpPath, NewPath As String
            BackUpPath = m_BasePath
            NewPath = Value

            ' jeœli by³a kolekcja obrazków to przenieœ je do nowej lokalizacji
            If BackUpPath IsNot Nothing AndAlso BackUpPath.Length > 0 Then
                For Each itm As Item In Items
                    If itm.SubDir.Length > 0 AndAlso System.IO.Directory.Exists(Item.SubDir_FullPath(BackUpPath, itm.SubDir)) Then
                        Item.CopySubDir( _
                            Item.SubDir_FullPath(BackUpPath, itm.SubDir), _
                            Item.SubDir_FullPath(NewPath, itm.SubDir), _
                            True, False)
                    End If
                Next
            End If
            m_BasePath = Value

        End Set
    End Property

    Public Property IsReadOnly() As Boolean
        Get
            IsReadOnly = m_IsReadOnly
        End Get
        Set(Value As Boolean)
            If m_IsReadOnly <> Value Then
                m_IsReadOnly = Value
                RaiseEvent OnIsReadOnlyChanged(Me)
            End If
        End Set
    End Property

    Public Property UI_Name_Width() As Integer
        Get
            Return m_Name_Width
        End Get
        Set(Value As Integer)
            If Value < 5 Then Value = 5
            If m_Name_Width <> Value Then
                m_Name_Width = Value
                Me.Dirty = True
            End If
        End Set
    End Property

    Public Property UI_NoOfPictures_Width() As Integer
        Get
            Return m_NoOfPictures_Width
        End Get
        Set(Value As Integer)
            If m_NoOfPictures_Width <> Value Then
                m_NoOfPictures_Width = Value
                Me.Dirty = True
            End If
        End Set
    End Property

    Public Property Dirty() As Boolean
        Get
            Return m_Dirty
        End Get
        Set(Value As Boolean)
            If m_Dirty = Value Then Exit Property
            m_Dirty = Value
        End Set
    End Property

    Public Property UI_ColorBack() As Color
        Get
            Return m_ColorBack
        End Get
        Set(Value As Color)
            If m_ColorBack <> Value Then
                m_ColorBack = Value
                Me.Dirty = True
            End If
        End Set
    End Property

    Public Property UI_ColorA() As Color
        Get
            Return m_ColorA
        End Get
        Set(Value As Color)
            If m_ColorA <> Value Then
                m_ColorA = Value
                Me.Dirty = True
            End If
        End Set
    End Property

    Public Property UI_ColorB() As Color
        Get
            Return m_ColorB
        End Get
        Set(Value As Color)
            If m_ColorB <> Value Then
                m_ColorB = Value
                Me.Dirty = True
            End If
        End Set
    End Property

    Public ReadOnly Property ItemPropertyGroups() As ItemPropertyGroup_List
        Get
            Return m_ItemPropertyGroups
        End Get
    End Property

    Public ReadOnly Property Items() As Item_List
        Get
            Return m_Items
        End Get
    End Property

    Public Property UI_SplitterDistance1() As Integer
        Get
            Return m_UI_SplitterDistance1
        End Get
        Set(Value As Integer)
            If Value <> m_UI_SplitterDistance1 Then
                m_UI_SplitterDistance1 = Value
                Me.Dirty = True
            End If
        End Set
    End Property

    Public Property UI_SplitterDistance2() As Integer
        Get
            Return m_UI_SplitterDistance2
        End Get
        Set(Value As Integer)
            If Value <> m_UI_SplitterDistance2 Then
                m_UI_SplitterDistance2 = Value
                Me.Dirty = True
            End If
        End Set
    End Property

    Public Property UI_SplitterDistance3() As Integer
        Get
            Return m_UI_SplitterDistance3
        End Get
        Set(Value As Integer)
            If Value <> m_UI_SplitterDistance3 Then
                m_UI_SplitterDistance3 = Value
                Me.Dirty = True
            End If
        End Set
    End Property

    Public Property UI_SplitterDistance4() As Integer
        Get
            Return m_UI_SplitterDistance4
        End Get
        Set(Value As Integer)
            If Value <> m_UI_SplitterDistance4 Then
                m_UI_SplitterDistance4 = Value
                Me.Dirty = True
            End If
        End Set
    End Property

    Public Property ShowNoOfPictures() As Boolean
        Get
            Return m_ShowNoOfPictures
        End Get
        Set(Value As Boolean)
            If Value <> m_ShowNoOfPictures Then
                m_ShowNoOfPictures = Value
                Me.Dirty = True
            End If
        End Set
    End Property

    Public ReadOnly Property Reports() As Report_List
        Get
            Return m_Reports
        End Get
    End Property

    Public Enum FilterOptions
        All = 0
        Name = 1
        Properties = 2
    End Enum

    Sub New()
        Bob = BobEngine.Instance

        m_ItemPropertyGroups.AddNew()

        AddHandler m_Reports.ListChanged, AddressOf ChildListChanges

    End Sub

    ' konstruktor deserializuj¹cy
    Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, _
                      ByVal context As Runtime.Serialization.StreamingContext)
        Bob = BobEngine.Instance

        Dim Wersja As Integer = info.GetInt32("Wersja")

        ' pobranie przedmiotów i grup 
        m_Items = info.GetValue("Items", GetType(Item_List))
        m_ItemPropertyGroups = info.GetValue("ItemPropertyGroups", GetType(ItemPropertyGroup_List))

        If Wersja >= 2 Then
            m_ColorBack = Drawing.Color.FromArgb(info.GetInt32("ColorBack"))
            m_ColorA = Drawing.Color.FromArgb(info.GetInt32("ColorA"))
            m_ColorB = Drawing.Color.FromArgb(info.GetInt32("ColorB"))
        End If

        If Wersja >= 3 Then
            ' Pobraæ co ma byæ "na widoku"
            ShowProperties = info.GetValue("ShowProperties", GetType(ShowProperty_List))
        End If

        If Wersja >= 4 Then
            m_NoOfPictures_Width = info.GetInt32("NoOfPictures_Width")
        End If

        If Wersja >= 6 Then
            m_Reports = info.GetValue("Reports", GetType(Report_List))
        Else
            m_Reports = New Report_List(Me)
        End If

        If Wersja >= 7 Then
            m_WersjaGlobalna = info.GetInt32("WersjaGlobalna")
        Else
            m_WersjaGlobalna = 1
        End If

        If Wersja >= 8 Then
            m_Name_Width = info.GetInt32("Name_Width")
        End If

        If Wersja >= 9 Then
            m_ShowNoOfPictures = info.GetBoolean("ShowNoOfPictures")
        Else
            m_ShowNoOfPictures = True
        End If

        If Wersja >= 10 Then
            m_UI_SplitterDistance1 = info.GetInt32("UI_SplitterDistance1")
            m_UI_SplitterDistance2 = info.GetInt32("UI_SplitterDistance2")
            m_UI_SplitterDistance3 = info.GetInt32("UI_SplitterDistance3")
        End If

        If Wersja >= 11 Then
            m_UI_SplitterDistance4 = info.GetInt32("UI_SplitterDistance4")
        End If

        AddHandler m_Reports.ListChanged, AddressOf ChildListChanges

    End Sub

    Private Sub ChildListChanges(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs)
        Me.Dirty = True
    End Sub


    ' serializacja
    <Security.Permissions.SecurityPermission( _
      Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, _
                      ByVal context As Runtime.Serialization.StreamingContext) _
                      Implements Runtime.Serialization.ISerializable.GetObjectData

        If Bob.CheckLevel(0) Then
            If Items.Count > DEMO_LIMIT_ITEMS Then
                Throw New ApplicationException( _
                    String.Format(My.Resources.Collector_DEMO, DEMO_LIMIT_ITEMS))
            End If
        End If

        info.AddValue("Items", m_Items, GetType(Item_List))
        info.AddValue("ItemPropertyGroups", m_ItemPropertyGroups, GetType(ItemPropertyGroup_List))

        info.AddValue("ColorBack", m_ColorBack.ToArgb)
        info.AddValue("ColorA", m_ColorA.ToArgb)
        info.AddValue("ColorB", m_ColorB.ToArgb)

        info.AddValue("ShowProperties", ShowProperties)

        info.AddValue("NoOfPictures_Width", m_NoOfPictures_Width)
        info.AddValue("Reports", m_Reports)
        info.AddValue("WersjaGlobalna", m_WersjaGlobalna)
        info.AddValue("Name_Width", m_Name_Width)
        info.AddValue("ShowNoOfPictures", m_ShowNoOfPictures)
        info.AddValue("UI_SplitterDistance1", m_UI_SplitterDistance1)
        info.AddValue("UI_SplitterDistance2", m_UI_SplitterDistance2)
        info.AddValue("UI_SplitterDistance3", m_UI_SplitterDistance3)
        info.AddValue("UI_SplitterDistance4", m_UI_SplitterDistance4)
        info.AddValue("Wersja", _Wersja)
    End Sub


    Shared Function LoadFromFile(ByVal FileName As String) As Collector
        ' nowy formater
        Using fs As New System.IO.FileStream(FileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
            Return LoadFromStream(fs)
        End Using
    End Function

    Shared Function LoadFromStream(ByVal str As IO.Stream) As Collector
        Try
            Dim fmt As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter With {.Binder = New CollectionBinder}
            Dim Nowe As Collector = CType(fmt.Deserialize(str), Collector)
            str.Close()
            Nowe.IsReadOnly = True
            Return Nowe
        Catch ex As System.Exception
            If ex.InnerException IsNot Nothing Then
                Throw ex.InnerException
            Else
                Throw
            End If
        End Try

    End Function

    ' Admits only the types a collection file holds: SymeDor's own types, Lists of them (inside
    ' the BindingLists) and Color (colour values); any other type in the file is refused.
    Private Class CollectionBinder
        Inherits System.Runtime.Serialization.SerializationBinder

        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            Dim t As Type = Type.GetType(typeName & ", " & assemblyName, False)
            If Not IsAdmitted(t) Then
                Throw New System.Runtime.Serialization.SerializationException("Type not allowed in a collection file: " & typeName)
            End If
            Return t
        End Function

        Private Shared Function IsAdmitted(ByVal t As Type) As Boolean
            If t Is Nothing Then Return False
            If t.IsGenericType AndAlso t.GetGenericTypeDefinition() Is GetType(List(Of )) Then Return IsAdmitted(t.GetGenericArguments()(0))
            Return t.Assembly Is GetType(Collector).Assembly OrElse t Is GetType(Color)
        End Function
    End Class

    Public Sub SaveToStream(ByVal str As IO.Stream)
        Dim fmt As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
        fmt.Serialize(str, Me)
    End Sub

    ' ten obiekt oraz metoda statyczna LoadFromFile definiuj¹ format pliku GBB
    Public Sub SaveXML_Properties(ByVal FileName As String)
        Dim XmlSettings As New XmlWriterSettings

        XmlSettings.Indent = True
        XmlSettings.CloseOutput = True
        XmlSettings.Encoding = System.Text.Encoding.Default

        Using xw As XmlWriter = XmlWriter.Create(FileName, XmlSettings)
            xw.WriteStartDocument(True)
            xw.WriteStartElement("GbbCollection")
            SaveXML_Properties(xw)
            xw.WriteEndElement()
            xw.WriteEndDocument()
            xw.Close()
        End Using

    End Sub

    Public Sub SaveXML_Properties(ByVal x As XmlWriter)
        ' zapisz definicje w³asnoœci
        For Each p As ItemPropertyGroup In ItemPropertyGroups
            p.XMLSave(x)
        Next
    End Sub

    Public Sub SaveXML_Items(ByVal FileName As String, _
                             ByVal itms() As Item, _
                             ByVal WithPictures As Boolean)

        Dim XmlSettings As New XmlWriterSettings

        XmlSettings.Indent = True
        XmlSettings.CloseOutput = True
        XmlSettings.Encoding = System.Text.Encoding.Default

        Using xw As XmlWriter = XmlWriter.Create(FileName, XmlSettings)
            xw.WriteStartDocument(True)
            xw.WriteStartElement("GbbCollection")
            SaveXML_Items(xw, itms, WithPictures)
            xw.WriteEndElement()
            xw.WriteEndDocument()
            xw.Close()
        End Using

    End Sub

    Public Sub SaveXML_Items(ByVal x As XmlWriter, _
                             ByVal itms() As Item, _
                             ByVal WithPictures As Boolean)
        For Each itm As Item In itms
            If itm IsNot Nothing Then
                itm.SaveXML(x, WithPictures)
            End If
        Next
    End Sub

    Public Sub SaveExcel_Items(ByVal FileName As String, _
                               ByVal itms() As Item, _
                               ByVal WithPictures As Boolean)

        Dim Excel As Object = Nothing
        Dim ExcelW, ExcelA, ExcelC As Object
        Dim PozY As Integer


        '' Create a new instance of Excel and start working with it
        Try
            Excel = CreateObject("Excel.Application")
            ExcelW = Excel.Workbooks.Add
            ExcelA = ExcelW.Worksheets(1)
            ExcelC = ExcelA.Range("A1")
            Excel.Visible = True

            ' nag³ówki
            'A
            ExcelC.Value = "LP"

            'B
            ExcelC = ExcelC.Offset(0, 1)
            ExcelC.Value = "Id"

            'C
            ExcelC = ExcelC.Offset(0, 1)
            ExcelC.Value = "Name"

            'D
            ExcelC = ExcelC.Offset(0, 1)
            ExcelC.Value = "Description"

            'E
            ExcelC = ExcelC.Offset(0, 1)
            For Each Grupowe As ItemPropertyGroup In ItemPropertyGroups
                For Each prop As ItemProperty In Grupowe.Properties
                    If prop.XMLItemExport_Exported Then
                        ExcelC.Value = prop.Name
                        ExcelC = ExcelC.Offset(0, 1)
                    End If
                Next
            Next

            ExcelC = ExcelC.Offset(1, 1 - ExcelC.Column)
            ExcelC.Select()
            Excel.ActiveWindow.FreezePanes = True


            PozY = 1

            For Each itm As Item In itms
                If itm IsNot Nothing Then
                    ExcelC.Value = PozY
                    ExcelC = ExcelC.Offset(0, 1)
                    PozY = PozY + 1

                    ExcelC.Value = itm.Id
                    ExcelC = ExcelC.Offset(0, 1)

                    ExcelC.Value = itm.Name
                    ExcelC = ExcelC.Offset(0, 1)

                    ' Potem wymyslic to opisu
                    ExcelC.Value = itm.Description
                    ExcelC = ExcelC.Offset(0, 1)


                    For Each Grupowe As ItemPropertyGroup In ItemPropertyGroups
                        For Each prop As ItemProperty In Grupowe.Properties
                            If prop.XMLItemExport_Exported Then
                                For Each asso As ItemAssociation In itm.Assocations
                                    If asso.ItemValue.ItemProperty Is prop Then
                                        ' Znalezliœmy ...
                                        If prop.Type = ItemPropertyTypes.Type_Color Then
                                            ExcelC.Value = asso.ItemValue.ValueColor.ToArgb.ToString
                                        Else
                                            ExcelC.Value = asso.ItemValue.Value
                                        End If
                                        Exit For
                                    End If
                                Next
                                ExcelC = ExcelC.Offset(0, 1)
                            End If
                        Next
                    Next

                    If WithPictures Then
                        If BasePath IsNot Nothing AndAlso BasePath.Length > 0 AndAlso _
                           itm.SubDir.Length > 0 Then

                            Dim subDir As String = itm.SubDir_FullPath
                            If IO.Directory.Exists(subDir) Then
                                Dim lista() As String = IO.Directory.GetFiles(subDir)
                                For pozi As Integer = 0 To lista.Length - 1
                                    Dim f As String = lista(pozi)
                                    If IO.File.Exists(f) Then

                                        ExcelC.select()

                                        Dim pict As Object = ExcelA.pictures.insert(f)
                                        pict.width = ExcelC.width
                                        pict.height = ExcelC.height
                                        ExcelC = ExcelC.offset(0, 1)
                                    End If
                                Next
                            End If
                        End If

                        For Each p As ItemPicture In itm.AdditionalPictures
                            ExcelC.select()
                            Dim pict As Object = ExcelA.pictures.insert(p.Url)
                            pict.width = ExcelC.width
                            pict.height = ExcelC.height

                            ExcelC = ExcelC.offset(0, 1)
                        Next
                    End If


                    ExcelC = ExcelC.Offset(1, 1 - ExcelC.Column)
                End If
            Next

            ExcelA.Columns.ColumnWidth = 30
            ExcelA.Rows.AutoFit()
            ExcelA.Columns.AutoFit()

            Excel.UserControl = True
            ExcelW.SaveAs(FileName)

        Catch ex As System.Exception

            If Excel IsNot Nothing Then
                Excel.Quit()
            End If
            Throw
        End Try


    End Sub

    Public Sub SaveCSV_Items(ByVal FileName As String, _
                             ByVal itms() As Item)
        Using f As New IO.StreamWriter(FileName, False, System.Text.Encoding.Default)

            f.Write("LP;Id;Name;Description")

            For Each Grupowe As ItemPropertyGroup In ItemPropertyGroups
                For Each prop As ItemProperty In Grupowe.Properties
                    If prop.XMLItemExport_Exported Then
                        f.Write(";")
                        CSVString(f, prop.Name)
                    End If
                Next
            Next
            f.WriteLine()

            Dim PozY As Integer
            PozY = 1

            For Each itm As Item In itms
                If itm IsNot Nothing Then
                    f.Write(PozY)
                    f.Write(";")
                    PozY = PozY + 1

                    f.Write(itm.Id)
                    f.Write(";")

                    CSVString(f, itm.Name)
                    f.Write(";")

                    ' Potem wymyslic to opisu
                    CSVString(f, itm.Description)

                    For Each Grupowe As ItemPropertyGroup In ItemPropertyGroups
                        For Each prop As ItemProperty In Grupowe.Properties
                            If prop.XMLItemExport_Exported Then
                                f.Write(";")
                                For Each asso As ItemAssociation In itm.Assocations
                                    If asso.ItemValue.ItemProperty Is prop Then
                                        ' Znalezliœmy ...
                                        CSVString(f, Convert.ToString(asso.ItemValue.Value))
                                        Exit For
                                    End If
                                Next
                            End If
                        Next
                    Next
                    f.WriteLine()
                End If
            Next

            f.Close()
        End Using
    End Sub

    Private Sub CSVString(ByVal f As IO.StreamWriter, ByVal s As String)
        If s Is Nothing Then Exit Sub
        Dim RequiredB As Boolean = False
        If s.IndexOfAny(New Char() {";"c, Chr(34)}) >= 0 Then
            RequiredB = True
        End If
        s = s.Replace(Chr(34), Chr(34) & Chr(34))
        s = s.Replace(Convert.ToChar(10), " "c)
        s = s.Replace(Convert.ToChar(13), "")

        If RequiredB Then f.Write(Chr(34))
        f.Write(s)
        If RequiredB Then
            f.Write(Chr(34))
        End If
    End Sub


    ' Zwróci listê Items odfiltrowan¹ pasuj¹c¹ do funkcji
    Public Function Items_GetFiltered(ByVal f As List(Of ItemValuesSelected), ByVal SearchText As String, ByVal SearchOpt As FilterOptions) As System.Collections.Generic.List(Of Item)
        Dim BackGrupa As New List(Of Item)
        ' Najpierw puszczam informacje na temat implikacji danej w³asnoœci
        If f Is Nothing OrElse f.Count = 0 Then
            For Each itm As Item In m_Items
                BackGrupa.Add(itm)
            Next
        Else
            For Each pv As ItemValuesSelected In f
                Dim Count As Integer = 0
                For Each v As ItemValue In pv.Values
                    If v Is Nothing Then Continue For
                    Count += v.Assocations.Count
                Next
                pv.Count = Count
            Next
            f.Sort(AddressOf Comparison_PropItemCount)

            For Each v As ItemValue In f.Item(0).Values
                If v Is Nothing Then Continue For
                For Each a As ItemAssociation In v.Assocations
                    BackGrupa.Add(a.Item)
                Next
            Next

            For p As Integer = 1 To f.Count - 1
                Dim pv As ItemValuesSelected = f.Item(p)
                For i As Integer = BackGrupa.Count - 1 To 0 Step -1
                    Dim itm As Item = BackGrupa.Item(i)
                    ' Przez kolekcje values
                    Dim AssoFound As Boolean = False
                    For Each v As ItemValue In f.Item(p).Values
                        If v Is Nothing Then Continue For
                        If v.Assocations.Count < itm.Assocations.Count Then
                            For Each asso As ItemAssociation In v.Assocations
                                If itm Is asso.Item Then
                                    AssoFound = True
                                    Exit For
                                End If
                            Next
                        Else
                            For Each asso As ItemAssociation In itm.Assocations
                                If v Is asso.ItemValue Then
                                    AssoFound = True
                                    Exit For
                                End If
                            Next
                        End If
                        If AssoFound Then Exit For
                    Next
                    If Not AssoFound Then BackGrupa.RemoveAt(i)
                Next
            Next
        End If

        ' Tutaj nale¿y oddzieliæ w³aœciwoœci przedmiotu i jego nazwê
        ' W odpowiednich listach
        If Not String.IsNullOrEmpty(SearchText) Then
            For i As Integer = BackGrupa.Count - 1 To 0 Step -1
                Dim itm As Item = BackGrupa.Item(i)
                Dim IsFound As Boolean = False

                If SearchOpt = FilterOptions.All OrElse SearchOpt = FilterOptions.Name Then
                    If itm.Name.IndexOf(SearchText, StringComparison.CurrentCultureIgnoreCase) >= 0 Then
                        IsFound = True
                    End If
                End If

                If Not IsFound AndAlso (SearchOpt = FilterOptions.All OrElse SearchOpt = FilterOptions.Properties) Then
                    For Each asso As ItemAssociation In itm.Assocations
                        Dim s As String = asso.ItemValue.ValueToString
                        If s IsNot Nothing Then
                            If s.IndexOf(SearchText, StringComparison.CurrentCultureIgnoreCase) >= 0 Then
                                IsFound = True
                            End If
                        End If
                    Next
                End If
                If Not IsFound Then BackGrupa.RemoveAt(i)
            Next
        End If
        Return BackGrupa
    End Function

    Private Function Comparison_PropItemCount(ByVal x As ItemValuesSelected, ByVal y As ItemValuesSelected) As Integer
        If x.Count < y.Count Then
            Return -1
        ElseIf x.Count > y.Count Then
            Return 1
        Else
            Return 0
        End If
    End Function


    Public Function RowColor_FindProperty() As ItemProperty
        ' ZnajdŸ pierwszy lepszy
        For Each gr As ItemPropertyGroup In ItemPropertyGroups
            For Each pr As ItemProperty In gr.Properties
                If pr.Type = ItemPropertyTypes.Type_Color AndAlso _
                   pr.Display_IsLineColor Then
                    Return pr
                End If
            Next
        Next
        Return Nothing
    End Function

    Public Sub RowColor_AddDefaultProperty()
        If RowColor_FindProperty() IsNot Nothing Then Exit Sub
        If ItemPropertyGroups.Count = 0 Then Exit Sub
        Dim p As ItemProperty = ItemPropertyGroups(0).Properties.AddNew
        p.Name = My.Resources.RowColor_PropertyName
        p.Type = ItemPropertyTypes.Type_Color
        p.Display_IsLineColor = True
        p.AutoAddNewValues = True
        p.AutoDeleteValues = True
    End Sub

End Class
