Imports System.ComponentModel

''' <summary>
''' Single property from <see cref="Collector"/>
''' </summary>
<Serializable()> _
Public Class ItemProperty
    Implements System.Runtime.Serialization.ISerializable

#Region "Variables"
    ''' <summary>
    ''' Friend fields are written directly by other types in the assembly; such writes skip the
    ''' read-only check and UstawDirty.
    ''' </summary>
    Friend m_DefaultValue As ItemValue
    Private m_Name As String
    ''' <summary>
    ''' True is both the default for new properties and the value kept when reading streams older
    ''' than version 6.
    ''' </summary>
    Private m_IsForFilter As Boolean = True
    Friend m_Group As ItemPropertyGroup
    Private m_AutoAddNewValues As Boolean
    Private m_AutoDeleteValues As Boolean
    Private m_AutoSortValues As Boolean
    Private m_ShowFilterOnStart As Boolean
    Private m_Type As ItemPropertyTypes
    Friend m_Values As New ItemValue_List(Me, True)
    Friend m_ValuesMain As New ItemValue_List(Me, False)
    Private m_Symbol As String
    Private m_GroupEveryN As Double
    Private m_Collector As Collector
    Private m_CantBeDeleted As Boolean
    ''' <summary>
    ''' True is also the value kept when reading streams older than version 5.
    ''' </summary>
    Private m_XMLPropExport_Exported As Boolean = True
    Private m_XMLItemExport_Exported As Boolean = True
    Private m_Display_IsLineColor As Boolean = False
#End Region

