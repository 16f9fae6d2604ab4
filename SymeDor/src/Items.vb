' Defines the collection entry class and the link class that ties an entry to one property value.
' Each Item belongs to a Collector. Its Items list supplies ids, unique names and change
' notification. Its BasePath, combined with the item's SubDir, locates a folder of picture files,
' while URL pictures are kept in AdditionalPictures. Property values are held as associations:
' each ItemAssociation constructor adds itself to both the item's and the value's Assocations
' lists. Property setters and the SetValue_ methods do nothing while the collector is read-only,
' and otherwise call UstawDirty. Items round-trip through binary serialization, and through
' SaveXML and the XMLLoad_ methods, which write and read the same Picture elements.
Imports System.Runtime.Serialization
Imports System.Security.Permissions
Imports System.Xml


#Region "Item"
<Serializable()> Public Class Item
  Implements ISerializable

#Region "Properties"
#Region "HLP Number of pictures"
  ''' <summary>
  ''' Cached count of files in the item's folder; it is valid only while m_NoOfPictures_Refresh is
  ''' False.
  ''' </summary>
  Private m_NoOfPictures As Int32
  ''' <summary>
  ''' Starts True in every constructor, so the first NoOfPictures read scans the folder, including
  ''' after deserialization.
  ''' </summary>
  Private m_NoOfPictures_Refresh As Boolean = True
#End Region

#Region "HLP Id"
  Private m_Id As Int32
#End Region
#Region "HLP Name"
  Private m_Name As String
#End Region
#Region "HLP Description"
  Private m_Desc As String
#End Region
#Region "HLP SubDir"
  Private m_SubDir As String
