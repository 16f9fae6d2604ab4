' Models one drawable element of a report section, plus the list that holds a section's elements.
' ReportItem keeps position, size, text, font and fill styling. Most setters ignore assignments
' that change nothing and wrap real changes in PropertyChanging and PropertyChanged notifications,
' which DisableEvents can silence. Changing Y or Heigth grows the owning section so the item still
' fits. Both classes serialize through ISerializable with an integer version entry, and the item
' reader fills later fields only when the stored version is high enough. ReportItem_List gives
' each inserted item its section and a unique name, and on removal clears child links and report
' bindings that point at the removed item.
Imports System.Drawing.Drawing2D
Imports System.Drawing
''' <summary>
''' Single report item that can be a text, or a rectangle, or a line or just a bound picture/label.
''' </summary>
<Serializable()> _
Public Class ReportItem
    Implements System.Runtime.Serialization.ISerializable, System.ComponentModel.INotifyPropertyChanged, System.ComponentModel.INotifyPropertyChanging

#Region "Constructors and initalizer"
    ''' <summary>
    ''' These defaults feed the field initializers below, so a new item is 3 wide, 0.6 high and uses
    ''' a 0.6 Arial font. The initializers also run in the deserializing constructor, so a stream
    ''' older than version 5 keeps these font defaults.
    ''' </summary>
    Public Const Height_DEFAULT As Double = 0.6
    Public Const Width_DEFAULT As Double = 3
    Public Const TextFontSize_DEFAULT As Double = 0.6
    Public Const TextFontName_DEFAULT As String = "Arial"

    ''' <summary>
    ''' The item type is fixed here because ItemType has no setter; only deserialization can set it
    ''' afterwards.
    ''' </summary>
    Public Sub New(ByVal t As ItemTypes)
        m_ItemType = t
    End Sub

#End Region