#Region "Design Public Properties"
    ''' <summary>
    ''' Default value, when is selected new <see cref="Item"/> in GUI
    ''' </summary>
    <Browsable(False)> _
    Public ReadOnly Property DefaulValue() As ItemValue
        Get
            Return m_DefaultValue
        End Get
    End Property
    ''' <summary>
    ''' Name of element
    ''' </summary>
    <PROPCategory("PROP_MainGroup"), _
        PROPDescription("ItemProperty_Name_PROPDesc"), PROPName("ItemProperty_Name_PROPName"), _
        MergableProperty(False), Localizable(True)> _
    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal value As String)
            ' Names must be unique across all groups of the collector, not only in this group. A
            ' duplicate throws ArgumentException; an equal name or a read-only collector is
            ' ignored without error.
            If value = m_Name OrElse m_Collector.IsReadOnly Then Exit Property
            'sprawdzamy czy chce ustawić poprawną wartość
            For Each PrGrp As ItemPropertyGroup In m_Collector.m_ItemPropertyGroups
                For Each Pr As ItemProperty In PrGrp.Properties
                    If Pr IsNot Me AndAlso Pr.m_Name = value Then
                        Throw New ArgumentException(My.Resources.ItemProperty_Name_MustUnique)
                    End If
                Next
            Next

            m_Name = value

            UstawDirty()
        End Set
    End Property
    ''' <summary>
    ''' Determines whether is it a name for a filter, or for group by
    ''' </summary>
    ''' <remarks>
    ''' eg: For Product_List item: Product name - it's a name of Product
    ''' Value "Meat" - no it's a value of property Product_category</remarks>
    <PROPCategory("PROP_AdditionalGroup"), _
        PROPDescription("ItemProperty_IsForFilter_PROPDesc"), PROPName("ItemProperty_IsForFilter_PROPName"), _
        MergableProperty(True), Localizable(True)> _
    Public Property IsForFilter() As Boolean
        Get
            Return m_IsForFilter
        End Get
        Set(ByVal value As Boolean)
            If value = m_IsForFilter OrElse m_Collector.IsReadOnly Then Exit Property
            m_IsForFilter = value
            UstawDirty()
        End Set
    End Property
    ''' <summary>
    ''' Group for which property belong to
    ''' </summary>
    ''' <remarks>
    ''' eg: Product_Category can belong to Group "Product related" 
    ''' with Product_Configuration and Product_Recipe
    ''' </remarks>
    <PROPCategory("PROP_MainGroup"), _
        PROPDescription("ItemProperty_Group_PROPDesc"), PROPName("ItemProperty_Group_PROPName"), _
        TypeConverter(GetType(ItemProperty_Group_Converter))> _
    Public Property Group() As ItemPropertyGroup
        Get
            Return m_Group
        End Get
        Set(ByVal value As ItemPropertyGroup)
            If value Is Nothing Then Throw New ArgumentNullException("Group")
            If (m_Group Is value) OrElse m_Collector.IsReadOnly Then Exit Property
            If m_Group.Collector IsNot value.Collector Then Throw New ArgumentException("New group is from other Collector then old one!")

            ' Order: remove from the old group, add to the new one, then repoint m_Group. Both
            ' groups must belong to the same collector. m_Group must already be set, since its
            ' Collector is read before any change.
            m_Group.Properties.Remove(Me)
            value.Properties.Add(Me)
            m_Group = value
            UstawDirty()
        End Set
    End Property
    ''' <summary>
    ''' Idicate, when new item with this Property (this) is added into collector
    ''' are using value of new item for this property automaticaly adding new values into this (this) Property
    ''' </summary>
    ''' <value><c>True</c> - autoadd; <c>False</c> - each new value have to be added manualy to list of values</value>
    <PROPCategory("PROP_AdditionalGroup"), _
        PROPDescription("ItemProperty_AutoAddNewValues_PROPDesc"), PROPName("ItemProperty_AutoAddNewValues_PROPName")> _
    Public Property AutoAddNewValues() As Boolean
        Get
            Return m_AutoAddNewValues
        End Get
        Set(ByVal value As Boolean)
            If value = m_AutoAddNewValues OrElse m_Collector.IsReadOnly Then Exit Property
            m_AutoAddNewValues = value
            ' Setting AutoAddNewValues also sets AutoDeleteValues to the same value, so the two
            ' flags move together. UstawDirty is called directly when AutoDeleteValues already
            ' holds the value, otherwise through the AutoDeleteValues setter.
            If value = m_AutoDeleteValues Then UstawDirty() Else AutoDeleteValues = value
        End Set
    End Property
    ''' <summary>
    ''' if true, value will be automatically deleted from the list if item has been removed and it was last item with it
    ''' </summary>
    <PROPCategory("PROP_AdditionalGroup"), _
        PROPDescription("ItemProperty_AutoDeleteValues_PROPDesc"), PROPName("ItemProperty_AutoDeleteValues_PROPName")> _
    Public Property AutoDeleteValues() As Boolean
        Get
            Return m_AutoDeleteValues
        End Get
        Set(ByVal value As Boolean)
            If value = m_AutoDeleteValues OrElse m_Collector.IsReadOnly Then Exit Property
            m_AutoDeleteValues = value
            UstawDirty()
        End Set
    End Property
    ''' <summary>
    ''' When value is true, values for property are sorted by values in ascending. 
    ''' Values to sort are at least data <c>m_Value_String_Main</c>
    ''' </summary>
    <PROPCategory("PROP_AdditionalGroup"), _
        PROPDescription("ItemProperty_AutoSortValues_PROPDesc"), PROPName("ItemProperty_AutoSortValues_PROPName")> _
    Public Property AutoSortValues() As Boolean
        Get
            Return m_AutoSortValues
        End Get
        Set(ByVal value As Boolean)
            If value = m_AutoSortValues OrElse m_Collector.IsReadOnly Then Exit Property
            m_AutoSortValues = value
            UstawDirty()
        End Set
    End Property
    ''' <summary>
    ''' Show filter on start of a program
    ''' </summary>
    <PROPCategory("PROP_AdditionalGroup"), _
        PROPDescription("ItemProperty_ShowFilterOnStart_PROPDesc"), PROPName("ItemProperty_ShowFilterOnStart_PROPName")> _
    Public Property ShowFilterOnStart() As Boolean
        Get
            Return m_ShowFilterOnStart
        End Get
        Set(ByVal value As Boolean)
            If value = m_ShowFilterOnStart OrElse m_Collector.IsReadOnly Then Exit Property
            m_ShowFilterOnStart = value
            UstawDirty()
        End Set
    End Property
    ''' <summary>
    ''' Type of Property
    ''' </summary>
    ''' <value>
    ''' Can't be change when for property exist any Value
    ''' </value>
    <PROPCategory("PROP_MainGroup"), _
        PROPDescription("ItemProperty_Type_PROPDesc"), PROPName("ItemProperty_Type_PROPName")> _
    Public Property Type() As ItemPropertyTypes
        Get
            Return m_Type
        End Get
        Set(ByVal value As ItemPropertyTypes)
            If m_Type = value OrElse m_Collector.IsReadOnly Then Exit Property
            ' Type can't change once any value exists in m_Values, because existing values were
            ' created for the old type.
            If m_Values.Count > 0 Then Throw New ApplicationException(My.Resources.ItemProperty_Type_CantChange)
            m_Type = value
            UstawDirty()
        End Set
    End Property
    ''' <remarks>
    ''' Get only  all values used for display (with value for main language)
    ''' </remarks>
    <Browsable(False)> _
    Public ReadOnly Property Values() As ItemValue_List
        Get
            Return Me.m_Values
        End Get
    End Property
    ''' <remarks>
    ''' Get only  all values used for display (with value for main language)
    ''' </remarks>
    <Browsable(False)> _
    Public ReadOnly Property ValuesMain() As ItemValue_List
        Get
            Return Me.m_ValuesMain
        End Get
    End Property
    ''' <summary>
    ''' Symbol for property, for example currency symbol, supported: 
    ''' - For type Integer, Double, Date
    ''' </summary>
    <PROPCategory("PROP_AdditionalGroup"), _
        PROPDescription("ItemProperty_Symbol_PROPDesc"), PROPName("ItemProperty_Symbol_PROPName")> _
    Public Property Symbol() As String
        Get
            Return m_Symbol
        End Get
        Set(ByVal value As String)
            If value = m_Symbol OrElse m_Collector.IsReadOnly Then Exit Property
            m_Symbol = value
            UstawDirty()
        End Set
    End Property
    ''' <summary>
    ''' For property of type Integer, Date, Double
    ''' Value is make a group of values from range <c>[GroupEveryN*Int(x/GroupEveryN), GroupEveryN*Int(x/GroupEveryN) + GroupEveryN-1]</c>
    ''' </summary>
    ''' <remarks>
    ''' Defalt value 0
    ''' </remarks>
    <PROPCategory("PROP_AdditionalGroup"), _
        PROPDescription("ItemProperty_GroupEveryN_PROPDesc"), PROPName("ItemProperty_GroupEveryN_PROPName")> _
    Public Property GroupEveryN() As Double
        Get
            Return Me.m_GroupEveryN
        End Get
        Set(ByVal value As Double)
            ' Example for the range in the summary: GroupEveryN 10 and value 37 give 10*Int(3.7) =
            ' 30, so the range is 30 to 39. The default 0 is not written to XML.
            If value = m_GroupEveryN OrElse m_Collector.IsReadOnly Then Exit Property
            m_GroupEveryN = value
            UstawDirty()
        End Set
    End Property

    <Browsable(False)> _
    Public ReadOnly Property Collector() As Collector
        Get
            Return Me.m_Collector
        End Get
    End Property

    ''' <remarks>
    ''' After set true can't be set false (attempts will be ignored)
    ''' and property can't be deleted
    ''' </remarks>
    <Browsable(False)> _
    Public Property CantBeDeleted() As Boolean
        Get
            Return m_CantBeDeleted
        End Get
        Set(ByVal value As Boolean)
            If value = m_CantBeDeleted OrElse m_CantBeDeleted OrElse m_Collector.IsReadOnly Then Exit Property
            m_CantBeDeleted = value
            UstawDirty()
        End Set
    End Property

    <PROPCategory("PROP_ExportGroup"), _
        PROPDescription("ItemProperty_XMLPropExport_Exported_PROPDesc"), PROPName("ItemProperty_XMLPropExport_Exported_PROPName")> _
    Public Property XMLPropExport_Exported() As Boolean
        Get
            Return Me.m_XMLPropExport_Exported
        End Get
        Set(ByVal value As Boolean)
            ' Unlike the other setters, this one has no read-only check, so export selection can
            ' change on a read-only collector and still sets Dirty.
            If value = m_XMLPropExport_Exported Then Exit Property
            m_XMLPropExport_Exported = value
            UstawDirty()
        End Set
    End Property

    <PROPCategory("PROP_ExportGroup"), _
        PROPDescription("ItemProperty_XMLItemExport_Exported_PROPDesc"), PROPName("ItemProperty_XMLItemExport_Exported_PROPName")> _
    Public Property XMLItemExport_Exported() As Boolean
        Get
            Return Me.m_XMLItemExport_Exported
        End Get
        Set(ByVal value As Boolean)
            ' No read-only check here either, the same as XMLPropExport_Exported.
            If value = m_XMLItemExport_Exported Then Exit Property
            m_XMLItemExport_Exported = value
            UstawDirty()
        End Set
    End Property

    <PROPCategory("PROP_Display"), _
        PROPDescription("ItemProperty_Display_IsLineColor_PROPDesc"), PROPName("ItemProperty_Display_IsLineColor_PROPName")> _
    Public Property Display_IsLineColor() As Boolean
        Get
            Return m_Display_IsLineColor
        End Get
        Set(ByVal value As Boolean)
            If value = m_Display_IsLineColor OrElse m_Collector.IsReadOnly Then Exit Property
            ' At most one property in the collector may be the line colour. The others are cleared
            ' through their own setter so each one marks the catalogue dirty and notifies its
            ' list. Clearing with False does not recurse further.
            If value Then
                'Ustawiamy na fałsz pozostałe właściwości
                For Each PrGrp As ItemPropertyGroup In m_Collector.m_ItemPropertyGroups
                    For Each Pr As ItemProperty In PrGrp.Properties
                        If Pr IsNot Me Then Pr.Display_IsLineColor = False
                    Next
                Next
            End If
            m_Display_IsLineColor = value
            UstawDirty()
        End Set
    End Property

    ''' <summary>
    ''' Self
    ''' </summary>
    <Browsable(False)> _
    Public ReadOnly Property _Self() As ItemProperty
        Get
            Return Me
        End Get
    End Property