#End Region


  <PROPCategory("PROP_AdditionalGroup"), PROPDescription("Item_Id_PROPDesc"), System.ComponentModel.MergableProperty(False), PROPName("Item_Id_PROPName")> Public Property Id() As Int32
    Get
      Return m_Id
    End Get
    Set(ByVal value As Int32)
      ' A read-only collector makes the assignment a silent no-op. The new id is checked against
      ' every other item in the collector, and a clash throws and leaves the old id in place.
      If m_Id <> value AndAlso Not m_Collector.IsReadOnly Then
        For Each itm As Item In Me.Collector.Items
          If Not (itm Is Me) And itm.Id = value Then
            Throw New System.ArgumentException(My.Resources.Item_Id_Unique)
          End If
        Next

        m_Id = value
        UstawDirty()
      End If
    End Set
  End Property

  <PROPCategory("PROP_MainGroup"), PROPDescription("Item_Name_PROPDesc"), PROPName("Item_Name_PROPName"), System.ComponentModel.MergableProperty(False), System.ComponentModel.Localizable(True)> Public Property Name() As String
    Get
      Return m_Name
    End Get
    Set(ByVal value As String)
      ' Same rule as Id: the name must be unique among the collector's items. VB string equality
      ' is used, so Nothing and an empty name count as equal.
      If m_Name <> value AndAlso Not m_Collector.IsReadOnly Then
        For Each itm As Item In Me.Collector.Items
          If Not (itm Is Me) And itm.Name = value Then
            Throw New System.ArgumentException(My.Resources.Item_Name_Unique)
          End If
        Next

        m_Name = value
        UstawDirty()
      End If
    End Set
  End Property

  <PROPCategory("PROP_MainGroup"), PROPDescription("Item_Description_PROPDesc"), PROPName("Item_Description_PROPName"), System.ComponentModel.Localizable(True)> Public Property Description() As String
    Get
      Return m_Desc
    End Get
    Set(ByVal value As String)
      ' Descriptions need not be unique; only a real change under a writable collector marks the
      ' item dirty.
      If m_Desc <> value AndAlso Not m_Collector.IsReadOnly Then
        m_Desc = value
        UstawDirty()
      End If
    End Set
  End Property

  <PROPCategory("PROP_AdditionalGroup"), PROPDescription("Item_SubDir_PROPDesc"), PROPName("Item_SubDir_PROPName"), System.ComponentModel.MergableProperty(False), System.ComponentModel.Localizable(True)> Public Property SubDir() As String
    Get
      ' Never returns Nothing, so callers such as SubDir_CreatePropIfEmpty can read Length
      ' directly.
      Return IIf(m_SubDir Is Nothing, "", m_SubDir)
    End Get
    Set(ByVal value As String)
      ' Renaming the folder first copies its files into the new folder and deletes them from the
      ' old one. Only then does the name change. A blank old or new name, a missing old folder or a
      ' missing base path skips the move. VB string comparison treats Nothing and "" as equal, so
      ' swapping one for the other is no change.
      If m_SubDir <> value AndAlso Not m_Collector.IsReadOnly Then
        'zmiana subdir - czy w obecnym jest coś
        If (Me.SubDir.Length > 0) AndAlso (Not Me.Collector.BasePath Is Nothing) AndAlso Not String.IsNullOrEmpty(value) _
        AndAlso System.IO.Directory.Exists(SubDir_FullPath(Me.Collector.BasePath, Me.SubDir)) Then
          ' Copy and delete are both requested, so the files end up only in the new folder;
          ' CopySubDir leaves the old, now empty, folder itself on disk.
          CopySubDir(SubDir_FullPath(Me.Collector.BasePath, Me.SubDir), SubDir_FullPath(Me.Collector.BasePath, value), True, True)
        End If
        m_SubDir = value
        UstawDirty()
      End If
    End Set
  End Property

  Public ReadOnly Property NoOfPictures() As Int32
    Get
      ' The folder is scanned once, then the cached number is reused until NoOfPictures_Refresh is
      ' called.
      If m_NoOfPictures_Refresh Then
        m_NoOfPictures = 0
        If Not String.IsNullOrEmpty(Me.Collector.BasePath) AndAlso Not String.IsNullOrEmpty(Me.SubDir) Then
          Dim strPath As String = Me.SubDir_FullPath()
          If System.IO.Directory.Exists(strPath) Then
            ' GetUpperBound(0) + 1 is the array length, so an empty folder adds 0.
            m_NoOfPictures += System.IO.Directory.GetFiles(strPath).GetUpperBound(0) + 1
          End If
        End If
        m_NoOfPictures_Refresh = False
      End If
      ' URL pictures are counted live on every call: 3 files in the folder and 2 URL entries give
      ' 5.
      Return m_NoOfPictures + Me.AdditionalPictures.Count
    End Get
  End Property

  ''' <summary>
  ''' Call this after adding or removing files in the folder, so the next NoOfPictures read rescans
  ''' it.
  ''' </summary>
  Public Sub NoOfPictures_Refresh()
    m_NoOfPictures_Refresh = True
  End Sub

  <System.ComponentModel.Browsable(False)> Public ReadOnly Property Assocations() As ItemAssociation_List
    Get
      Return m_Assocations
    End Get
  End Property
  ''' <summary>
  ''' Created with this item as owner; the serialization constructor replaces it with the stored
  ''' list.
  ''' </summary>
  Private m_Assocations As New ItemAssociation_List(Me)

  <System.ComponentModel.Browsable(False)> Public ReadOnly Property AdditionalPictures() As ItemPicture_List
    Get
      Return m_AdditionalPictures
    End Get
  End Property
  Private m_AdditionalPictures As New ItemPicture_List(Me)

  <System.ComponentModel.Browsable(False)> Public ReadOnly Property Collector() As Collector
    Get
      Return m_Collector
    End Get
  End Property
  Private m_Collector As Collector
#End Region