#Region "Properties"
    ''' <summary>
    ''' When True, both OnPropertyChanging(String, Object) and OnPropertyChanged(String) return
    ''' without raising anything. Setters still store the value and still grow the section, but no
    ''' one is notified.
    ''' </summary>
    Private m_DisableEvents As Boolean
    ''' <summary>
    ''' Owning section. ReportItem_List assigns it on insert and clears it on removal, which is why
    ''' the setter is Friend.
    ''' </summary>
    Private m_Section As ReportSection
    Private m_Name As String
    Private m_Visible As Boolean = True
    Private m_ItemType As ItemTypes
    Private m_X As Double, m_Width As Double = Width_DEFAULT
    Private m_Y As Double, m_Heigth As Double = Height_DEFAULT
    Private m_Text As String
    ''' <summary>
    ''' The border starts white, while fill and text colours start black. Both gradient modes start
    ''' at Horizontal, the zero value of LinearGradientMode.
    ''' </summary>
    Private m_BorderColor As Color = Color.White
    Private m_Filled As Boolean
    Private m_FillColor1 As Color = Color.Black
    Private m_FillColor2 As Color = Color.Black
    Private m_FillMode As LinearGradientMode
    Private m_TextColor1 As Color = Color.Black
    Private m_TextColor2 As Color = Color.Black
    Private m_TextFillMode As LinearGradientMode
    Private m_TextFontSize As Double = TextFontSize_DEFAULT
    Private m_TextFontName As String = TextFontName_DEFAULT
    Private m_TextStrikeout As Boolean
    Private m_TextUnderline As Boolean
    Private m_TextItalic As Boolean
    Private m_TextBold As Boolean
    ''' <summary>
    ''' Must belong to the same section as this item; the ChildItem setter enforces this and
    ''' ReportItem_List clears it when the child is removed.
    ''' </summary>
    Private m_ChildItem As ReportItem
    Private m_ItemProperty As ItemProperty
    Private m_SpecialItemType As SpecialItemTypes

    ''' <summary>
    ''' Do we disable events for MoveTo or sth like this ?
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public Property DisableEvents() As Boolean
        Get
            Return m_DisableEvents
        End Get
        Set(ByVal Value As Boolean)
            m_DisableEvents = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Property Section() As ReportSection
        Get
            Section = m_Section
        End Get
        Friend Set(ByVal Value As ReportSection)
            ' This is a reference comparison, so assigning the same section again raises no
            ' notification.
            If m_Section IsNot Value Then
                OnPropertyChanging("Section", Value)
                m_Section = Value
                OnPropertyChanged("Section")
            End If
        End Set
    End Property


    <PROPCategory("PROP_MainGroup"), _
     PROPDescription("ReportItem_Name_Desc"), PROPName("ReportItem_Name_Name")> _
    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and an empty string as equal, so switching
            ' between them changes nothing and raises no event.
            If m_Name <> Value Then
                OnPropertyChanging("Name", Value)
                m_Name = Value
                OnPropertyChanged("Name")
            End If
        End Set
    End Property

    ''' <summary>Name with Section name aded: Section: Name</summary>
    Public ReadOnly Property FullName() As String
        Get
            ' For example, an item named Line1 in a section named Header gives "Header: Line1". An
            ' item with no section gives just its name.
            If Section IsNot Nothing Then
                Return Section.Name & ": " & Name
            Else
                Return Name
            End If
        End Get
    End Property

    <PROPCategory("PROP_MainGroup"), _
     PROPDescription("ReportItem_Visible_Desc"), PROPName("ReportItem_Visible_Name")> _
    Public Property Visible() As Boolean
        Get
            Return m_Visible
        End Get
        Set(ByVal Value As Boolean)
            If m_Visible <> Value Then
                OnPropertyChanging("Visible", Value)
                m_Visible = Value
                OnPropertyChanged("Visible")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored as an integer when serialized, so reordering or inserting members would change the
    ''' meaning of saved reports.
    ''' </summary>
    Public Enum ItemTypes
        Line
        Rectangle
        Text
        Field
        SpecialField
        FirstPicture
    End Enum

    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property ItemType() As ItemTypes
        Get
            ItemType = m_ItemType
        End Get
    End Property

    <PROPCategory("PROP_SizePosition"), _
     PROPDescription("ReportItem_X_Desc"), PROPName("ReportItem_X_Name")> _
    Public Property X() As Double
        Get
            Return m_X
        End Get
        Set(ByVal Value As Double)
            ' Negative values become 0 before the comparison, so setting -5 when X is already 0
            ' raises nothing. X does not affect the section height, so no height check follows.
            If Value < 0 Then Value = 0
            If m_X <> Value Then
                OnPropertyChanging("X", Value)
                m_X = Value
                OnPropertyChanged("X")
            End If
        End Set
    End Property
    <PROPCategory("PROP_SizePosition"), _
     PROPDescription("ReportItem_Width_Desc"), PROPName("ReportItem_Width_Name")> _
    Public Property Width() As Double
        Get
            Return m_Width
        End Get
        Set(ByVal Value As Double)
            ' Width is neither clamped nor checked against the section, unlike Y and Heigth.
            If m_Width <> Value Then
                OnPropertyChanging("Width", Value)
                m_Width = Value
                OnPropertyChanged("Width")
            End If
        End Set
    End Property
    <PROPCategory("PROP_SizePosition"), _
     PROPDescription("ReportItem_Y_Desc"), PROPName("ReportItem_Y_Name")> _
    Public Property Y() As Double
        Get
            Return m_Y
        End Get
        Set(ByVal Value As Double)
            ' Clamped like X. After the change is announced, CheckSectionHeight may enlarge the
            ' section, so listeners see the new Y before the section grows.
            If Value < 0 Then Value = 0
            If m_Y <> Value Then
                OnPropertyChanging("Y", Value)
                m_Y = Value
                OnPropertyChanged("Y")
                CheckSectionHeight()
            End If
        End Set
    End Property

    <PROPCategory("PROP_SizePosition"), _
     PROPDescription("ReportItem_Heigth_Desc"), PROPName("ReportItem_Heigth_Name")> _
   Public Property Heigth() As Double
        Get
            Return m_Heigth
        End Get
        Set(ByVal Value As Double)
            ' Only lines may keep a negative height; every other type is clamped to 0. For a line
            ' with Y 2 and Heigth -1, CheckSectionHeight compares 1 with the section height.
            If ItemType <> ItemTypes.Line AndAlso Value < 0 Then Value = 0
            If m_Heigth <> Value Then
                OnPropertyChanging("Heigth", Value)
                m_Heigth = Value
                OnPropertyChanged("Heigth")
                CheckSectionHeight()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Grows the section but never shrinks it. For example, with Y 4.5 and Heigth 0.6 in a section
    ''' 5 high, the section becomes 5.1; if the section is already 6 high, nothing changes. Items
    ''' without a section are skipped.
    ''' </summary>
    Private Sub CheckSectionHeight()
        If Section IsNot Nothing Then
            If Y + Heigth > Section.Height Then Section.Height = Y + Heigth
        End If
    End Sub

    <PROPCategory("PROP_Display"), _
    PROPDescription("ReportItem_Text_Desc"), PROPName("ReportItem_Text_Name")> _
   Public Property Text() As String
        Get
            Return m_Text
        End Get
        Set(ByVal Value As String)
            ' As with Name, Nothing and an empty string count as equal here, so switching between
            ' them raises no event.
            If m_Text <> Value Then
                OnPropertyChanging("Text", Value)
                m_Text = Value
                OnPropertyChanged("Text")
            End If
        End Set
    End Property

    <PROPCategory("PROP_Appearance"), _
   PROPDescription("ReportItem_BorderColor_Desc"), PROPName("ReportItem_BorderColor_Name")> _
   Public Property BorderColor() As Color
        Get
            Return m_BorderColor
        End Get
        Set(ByVal Value As Color)
            ' Color equality also compares how a colour was created. A named colour and the same
            ' ARGB value built with FromArgb therefore count as different and do raise an event.
            If m_BorderColor <> Value Then
                OnPropertyChanging("BorderColor", Value)
                m_BorderColor = Value
                OnPropertyChanged("BorderColor")
            End If
        End Set
    End Property

    <PROPCategory("PROP_Appearance"), _
    PROPDescription("ReportItem_Filled_Desc"), PROPName("ReportItem_Filled_Name")> _
   Public Property Filled() As Boolean
        Get
            Return m_Filled
        End Get
        Set(ByVal Value As Boolean)
            If m_Filled <> Value Then
                OnPropertyChanging("Filled", Value)
                m_Filled = Value
                OnPropertyChanged("Filled")
            End If
        End Set
    End Property


    <PROPCategory("PROP_Appearance"), _
    PROPDescription("ReportItem_FillColor1_Desc"), PROPName("ReportItem_FillColor1_Name")> _
   Public Property FillColor1() As Color
        Get
            Return m_FillColor1
        End Get
        Set(ByVal Value As Color)
            If m_FillColor1 <> Value Then
                OnPropertyChanging("FillColor1", Value)
                m_FillColor1 = Value
                OnPropertyChanged("FillColor1")
            End If
        End Set
    End Property

    <PROPCategory("PROP_Appearance"), _
    PROPDescription("ReportItem_FillColor2_Desc"), PROPName("ReportItem_FillColor2_Name")> _
   Public Property FillColor2() As Color
        Get
            Return m_FillColor2
        End Get
        Set(ByVal Value As Color)
            If m_FillColor2 <> Value Then
                OnPropertyChanging("FillColor2", Value)
                m_FillColor2 = Value
                OnPropertyChanged("FillColor2")
            End If
        End Set
    End Property

    <PROPCategory("PROP_Appearance"), _
    PROPDescription("ReportItem_FillMode_Desc"), PROPName("ReportItem_FillMode_Name")> _
   Public Property FillMode() As LinearGradientMode
        Get
            Return m_FillMode
        End Get
        Set(ByVal Value As LinearGradientMode)
            If Value <> m_FillMode Then
                OnPropertyChanging("FillMode", Value)
                m_FillMode = Value
                OnPropertyChanged("FillMode")
            End If
        End Set
    End Property

    <PROPCategory("PROP_Display"), _
    PROPDescription("ReportItem_TextColor1_Desc"), PROPName("ReportItem_TextColor1_Name")> _
   Public Property TextColor1() As Color
        Get
            Return m_TextColor1
        End Get
        Set(ByVal Value As Color)
            If m_TextColor1 <> Value Then
                OnPropertyChanging("TextColor1", Value)
                m_TextColor1 = Value
                OnPropertyChanged("TextColor1")
            End If
        End Set
    End Property

    <PROPCategory("PROP_Display"), _
    PROPDescription("ReportItem_TextColor2_Desc"), PROPName("ReportItem_TextColor2_Name")> _
   Public Property TextColor2() As Color
        Get
            Return m_TextColor2
        End Get
        Set(ByVal Value As Color)
            If m_TextColor2 <> Value Then
                OnPropertyChanging("TextColor2", Value)
                m_TextColor2 = Value
                OnPropertyChanged("TextColor2")
            End If
        End Set
    End Property

    <PROPCategory("PROP_Display"), _
    PROPDescription("ReportItem_TextFillMode_Desc"), PROPName("ReportItem_TextFillMode_Name")> _
   Public Property TextFillMode() As LinearGradientMode
        Get
            Return m_TextFillMode
        End Get
        Set(ByVal Value As LinearGradientMode)
            If Value <> m_TextFillMode Then
                OnPropertyChanging("TextFillMode", Value)
                m_TextFillMode = Value
                OnPropertyChanged("TextFillMode")
            End If
        End Set
    End Property

    <PROPCategory("PROP_Display"), _
    PROPDescription("ReportItem_TextFontSize_Desc"), PROPName("ReportItem_TextFontSize_Name")> _
    Public Property TextFontSize() As Double
        Get
            Return m_TextFontSize
        End Get
        Set(ByVal Value As Double)
            ' Zero or negative sizes throw before any notification, so this setter can only store
            ' a positive size.
            If Value <= 0 Then Throw New ArgumentException("TextFontSize")
            If Value <> m_TextFontSize Then
                OnPropertyChanging("TextFontSize", Value)
                m_TextFontSize = Value
                OnPropertyChanged("TextFontSize")
            End If
        End Set
    End Property

    <PROPCategory("PROP_Display"), _
   PROPDescription("ReportItem_TextFontName_Desc"), PROPName("ReportItem_TextFontName_Name")> _
  Public Property TextFontName() As String
        Get
            Return m_TextFontName
        End Get
        Set(ByVal Value As String)
            ' Only Nothing is rejected; an empty string passes and is stored.
            If Value Is Nothing Then Throw New ArgumentNullException("TextFont")
            If m_TextFontName <> Value Then
                OnPropertyChanging("TextFontName", Value)
                m_TextFontName = Value
                OnPropertyChanged("TextFontName")
            End If
        End Set
    End Property

    <PROPCategory("PROP_Display"), _
   PROPDescription("ReportItem_TextStrikeout_Desc"), PROPName("ReportItem_TextStrikeout_Name")> _
  Public Property TextStrikeout() As Boolean
        Get
            Return m_TextStrikeout
        End Get
        Set(ByVal Value As Boolean)
            If m_TextStrikeout <> Value Then
                OnPropertyChanging("TextStrikeout", Value)
                m_TextStrikeout = Value
                OnPropertyChanged("TextStrikeout")
            End If
        End Set
    End Property
    <PROPCategory("PROP_Display"), _
   PROPDescription("ReportItem_TextUnderline_Desc"), PROPName("ReportItem_TextUnderline_Name")> _
  Public Property TextUnderline() As Boolean
        Get
            Return m_TextUnderline
        End Get
        Set(ByVal Value As Boolean)
            If m_TextUnderline <> Value Then
                OnPropertyChanging("TextUnderline", Value)
                m_TextUnderline = Value
                OnPropertyChanged("TextUnderline")
            End If
        End Set
    End Property

    <PROPCategory("PROP_Display"), _
   PROPDescription("ReportItem_TextItalic_Desc"), PROPName("ReportItem_TextItalic_Name")> _
  Public Property TextItalic() As Boolean
        Get
            Return m_TextItalic
        End Get
        Set(ByVal Value As Boolean)
            If m_TextItalic <> Value Then
                OnPropertyChanging("TextItalic", Value)
                m_TextItalic = Value
                OnPropertyChanged("TextItalic")
            End If
        End Set
    End Property


    <PROPCategory("PROP_Display"), _
    PROPDescription("ReportItem_TextBold_Desc"), PROPName("ReportItem_TextBold_Name")> _
   Public Property TextBold() As Boolean
        Get
            Return m_TextBold
        End Get
        Set(ByVal Value As Boolean)
            If Value <> m_TextBold Then
                OnPropertyChanging("TextBold", Value)
                m_TextBold = Value
                OnPropertyChanged("TextBold")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Optional SubItem used for drawing over the top of current item. Line
    ''' can be drawen as Rectangel border and other combinations.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public Property ChildItem() As ReportItem
        Get
            Return m_ChildItem
        End Get
        Set(ByVal Value As ReportItem)
            If m_ChildItem IsNot Value Then
                ' The comparison is by reference, so an item without a section accepts only a
                ' child that also has no section. Assigning Nothing always passes, which lets
                ' ReportItem_List clear links during removal.
                If Value IsNot Nothing AndAlso Value.Section IsNot Section Then
                    Throw New ApplicationException("ChildItem must be in the same section!")
                End If
                OnPropertyChanging("ChildItem", Value)
                m_ChildItem = Value
                OnPropertyChanged("ChildItem")
            End If
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Property ItemProperty() As ItemProperty
        Get
            Return m_ItemProperty
        End Get
        Set(ByVal Value As ItemProperty)
            ' Reference comparison, so assigning an equal but separate ItemProperty instance still
            ' counts as a change.
            If Value IsNot m_ItemProperty Then
                OnPropertyChanging("ItemProperty", Value)
                m_ItemProperty = Value
                OnPropertyChanged("ItemProperty")
            End If
        End Set
    End Property

