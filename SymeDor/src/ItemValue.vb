' Maintains a tree of typed values that belong to an ItemProperty inside a Collector; each node
' holds one value whose runtime type is fixed at construction from the property's type. The typed
' and string-based value setters all end in the Value setter, which checks the type, rejects
' backslashes, enforces uniqueness among the property's values, then marks the Collector dirty and
' notifies the lists that hold the node. A node is addressed by a path that joins values from the
' root down with backslashes. ToString, the XML save and load routines and the Parent type
' converter all use that path, and the converter parses it back into a node for a property grid.
' PROP is a lazily created helper that reads localized strings from the project's resource
' manager.
Option Explicit On
Imports System.Xml
Imports System.Drawing
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.ComponentModel.Design.Serialization
Imports System.Drawing.Design

<Serializable()> Public Class ItemValue
    Implements System.Runtime.Serialization.ISerializable

    ''' <summary>
    ''' Owning Collector, copied from the ItemProperty at construction; its IsReadOnly flag gates
    ''' every edit and its Dirty flag records changes.
    ''' </summary>
    Friend m_Collector As Collector
    Friend m_ItemProperty As ItemProperty
    ''' <summary>
    ''' Nothing means this is a root node, which lives in the property's ValuesMain list instead of
    ''' a parent's Children.
    ''' </summary>
    Friend m_Parent As ItemValue
    ''' <summary>
    ''' The child list is created with this node as owner, so each node starts with an empty list of
    ''' its own.
    ''' </summary>
    Private m_Children As New ItemValue_List(Me)
    ''' <summary>
    ''' Holds a String, Date, Integer, Double, Decimal or Color, chosen by the constructor from
    ''' ItemProperty.Type; the Value setter keeps this runtime type from changing.
    ''' </summary>
    Private m_Value As Object
    Private m_Assocations As New ItemAssociation_List(Me)

    <Browsable(False)> _
    Public ReadOnly Property Collector() As Collector
        Get
            Return m_Collector
        End Get
    End Property
    <Browsable(False)> _
    Public ReadOnly Property ItemProperty() As ItemProperty
        Get
            Return m_ItemProperty
        End Get
    End Property

    <PROPCategory("PROP_MainGroup")> _
    <PROPDescription("ItemProperty_Parent_PROPDesc")> _
    <PROPName("ItemProperty_Parent_PROPName")> _
    <System.ComponentModel.TypeConverter(GetType(ItemValue_Parent_Converter))> _
    Public Property Parent() As ItemValue
        Get
            Return m_Parent
        End Get
        Set(ByVal value As ItemValue)
            ' Re-assigning the current parent returns early, so no list moves and no dirty flag.
            If value Is Me.Parent Then Exit Property
            ' On a read-only collector the change is silently ignored rather than rejected.
            If m_Collector.IsReadOnly Then Exit Property

            If value IsNot Nothing AndAlso value.Collector IsNot m_Collector Then
                Throw New ArgumentException( _
                    "Parent from other Collector!")
            End If
            ' Walks up from the proposed parent to the root; meeting this node means the new
            ' parent is this node or one of its descendants. For example, making A's grandchild
            ' the parent of A would form a cycle, so it throws.
            If value IsNot Nothing Then
                Dim it As ItemValue = value
                Do
                    If it Is Me Then
                        Throw New ArgumentException( _
                            "Wrong parent!")
                    End If
                    it = it.Parent
                Loop Until it Is Nothing
            End If

            ' Detaches from the current container first: a parent's Children, or the property's
            ' root list when there is no parent.
            If m_Parent IsNot Nothing Then
                m_Parent.m_Children.Remove(Me)
            Else
                m_ItemProperty.m_ValuesMain.Remove(Me)
            End If
            If value IsNot Nothing Then
                value.m_Children.Add(Me)
            Else
                m_ItemProperty.ValuesMain.Add(Me)
            End If
            ' The field is set only after both list updates, so the node is in exactly one
            ' container when the dirty notification runs.
            m_Parent = value
            Me.UstawDirty()
        End Set
    End Property
    <Browsable(False)> _
    Public ReadOnly Property Children() As ItemValue_List
        Get
            Return m_Children
        End Get
    End Property

    <Browsable(False)> _
    Public Property Value() As Object
        Get
            Return m_Value
        End Get
        Set(ByVal avalue As Object)
            ' The new value must have the same runtime type as the stored one. For example, an
            ' Integer property rejects a Double, so callers must convert through the typed
            ' setters.
            If avalue.GetType Is m_Value.GetType Then
                ' Backslash is the path separator used by ToString, XMLSave and the path parsers,
                ' so a string value containing one could not be addressed. This check runs before
                ' the read-only check, so it throws even on a read-only collector.
                If TypeOf avalue Is String AndAlso CStr(avalue).IndexOf("\"c) >= 0 Then
                    Throw New ApplicationException( _
                        My.Resources.ItemValue_Value_NoBackslash)
                End If
                If m_Collector.IsReadOnly Then Exit Property
                ' Uniqueness is checked against every other entry in the property's Values list,
                ' compared with late-bound equality.
                For Each it As ItemValue In Me.ItemProperty.Values
                    If it IsNot Me Then
                        If it.Value = avalue Then
                            Throw New ApplicationException( _
                                My.Resources.ItemValue_Value_Unique)
                        End If
                    End If
                Next it
                m_Value = avalue
                UstawDirty()
            Else
                Throw New ApplicationException("Type of new value is incorrect")
            End If
        End Set
    End Property
    <PROPCategory("PROP_MainGroup")> _
    <PROPDescription("ItemProperty_Value_PROPDesc")> _
    <PROPName("ItemProperty_Value_PROPName")> _
    Public Property ValueToString() As String
        Get
            ' Dates use the current culture's short date form, so the time part is dropped; colors
            ' use the Color type converter, so the setter below can parse the text back.
            If Value Is Nothing Then
                Return Nothing
            ElseIf TypeOf Value Is Date Then
                Return CDate(Value).ToShortDateString
            ElseIf TypeOf Value Is Color Then
                Return CStr(TypeDescriptor.GetConverter(GetType(Color)).ConvertTo(Value, GetType(String)))
            Else
                Return Value.ToString
            End If
        End Get
        Set(ByVal s As String)
            ' Parses the text according to the property type using current-culture conversions;
            ' each branch ends in the Value setter, so the type, backslash and uniqueness rules
            ' still apply.
            Select Case Me.ItemProperty.Type
                Case ItemPropertyTypes.Type_String
                    Me.Value = s
                Case ItemPropertyTypes.Type_Date
                    Me.ValueData = CDate(s)
                Case ItemPropertyTypes.Type_Double
                    Me.ValueDouble = CDbl(s)
                Case ItemPropertyTypes.Type_Integer
                    Me.ValueInteger = CInt(s)
                Case ItemPropertyTypes.Type_Money
                    Me.ValueMoney = CDec(s)
                Case ItemPropertyTypes.Type_Color
                    Me.ValueColor = CType( _
                        TypeDescriptor.GetConverter(GetType(System.Drawing.Color)).ConvertFrom(s), _
                        Color)
                Case Else
                    Throw New ApplicationException("Unknown item type: " & Me.ItemProperty.Type)
            End Select
        End Set
    End Property
    <PROPCategory("PROP_SpecialEditors")> _
    <PROPDescription("ItemProperty_Value_EditColor_PROPDesc")> _
    <PROPName("ItemProperty_Value_EditColor_PROPName")> _
    Public Property Value_EditColor() As Color
        Get
            ' For non-color properties this returns the default Color, so the property-grid editor
            ' shows an empty color instead of failing.
            If Me.ItemProperty.Type = ItemPropertyTypes.Type_Color Then
                Return Me.Value
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As Color)
            If Me.ItemProperty.Type = ItemPropertyTypes.Type_Color Then
                Me.ValueColor = value
            End If
        End Set
    End Property
    <PROPCategory("PROP_SpecialEditors")> _
    <PROPDescription("ItemProperty_Value_EditDate_PROPDesc")> _
    <PROPName("ItemProperty_Value_EditDate_PROPName")> _
    Public Property Value_EditDate() As Date
        Get
            ' For non-date properties this returns the default Date, so the date editor always has
            ' a value.
            If Me.ItemProperty.Type = ItemPropertyTypes.Type_Date Then
                Return CDate(Me.Value)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As Date)
            If Me.ItemProperty.Type = ItemPropertyTypes.Type_Date Then
                Me.ValueData = value
            End If
        End Set
    End Property
    <Browsable(False)> _
    Public Property ValueStringXML() As String
        Get
            ' Produces culture-independent text for XML files. For example, Color.Black is stored
            ' as its ARGB integer -16777216, and dates are written in local-time XML form.
            Select Case Me.ItemProperty.Type
                Case ItemPropertyTypes.Type_String
                    Return CStr(Me.Value)
                Case ItemPropertyTypes.Type_Date
                    Return XmlConvert.ToString( _
                        CDate(Me.Value), _
                        XmlDateTimeSerializationMode.Local)
                Case ItemPropertyTypes.Type_Integer
                    Return XmlConvert.ToString(CInt(Me.Value))
                Case ItemPropertyTypes.Type_Double
                    Return XmlConvert.ToString(CDbl(Me.Value))
                Case ItemPropertyTypes.Type_Money
                    Return XmlConvert.ToString(CDec(Me.Value))
                Case ItemPropertyTypes.Type_Color
                    Dim i As System.Drawing.Color = CType(Me.Value, Color)
                    Return XmlConvert.ToString(i.ToArgb())
                Case Else
                    Throw New ArgumentException( _
                        "Unknown Type: " & Me.ItemProperty.Type.ToString)
            End Select
        End Get
        Set(ByVal s As String)
            Select Case Me.ItemProperty.Type
                Case ItemPropertyTypes.Type_String
                    ' Strings need no XML conversion, so they go through ValueToString, which
                    ' assigns them directly.
                    Me.ValueToString = s
                Case ItemPropertyTypes.Type_Date
                    Me.ValueData = CDate( _
                        XmlConvert.ToDateTime(s, XmlDateTimeSerializationMode.Local))
                Case ItemPropertyTypes.Type_Integer
                    Me.ValueInteger = XmlConvert.ToInt32(s)
                Case ItemPropertyTypes.Type_Double
                    Me.ValueDouble = XmlConvert.ToDouble(s)
                Case ItemPropertyTypes.Type_Money
                    Me.ValueMoney = XmlConvert.ToDecimal(s)
                Case ItemPropertyTypes.Type_Color
                    ' Rebuilds the color from the ARGB integer written by the getter, so the round
                    ' trip keeps the alpha channel.
                    Me.ValueColor = System.Drawing.Color.FromArgb(XmlConvert.ToInt32(s))
                Case Else
                    Throw New ArgumentException( _
                        "Unknown Type: " & Me.ItemProperty.Type.ToString)
            End Select
        End Set
    End Property

    <Browsable(False)> _
    Public Property ValueData() As Date
        Get
            ' When the stored value is not a Date, the value's own type converter is asked; it
            ' throws when that conversion is not supported.
            If TypeOf Me.Value Is Date Then
                Return CDate(Me.Value)
            Else
                Return CDate( _
                    TypeDescriptor.GetConverter(Me.Value). _
                    ConvertTo(Me.Value, GetType(Date)))
            End If
        End Get
        Set(ByVal avalue As Date)
            Me.Value = avalue
        End Set
    End Property
    <Browsable(False)> _
    Public Property ValueInteger() As Integer
        Get
            If TypeOf Me.Value Is Integer Then
                Return CInt(Me.Value)
            ElseIf TypeOf Me.Value Is Color Then
                Dim s As Color = CType(Me.Value, Color)
                Return s.ToArgb()
            Else
                Return CInt( _
                    TypeDescriptor.GetConverter(Me.Value). _
                    ConvertTo(Me.Value, GetType(Integer)))
            End If
        End Get
        Set(ByVal avalue As Integer)
            Me.Value = avalue
        End Set
    End Property
    <Browsable(False)> _
    Public Property ValueDouble() As Double
        Get
            If TypeOf Me.Value Is Double Then
                Return CDbl(Me.Value)
            ElseIf TypeOf Me.Value Is Color Then
                Dim s As Color = CType(Me.Value, Color)
                Return s.ToArgb()
            Else
                Return CDbl( _
                    TypeDescriptor.GetConverter(Me.Value). _
                    ConvertTo(Me.Value, GetType(Double)))
            End If
        End Get
        Set(ByVal avalue As Double)
            Me.Value = avalue
        End Set
    End Property
    <Browsable(False)> _
    Public Property ValueMoney() As Decimal
        Get
            If TypeOf Me.Value Is Decimal Then
                Return CDec(Me.Value)
            Else
                Return CDec( _
                    TypeDescriptor.GetConverter(Me.Value). _
                    ConvertTo(Me.Value, GetType(Decimal)))
            End If
        End Get
        Set(ByVal avalue As Decimal)
            Me.Value = avalue
        End Set
    End Property
    <Browsable(False)> _
    Public Property ValueColor() As Color
        Get
            If TypeOf Me.Value Is Color Then
                Return CType(Me.Value, Color)
            Else
                Return CType( _
                    TypeDescriptor.GetConverter(Me.Value). _
                    ConvertTo(Me.Value, GetType(Color)), Color)
            End If
        End Get
        Set(ByVal avalue As Color)
            Me.Value = avalue
        End Set
    End Property

    <Browsable(False)> _
    Public ReadOnly Property Assocations() As ItemAssociation_List
        Get
            Return m_Assocations
        End Get
    End Property

    <PROPCategory("PROP_AdditionalGroup")> _
    <PROPDescription("ItemProperty_DefaultValue_PROPDesc")> _
    <PROPName("ItemProperty_DefaultValue_PROPName")> _
    Public Property DefaultValue() As Boolean
        Get
            ' A property has at most one default value, held as a reference in m_DefaultValue;
            ' this node is the default only if that reference is itself.
            If m_ItemProperty Is Nothing Then
                Return False
            Else
                Return m_ItemProperty.m_DefaultValue Is Me
            End If
        End Get
        Set(ByVal value As Boolean)
            If Me.m_Collector.IsReadOnly Then Exit Property
            ' Setting True replaces whatever node was the default before. Setting False clears the
            ' default only when this node holds it, so clearing a non-default node does nothing.
            If value Then
                If m_ItemProperty IsNot Nothing Then
                    m_ItemProperty.m_DefaultValue = Me
                    UstawDirty()
                End If
            Else
                If m_ItemProperty IsNot Nothing AndAlso _
                    m_ItemProperty.m_DefaultValue Is Me Then

                    m_ItemProperty.m_DefaultValue = Nothing
                    UstawDirty()
                End If
            End If
        End Set
    End Property

    Friend Sub New(ByVal Owner As ItemProperty, ByVal Parent As ItemValue)
        ' The property and its Collector must both exist, because the read-only check and dirty
        ' handling depend on the Collector.
        If Owner Is Nothing OrElse Owner.Collector Is Nothing Then _
            Throw New ApplicationException("Collector is nothing")

        m_ItemProperty = Owner
        m_Collector = Owner.Collector
        ' The parent is only recorded here; this constructor does not add the node to any list.
        m_Parent = Parent
        ' Throws instead of silently ignoring, unlike the property setters, so no node can be
        ' created on a read-only collector.
        If m_Collector.IsReadOnly Then Throw New ApplicationException(My.Resources.Collector_IsReadOnly)

        ' Sets an initial value of the right runtime type, which fixes the type the Value setter
        ' will accept from then on; a date property starts at the current date and time.
        Select Case m_ItemProperty.Type
            Case ItemPropertyTypes.Type_String
                m_Value = ""
            Case ItemPropertyTypes.Type_Date
                m_Value = Date.Now
            Case ItemPropertyTypes.Type_Integer
                m_Value = CInt(0)
            Case ItemPropertyTypes.Type_Double
                m_Value = CDbl(0.0)
            Case ItemPropertyTypes.Type_Money
                m_Value = CDec(0)
            Case ItemPropertyTypes.Type_Color
                m_Value = Drawing.Color.Black
            Case Else
                Throw New ApplicationException( _
                    "Unknow property type: " & m_ItemProperty.Type)
        End Select

    End Sub
    Public Overrides Function ToString() As String
        ' Prepends each ancestor's display text. For example, child "B" of root "A" gives "A\B",
        ' with no leading separator.
        Dim i As String = Me.ValueToString
        Dim l As ItemValue = Me.Parent
        Do While l IsNot Nothing
            i = l.ValueToString & "\" & i
            l = l.Parent
        Loop
        Return i
    End Function

    Protected Sub New( _
    ByVal info As System.Runtime.Serialization.SerializationInfo, _
    ByVal context As System.Runtime.Serialization.StreamingContext)
        ' Reads the same keys that GetObjectData writes, restoring the links to the collector,
        ' property, parent and children as well as the value.
        Dim ok As Integer = info.GetInt32("Wersja")
        m_Collector = CType(info.GetValue("Collector", GetType(Collector)), Collector)
        m_ItemProperty = CType(info.GetValue("ItemProperty", GetType(ItemProperty)), ItemProperty)
        m_Parent = CType(info.GetValue("Parent", GetType(ItemValue)), ItemValue)
        m_Children = CType(info.GetValue("Children", GetType(ItemValue_List)), ItemValue_List)


        m_Value = info.GetValue("Value", GetType(Object))
        m_Assocations = CType(info.GetValue("Assocations", GetType(ItemAssociation_List)), ItemAssociation_List)
    End Sub
    <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Sub GetObjectData( _
    ByVal info As System.Runtime.Serialization.SerializationInfo, _
    ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        ' Writes the links and the value under fixed keys, plus a "Wersja" number that the
        ' serialization constructor reads first.
        info.AddValue("Collector", m_Collector, GetType(Microsoft.VisualBasic.Collection))
        info.AddValue("ItemProperty", m_ItemProperty, GetType(ItemProperty))
        info.AddValue("Parent", m_Parent, GetType(ItemValue))
        info.AddValue("Children", m_Children, GetType(ItemValue_List))

        info.AddValue("Value", m_Value, m_Value.GetType)
        info.AddValue("Assocations", m_Assocations, GetType(ItemAssociation_List))

        info.AddValue("Wersja", 1) 'save wersja
    End Sub

    ''' <summary>
    ''' FullValuePath writes one element holding the whole path from the root, such as "A\B" for
    ''' child B of root A, and omits children. Otherwise it writes this node's text followed by a
    ''' nested Value element for each child, recursively.
    ''' </summary>
    Public Sub XMLSave(ByVal x As XmlWriter, ByVal FullValuePath As Boolean)
        x.WriteStartElement("Value")
        If FullValuePath Then
            Dim s As String = Nothing
            Dim it As ItemValue = Me
            Do While it IsNot Nothing
                If s Is Nothing Then
                    s = it.ValueStringXML
                Else
                    s = it.ValueStringXML & "\" & s
                End If
                it = it.Parent
            Loop
            x.WriteString(s)
        Else
            x.WriteString(Me.ValueStringXML)
            For Each it As ItemValue In Me.Children
                it.XMLSave(x, False)
            Next it
        End If
        x.WriteEndElement() ' Value
    End Sub
    Public Shared Sub XMLLoad(ByVal x As XmlReader, ByVal prop As ItemProperty, ByVal coll As Collector)
        ' The public overload starts the recursion at the property's root list.
        XMLLoad(x, prop.ValuesMain)
    End Sub
    Private Shared Sub XMLLoad(ByVal x As XmlReader, ByVal parent As ItemValue_List)
        ' An empty element adds no value; the caller's Skip moves past it.
        If x.IsEmptyElement Then  'nic nie robimy
        Else
            x.ReadStartElement() 'Value
            Dim s As String = x.ReadContentAsString 'wart
            Dim v As ItemValue = Nothing
            Dim exist As Boolean = False
            ' Loading merges into the existing tree: a sibling whose XML text matches is reused,
            ' so a file loaded twice adds no duplicates, and a new node is created only when no
            ' sibling matches.
            For Each it In parent
                v = it
                If v.ValueStringXML = s Then exist = True : Exit For
            Next it
            If Not exist Then
                v = parent.AddNew
                v.ValueStringXML = s
            End If

            ' Walks the remaining nodes of this element, recursing into nested Value elements with
            ' the matched node's children as the target list; Skip advances the reader past each
            ' node.
            Do While x.NodeType <> XmlNodeType.EndElement
                Select Case x.NodeType
                    Case XmlNodeType.Element
                        If x.Name = "Value" Then
                            'rekurencja
                            XMLLoad(x, v.Children)
                        End If
                End Select
                x.Skip()
            Loop

        End If

    End Sub

    Public Shared Function XMLLoad_OneValue(ByVal x As XmlReader, ByVal prop As ItemProperty) As ItemValue
        ' The reader must sit on a non-empty Value element whose text is a full path as written by
        ' XMLSave with FullValuePath.
        If x.NodeType <> XmlNodeType.Element OrElse x.Name <> "Value" Then Throw New ApplicationException("Current Node isn't 'Value'")
        If x.IsEmptyElement Then Throw New ApplicationException("Value Node is empty!")
        x.ReadStartElement() 'Value
        Dim s As String = x.ReadContentAsString
        If s Is Nothing OrElse s.Length = 0 Then Throw New ApplicationException("Empty value!")

        ' Each segment is one level of the tree. For "A\B", A is found or created in ValuesMain,
        ' then B in A's children, and B is returned.
        Dim ss() As String = s.Split("\"c)
        Dim vparent As ItemValue = Nothing
        For Each ev In ss
            Dim c As ItemValue_List
            If vparent Is Nothing Then
                c = prop.ValuesMain
            Else
                c = vparent.Children
            End If
            Dim v As ItemValue = Nothing
            Dim exist As Boolean = False
            For Each it In c
                v = it
                If v.ValueStringXML = ev Then exist = True : Exit For
            Next it
            If Not exist Then
                v = c.AddNew
                v.ValueStringXML = ev
            End If
            ' Each segment becomes the parent for the next lookup, so the last one resolved is the
            ' result.
            vparent = v
        Next ev
        Return vparent
    End Function

    ''' <summary>
    ''' Every successful edit goes through here, so the Collector's dirty flag and the change
    ''' notifications stay in step.
    ''' </summary>
    Public Sub UstawDirty()
        If m_Collector IsNot Nothing Then
            m_Collector.Dirty = True
            InformujOZmianiach()
        End If
    End Sub
    ''' <summary>
    ''' Raises the change on the property's Values list and on whichever list directly contains this
    ''' node: the parent's Children, or ValuesMain for a root.
    ''' </summary>
    Public Sub InformujOZmianiach()
        If m_ItemProperty IsNot Nothing Then
            m_ItemProperty.Values.OnItemChanged(Me)
        End If
        If m_Parent IsNot Nothing Then
            m_Parent.Children.OnItemChanged(Me)
        Else
            m_ItemProperty.ValuesMain.OnItemChanged(Me)
        End If
    End Sub
    ''' <summary>
    ''' Counts this node and its ancestors, so a root returns 1 and its child returns 2.
    ''' </summary>
    Public Function GetLevel() As Integer
        Dim level As Integer = 0
        Dim p As ItemValue = Me
        While p IsNot Nothing
            level += 1
            p = p.Parent
        End While
        Return level
    End Function

End Class

''' <summary>
''' Lets a property grid show and edit Parent as a backslash path. "\" stands for no parent, and the
''' drop-down lists every node of the same property.
''' </summary>
Public Class ItemValue_Parent_Converter
    Inherits TypeConverter

    Public Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean
        If sourceType Is GetType(System.String) Then
            Return True
        Else
            Return MyBase.CanConvertFrom(context, sourceType)
        End If
    End Function
    Public Overrides Function IsValid(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal value As Object) As Boolean
        ' Validation parses the text the same way ConvertFrom does and discards the result;
        ' without an ItemValue context it falls back to the base behaviour.
        If TypeOf value Is String AndAlso context IsNot Nothing Then
            Dim prop As ItemProperty = Nothing
            If TypeOf context.Instance Is ItemValue Then
                prop = CType(context.Instance, ItemValue).ItemProperty
            End If
            If prop IsNot Nothing Then
                Dim d As ItemValue = Nothing
                Return Cnv(CStr(value), prop, d, "")
            End If
        End If
        Return MyBase.IsValid(context, value)
    End Function
    Public Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
        If TypeOf value Is String AndAlso context IsNot Nothing Then
            Dim prop As ItemProperty = Nothing
            If TypeOf context.Instance Is ItemValue Then
                prop = CType(context.Instance, ItemValue).ItemProperty
            End If
            If prop IsNot Nothing Then
                Dim d As ItemValue = Nothing
                Dim badvalue As String = ""
                ' On failure the message names the first path segment that did not match any node.
                If Cnv(CStr(value), prop, d, badvalue) Then
                    Return d
                Else
                    Throw New ApplicationException( _
                        String.Format(My.Resources.ItemProperty_Parent_Converter_Unknown, _
                                      badvalue))
                End If
            End If
        End If
        Return MyBase.ConvertFrom(context, culture, value)
    End Function

    Private Function Cnv(ByVal value As String, ByVal p As ItemProperty, ByRef ret As ItemValue, ByRef sErr As String) As Boolean
        ' "\" alone means root, so the node gets no parent. An empty string also yields Nothing,
        ' because its single empty segment is skipped.
        If value = "\" Then
            ret = Nothing
            Return True
        Else
            ' Resolves segment by segment, first among root values and then among the children of
            ' the last match; empty segments are skipped, so "\A\B" and "\\A\B" both resolve to
            ' child B of A.
            Dim ss() As String = value.Split("\"c)
            ret = Nothing
            For i As Integer = ss.GetLowerBound(0) To ss.GetUpperBound(0)
                If ss(i).Length > 0 Then
                    Dim found As Boolean = False
                    If ret Is Nothing Then
                        For Each it As ItemValue In p.ValuesMain
                            ' The loop does not stop at a match, so if several siblings show the
                            ' same text, the last one wins.
                            If it.ValueToString = ss(i) Then
                                ret = it
                                found = True
                            End If
                        Next it
                    Else
                        For Each it As ItemValue In ret.Children
                            If it.ValueToString = ss(i) Then
                                ret = it
                                found = True
                            End If
                        Next it
                    End If
                    If Not found Then sErr = ss(i) : Return False
                End If
            Next i
            Return True
        End If
    End Function

    Public Overrides Function CanConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal destinationType As System.Type) As Boolean
        If destinationType Is GetType(System.String) Then
            Return True
        Else
            Return MyBase.CanConvertTo(context, destinationType)
        End If
    End Function
    Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
        If destinationType Is GetType(System.String) Then
            ' Nothing becomes "\", the same text that Cnv reads back as the root.
            If value Is Nothing Then
                Return "\"
            ElseIf TypeOf value Is ItemValue Then
                Dim val As ItemValue = CType(value, ItemValue)
                Dim s As String = ""
                ' Builds the path with a leading separator on each level. For example, child B of
                ' root A gives "\A\B", which Cnv parses back to B.
                Do While val IsNot Nothing
                    s = "\" & val.ValueToString & s
                    val = val.Parent
                Loop
                Return s
            End If
        End If
        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function

    Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
        If context IsNot Nothing Then
            Dim prop As ItemProperty = Nothing
            If TypeOf context.Instance Is ItemValue Then
                prop = CType(context.Instance, ItemValue).ItemProperty
            End If
            If prop IsNot Nothing Then
                Dim l As New List(Of String)
                ' The first entry "\" lets the user choose no parent.
                l.Add("\")
                If prop.ValuesMain.Count > 0 Then
                    ' Starting with prefix "\" makes entries such as "\\A" and "\\A\B"; Cnv skips
                    ' the empty segments, so they still resolve.
                    Collect(l, prop.ValuesMain, "\")
                End If
                Return New StandardValuesCollection(l)
            End If
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Adds each node, then its subtree, before moving to the next sibling, so the drop-down lists
    ''' parents directly above their children.
    ''' </summary>
    Private Sub Collect(ByVal l As List(Of String), ByVal ii As ItemValue_List, ByVal pref As String)
        For Each it As ItemValue In ii
            Dim s As String = pref & "\" & it.ValueToString
            l.Add(s)
            If it.Children.Count > 0 Then
                Collect(l, it.Children, s)
            End If
        Next it
    End Sub

    ''' <summary>
    ''' The drop-down is offered only when the edited object is an ItemValue, matching the cases
    ''' where GetStandardValues returns a list.
    ''' </summary>
    Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        If context IsNot Nothing Then
            Dim prop As ItemProperty = Nothing
            If TypeOf context.Instance Is ItemValue Then
                prop = CType(context.Instance, ItemValue).ItemProperty
            End If
            If prop IsNot Nothing Then
                Return True
            End If
        End If
        Return False
    End Function
End Class

''' <summary>
''' Reads strings and objects from the project's resources, creating a single shared instance on
''' first use.
''' </summary>
Friend Class PROP
    Private Shared loader As PROP = Nothing

    Private Shared s_InternalSyncObject As Object

    Private Shared Function GetLoader() As PROP
        ' Double-checked locking: the first check avoids the lock once the instance exists, and
        ' the second stops two threads that both passed the first check from each creating one.
        If loader Is Nothing Then
            SyncLock InternalSyncObject
                If loader Is Nothing Then
                    loader = New PROP()
                End If
            End SyncLock
        End If
        Return loader
    End Function

    Public Shared Function GetObject(ByVal name As String) As Object
        If GetLoader() Is Nothing Then
            Return Nothing
        End If
        Return Resources.GetObject(name)
    End Function

    Public Shared Function GetString(ByVal name As String) As String
        If GetLoader() Is Nothing Then
            Return Nothing
        End If
        Return Resources.GetString(name)
    End Function

    Public Shared Function GetString(ByVal name As String, ByVal ParamArray args() As Object) As String
        If GetLoader() Is Nothing Then
            Return Nothing
        End If
        Dim res As String = Resources.GetString(name)
        If args Is Nothing OrElse args.Length <= 0 Then
            Return res
        End If
        ' String arguments longer than 1024 characters are replaced in the args array itself by
        ' their first 1021 characters plus "...", giving exactly 1024, before formatting with the
        ' current culture.
        For i As Integer = 0 To args.Length - 1
            Dim text As String = TryCast(args(i), String)
            If text IsNot Nothing AndAlso text.Length > 1024 Then
                args(i) = text.Substring(0, 1021) & "..."
            End If
        Next i
        Return String.Format(System.Globalization.CultureInfo.CurrentCulture, res, args)
    End Function

    Private Shared ReadOnly Property InternalSyncObject() As Object
        Get
            If s_InternalSyncObject Is Nothing Then
                Dim objectTemp As Object = New Object
                ' CompareExchange stores the new object only if the field is still Nothing, so
                ' concurrent first calls all end up locking the same object.
                System.Threading.Interlocked.CompareExchange(s_InternalSyncObject, objectTemp, Nothing)
            End If
            Return s_InternalSyncObject
        End Get
    End Property

    Public Shared ReadOnly Property Resources() As System.Resources.ResourceManager
        Get
            ' Every lookup goes through the project's generated resource manager.
            Return Global.SymeDor.My.Resources.Resources.ResourceManager
        End Get
    End Property

End Class