#Region "New"
  ''' <summary>
  ''' Does not add the new item to Coll.Items itself; it only picks a fresh id and default name and
  ''' links default values.
  ''' </summary>
  Friend Sub New(ByVal Coll As Collector)
    m_Collector = Coll
    Dim intMax As Int32 = 0
    'Id
    For Each itm As Item In Coll.Items
      If itm.Id > intMax Then intMax = itm.Id
    Next
    ' The id is one above the highest existing id: ids 3, 7 and 12 give 13, and an empty
    ' collection gives 1.
    m_Id = intMax + 1

    'Nazwa
    Dim strNazwa = My.Resources.Item_Name_Default
    intMax = 0
    For Each itm As Item In Coll.Items
      ' Only names made of the default prefix followed by a number count. With prefix&"2",
      ' prefix&"9" and an unrelated name present, the new item gets prefix&"10".
      If itm.m_Name.StartsWith(strNazwa) AndAlso IsNumeric(itm.m_Name.Substring(strNazwa.Length)) Then
        Dim d As Int32 = CType(itm.m_Name.Substring(strNazwa.Length), Int32)
        If d > intMax Then intMax = d
      End If
    Next
    Me.m_Name = strNazwa & (intMax + 1).ToString()

    'Dodawanie domyślnych właściwości
    For Each itmg As ItemPropertyGroup In Me.Collector.m_ItemPropertyGroups
      For Each itmp As ItemProperty In itmg.Properties
        ' Each property with a default value gets an association. The ItemAssociation constructor
        ' links itself to this item and to the value, so the local is not needed afterwards. That
        ' constructor throws if the collector is read-only.
        If Not itmp.DefaulValue Is Nothing Then
          Dim itmasoc As New ItemAssociation(Me, itmp.DefaulValue)
        End If
      Next
    Next
  End Sub
#End Region
#Region "New za serializachi"
  Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
    Dim c As Int32 = info.GetInt32("Wersja")
    m_Collector = DirectCast(info.GetValue("Collector", GetType(Collector)), Collector)
    m_Id = info.GetUInt32("ID")
    m_Name = info.GetString("Name")
    m_Desc = info.GetString("Description")
    m_SubDir = info.GetString("Subdir")
    m_Assocations = DirectCast(info.GetValue("Assocations", GetType(ItemAssociation_List)), ItemAssociation_List)
    ' Only data written with "Wersja" 2 or higher contains AdditionalPictures; older data keeps
    ' the empty list from the field initializer.
    If c >= 2 Then
      m_AdditionalPictures = DirectCast(info.GetValue("AdditionalPictures", GetType(ItemPicture_List)), ItemPicture_List)
    End If
  End Sub
  ''' <summary>
  ''' Writes the fields read back by the constructor above; "Wersja" 2 tells that constructor to
  ''' read AdditionalPictures too.
  ''' </summary>
  <SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True)> Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
    info.AddValue("Collector", m_Collector, GetType(Microsoft.VisualBasic.Collection))
    info.AddValue("ID", m_Id)
    info.AddValue("Name", m_Name)
    info.AddValue("Description", m_Desc)
    info.AddValue("Subdir", m_SubDir)
    info.AddValue("Assocations", m_Assocations, GetType(ItemAssociation_List))
    info.AddValue("AdditionalPictures", m_AdditionalPictures, GetType(ItemPicture_List))
    info.AddValue("Wersja", 2)
  End Sub