#End Region

#Region "Special and other internal fields"
    ''' <summary>
    ''' The values are explicit because they are stored as integers when serialized.
    ''' </summary>
    Public Enum SpecialItemTypes
        Unknown = 0
        ItemName = 10
    End Enum

    <System.ComponentModel.Browsable(False)> _
    Public Property SpecialItemType() As SpecialItemTypes
        Get
            Return m_SpecialItemType
        End Get
        Set(ByVal Value As SpecialItemTypes)
            If Value <> m_SpecialItemType Then
                OnPropertyChanging("SpecialItemType", Value)
                m_SpecialItemType = Value
                OnPropertyChanged("SpecialItemType")
            End If
        End Set
    End Property


    <PROPCategory("PROP_Display"), _
       PROPDescription("ReportItem_ItemPropertyName_Desc"), PROPName("ReportItem_ItemPropertyName_Name")> _
                   Public ReadOnly Property ItemPropertyName() As String
        Get
            ' For Field items this returns the bound ItemProperty's name. For SpecialField items
            ' it returns the enum member name, for example "ItemName" for value 10. Every other
            ' type returns Nothing.
            If ItemType = ItemTypes.Field Then
                Return m_ItemProperty.Name
            ElseIf ItemType = ItemTypes.SpecialField Then
                Return SpecialItemType.ToString
            Else
                Return Nothing
            End If
        End Get
    End Property
    Public ReadOnly Property _Self() As ReportItem
        Get
            Return Me
        End Get
    End Property
#End Region

    ''' <summary>
    ''' The events are Private but implement the interface events, so outside code subscribes
    ''' through the INotifyPropertyChanging and INotifyPropertyChanged interface types. Raising
    ''' happens only through the overridable On methods below.
    ''' </summary>
    Private Event PropertyChanging(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangingEventArgs) Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    Private Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Checks DisableEvents and then builds event arguments that carry the new value along with the
    ''' property name. Setters call this just before they store the value.
    ''' </summary>
    Protected Overloads Sub OnPropertyChanging(ByVal propName As String, ByVal newValue As Object)
        If Not Me.DisableEvents Then
            OnPropertyChanging(Me, New CydaRio.PropertyChangingEventArgs(propName, newValue))
        End If
    End Sub
    ''' <summary>
    ''' Raises unconditionally. The DisableEvents check lives only in the overload above, so a
    ''' direct call here always notifies, and an override sees every notification that passes that
    ''' check.
    ''' </summary>
    Public Overridable Overloads Sub OnPropertyChanging(ByVal sender As Object, ByVal arg As System.ComponentModel.PropertyChangingEventArgs)
        RaiseEvent PropertyChanging(sender, arg)
    End Sub

    ''' <summary>
    ''' Call event on property change
    ''' </summary>
    ''' <param name="propName">Property name</param>
    Protected Overloads Sub OnPropertyChanged(ByVal propName As String)
        ' Same suppression rule as the changing notification; setters call this after the field
        ' has been stored.
        If Not Me.DisableEvents Then
            OnPropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
        End If
    End Sub

    ''' <summary>
    ''' Raised when property is changed (after change)
    ''' </summary>
    Public Overridable Overloads Sub OnPropertyChanged(ByVal sender As Object, ByVal arg As System.ComponentModel.PropertyChangedEventArgs)
        RaiseEvent PropertyChanged(sender, arg)
    End Sub