#End Region

#Region "Constructor for create new property"
    ''' <remarks>
    ''' Name is <c>My.Resources</c> ItemProperty_Name_Default + next free number. 
    ''' Type is Type_String
    ''' Group must be a group with a Collector
    ''' </remarks>
    Friend Sub New(ByVal parent As ItemPropertyGroup)
        'sprawdzamy czy dane akceptowalne
        If parent Is Nothing Then Throw New ArgumentNullException("Group")
        ' The new property is not added to the parent's list here, so the name search below does
        ' not see it.
        If parent.Collector Is Nothing Then Throw New ArgumentNullException("Group.Collector")

        m_Group = parent
        m_Collector = parent.Collector
        'Name
        Dim Nazwa As String = My.Resources.ItemProperty_Name_Default
        Dim NumerNazwy As Integer = 0
        For Each Grupa As ItemPropertyGroup In parent.Collector.m_ItemPropertyGroups
            For Each Pr As ItemProperty In Grupa.Properties
                ' The next free number is the highest numeric suffix after the default name, plus
                ' one. For example, suffixes 1 and 3 give 4, so gaps are not reused. A name equal
                ' to the bare default has an empty suffix, which IsNumeric rejects, so it is not
                ' counted.
                If Pr.m_Name.StartsWith(Nazwa) AndAlso IsNumeric(Pr.m_Name.Substring(Nazwa.Length)) Then
                    Dim Liczba As Integer = CInt(Pr.m_Name.Substring(Nazwa.Length))
                    If Liczba > NumerNazwy Then NumerNazwy = Liczba
                End If
            Next
        Next
        m_Name = Nazwa & (NumerNazwy + 1).ToString
        'Type
        m_Type = ItemPropertyTypes.Type_String
    End Sub
#End Region

#Region "Serialize, XML"
    ''' <summary>
    ''' Fields added in later stream versions are read only when Wersja reaches that version. Older
    ''' streams keep the field initializers, so IsForFilter and both export flags stay True, and the
    ''' others stay False or 0.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        Dim Wersja As Integer

        Wersja = info.GetInt32("Wersja")

        Me.m_DefaultValue = DirectCast(info.GetValue("DefaultValue", GetType(ItemValue)), ItemValue)
        Me.m_Name = info.GetString("Name")
        Me.m_Group = DirectCast(info.GetValue("Group", GetType(ItemPropertyGroup)), ItemPropertyGroup)
        Me.m_AutoAddNewValues = info.GetBoolean("AutoAddNewValues")
        Me.m_Type = CType(info.GetInt32("Type"), ItemPropertyTypes)
        Me.m_Values = DirectCast(info.GetValue("Values", GetType(ItemValue_List)), ItemValue_List)
        Me.m_ValuesMain = DirectCast(info.GetValue("ValuesMain", GetType(ItemValue_List)), ItemValue_List)
        Me.m_Symbol = info.GetString("Symbol")
        Me.m_Collector = DirectCast(info.GetValue("Collector", GetType(Collector)), Collector)
        Me.m_CantBeDeleted = info.GetBoolean("CantBeDeleted")

        If Wersja >= 2 Then Me.m_ShowFilterOnStart = info.GetBoolean("ShowFilterOnStart")
        If Wersja >= 3 Then
            Me.m_AutoDeleteValues = info.GetBoolean("AutoDeleteValues")
        Else
            ' Streams before version 3 had no AutoDeleteValues, so it takes the AutoAddNewValues
            ' value, matching the coupling in the AutoAddNewValues setter.
            Me.m_AutoDeleteValues = m_AutoAddNewValues
        End If
        If Wersja >= 4 Then m_GroupEveryN = info.GetDouble("GroupEveryN")
        If Wersja >= 5 Then
            Me.m_XMLPropExport_Exported = info.GetBoolean("XMLPropExport_Exported")
            Me.m_XMLItemExport_Exported = info.GetBoolean("XMLItemExport_Exported")
        End If
        If Wersja >= 6 Then Me.m_IsForFilter = info.GetBoolean("IsForFilter")
        If Wersja >= 7 Then Me.m_AutoSortValues = info.GetBoolean("AutoSortValues")
        If Wersja >= 8 Then Me.m_Display_IsLineColor = info.GetBoolean("Display_IsLineColor")
    End Sub

    <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        info.AddValue("DefaultValue", m_DefaultValue, GetType(ItemValue))
        info.AddValue("Name", m_Name)
        info.AddValue("Group", m_Group, GetType(ItemPropertyGroup))
        info.AddValue("AutoAddNewValues", m_AutoAddNewValues)
        info.AddValue("Type", CInt(m_Type))
        info.AddValue("Values", m_Values, GetType(ItemValue_List))
        info.AddValue("ValuesMain", m_ValuesMain, GetType(ItemValue_List))
        info.AddValue("Symbol", m_Symbol)
        info.AddValue("Collector", m_Collector)
        info.AddValue("CantBeDeleted", m_CantBeDeleted)
        info.AddValue("ShowFilterOnStart", m_ShowFilterOnStart)
        info.AddValue("AutoDeleteValues", m_AutoDeleteValues)
        info.AddValue("GroupEveryN", m_GroupEveryN)
        info.AddValue("XMLPropExport_Exported", m_XMLPropExport_Exported)
        info.AddValue("XMLItemExport_Exported", m_XMLItemExport_Exported)
        info.AddValue("IsForFilter", m_IsForFilter)
        info.AddValue("AutoSortValues", m_AutoSortValues)
        info.AddValue("Display_IsLineColor", m_Display_IsLineColor)

        ' Keep this number equal to the highest version the reading constructor checks. A new
        ' field needs both a higher number here and a matching If Wersja >= N branch there, or
        ' older streams fail on the missing entry.
        info.AddValue("Wersja", 8)
    End Sub
    ''' <summary>
    ''' Write to x Property settings
    ''' </summary>
    ''' <remarks>
    ''' - terminator for Export must do parent
    ''' </remarks>
    Private Sub XMLSave_Props(ByVal x As System.Xml.XmlWriter)
        ' Writes attributes only; the caller opens and closes the Property element. An empty
        ' Symbol, a missing DefaultValue and a GroupEveryN of 0 are left out, and on load an
        ' absent attribute leaves the current setting unchanged.
        x.WriteAttributeString("Name", m_Name)
        x.WriteAttributeString("Group", m_Group.Name)
        ' XmlConvert writes booleans as true or false and numbers in a culture-independent form,
        ' so files read back the same on any locale.
        x.WriteAttributeString("Type", ItemPropertyTypes_Converter.ToStringXML(m_Type))
        If (m_Symbol IsNot Nothing AndAlso m_Symbol.Length > 0) Then x.WriteAttributeString("Symbol", m_Symbol)
        If m_DefaultValue IsNot Nothing Then x.WriteAttributeString("DefaultValue", m_DefaultValue.ValueStringXML)
        x.WriteAttributeString("AutoAddNewValues", Xml.XmlConvert.ToString(m_AutoAddNewValues))
        x.WriteAttributeString("AutoDeleteValues", Xml.XmlConvert.ToString(m_AutoDeleteValues))
        x.WriteAttributeString("AutoSortValues", Xml.XmlConvert.ToString(m_AutoSortValues))
        If (Not m_GroupEveryN = 0) Then x.WriteAttributeString("GroupEveryN", Xml.XmlConvert.ToString(m_GroupEveryN))
        x.WriteAttributeString("IsForFilter", Xml.XmlConvert.ToString(m_IsForFilter))
    End Sub
    ''' <summary>
    ''' Write to x: Property settings, all Values settings
    ''' </summary>
    Public Sub XMLSave(ByVal x As System.Xml.XmlWriter)
        x.WriteStartElement("Property")
        XMLSave_Props(x)
        'Values
        For Each V As ItemValue In Me.ValuesMain
            V.XMLSave(x, False)
        Next
        x.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Write to x: Property settings, value - from OneValue
    ''' </summary>
    Public Sub XMLSave(ByVal x As System.Xml.XmlWriter, ByVal OneValue As ItemValue)
        x.WriteStartElement("Property")
        XMLSave_Props(x)
        ' Writes just OneValue, for exporting a single value of this property. OneValue must not
        ' be Nothing.
        OneValue.XMLSave(x, True)
        x.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Reading from XML information about property, and add this property to coll
    ''' </summary>
    ''' <param name="x">The reader</param>
    ''' <param name="NewName">New Name for Property - if is nothing, lokking for a attribute Name</param>
    ''' <param name="NewGroupName">The same as NewName, but for Group</param>
    ''' <param name="coll">Collector for which will be Property</param>
    Public Shared Function XMLLoad_Prop(ByVal x As System.Xml.XmlReader, ByVal NewName As String, ByVal NewGroupName As String, ByVal coll As Collector) As ItemProperty
        Dim Prop As ItemProperty = Nothing
        Dim txt As String


        'Check if start begining are in right place
        If x.Name <> "Property" Then Throw New ApplicationException("Current node in XML isn't 'Property'")
        'xml: Property reading
        If NewName Is Nothing Then NewName = x.GetAttribute("Name")
        If (NewName Is Nothing OrElse NewName.Length = 0) Then Throw New ApplicationException("Missing Name of attribute")
        'Searching existing peroperty with this name
        Dim Grp As ItemPropertyGroup
        Dim bFound As Boolean = False
        ' Properties are matched by name across all groups. A match is reused and its settings
        ' overwritten from the attributes, but it stays in its current group and the Group
        ' attribute is not used.
        For Each Grp In coll.ItemPropertyGroups
            For Each Prop In Grp.Properties
                If Prop.Name = NewName Then
                    bFound = True
                    Exit For
                End If
            Next
            If bFound Then Exit For
        Next

        If Not bFound Then 'jeżeli nie ma takiej właściwości, to będziemy dodawać
            Grp = Nothing
            'Group reading
            If NewGroupName Is Nothing Then NewGroupName = x.GetAttribute("Group")
            ' Group choice: a named group is found or created under that name. Without a Group
            ' attribute, the first group is used, or a new default group when the collector has
            ' none.
            If (NewGroupName IsNot Nothing) Then
                bFound = False

                'We are checking if group exists 

                For Each Grp In coll.ItemPropertyGroups
                    If Grp.Name = NewGroupName Then
                        bFound = True
                        Exit For
                    End If
                Next
                'Can't find a group
                If Not bFound Then
                    Grp = coll.ItemPropertyGroups.AddNew
                    Grp.Name = NewGroupName
                End If

            ElseIf coll.ItemPropertyGroups.Count = 0 Then
                'No groups, adding new default one
                Grp = coll.ItemPropertyGroups.AddNew

            Else
                'No group, using first one
                Grp = coll.ItemPropertyGroups.Item(0)
            End If

            'Adding new property
            Prop = Grp.Properties.AddNew
            Prop.Name = NewName

        End If

        txt = x.GetAttribute("Type")
        ' Values are applied through the public setters. On a read-only collector they are
        ' silently ignored. On an existing property that already has values, a different Type
        ' throws ApplicationException.
        If txt IsNot Nothing Then Prop.Type = ItemPropertyTypes_Converter.FromStringXML(txt)
        txt = x.GetAttribute("Symbol")
        If txt IsNot Nothing Then Prop.Symbol = txt
        txt = x.GetAttribute("AutoAddNewValues")
        If txt IsNot Nothing Then Prop.AutoAddNewValues = Xml.XmlConvert.ToBoolean(txt)
        txt = x.GetAttribute("AutoDeleteValues")
        ' AutoDeleteValues is read after AutoAddNewValues on purpose: setting AutoAddNewValues
        ' overwrites AutoDeleteValues, so an explicit AutoDeleteValues attribute must be applied
        ' last to win.
        If txt IsNot Nothing Then Prop.AutoDeleteValues = Xml.XmlConvert.ToBoolean(txt)
        txt = x.GetAttribute("AutoSortValues")
        If txt IsNot Nothing Then Prop.AutoSortValues = Xml.XmlConvert.ToBoolean(txt)
        txt = x.GetAttribute("GroupEveryN")
        If txt IsNot Nothing Then Prop.GroupEveryN = Xml.XmlConvert.ToDouble(txt)
        txt = x.GetAttribute("IsForFilter")
        If txt IsNot Nothing Then Prop.IsForFilter = Xml.XmlConvert.ToBoolean(txt)

        Return Prop
    End Function
    ''' <summary>
    ''' Loading Property (and all values) from x
    ''' </summary>
    Public Shared Sub XMLLoad(ByVal x As System.Xml.XmlReader, ByVal Nazwa As String, ByVal NazwaGrupy As String, ByVal coll As Collector)
        Dim Prop As ItemProperty = Nothing
        Prop = XMLLoad_Prop(x, Nazwa, NazwaGrupy, coll)
        ' DefaultValue is read while the reader is still on the Property start tag. After
        ' ReadStartElement the attributes of this element are no longer available.
        Dim DefaultValue As String = x.GetAttribute("DefaultValue")

        'Now try to load values...
        If x.IsEmptyElement = False Then
            x.ReadStartElement()
            ' Every child node is passed over with Skip, so unknown elements, text and whitespace
            ' are ignored. The loop stops on the Property end tag without consuming it; the caller
            ' must read past it.
            Do While (Not (x.NodeType = Xml.XmlNodeType.EndElement))
                If x.NodeType = Xml.XmlNodeType.Element AndAlso x.Name = "Value" Then
                    ItemValue.XMLLoad(x, Prop, coll)
                End If
                x.Skip()
            Loop
        End If

        'Set DefaultValue
        If DefaultValue IsNot Nothing Then
            ' Only values whose ValueStringXML equals the saved text exactly can match, and the
            ' first match becomes the default. With no match, no default is set.
            For Each IDef As ItemValue In Prop.Values
                If IDef.ValueStringXML = DefaultValue Then
                    IDef.DefaultValue = True
                    'Quit
                    Exit Sub
                End If
            Next
        End If
    End Sub
#End Region

#Region "Virtual functions"
    ''' <summary>
    ''' Zwraca obcięta nazwę
    ''' </summary>
    Public Overrides Function ToString() As String
        Return m_Name
    End Function
    ''' <summary>
    ''' Wywoływać, gdy zostanie zmienione coś tutaj
    ''' </summary>
    Public Sub UstawDirty()
        ' Without a collector nothing is marked and no change is announced. With one, Dirty is set
        ' before the list is notified.
        If m_Collector IsNot Nothing Then
            m_Collector.Dirty = True
            InformujOZmianiach()
        End If
    End Sub
    ''' <summary>
    ''' Wywoływać, gdy zostanie zmienione coś tutaj
    ''' </summary>
    Public Sub InformujOZmianiach()
        If m_Group IsNot Nothing Then
            ' Raises the change on the owning group's property list so views bound to it refresh.
            m_Group.Properties.OnItemChanged(Me)
        End If
    End Sub
