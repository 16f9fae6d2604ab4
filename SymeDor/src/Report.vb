' Models a printable report layout: margins, a design grid, sections, and bindings that link item
' properties to properties of report items. Report raises PropertyChanging and PropertyChanged
' from its setters. It also marks its Collector dirty whenever the section or binding list
' changes. ReportBinding and ReportBinding_List keep each other in step: setting a binding's
' Report adds it to that report's list, and inserting into the list sets the binding's Report,
' with identity checks ending the recursion. Each binding edit is followed by a uniqueness check
' over the whole list, which is rolled back with an exception when it fails. All three classes
' serialize by hand with integer version keys.
Option Strict On
Option Explicit On 

Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Runtime.Serialization
Imports CydaRio

<Serializable()> _
Public Class Report
    Implements ISerializable
    Implements INotifyPropertyChanged, INotifyPropertyChanging

#Region "Properties"
    Private m_Landscape As Boolean
    <PROPCategory("PROP_AdditionalGroup")> _
    <PROPDescription("Report_Landscape_Desc")> _
    <PROPName("Report_Landscape_Name")> _
    Public Property Landscape() As Boolean
        Get
            Return m_Landscape
        End Get
        Set(ByVal Value As Boolean)
            If Value <> m_Landscape Then
                OnPropertyChanging("Landscape", Value)
                m_Landscape = Value
                OnPropertyChanged("Landscape")
            End If
        End Set
    End Property

    Private m_Collector As Collector
    <Browsable(False)> _
    Public Property Collector() As Collector
        Get
            Return m_Collector
        End Get
        Friend Set(ByVal Value As Collector)
            ' Reference comparison, so assigning the same Collector instance again raises no
            ' events.
            If m_Collector IsNot Value Then
                OnPropertyChanging("Collector", Value)
                m_Collector = Value
                OnPropertyChanged("Collector")
            End If
        End Set
    End Property

    Private m_Name As String
    <PROPCategory("PROP_MainGroup")> _
    <PROPDescription("Report_Name_Desc")> _
    <PROPName("Report_Name_Name")> _
    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            ' VB string <> treats Nothing as "", so going from Nothing to "" raises no events and
            ' stores nothing.
            If m_Name <> Value Then
                OnPropertyChanging("Name", Value)
                m_Name = Value
                OnPropertyChanged("Name")
            End If
        End Set
    End Property

    ''' <summary>
    ''' New reports start with margins of 1, grid spacing of 0.25 and the grid on; the
    ''' deserialization constructor overwrites all of these.
    ''' </summary>
    Private m_Margin_Left As Double = 1
    <PROPCategory("PROP_Margin")> _
    <PROPDescription("Report_Margin_Left_Desc")> _
    <PROPName("Report_Margin_Left_Name")> _
    Public Property Margin_Left() As Double
        Get
            Return m_Margin_Left
        End Get
        Set(ByVal Value As Double)
            If m_Margin_Left <> Value Then
                OnPropertyChanging("Margin_Left", Value)
                m_Margin_Left = Value
                OnPropertyChanged("Margin_Left")
            End If
        End Set
    End Property

    Private m_Margin_Top As Double = 1
    <PROPCategory("PROP_Margin")> _
    <PROPDescription("Report_Margin_Top_Desc")> _
    <PROPName("Report_Margin_Top_Name")> _
    Public Property Margin_Top() As Double
        Get
            Return m_Margin_Top
        End Get
        Set(ByVal Value As Double)
            If m_Margin_Top <> Value Then
                OnPropertyChanging("Margin_Top", Value)
                m_Margin_Top = Value
                OnPropertyChanged("Margin_Top")
            End If
        End Set
    End Property

    Private m_Margin_Right As Double = 1
    <PROPCategory("PROP_Margin")> _
    <PROPDescription("Report_Margin_Right_Desc")> _
    <PROPName("Report_Margin_Right_Name")> _
    Public Property Margin_Right() As Double
        Get
            Return m_Margin_Right
        End Get
        Set(ByVal Value As Double)
            If m_Margin_Right <> Value Then
                OnPropertyChanging("Margin_Right", Value)
                m_Margin_Right = Value
                OnPropertyChanged("Margin_Right")
            End If
        End Set
    End Property

    Private m_Margin_Bottom As Double = 1
    <PROPCategory("PROP_Margin")> _
    <PROPDescription("Report_Margin_Bottom_Desc")> _
    <PROPName("Report_Margin_Bottom_Name")> _
    Public Property Margin_Bottom() As Double
        Get
            Return m_Margin_Bottom
        End Get
        Set(ByVal Value As Double)
            If m_Margin_Bottom <> Value Then
                OnPropertyChanging("Margin_Bottom", Value)
                m_Margin_Bottom = Value
                OnPropertyChanged("Margin_Bottom")
            End If
        End Set
    End Property

    Private m_GridOn As Boolean = True
    <PROPCategory("PROP_Design")> _
    <PROPDescription("Report_GridOn_Desc")> _
    <PROPName("Report_GridOn_Name")> _
    Public Property GridOn() As Boolean
        Get
            Return m_GridOn
        End Get
        Set(ByVal Value As Boolean)
            If m_GridOn <> Value Then
                OnPropertyChanging("GridOn", Value)
                m_GridOn = Value
                OnPropertyChanged("GridOn")
            End If
        End Set
    End Property

    Private m_GridX As Double = 0.25
    <PROPCategory("PROP_Design")> _
    <PROPDescription("Report_GridX_Desc")> _
    <PROPName("Report_GridX_Name")> _
    Public Property GridX() As Double
        Get
            Return m_GridX
        End Get
        Set(ByVal Value As Double)
            If m_GridX <> Value Then
                OnPropertyChanging("GridX", Value)
                m_GridX = Value
                OnPropertyChanged("GridX")
            End If
        End Set
    End Property

    Private m_GridY As Double = 0.25
    <PROPCategory("PROP_Design")> _
    <PROPDescription("Report_GridY_Desc")> _
    <PROPName("Report_GridY_Name")> _
    Public Property GridY() As Double
        Get
            Return m_GridY
        End Get
        Set(ByVal Value As Double)
            If m_GridY <> Value Then
                OnPropertyChanging("GridY", Value)
                m_GridY = Value
                OnPropertyChanged("GridY")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Field initializers run in every constructor, including the deserialization one, where this
    ''' list is then replaced by the stored one.
    ''' </summary>
    Private m_Sections As New ReportSection_List(Me)
    <Browsable(False)> _
    Public ReadOnly Property Sections() As ReportSection_List
        Get
            Return m_Sections
        End Get
    End Property

    Private m_Bindings As New ReportBinding_List(Me)
    <Browsable(False)> _
    Public ReadOnly Property Bindings() As ReportBinding_List
        Get
            Return m_Bindings
        End Get
    End Property