#Region "Serialization"
    ''' <summary>
    ''' Reads the version first. Fields present since version 1 are read unconditionally, and each
    ''' later group only when the version is high enough; anything skipped keeps its field
    ''' initializer default. For example, a version 3 stream restores the colours but leaves
    ''' SpecialItemType as Unknown and the font as Arial 0.6.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New()
        Dim iVersion As Integer = info.GetInt32("Wersja")
        m_Section = CType(info.GetValue("Section", GetType(ReportSection)), ReportSection)
        m_Name = info.GetString("Name")
        m_Visible = info.GetBoolean("Visible")
        ' The enum was written as its integer value, so GetInt32 reads it back and the cast
        ' restores the type.
        m_ItemType = CType(info.GetInt32("ItemType"), ItemTypes)
        m_X = info.GetDouble("X")
        m_Width = info.GetDouble("Width")
        m_Y = info.GetDouble("Y")
        m_Heigth = info.GetDouble("Heigth")
        m_Text = info.GetString("Text")
        m_ChildItem = CType(info.GetValue("ChildItem", GetType(ReportItem)), ReportItem)
        m_ItemProperty = CType(info.GetValue("ItemProperty", GetType(ItemProperty)), ItemProperty)
        If iVersion >= 2 Then
            ' Colours travel as ARGB integers. A restored colour is built by FromArgb and no
            ' longer compares equal to a named colour of the same value.
            m_BorderColor = Color.FromArgb(info.GetInt32("BorderColor"))
            m_Filled = info.GetBoolean("Filled")
            m_FillColor1 = Color.FromArgb(info.GetInt32("FillColor1"))
            m_FillColor2 = Color.FromArgb(info.GetInt32("FillColor2"))
            m_FillMode = CType(info.GetInt32("FillMode"), LinearGradientMode)
        End If
        If iVersion >= 3 Then
            m_TextColor1 = Color.FromArgb(info.GetInt32("TextColor1"))
            m_TextColor2 = Color.FromArgb(info.GetInt32("TextColor2"))
            m_TextFillMode = CType(info.GetInt32("TextFillMode"), LinearGradientMode)
        End If
        If iVersion >= 4 Then
            m_SpecialItemType = CType(info.GetInt32("SpecialItemType"), SpecialItemTypes)
        End If
        If iVersion >= 5 Then
            m_TextFontSize = info.GetDouble("TextFontSize")
            m_TextFontName = info.GetString("TextFontName")
            m_TextStrikeout = info.GetBoolean("TextStrikeout")
            m_TextUnderline = info.GetBoolean("TextUnderline")
            m_TextItalic = info.GetBoolean("TextItalic")
            m_TextBold = info.GetBoolean("TextBold")
        End If

    End Sub

    ''' <summary>
    ''' Callers must hold the serialization formatter permission before the item's state is written
    ''' out.
    ''' </summary>
    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        ' Every field is written regardless of version. The key names, including "Heigth", must
        ' match the ones the deserializing constructor reads.
        info.AddValue("Section", m_Section, GetType(ReportSection))
        info.AddValue("Name", m_Name)
        info.AddValue("Visible", m_Visible)
        info.AddValue("ItemType", m_ItemType)
        info.AddValue("X", m_X)
        info.AddValue("Width", m_Width)
        info.AddValue("Y", m_Y)
        info.AddValue("Heigth", m_Heigth)
        info.AddValue("Text", m_Text)
        info.AddValue("ChildItem", m_ChildItem, GetType(ReportItem))
        info.AddValue("ItemProperty", m_ItemProperty, GetType(ItemProperty))
        info.AddValue("BorderColor", m_BorderColor.ToArgb)
        info.AddValue("Filled", m_Filled)
        info.AddValue("FillColor1", m_FillColor1.ToArgb)
        info.AddValue("FillColor2", m_FillColor2.ToArgb)
        info.AddValue("FillMode", m_FillMode)
        info.AddValue("TextColor1", m_TextColor1.ToArgb)
        info.AddValue("TextColor2", m_TextColor2.ToArgb)
        info.AddValue("TextFillMode", m_TextFillMode)
        info.AddValue("SpecialItemType", m_SpecialItemType)
        info.AddValue("TextFontSize", m_TextFontSize)
        info.AddValue("TextFontName", m_TextFontName)
        info.AddValue("TextStrikeout", m_TextStrikeout)
        info.AddValue("TextUnderline", m_TextUnderline)
        info.AddValue("TextItalic", m_TextItalic)
        info.AddValue("TextBold", m_TextBold)

        ' Always writes version 5. A new field needs this number raised and a matching guarded
        ' block in the deserializing constructor, so older streams still load.
        info.AddValue("Wersja", 5)
    End Sub
#End Region

End Class


#Region "Report Item list"
''' <summary>
''' Class for storing the report item collection
''' </summary>
<Serializable()> _
Public Class ReportItem_List
    Inherits CydaRio.Util_BindingList(Of ReportItem)
    Implements System.Runtime.Serialization.ISerializable
    ''' <summary>
    ''' Section given to every item this list inserts, and the place RemoveItem looks up the
    ''' report's bindings.
    ''' </summary>
    Private m_Section As ReportSection

    Public Sub New(ByVal c As ReportSection)
        m_Section = c
    End Sub