#End Region
    Public Function GetPropertyType() As System.Type
        ' Type_Money maps to Decimal and Type_Color to Drawing.Color. Any other enum value throws
        ' ArgumentException.
        Select Case Type
            Case ItemPropertyTypes.Type_String
                Return GetType(String)
            Case ItemPropertyTypes.Type_Date
                Return GetType(Date)
            Case ItemPropertyTypes.Type_Double
                Return GetType(Double)
            Case ItemPropertyTypes.Type_Integer
                Return GetType(Integer)
            Case ItemPropertyTypes.Type_Money
                Return GetType(Decimal)
            Case ItemPropertyTypes.Type_Color
                Return GetType(Drawing.Color)
            Case Else
                Throw New ArgumentException("Unkowno property type")
        End Select
    End Function
    ''' <summary>
    ''' Czy wartości można brać z Tree
    ''' </summary>
    Public Function ValueCanUsedTree() As Boolean
        ' Only string properties can take values from the tree.
        Return Me.Type = ItemPropertyTypes.Type_String
    End Function
End Class


''' <summary>
''' Group of properties
''' </summary>
''' <remarks>
''' Names for groups are only for GUI
''' </remarks>
<Serializable()> _
Public Class ItemPropertyGroup
    Implements System.Runtime.Serialization.ISerializable

#Region "Variables"
    Private m_Name As String
    Private m_IsForFilter As Boolean = True
    Private m_Properties As New ItemProperty_List(Me)
    Friend m_Collector As Collector
#End Region

#Region "Properties"
    ''' <summary>
    ''' Name of group, used only for GUI
    ''' </summary>
    <PROPCategory("PROP_MainGroup"), _
        PROPName("ItemPropertyGroup_Name_PROPName"), PROPDescription("ItemPropertyGroup_Name_PROPDesc"), _
        MergableProperty(False), Localizable(True)> _
    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal value As String)
            ' Group names must be unique among the collector's groups. Property names are checked
            ' separately, so a group and a property may share a name.
            If m_Name = value OrElse m_Collector.IsReadOnly Then Exit Property
            'sprawdzamy
            For Each IPG As ItemPropertyGroup In Collector.m_ItemPropertyGroups
                If (Not IPG Is Me) AndAlso IPG.m_Name = value Then Throw New ArgumentException(My.Resources.ItemPropertyGroup_Name_MustUnique)
            Next

            m_Name = value

            UstawDirty()
        End Set
    End Property
    ''' <summary>
    ''' Determines whether is it a name for a filter or not
    ''' </summary>
    ''' <remarks>
    ''' eg: For Person_List 
    ''' - FirstName is name of a Person
    ''' - Orgainization is only a additional info about it
    ''' </remarks>
    <PROPCategory("PROP_AdditionalGroup"), _
        PROPDescription("ItemProperty_IsForFilter_PROPDesc"), PROPName("ItemProperty_IsForFilter_PROPName"), _
        MergableProperty(True), Localizable(True)> _
    Public Property IsForFilter() As Boolean
        Get
            Return m_IsForFilter
        End Get
        Set(ByVal value As Boolean)
            If value = m_IsForFilter OrElse m_Collector.IsReadOnly Then Exit Property
            m_IsForFilter = value
            UstawDirty()
        End Set
    End Property
    ''' <remarks>
    ''' Only get
    ''' </remarks>
    <Browsable(False)> _
    Public ReadOnly Property Properties() As ItemProperty_List
        Get
            Return Me.m_Properties
        End Get
    End Property
    <Browsable(False)> _
    Public ReadOnly Property Collector() As Collector
        Get
            Return Me.m_Collector
        End Get
    End Property
#End Region

#Region "Constructor for created new from GUI"
    ''' <summary>
    ''' The new group is not added to Parent's list here, so it does not count itself in the name
    ''' search.
    ''' </summary>
    Friend Sub New(ByVal Parent As Collector)
        m_Collector = Parent
        'Name
        Dim Nazwa As String = My.Resources.ItemPropertyGroup_Name_Default
        Dim NumerNazwy As Integer = 0
        ' Same numbering rule as for properties, but only group names are searched. For example,
        ' groups with suffixes 1 and 2 give the new group suffix 3.
        For Each Grupa As ItemPropertyGroup In Parent.m_ItemPropertyGroups
            If Grupa.m_Name.StartsWith(Nazwa) AndAlso IsNumeric(Grupa.m_Name.Substring(Nazwa.Length)) Then
                Dim Liczba As Integer = CInt(Grupa.m_Name.Substring(Nazwa.Length))
                If Liczba > NumerNazwy Then NumerNazwy = Liczba
            End If
        Next
        m_Name = Nazwa & (NumerNazwy + 1).ToString
    End Sub
#End Region

#Region "Serialize and XML"
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        Dim Wersja As Integer
        Wersja = info.GetInt32("Wersja")
        Me.m_Name = info.GetString("Name")
        Me.m_Properties = DirectCast(info.GetValue("Properties", GetType(ItemProperty_List)), ItemProperty_List)
        Me.m_Collector = DirectCast(info.GetValue("Collector", GetType(Collector)), Collector)
        ' Version 1 streams have no IsForFilter, so the initializer value True remains.
        If Wersja >= 2 Then Me.m_IsForFilter = info.GetBoolean("IsForFilter")
    End Sub

    <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        info.AddValue("Name", m_Name)
        info.AddValue("Properties", m_Properties, GetType(ItemProperty_List))
        info.AddValue("Collector", m_Collector, GetType(Collector))
        info.AddValue("IsForFilter", m_IsForFilter)
        ' Raise this together with a new If Wersja >= N branch in the reading constructor.
        info.AddValue("Wersja", 2)  'Wersja 2
    End Sub
    ''' <remarks>
    ''' If group contains only NOT XMLPropExport_Exported properties, doesn't write anything.
    ''' </remarks>
    Public Sub XMLSave(ByVal x As System.Xml.XmlWriter)
        ' The PropertyGroup element is opened lazily at the first exported property, so a group
        ' with no exported property writes nothing at all.
        Dim BylyProperties As Boolean = False
        For Each P As ItemProperty In Properties
            If P.XMLPropExport_Exported Then
                If (BylyProperties = False) Then
                    'First property for exported for this group - start writing it
                    BylyProperties = True
                    x.WriteStartElement("PropertyGroup")
                    x.WriteAttributeString("Name", m_Name)
                    x.WriteAttributeString("IsForFilter", Xml.XmlConvert.ToString(m_IsForFilter))
                End If
                'Add Property
                P.XMLSave(x)
            End If
        Next
        ' The end tag is written only when the start tag was; otherwise the writer would close the
        ' caller's element.
        If BylyProperties Then
            'Terminating PropertyGroup
            x.WriteEndElement()
        End If
    End Sub
#End Region

#Region "Virtual function"
    ''' <summary>
    ''' Zwraca obcięta nazwę
    ''' </summary>
    Public Overrides Function ToString() As String
        Return m_Name
    End Function
    ''' <summary>
    ''' Wywoływać, gdy zostanie zmienione coś tutaj
    ''' </summary>
    Public Sub UstawDirty()
        If m_Collector IsNot Nothing Then
            m_Collector.Dirty = True
            InformujOZmianiach()
        End If
    End Sub
    ''' <summary>
    ''' Wywoływać, gdy zostanie zmienione coś tutaj
    ''' </summary>
    Public Sub InformujOZmianiach()
        If m_Collector IsNot Nothing Then
            ' Notifies the collector's group list rather than the property list, because the group
            ' itself changed.
            m_Collector.m_ItemPropertyGroups.OnItemChanged(Me)
        End If
    End Sub
#End Region

End Class
