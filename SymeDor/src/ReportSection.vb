' Models the bands of a report (report and page headers and footers, the main section, group
' headers and footers) and the two lists that own sections within a report and reports within a
' collector. A section raises changing and changed notifications from its setters, and marks its
' report's collector dirty whenever its item or group-field list changes. Both lists set the owner
' back-reference on insert and clear it on remove, making names unique by appending a counter.
' Replacing or clearing entries is refused, so membership changes only through insertion and
' removal. All three types serialize through ISerializable and store their owner reference next to
' their data.
Imports System.runtime.serialization
<Serializable()> _
Public Class ReportSection
  Implements ISerializable, System.ComponentModel.INotifyPropertyChanged, System.ComponentModel.INotifyPropertyChanging

  ''' <summary>
  ''' The constructor throws for any value outside these seven members, such as an out-of-range
  ''' integer cast to the enum.
  ''' </summary>
  Public Enum SectionTypes
    ReportHeader
    ReportFooter
    PageHeader
    PageFooter
    MainSection
    GroupHeader
    GroupFooter
  End Enum

  <System.ComponentModel.Browsable(False)> _
  Public ReadOnly Property SectionType() As SectionTypes
    Get
      Return m_SectionType
    End Get
  End Property
  ''' <summary>
  ''' Assigned only in the constructors, so a section never changes type after creation.
  ''' </summary>
  Private m_SectionType As SectionTypes

  <System.ComponentModel.Browsable(False)> _
  Public Property Report() As Report
    Get
      Return m_Report
    End Get
    Friend Set(ByVal value As Report)
      ' Reference comparison: assigning the same report again raises no notifications.
      If (Not m_Report Is value) Then
        OnPropertyChanging("Report", value)
        m_Report = value
        OnPropertyChanged("Report")
      End If
    End Set
  End Property
  Private m_Report As Report

  <PROPCategory("PROP_MainGroup"), _
  PROPDescription("ReportSection_Name_Desc"), _
  PROPName("ReportSection_Name_Name")> _
  Public Property Name() As String
    Get
      Return m_Name
    End Get
    Set(ByVal value As String)
      ' VB string comparison treats Nothing and "" as equal, so changing one to the other raises
      ' no events.
      If (m_Name <> value) Then
        OnPropertyChanging("Name", value)
        m_Name = value
        OnPropertyChanged("Name")
      End If
    End Set
  End Property
  Private m_Name As String

  <PROPCategory("PROP_SizePosition"), _
  PROPDescription("ReportSection_Height_Desc"), _
  PROPName("ReportSection_Height_Name")> _
  Public Property Height() As Double
    Get
      Return m_Height
    End Get
    Set(ByVal value As Double)
      ' The requested height is raised to the bottom edge of the lowest item, e.g. an item at Y=2
      ' with Heigth=1.5 turns a request of 3 into 3.5, so items never fall outside the section.
      For Each it As ReportItem In Items
        Dim cc As Double = it.Y + it.Heigth
        If (cc > value) Then value = cc
      Next
      ' Compared after clamping, so a request that clamps back to the current height is silent.
      If (m_Height <> value) Then
        OnPropertyChanging("Height", value)
        m_Height = value
        OnPropertyChanged("Height")
      End If
    End Set
  End Property
  ''' <summary>
  ''' Default for every type except MainSection, which the constructor sets to 3.0.
  ''' </summary>
  Private m_Height As Double = 1.5

  <System.ComponentModel.Browsable(False)> _
  Public ReadOnly Property Items() As ReportItem_List
    Get
      Return m_Items
    End Get
  End Property
  Private m_Items As New ReportItem_List(Me)

  <System.ComponentModel.Browsable(False)> _
  Public ReadOnly Property GroupFields() As ReportGroupField_List
    Get
      Return m_GroupFields
    End Get
  End Property
  Private m_GroupFields As New ReportGroupField_List(Me)

  ''' <summary>
  ''' Declared Private, so handlers can subscribe only through the INotifyPropertyChanging
  ''' interface.
  ''' </summary>
  Private Event PropertyChanging(ByVal sender As Object, ByVal arg As System.ComponentModel.PropertyChangingEventArgs) Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
  ''' <summary>
  ''' The proposed value travels in the event args, so handlers see it before the field is
  ''' overwritten.
  ''' </summary>
  Protected Sub OnPropertyChanging(ByVal propName As String, ByVal newValue As Object)
    OnPropertyChanging(Me, New CydaRio.PropertyChangingEventArgs(propName, newValue))
  End Sub
  Public Overridable Sub OnPropertyChanging(ByVal sender As Object, ByVal arg As System.ComponentModel.PropertyChangingEventArgs)
    RaiseEvent PropertyChanging(sender, arg)
  End Sub

  Private Event PropertyChanged(ByVal sender As Object, ByVal arg As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
  Protected Sub OnPropertyChanged(ByVal propName As String)
    OnPropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
  End Sub
  Public Overridable Sub OnPropertyChanged(ByVal sender As Object, ByVal arg As System.ComponentModel.PropertyChangedEventArgs)
    RaiseEvent PropertyChanged(sender, arg)
  End Sub


  ''' <summary>
  ''' Picks a localized default name for the section type; only the main section gets a non-default
  ''' height.
  ''' </summary>
  Public Sub New(ByVal SectionType As SectionTypes)
    m_SectionType = SectionType
    Select Case SectionType
      Case SectionTypes.ReportHeader : m_Name = My.Resources.ReportSection_Name_ReportHeader
      Case SectionTypes.ReportFooter : m_Name = My.Resources.ReportSection_Name_ReportFooter
      Case SectionTypes.PageHeader : m_Name = My.Resources.ReportSection_Name_PageHeader
      Case SectionTypes.PageFooter : m_Name = My.Resources.ReportSection_Name_PageFooter
      Case SectionTypes.MainSection : m_Name = My.Resources.ReportSection_Name_MainSection : m_Height = 3.0#
      Case SectionTypes.GroupHeader : m_Name = My.Resources.ReportSection_Name_GroupHeader
      Case SectionTypes.GroupFooter : m_Name = My.Resources.ReportSection_Name_GroupFooter
      Case Else : Throw New ArgumentException("Unknown section type!")
    End Select
    ' Both child lists report into ChildListChanged, so any item or group-field change marks the
    ' collector dirty.
    AddHandler Items.ListChanged, AddressOf ChildListChanged
    AddHandler GroupFields.ListChanged, AddressOf ChildListChanged
  End Sub

  Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
    ' The version number is read but not yet used to branch; keys must match those written in
    ' GetObjectData.
    info.GetInt32("Wersja")
    m_SectionType = CType(info.GetValue("SectionType", GetType(SectionTypes)), SectionTypes)
    m_Report = CType(info.GetValue("Report", GetType(Report)), Report)

    m_Name = info.GetString("Name")
    m_Height = info.GetDouble("Height")
    ' Field initializers have already built empty lists bound to Me; these are replaced by the
    ' stored lists.
    m_Items = CType(info.GetValue("Items", GetType(ReportItem_List)), ReportItem_List)
    m_GroupFields = CType(info.GetValue("GroupFields", GetType(ReportGroupField_List)), ReportGroupField_List)

    ' Event subscriptions are not part of the stored data, so they must be attached again after
    ' deserialization.
    AddHandler Items.ListChanged, AddressOf ChildListChanged
    AddHandler GroupFields.ListChanged, AddressOf ChildListChanged
  End Sub

  Public Overridable Sub ChildListChanged(ByVal sender As Object, ByVal arg As System.ComponentModel.ListChangedEventArgs)
    ' Only sections attached to a report with a collector record changes; detached sections change
    ' nothing else.
    If (m_Report IsNot Nothing AndAlso m_Report.Collector IsNot Nothing) Then m_Report.Collector.Dirty = True
  End Sub


  <System.Security.Permissions.SecurityPermissionAttribute(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
  Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
    ' The owner is stored with the section so the back-reference is rebuilt when the graph is
    ' read.
    info.AddValue("SectionType", m_SectionType, GetType(SectionTypes))
    info.AddValue("Report", m_Report, GetType(Report))

    info.AddValue("Name", m_Name)
    info.AddValue("Height", m_Height)
    info.AddValue("Items", m_Items, GetType(ReportItem_List))
    info.AddValue("GroupFields", m_GroupFields, GetType(ReportGroupField_List))

    info.AddValue("Wersja", 1)
  End Sub

  ''' <summary>
  ''' Returning Name lets bound lists and property grids display the section by name.
  ''' </summary>
  Public Overrides Function ToString() As String
    Return Name
  End Function

End Class
''' <summary>
''' Ordered list of one report's sections; inserted sections get this report as owner and a unique
''' name.
''' </summary>
<Serializable()> _
Public Class ReportSection_List
  Inherits CydaRio.Util_BindingList(Of ReportSection)
  Implements ISerializable

  Private m_Report As Report
  Public Sub New(ByVal c As Report)
    m_Report = c
  End Sub

  ''' <summary>
  ''' The base list restores its entries first; then the version and owner are read.
  ''' </summary>
  Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
    LoadFrom(info)
    info.GetInt32("Wersja2")
    m_Report = CType(info.GetValue("Report", GetType(Report)), Report)
  End Sub
  <System.Security.Permissions.SecurityPermissionAttribute(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
  Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
    SaveTo(info)
    info.AddValue("Report", m_Report, GetType(Report))
    info.AddValue("Wersja2", 1)
  End Sub

  Protected Overrides Sub OnAddingNew(ByVal e As System.ComponentModel.AddingNewEventArgs)
    ' AddNew is refused because a section cannot be built without a section type.
    Throw New NotSupportedException("AddNew")
  End Sub

  Protected Overrides Sub RemoveItem(ByVal index As Integer)
    ' The section is fetched before removal because the index no longer refers to it afterwards.
    Dim v As ReportSection = Me(index)
    MyBase.RemoveItem(index)
    v.Report = Nothing
  End Sub
  Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As ReportSection)
    ' Inserting a section that is already present is silently ignored.
    If (IndexOf(item) >= 0) Then Exit Sub
    Try
      ' While the base list moves an entry, the name is kept: the section is already a member.
      If (Not IsInMoving) Then
        Dim newName As String = item.Name
        Dim i As Integer = 1
        Dim testName As String
        Do
          ' The first try uses the bare name, later ones append the counter: with "Group" and
          ' "Group2" present, "Group" becomes "Group3".
          If (i = 1) Then testName = newName Else testName = newName & CStr(i)

          Dim OK As Boolean = True
          For Each ArQ As ReportSection In Me
            If (testName = ArQ.Name) Then OK = False : Exit For
          Next

          If (OK) Then Exit Do
          i += 1
        Loop
        item.Name = testName
      End If

      ' The owner is set before the base insert, so ListChanged handlers already see the report.
      item.Report = m_Report
      MyBase.InsertItem(index, item)
    Catch ex As Exception
      ' On failure, the section is taken back out if it was placed at index and its owner is
      ' cleared before rethrowing.
      If (index < Count AndAlso Me(index) Is item) Then MyBase.RemoveItem(index)
      item.Report = Nothing
      Throw
    End Try
  End Sub

  Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As ReportSection)
    ' Replacing and clearing are refused so every removal passes through RemoveItem and clears the
    ' owner.
    Throw New NotSupportedException("SetItem")
  End Sub
  Protected Overrides Sub ClearItems()
    Throw New NotSupportedException("ClearItems")
  End Sub

  ''' <summary>
  ''' Returns the first section of the given type, or Nothing; later sections of a repeated type are
  ''' not reachable here.
  ''' </summary>
  Public Function FindSection(ByVal t As ReportSection.SectionTypes) As ReportSection
    For Each S As ReportSection In Me
      If (S.SectionType = t) Then Return S
    Next
    Return Nothing
  End Function
End Class

''' <summary>
''' Ordered list of a collector's reports, following the same ownership and naming rules as the
''' section list.
''' </summary>
<Serializable()> _
Public Class Report_List
  Inherits CydaRio.Util_BindingList(Of Report)
  Implements ISerializable

  Private m_Collector As Collector
  Public Sub New(ByVal c As Collector)
    ' A collector is required, since every inserted report takes it as owner.
    If (c Is Nothing) Then Throw New ArgumentNullException("Collector")
    m_Collector = c
  End Sub

  Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
    LoadFrom(info)
    ' Only version 2 or later streams contain the collector; older ones leave m_Collector as
    ' Nothing.
    Select Case info.GetInt32("Wersja2")
      Case Is >= 2
        m_Collector = CType(info.GetValue("Collector", GetType(Collector)), Collector)
      Case Else
    End Select
  End Sub
  <System.Security.Permissions.SecurityPermissionAttribute(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
  Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
    SaveTo(info)
    ' Mo¿e siê przyda
    info.AddValue("Collector", m_Collector, GetType(Collector))
    info.AddValue("Wersja2", 2)
  End Sub

  Protected Overrides Sub OnAddingNew(ByVal e As System.ComponentModel.AddingNewEventArgs)
    ' Reports need no constructor arguments, so AddNew can supply one directly.
    e.NewObject = New Report()
  End Sub


  Protected Overrides Sub RemoveItem(ByVal index As Integer)
    Dim v As Report = Me(index)
    MyBase.RemoveItem(index)
    ' Detaching after removal keeps a removed report from marking the collector dirty.
    v.Collector = Nothing
  End Sub
  Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Report)
    If (IndexOf(item) >= 0) Then Exit Sub
    Try
      If (Not IsInMoving) Then
        Dim newName As String = item.Name
        Dim i As Integer = 1
        Dim testName As String
        Do
          If (i = 1) Then testName = newName Else testName = newName & CStr(i)

          Dim OK As Boolean = True
          For Each r As Report In Me
            If (testName = r.Name) Then OK = False : Exit For
          Next

          If (OK) Then Exit Do
          i += 1
        Loop
        item.Name = testName
      End If

      ' The collector is set before the base insert, so handlers see a fully attached report.
      item.Collector = m_Collector
      MyBase.InsertItem(index, item)
    Catch ex As Exception
      ' Rollback mirrors the section list: remove if placed, clear the owner, rethrow.
      If (index < Count AndAlso Me(index) Is item) Then MyBase.RemoveItem(index)
      item.Collector = Nothing
      Throw
    End Try
  End Sub

  Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As Report)
    Throw New NotSupportedException("SetItem")
  End Sub

  Protected Overrides Sub ClearItems()
    ' Clearing is refused so each report is detached through RemoveItem.
    Throw New NotSupportedException("ClearItems")
  End Sub

End Class