#Region "Serialization"
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New()
        ' The base list restores its contents from the same SerializationInfo before this class
        ' reads its own entries, mirroring the order in GetObjectData.
        MyBase.LoadFrom(info)
        Dim iVersion As Integer = info.GetInt32("Wersja2")
        m_Section = CType(info.GetValue("Section", GetType(ReportSection)), ReportSection)
    End Sub

    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        ' The base list's entries are written first, then the section and this class's own version
        ' under a separate key.
        SaveTo(info)
        info.AddValue("Section", m_Section, GetType(ReportSection))
        info.AddValue("Wersja2", 1)
    End Sub
#End Region

#Region "Report Collection handling code"
    Protected Overrides Sub OnAddingNew(ByVal e As System.ComponentModel.AddingNewEventArgs)
        ' ReportItem has no parameterless public constructor, so a new item cannot be created
        ' here; items must be built with a type and then inserted.
        Throw New NotSupportedException("AddNew")
    End Sub

    ''' <summary>
    ''' Remove section and binding 
    ''' </summary>
    ''' <param name="index"></param>
    Protected Overrides Sub RemoveItem(ByVal index As Integer)
        ' The item is captured before removal so the cleanup below can still find every reference
        ' to it.
        Dim ri As ReportItem = Me(index)
        MyBase.RemoveItem(index)
        ' Clearing a ChildItem raises that item's notifications. Assigning Nothing skips the
        ' same-section check, so this cannot throw.
        For Each i As ReportItem In Me
            If i.ChildItem Is ri Then i.ChildItem = Nothing
        Next
        ' While the base list reports IsInMoving, bindings are left alone; InsertItem likewise
        ' skips renaming in that state.
        If Not Me.IsInMoving AndAlso Me.m_Section IsNot Nothing Then
            ' remove all bindings for given report item 
            If Me.m_Section.Report IsNot Nothing Then
                ' The loop walks backwards so RemoveAt does not shift entries that have not been
                ' checked yet.
                For I As Integer = Me.m_Section.Report.Bindings.Count - 1 To 0 Step -1
                    If Me.m_Section.Report.Bindings(I).ReportItem Is ri Then
                        Me.m_Section.Report.Bindings.RemoveAt(I)
                    End If
                Next
            End If
        End If


        ' The section is cleared last, even during a move; InsertItem assigns it again when the
        ' item comes back.
        ri.Section = Nothing
    End Sub

    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As ReportItem)
        ' An item that is already in the list is ignored without error.
        If Me.IndexOf(item) < 0 Then
            Try
                If Not Me.IsInMoving Then
                    'Generate new name
                    Dim newName As String
                    ' Tries the plain name first, then appends 2, 3 and so on. For example, with
                    ' "Text" and "Text2" already present, inserting "Text" tests "Text", then
                    ' "Text2", and settles on "Text3".
                    Dim nName As String = item.Name
                    Dim N As Integer = 1
                    Do
                        If N <> 1 Then newName = nName & N Else newName = nName
                        Dim isNameOK As Boolean = True
                        For Each i As ReportItem In Me
                            If newName = i.Name Then
                                isNameOK = False : Exit For
                            End If
                        Next
                        If isNameOK Then Exit Do
                        N += 1
                    Loop
                    'add unique name to item
                    item.Name = newName
                End If
                ' The section is set before the base insert, so list-change listeners already see
                ' the item in its section.
                item.Section = Me.m_Section

                MyBase.InsertItem(index, item)
            Catch ex As Exception
                ' If anything fails, the item is taken out through the base RemoveItem, skipping
                ' this class's binding cleanup. Its section is reset and the exception is
                ' rethrown; a name assigned above stays on the item.
                If index < Me.Count AndAlso Me(index) Is item Then MyBase.RemoveItem(index)
                item.Section = Nothing
                Throw
            End Try
        End If
    End Sub

    Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As ReportItem)
        ' Replacing an item in place is refused, so every removal goes through RemoveItem and its
        ' cleanup.
        Throw New NotSupportedException("SetItem")
    End Sub

    Protected Overrides Sub ClearItems()
        ' Clearing in bulk is refused; items must be removed one at a time so each gets its
        ' child-link and binding cleanup.
        Throw New NotSupportedException("ClearItems")
    End Sub
#End Region

End Class
#End Region