#End Region
#Region "XML"
  ''' <summary>
  ''' Writes Id and Name always, Description only when non-empty, and then each value whose property
  ''' is marked for export, written by that property. With WithPictures, each folder file becomes a
  ''' Picture element carrying its file name and base64 content. Each URL picture becomes a Picture
  ''' element with a URL attribute. XMLLoad_Picture reads both forms back.
  ''' </summary>
  Public Sub SaveXML(ByVal x As XmlWriter, ByVal WithPictures As Boolean)
    x.WriteStartElement("Item")
    x.WriteAttributeString("Id", CType(m_Id, String))
    x.WriteAttributeString("Name", m_Name)
    If (Not m_Desc Is Nothing) AndAlso (m_Desc.Length > 0) Then
      x.WriteAttributeString("Description", m_Desc)
    End If
    For Each value As ItemAssociation In Me.Assocations
      If value.ItemValue.ItemProperty.XMLItemExport_Exported Then value.ItemValue.ItemProperty.XMLSave(x, value.ItemValue)
    Next
    If WithPictures Then
      'PIERWSZ - biore pictures 
      If Not m_SubDir Is Nothing Then
        Dim strDir As String = SubDir_FullPath()
        If System.IO.Directory.Exists(strDir) Then
          For Each strPicName As String In System.IO.Directory.GetFiles(strDir)
            x.WriteStartElement("Picture")
            x.WriteAttributeString("Name", System.IO.Path.GetFileName(strPicName))
            Using fs As System.IO.FileStream = New System.IO.FileStream(strPicName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
              Dim b(1024) As Byte
              ' Streams the file in chunks of up to 1024 bytes, so a large picture is not loaded
              ' whole; Read returns 0 at end of file.
              While True
                Dim c As Int32 = fs.Read(b, 0, 1024)
                If c <= 0 Then Exit While
                x.WriteBase64(b, 0, c)
              End While
            End Using
            x.WriteEndElement()
          Next
        End If
      End If
      'Dodatkowe pictures 
      For Each pic As ItemPicture In Me.AdditionalPictures
        x.WriteStartElement("Picture")
        x.WriteAttributeString("URL", pic.Url)
        x.WriteEndElement()
      Next
    End If
    x.WriteEndElement()
  End Sub

  ''' <summary>
  ''' Looks up the item named by Nazwa, or by the Name attribute when Nazwa is Nothing, and creates
  ''' it through the collector when no item has that name. An Item element for an existing name
  ''' therefore updates that item.
  ''' </summary>
  Public Shared Function XMLLoad_Item(ByVal x As XmlReader, ByVal Nazwa As String, ByVal coll As Collector) As Item
    ' When coll.Bob.CheckLevel(0) is true, loading stops with an error once the collector holds
    ' more than 100 items.
    If coll.Bob.CheckLevel(0) AndAlso coll.Items.Count > 100 Then Throw New ApplicationException(String.Format(My.Resources.Collector_DEMO, 100))
    If Nazwa Is Nothing Then Nazwa = x.GetAttribute("Name")
    If (Nazwa Is Nothing) OrElse (Nazwa.Length = 0) Then Throw New ApplicationException("Missing Name of item")
    'szukam, czy nie ma jakiegś item o takiej nazwie
    Dim c As String
    Dim i As Boolean
    Dim itm As Item = Nothing
    i = False
    For Each it As Item In coll.Items
      itm = it
      If itm.Name = Nazwa Then
        i = True
        Exit For
      End If
    Next
    If Not i Then
      'tworzyłem nowy
      itm = coll.Items.AddNew
      ' Goes through the Name setter, which marks the item dirty; uniqueness holds because the
      ' search above found no item with this name.
      itm.Name = Nazwa
    End If
    'Dodaje opis jeśli istnieje
    c = x.GetAttribute("Description")
    ' A missing Description attribute leaves the current description as it is, while an empty one
    ' clears it.
    If Not c Is Nothing Then
      itm.Description = c
    End If
    Return itm
  End Function

  ''' <summary>
  ''' Reads one Picture element as written by SaveXML. With a Name attribute, the base64 content
  ''' becomes a file in the item's folder, creating the folder name and folder as needed. Without a
  ''' Name, the URL attribute adds an entry to AdditionalPictures.
  ''' </summary>
  Public Sub XMLLoad_Picture(ByVal x As XmlReader)
    If x.NodeType <> XmlNodeType.Element OrElse x.Name <> "Picture" Then Throw New ApplicationException("Current node in XML isn't 'Picture'")
    Dim c As String = x.GetAttribute("Name")
    If Not c Is Nothing Then
      If x.IsEmptyElement Then Throw New ApplicationException("Picture element is empty!")
      ' Rejects "." and "..", and any name with a directory part, so the file is written directly
      ' inside the item's folder.
      If c.Length = 0 OrElse c = "." OrElse c = ".." OrElse System.IO.Path.GetFileName(c) <> c Then Throw New ApplicationException("Invalid picture name!")
      SubDir_CreatePropIfEmpty()
      Dim strDir As String = SubDir_FullPath()
      Dim strFile As String = System.IO.Path.Combine(strDir, c)
      ' A file that already exists is kept unchanged, and the element content is not read here.
      If Not System.IO.Directory.Exists(strDir) OrElse Not System.IO.File.Exists(strFile) Then
        'al nie ma - uzyskujemy pliki
        System.IO.Directory.CreateDirectory(strDir)
        x.ReadStartElement()
        Using s As System.IO.FileStream = New System.IO.FileStream(strFile, System.IO.FileMode.Create, System.IO.FileAccess.Write, IO.FileShare.Read)
          Dim b(1024) As Byte
          While True
            ' ReadContentAsBase64 decodes up to 1024 bytes per call and returns 0 when the content
            ' ends.
            Dim y As Int32 = x.ReadContentAsBase64(b, 0, 1024)
            If y <= 0 Then Exit While
            s.Write(b, 0, y)
          End While
          s.Close()
        End Using
      End If
    Else
      c = x.GetAttribute("URL")
      If c Is Nothing Then Throw New ApplicationException("Missing picture name and URL!")
      AdditionalPictures.Add(New ItemPicture(Me, ItemPicture.Types.typeUrlToPicture, c))
    End If
    Return
  End Sub

  ''' <summary>
  ''' The property is resolved by ItemProperty.XMLLoad_Prop; the child elements are then scanned,
  ''' and the last Value element read decides the value. An empty element, or one without any Value
  ''' child, throws.
  ''' </summary>
  Public Sub XMLLoad_PropertyAndValue(ByVal x As XmlReader, ByVal NewName As String)
    If x.IsEmptyElement Then Throw New ApplicationException("Property must have value!")
    Dim iProp As ItemProperty = ItemProperty.XMLLoad_Prop(x, NewName, Nothing, Me.Collector)
    Dim itmVal As ItemValue = Nothing
    x.ReadStartElement()
    While x.NodeType <> XmlNodeType.EndElement
      If (x.NodeType = XmlNodeType.Element) AndAlso (x.Name = "Value") Then
        itmVal = ItemValue.XMLLoad_OneValue(x, iProp)
      End If
      x.Skip()
    End While
    If itmVal Is Nothing Then Throw New ApplicationException("No value in property!")
    'Sprawdzam czy skojarzenie Item-ItemValue istnieje, jeśli nie ma jest tworzone
    Dim f As Boolean = False
    ' An association is created only when this item is not already linked to that exact value
    ' object, so a repeated load adds no duplicate.
    For Each itmass As ItemAssociation In Me.Assocations
      If itmass.ItemValue Is itmVal Then f = True
    Next
    If Not f Then
      Dim itmAss As New ItemAssociation(Me, itmVal)
    End If
  End Sub
#End Region

#Region "Metody"
  ''' <summary>
  ''' Copies the description and values of itm, but not Id, Name or SubDir. Existing associations
  ''' are removed first, then each source value is linked once, so a value listed twice in itm
  ''' counts once. URL pictures are appended as new ItemPicture objects owned by this item, after
  ''' any already present.
  ''' </summary>
  Public Sub CopyFrom(ByVal itm As Item)
    Me.Description = itm.Description
    Do While Me.Assocations.Count > 0
      Me.Assocations.RemoveAt(0)
    Loop
    For Each a As ItemAssociation In itm.Assocations
      Dim o As Boolean = True
      For Each z As ItemAssociation In Me.Assocations
        If z.ItemValue Is a.ItemValue Then o = False
      Next
      If o Then Dim ass As New ItemAssociation(Me, a.ItemValue)
    Next
    For Each p As ItemPicture In itm.AdditionalPictures
      Me.AdditionalPictures.Add(New ItemPicture(Me, p))
    Next
  End Sub

  Public Overrides Function ToString() As String
    Return m_Name
  End Function

  ''' <summary>
  ''' Marks the collector dirty and, unless InformujOZmian is False, calls InformujOZmianiach, which
  ''' passes this item to the collector's Items.OnItemChanged. Without a collector both do nothing.
  ''' </summary>
  Public Sub UstawDirty(Optional ByVal InformujOZmian As Boolean = True)
    If Not m_Collector Is Nothing Then
      m_Collector.Dirty = True
      If InformujOZmian Then InformujOZmianiach()
    End If
  End Sub
  Public Sub InformujOZmianiach()
    If Not m_Collector Is Nothing Then
      m_Collector.Items.OnItemChanged(Me)
    End If
  End Sub


  Public Shared Function CompareItems(ByVal prop As ItemProperty, ByVal x As Item, ByVal y As Item, Optional ByVal Mnoznik As Integer = 1) As Integer
    Return ItemPropertyTypes_Converter.CompareItems(prop, x, y, Mnoznik)
  End Function

#Region "Values"
  ''' <summary>
  ''' Returns the first associated value belonging to p, or Nothing when the item has no value for
  ''' that property.
  ''' </summary>
  Public Function GetValue(ByVal p As ItemProperty) As ItemValue
    For Each ass As ItemAssociation In Me.Assocations
      If (Not ass.ItemValue Is Nothing) AndAlso (ass.ItemValue.ItemProperty Is p) Then
        Return ass.ItemValue
      End If
    Next
    Return Nothing
  End Function
  ''' <summary>
  ''' Keeps one association per property for this item. Nothing removes the existing one and a
  ''' different value replaces it. The same value object changes nothing and does not mark the item
  ''' dirty.
  ''' </summary>
  Public Sub SetValue_One(ByVal p As ItemProperty, ByVal value As ItemValue)
    If Me.Collector.IsReadOnly Then Return
    'patrzę czy już a jest
    Dim itmA As ItemAssociation = Nothing
    For Each ass As ItemAssociation In Me.Assocations
      If ass.ItemValue.ItemProperty Is p Then
        itmA = ass
        Exit For
      End If
    Next
    If value Is Nothing Then
      If Not itmA Is Nothing Then
        itmA.Item.Assocations.Remove(itmA)
        UstawDirty()
      End If
    Else
      If itmA Is Nothing Then
        'oj nie ma nic
        itmA = New ItemAssociation(Me, value)
        UstawDirty()
      Else
        If itmA.ItemValue IsNot value Then
          itmA.Item.Assocations.Remove(itmA)
          ' Replacing means removing the old association and creating a new one, whose constructor
          ' adds it to both lists.
          itmA = New ItemAssociation(Me, value)
          UstawDirty()
        End If
      End If
    End If
  End Sub
  ''' <summary>
  ''' Turns a raw value into one of p's ItemValue objects and passes it to SetValue_One. Colors are
  ''' matched by value; anything else is matched by its string form against each value's ToString,
  ''' so "Red" matches the value printing as "Red". A Nothing or empty string yields Nothing and so
  ''' clears the property.
  ''' </summary>
  Public Sub SetValue_One_FromObject(ByVal p As ItemProperty, ByVal value As Object)
    If Me.Collector.IsReadOnly Then Return
    Dim itm As ItemValue = Nothing
    If (p.Type = ItemPropertyTypes.Type_Color) AndAlso (TypeOf value Is Drawing.Color) Then
      'ielsi kolor
      If Not value Is Nothing Then
        For Each val As ItemValue In p.Values
          If val.Value = value Then
            itm = val
            Exit For
          End If
        Next
        ' Unknown values are added to p.ValuesMain only when AutoAddNewValues is set. If the
        ' assignment throws, the new entry is removed before the exception is rethrown. Without
        ' auto-add, the call throws Item_UnknownValue.
        If (itm Is Nothing) And p.AutoAddNewValues Then
          itm = p.ValuesMain.AddNew
          Try
            itm.Value = value
          Catch exc As Exception
            p.ValuesMain.Remove(itm)
            Throw
          End Try
        End If
        If itm Is Nothing Then Throw New ApplicationException(My.Resources.Item_UnknownValue)
      End If
    Else
      'jakikolwiek inny typ
      Dim value_String As String = CStr(value)
      If Not String.IsNullOrEmpty(value_String) Then
        For Each val As ItemValue In p.Values
          If val.ToString = value_String Then
            itm = val
            Exit For
          End If
        Next
        If (itm Is Nothing) And p.AutoAddNewValues Then
          itm = p.ValuesMain.AddNew
          Try
            itm.ValueToString = value_String
          Catch exc As Exception
            p.ValuesMain.Remove(itm)
            Throw
          End Try
        End If
        If itm Is Nothing Then Throw New ApplicationException(My.Resources.Item_UnknownValue)
      End If
    End If
    Me.SetValue_One(p, itm)
  End Sub

  ''' <summary>
  ''' Picks the first value whose property is a color marked Display_IsLineColor. Black counts as no
  ''' color and is skipped, so an item whose only such value is Black returns Nothing.
  ''' </summary>
  Public Function FindRowColor() As ItemValue
    For Each ass As ItemAssociation In Me.Assocations
      If (Not ass Is Nothing) AndAlso (Not ass.ItemValue Is Nothing) _
      AndAlso (ass.ItemValue.ItemProperty.Type = ItemPropertyTypes.Type_Color) _
      AndAlso (ass.ItemValue.ItemProperty.Display_IsLineColor) AndAlso (ass.ItemValue.ValueColor <> System.Drawing.Color.Black) _
      Then Return ass.ItemValue
    Next
    Return Nothing
  End Function
#End Region
#End Region

#Region "Subdir"
#Region "Pictures"
#Region "Add Picture"
  ''' <summary>
  ''' Ensures a folder name, creates the folder and copies the file in under its own file name;
  ''' File.Copy without overwrite throws if that name is already taken.
  ''' </summary>
  Public Sub SubDir_AddPicture(ByVal FileName As String)
    SubDir_CreatePropIfEmpty()
    Dim strDir As String = SubDir_FullPath()
    System.IO.Directory.CreateDirectory(strDir)
    System.IO.File.Copy(FileName, System.IO.Path.Combine(strDir, System.IO.Path.GetFileName(FileName)))
  End Sub
#End Region
#End Region

#Region "Create Prop if empty"
  ''' <summary>
  ''' When a name is already set, only characters invalid in file names are replaced by "_", through
  ''' the setter, which moves the files if the name changes. Otherwise a name is built from id and
  ''' name, and the collector must have a base path: Id 42 and Name "Vase" give "00042-Vase".
  ''' </summary>
  Public Sub SubDir_CreatePropIfEmpty()
    If Me.SubDir.Length > 0 Then
      'istnieje już podkatalog - czyścimy bledne znaki
      Dim c As String = Me.SubDir
      For Each w As Char In System.IO.Path.GetInvalidFileNameChars()
        c = c.Replace(w, "_")
      Next
      Me.SubDir = c
      Exit Sub
    End If
    'Won trzeba sprawdzić, czy bazowy ma
    If (Me.Collector.BasePath Is Nothing) OrElse (Me.Collector.BasePath.Length = 0) Then Throw New ApplicationException(My.Resources.Item_SubDir_NoBasePath)
    Dim s As String = String.Format("{0:00000}-{1}", Me.Id, Me.Name)
    For Each w As Char In System.IO.Path.GetInvalidFileNameChars()
      s = s.Replace(w, "_")
    Next
    ' The setter moves nothing here, since the old name is empty, but it does mark the item dirty.
    Me.SubDir = s
    'czy już istnieje directory
    If System.IO.Directory.Exists(Me.SubDir_FullPath()) Then
      'istnieje
      For i As Int32 = 2 To 1000
        ' Suffixes _2 to _1000 are tried in order and the first free one is kept; when all are
        ' taken, the unsuffixed name is restored. These assignments go to m_SubDir directly, so
        ' they neither mark dirty nor move files.
        Me.m_SubDir = s & "_" & CType(i, String)
        If Not System.IO.Directory.Exists(Me.SubDir_FullPath) Then Exit For
        If i = 1000 Then Me.m_SubDir = s
      Next
    End If
  End Sub
#End Region


  Public Function SubDir_FullPath() As String
    Return SubDir_FullPath(Me.Collector.BasePath, Me.SubDir)
  End Function
  ''' <summary>
  ''' An empty SubDir gives "", and a missing base path gives SubDir alone as a relative path.
  ''' Otherwise both are combined: "C:\Data" and "00042-Vase" give "C:\Data\00042-Vase".
  ''' </summary>
  Public Shared Function SubDir_FullPath(ByVal BasePath As String, ByVal SubDir As String) As String
    If (SubDir Is Nothing) OrElse (SubDir.Length = 0) Then
      Return ""
    ElseIf (BasePath Is Nothing) OrElse (BasePath.Length = 0) Then
      Return SubDir
    Else
      Return System.IO.Path.Combine(BasePath, SubDir)
    End If
  End Function
  ''' <summary>
  ''' Works only on the files directly inside FromDir; subfolders are neither copied nor deleted,
  ''' and FromDir itself remains.
  ''' </summary>
  Friend Shared Sub CopySubDir(ByVal FromDir As String, ByVal ToDir As String, ByVal Copy As Boolean, ByVal Delete As Boolean)
    FromDir = System.IO.Path.GetFullPath(FromDir)
    ToDir = System.IO.Path.GetFullPath(ToDir)
    ' Both paths are made absolute first, so two spellings of one folder are recognized. Copying
    ' and then deleting within the same folder would otherwise remove its files.
    If FromDir = ToDir Then Exit Sub
    If Copy Then
      'copy files
      System.IO.Directory.CreateDirectory(ToDir)
      For Each s As String In System.IO.Directory.GetFiles(FromDir)
        Dim f As String = System.IO.Path.Combine(ToDir, System.IO.Path.GetFileName(s))
        ' An existing target file is deleted first, so the copy replaces a file of the same name.
        If System.IO.File.Exists(f) Then System.IO.File.Delete(f)
        System.IO.File.Copy(s, f)
      Next
    End If
    If Delete Then
      For Each s As String In System.IO.Directory.GetFiles(FromDir)
        System.IO.File.Delete(s)
      Next
    End If
  End Sub
#End Region
End Class
#End Region

#Region "Item Association"
''' <summary>
''' Links one Item to one ItemValue; both Assocations lists hold the same object, so the link can be
''' found from either side.
''' </summary>
<Serializable()> Public Class ItemAssociation
  Implements ISerializable

  Public ReadOnly Property Item() As Item
    Get
      Return m_Item
    End Get
  End Property
  Private m_Item As Item
  Public ReadOnly Property ItemValue() As ItemValue
    Get
      Return m_ItemValue
    End Get
  End Property
  Private m_ItemValue As ItemValue

  ''' <summary>
  ''' The read-only check runs before either list is touched, so a failed call leaves both lists
  ''' unchanged.
  ''' </summary>
  Public Sub New(ByVal Item As Item, ByVal ItemValue As ItemValue)
    m_Item = Item
    m_ItemValue = ItemValue
    If (Item.Collector.IsReadOnly) Then 'IC_ReadOnly
      Throw New ApplicationException(My.Resources.Collector_IsReadOnly)
    End If
    Me.Item.Assocations.Add(Me)
    Me.ItemValue.Assocations.Add(Me)
  End Sub


#Region "New za serializachi"
  ''' <summary>
  ''' Restores only the two references; unlike the public constructor, it does not add itself to
  ''' either Assocations list.
  ''' </summary>
  Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
    Dim c As Int32 = info.GetInt32("Wersja")
    m_Item = DirectCast(info.GetValue("Item", GetType(Item)), Item)
    m_ItemValue = DirectCast(info.GetValue("ItemValue", GetType(ItemValue)), ItemValue)
  End Sub
  <SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True)> Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
    info.AddValue("Item", m_Item, GetType(Item))
    info.AddValue("ItemValue", m_ItemValue, GetType(ItemValue))
    info.AddValue("Wersja", 1)
  End Sub
#End Region

End Class

#End Region