#End Region

#Region "INotifyPropertyChanging"
    Public Event PropertyChanging(ByVal sender As Object, ByVal arg As System.ComponentModel.PropertyChangingEventArgs) Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    ''' <summary>
    ''' Passes the proposed new value in the event arguments, so listeners see it before the field
    ''' changes.
    ''' </summary>
    Protected Overloads Sub OnPropertyChanging(ByVal propName As String, ByVal newValue As Object)
        OnPropertyChanging(Me, New CydaRio.PropertyChangingEventArgs(propName, newValue))
    End Sub
    Public Overridable Overloads Sub OnPropertyChanging(ByVal sender As Object, ByVal arg As System.ComponentModel.PropertyChangingEventArgs)
        RaiseEvent PropertyChanging(sender, arg)
    End Sub

#End Region

#Region "INotifyPropertyChanged"
    Public Event PropertyChanged(ByVal sender As Object, ByVal arg As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Protected Overloads Sub OnPropertyChanged(ByVal propName As String)
        OnPropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
    End Sub
    Public Overridable Overloads Sub OnPropertyChanged(ByVal sender As Object, ByVal arg As System.ComponentModel.PropertyChangedEventArgs)
        RaiseEvent PropertyChanged(sender, arg)
    End Sub
#End Region

    Public Sub New()
        MyBase.New()

        ' A new report starts with five sections in this order: report header, report footer, page
        ' header, page footer, main section.
        Me.Sections.Add(New ReportSection(ReportSection.SectionTypes.ReportHeader))
        Me.Sections.Add(New ReportSection(ReportSection.SectionTypes.ReportFooter))
        Me.Sections.Add(New ReportSection(ReportSection.SectionTypes.PageHeader))
        Me.Sections.Add(New ReportSection(ReportSection.SectionTypes.PageFooter))
        Me.Sections.Add(New ReportSection(ReportSection.SectionTypes.MainSection))

        ' Handlers are attached only after the default sections are added, so building the
        ' defaults does not run ChildListChanges.
        AddHandler m_Sections.ListChanged, AddressOf ChildListChanges
        AddHandler m_Bindings.ListChanged, AddressOf ChildListChanges
    End Sub

#Region "Serialization"
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New()

        ' Versions: 1 has no Landscape or Bindings, 2 adds Landscape, and 3 adds Bindings;
        ' GetObjectData always writes 3.
        Dim wersja As Int32 = info.GetInt32("Wersja")
        m_Collector = CType(info.GetValue("Collector", GetType(Collector)), Collector)

        m_Name = info.GetString("Name")

        ' Margins go through the property setters, so PropertyChanging and PropertyChanged fire
        ' for each stored margin that differs from the default 1; the other fields are assigned
        ' directly, without events.
        Me.Margin_Left = info.GetDouble("Margin_Left")
        Me.Margin_Top = info.GetDouble("Margin_Top")
        Me.Margin_Right = info.GetDouble("Margin_Right")
        Me.Margin_Bottom = info.GetDouble("Margin_Bottom")
        m_GridOn = info.GetBoolean("GridOn")
        m_GridX = info.GetDouble("GridX")
        m_GridY = info.GetDouble("GridY")

        ' The restored list replaces the field-initialized one, so the handler must be attached to
        ' this instance.
        m_Sections = CType(info.GetValue("Sections", GetType(ReportSection_List)), ReportSection_List)
        AddHandler m_Sections.ListChanged, AddressOf ChildListChanges

        '' Wprowadzone w wersji 2
        If wersja >= 2 Then
            ' Data older than version 2 leaves Landscape False.
            m_Landscape = info.GetBoolean("Landscape")
        End If
        '' Wprowadzone w wersji 3
        If wersja >= 3 Then
            m_Bindings = CType(info.GetValue("Bindings", GetType(ReportBinding_List)), ReportBinding_List)
        Else
            ' Data older than version 3 gets an empty binding list owned by this report.
            m_Bindings = New ReportBinding_List(Me)
        End If
        AddHandler m_Bindings.ListChanged, AddressOf ChildListChanges
    End Sub

    Private Sub ChildListChanges(ByVal sender As Object, ByVal arg As System.ComponentModel.ListChangedEventArgs)
        ' Any add, remove or item change in Sections or Bindings sets Collector.Dirty; with no
        ' Collector the change is ignored.
        If m_Collector IsNot Nothing Then
            m_Collector.Dirty = True
        End If
    End Sub

    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        info.AddValue("Collector", m_Collector, GetType(Collector))
        info.AddValue("Name", m_Name)
        info.AddValue("Margin_Left", m_Margin_Left)
        info.AddValue("Margin_Top", m_Margin_Top)
        info.AddValue("Margin_Right", m_Margin_Right)
        info.AddValue("Margin_Bottom", m_Margin_Bottom)
        info.AddValue("GridOn", m_GridOn)
        info.AddValue("GridX", m_GridX)
        info.AddValue("GridY", m_GridY)
        ' Key names here must match those read in the deserialization constructor.
        info.AddValue("Sections", m_Sections, GetType(ReportSection_List))

        info.AddValue("Landscape", m_Landscape)

        info.AddValue("Bindings", m_Bindings, GetType(ReportBinding_List))


        info.AddValue("Wersja", 3) '' Zwiekszane po wprowadzeniu Bindings

    End Sub

#End Region

End Class

<Serializable()> _
Public Class ReportBinding
    Implements ISerializable
    Implements INotifyPropertyChanged, INotifyPropertyChanging

#Region "Pola"
    Private m_Report As Report
    Private m_ItemProperty As ItemProperty
    Private m_ReportItem As ReportItem
    Private m_ReportItemPropertyName As String
#End Region

    Public PrevValue As Object

#Region "Properties"
    Public Property Report() As Report
        Get
            Return m_Report
        End Get
        Set(ByVal Value As Report)
            ' This reference check ends the re-entry: when the list's InsertItem sets Report back
            ' to the same report, the block is skipped.
            If m_Report IsNot Value Then
                OnPropertyChanging("Report", Value)

                ' Removal runs while m_Report still holds the old report, and that list's
                ' RemoveItem then sets Report to Nothing. Moving a binding between reports
                ' therefore raises a nested change to Nothing before the change to the new report.
                If m_Report IsNot Nothing AndAlso m_Report.Bindings.IndexOf(Me) >= 0 Then
                    m_Report.Bindings.Remove(Me)
                End If

                m_Report = Value

                ' Adding through the list runs ReportBinding_List.InsertItem, which sets Report
                ' again (now a no-op) and runs the uniqueness check. If that check throws, the
                ' list removes this binding and resets Report to Nothing before the exception
                ' leaves here.
                If Value IsNot Nothing AndAlso Value.Bindings.IndexOf(Me) < 0 Then
                    Value.Bindings.Add(Me)
                End If

                OnPropertyChanged("Report")
            End If
        End Set
    End Property

    Public Property ItemProperty() As ItemProperty
        Get
            Return m_ItemProperty
        End Get
        Set(ByVal Value As ItemProperty)
            ' An ItemProperty is accepted only if its Collector is the same instance as the
            ' report's Collector; with no Report the check is skipped, and Nothing is always
            ' allowed.
            If Value IsNot m_ItemProperty Then
                If Me.Report IsNot Nothing Then
                    If Value IsNot Nothing AndAlso Value.Collector IsNot Me.Report.Collector Then
                        Throw New System.ApplicationException("ReportBinding: ItemProperty is not from the same Collection as Report!")
                    End If
                End If


                OnPropertyChanging("ItemProperty", Value)
                m_ItemProperty = Value
                OnPropertyChanged("ItemProperty")
            End If
        End Set
    End Property

    Public Property ReportItem() As ReportItem
        Get
            Return m_ReportItem
        End Get
        Set(ByVal Value As ReportItem)
            If Value IsNot m_ReportItem Then

                If Me.Report IsNot Nothing Then
                    ' The item must belong to a section of this binding's report; Value.Section
                    ' must not be Nothing here.
                    If Value IsNot Nothing AndAlso Value.Section.Report IsNot Me.Report Then
                        Throw New System.ApplicationException("ReportBinding: ReportItem is not from the same Report as ReportBindings!")
                    End If
                End If

                OnPropertyChanging("ReportItem", Value)
                ' The previous item is kept so the assignment can be rolled back if the list check
                ' fails.
                Dim old As ReportItem = m_ReportItem
                m_ReportItem = Value

                ' The new value is stored before checking because CheckUniquest reads it from this
                ' binding. Example: bindings A and B both use property name "Text" and A is on
                ' label1. Setting B.ReportItem to label1 makes the pair equal, so B reverts to its
                ' old item and the exception is thrown.
                If m_Report IsNot Nothing Then
                    ''==> wszesniej bylo NotUniqueReportItemProporty. 16.01.2006 - zmienilem logike, bo gdy bylo gdzies
                    ''not unique, to nigdy mozliwe nie bylo go dodac
                    If Not m_Report.Bindings.CheckUniquest() Then
                        m_ReportItem = old
                        Throw New System.ApplicationException(My.Resources.ReportBindings_MustBeUnique)
                    End If
                End If

                OnPropertyChanged("ReportItem")
            End If
        End Set
    End Property

    Public Property ReportItemPropertyName() As String
        Get
            Return m_ReportItemPropertyName
        End Get
        Set(ByVal Value As String)
            If Value <> m_ReportItemPropertyName Then
                OnPropertyChanging("ReportItemPropertyName", Value)
                Dim old As String = m_ReportItemPropertyName
                m_ReportItemPropertyName = Value

                ' Same rule as for ReportItem: the name is stored, the whole list is checked, and
                ' the old name is restored before throwing.
                If m_Report IsNot Nothing Then
                    ''==> wszesniej bylo NotUniqueReportItemProporty. 16.01.2006 - zmienilem logike, bo gdy bylo gdzies
                    ''not unique, to nigdy mozliwe nie bylo go dodac
                    If Not m_Report.Bindings.CheckUniquest() Then
                        m_ReportItemPropertyName = old
                        Throw New System.ApplicationException(My.Resources.ReportBindings_MustBeUnique)
                    End If

                    
                End If

                OnPropertyChanged("ReportItemPropertyName")
            End If
        End Set
    End Property

#End Region

#Region "INotifyPropertyChanging"
    Public Event PropertyChanging(ByVal sender As Object, ByVal arg As System.ComponentModel.PropertyChangingEventArgs) Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    Protected Overloads Sub OnPropertyChanging(ByVal propName As String, ByVal newValue As Object)
        OnPropertyChanging(Me, New CydaRio.PropertyChangingEventArgs(propName, newValue))

    End Sub
    Public Overridable Overloads Sub OnPropertyChanging(ByVal sender As Object, ByVal arg As System.ComponentModel.PropertyChangingEventArgs)
        RaiseEvent PropertyChanging(sender, arg)
    End Sub

#End Region

#Region "INotifyPropertyChanged"
    Public Event PropertyChanged(ByVal sender As Object, ByVal arg As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Protected Overloads Sub OnPropertyChanged(ByVal propName As String)
        OnPropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
    End Sub
    Public Overridable Overloads Sub OnPropertyChanged(ByVal sender As Object, ByVal arg As System.ComponentModel.PropertyChangedEventArgs)
        RaiseEvent PropertyChanged(sender, arg)
    End Sub
#End Region

    ''' <summary>
    ''' Creates a detached binding; setting Report, or adding it to a report's Bindings, attaches
    ''' it.
    ''' </summary>
    Public Sub New()
    End Sub

#Region "Serialization"
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' Only version 1 exists so far. Fields are assigned directly, so no list membership or
        ' validation runs while loading.
        Dim wersja As Int32 = info.GetInt32("Wersja")
        
        m_Report = CType(info.GetValue("Report", GetType(Report)), Report)
        m_ItemProperty = CType(info.GetValue("ItemProperty", GetType(ItemProperty)), ItemProperty)
        m_ReportItem = CType(info.GetValue("ReportItem", GetType(ReportItem)), ReportItem)
        m_ReportItemPropertyName = info.GetString("ReportItemPropertyName")
    End Sub

    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData

        info.AddValue("Report", m_Report, GetType(Report))
        info.AddValue("ItemProperty", m_ItemProperty, GetType(ItemProperty))
        info.AddValue("ReportItem", m_ReportItem, GetType(ReportItem))
        info.AddValue("ReportItemPropertyName", m_ReportItemPropertyName)

        info.AddValue("Wersja", 1)


    End Sub

#End Region

End Class

<Serializable()> _
Public Class ReportBinding_List
    Inherits Util_BindingList(Of ReportBinding)
    Implements ISerializable


#Region "Properties"
    Private m_Report As Report
    ''' <summary>
    ''' The report given here is assigned to each inserted binding by InsertItem.
    ''' </summary>
    Public Sub New(ByVal c As Report)
        MyBase.New()
        m_Report = c
    End Sub
#End Region

#Region "Serialization"
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' Base LoadFrom runs first, then this class reads its own entries; the keys must match
        ' GetObjectData.
        LoadFrom(info)

        Dim wersja2 As Int32 = info.GetInt32("Wersja2")

        m_Report = CType(info.GetValue("Report", GetType(Report)), Report)
    End Sub

    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        SaveTo(info)

        info.AddValue("Report", m_Report, GetType(Report))

        ' The list's own version is kept under Wersja2 and written as 1.
        info.AddValue("Wersja2", 1)
    End Sub
#End Region


#Region "Overrides"
    Protected Overrides Sub OnAddingNew(ByVal e As System.ComponentModel.AddingNewEventArgs)
        ' Lets BindingList.AddNew create blank bindings; a second blank binding fails
        ' CheckUniquest on insert.
        e.NewObject = New ReportBinding()
    End Sub
    Protected Overrides Sub RemoveItem(ByVal index As Integer)
        ' Base removal happens before Report is cleared, so the Report setter finds the binding no
        ' longer listed and does not call Remove again.
        Dim old As ReportBinding = Me(index)
        MyBase.RemoveItem(index)

        old.Report = Nothing
    End Sub

    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As ReportBinding)
        Try
            ' When this list is m_Report's Bindings, setting Report runs the setter, which calls
            ' Bindings.Add and re-enters this method. That inner call does the actual insert, and
            ' the IndexOf check below then skips a second insert.
            item.Report = Me.m_Report
            If Me.IndexOf(item) < 0 Then
                MyBase.InsertItem(index, item)

                ' A duplicate ReportItem/property-name pair makes the insert fail, and the catch
                ' takes the item back out.
                If Not CheckUniquest() Then
                    Throw New System.ApplicationException(My.Resources.ReportBindings_MustBeUnique)
                End If

               
            End If


        Catch ex As System.Exception
            ' Whichever step failed, the item is removed if present and detached from the report
            ' before the exception is rethrown.
            index = Me.IndexOf(item)
            If index >= 0 Then
                MyBase.RemoveItem(index)
            End If

            item.Report = Nothing

            Throw
        End Try
    End Sub

    Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As ReportBinding)
        ' Replacing and clearing are blocked, so bindings leave the list only through RemoveItem,
        ' which detaches each one.
        Throw New System.NotSupportedException("SetItem")
    End Sub

    Protected Overrides Sub ClearItems()
        Throw New System.NotSupportedException("ClearItems")
        
    End Sub
#End Region

    ''' <summary>
    ''' Compares every ordered pair of distinct bindings, O(n²). Two bindings conflict when they
    ''' point to the same ReportItem instance with equal property names. Both Nothing counts as
    ''' equal, and VB equates a Nothing string with "", so two blank bindings also conflict.
    ''' </summary>
    Public Function CheckUniquest() As Boolean
        For Each b As ReportBinding In Me
            For Each b2 As ReportBinding In Me
                If b IsNot b2 Then
                    If b.ReportItem Is b2.ReportItem AndAlso b.ReportItemPropertyName = b2.ReportItemPropertyName Then
                        Return False
                    End If
                End If
            Next
        Next
        Return True
    End Function

    Public Function CheckFields() As Boolean
        '' sprawdza, czy wszystkie wlasciwosci okreslone, czyli, czy bindingi "kompletne"
        For Each bind As ReportBinding In Me
            ' Returns False at the first binding missing any of the three links; an empty list
            ' returns True. An empty property name counts as set, because only Nothing is tested.
            If bind.ItemProperty Is Nothing OrElse bind.ReportItem Is Nothing OrElse bind.ReportItemPropertyName Is Nothing Then
                Return False
            End If
        Next

        Return True
    End Function
End Class
