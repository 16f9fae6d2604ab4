' Hosts a workflow designer with a toolbox, a workflow view and a property grid, loading the
' workflow of a WelraTix.WFEvent through a Loader. LoadWorkflow builds a new DesignSurface, adopts
' it only when a root designer appears, and then wires selection changes to the property grid.
' GetService forwards every request to the current WorkflowView, so services exist only after a
' successful load. Save flushes the loader and rebuilds the code compile unit registered with the
' type provider, so the generated type reflects the latest XOML.
Imports System.ComponentModel.Design
Imports System.ComponentModel.Design.Serialization
Imports System.ComponentModel
Imports System.Workflow.ComponentModel
Imports System.Workflow.ComponentModel.Compiler
Imports System.Workflow.ComponentModel.Design
Imports System.Workflow.Activities
Imports BrilaVia.Helpers
Public Class WorkflowDesignerControl
    Implements IServiceProvider, ISite
    ' define a delegate for this event
    Public Delegate Sub CurrentEventChangedEventHandler(ByVal sender As Object, ByVal arg As EventArgs)
    ''' <summary>
    ''' Holds the surface of the workflow currently shown; it is Nothing before the first successful
    ''' load and after UnloadWorkflow.
    ''' </summary>
    Private designSurface As DesignSurface
    Friend loader As Loader

    ''' <summary>
    ''' Remembered so RefreshXamlCCU can remove the previous compile unit from the type provider
    ''' before adding a new one.
    ''' </summary>
    Dim XamlCodeCompileUnit As System.CodeDom.CodeCompileUnit
    Dim Xaml_typeName As String
    Dim Xaml_NameSpace As String

    Public Event CurrentEventChanged As CurrentEventChangedEventHandler


    Public ReadOnly Property OurEvent() As WelraTix.WFEvent
        Get
            ' Returns Nothing until a load has succeeded, because loader is assigned only at that
            ' point.
            If (loader Is Nothing) Then
                Return Nothing
            Else
                Return loader.OurWFEvent
            End If
        End Get
    End Property


    Public ReadOnly Property WorkflowView() As WorkflowView
        Get
            Return Me.m_workflowView
        End Get
    End Property
    Private m_workflowView As WorkflowView

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Dim toolboxService As New ToolboxSrv(Me)
        toolboxService.Dock = DockStyle.Fill
        toolboxService.BackColor = Me.BackColor
        toolboxService.Font = WorkflowTheme.CurrentTheme.AmbientTheme.Font
        Me.propertyGridSplitter.Panel1.Controls.Add(toolboxService)


        ' The current theme is read-only, so it is unlocked to change the setting and then locked
        ' again.
        WorkflowTheme.CurrentTheme.ReadOnly = False
        WorkflowTheme.CurrentTheme.AmbientTheme.ShowConfigErrors = False
        WorkflowTheme.CurrentTheme.ReadOnly = True

        Me.propertyGrid.BackColor = Me.BackColor
        Me.propertyGrid.Font = WorkflowTheme.CurrentTheme.AmbientTheme.Font
        ' With the control as its site, the property grid gets services through GetService, which
        ' returns Nothing until a workflow view exists.
        Me.propertyGrid.Site = Me


        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Public Sub LoadWorkflow(ByVal ourWFEvent As WelraTix.WFEvent)
        Me.SuspendLayout()
        Dim designSurface As DesignSurface
        designSurface = New DesignSurface()


        ' The new surface and loader are kept in locals until the load is known to have produced a
        ' root designer, so a failed load leaves the shown workflow untouched.
        Dim workflowLoader As New Loader(ourWFEvent)
        designSurface.BeginLoad(workflowLoader)

        Dim designerHost As IDesignerHost = DirectCast(designSurface.GetService(GetType(IDesignerHost)), IDesignerHost)
        If (Not designerHost Is Nothing AndAlso Not designerHost.RootComponent Is Nothing) Then
            Dim rootDesigner As IRootDesigner = DirectCast(designerHost.GetDesigner(designerHost.RootComponent), IRootDesigner)
            If (Not rootDesigner Is Nothing) Then
                ' Must run before the fields are replaced, because UnloadWorkflow finds the old
                ' designer host and selection service through the old WorkflowView.
                UnloadWorkflow()
                Me.designSurface = designSurface
                Me.loader = workflowLoader
                Me.m_workflowView = DirectCast(rootDesigner.GetView(ViewTechnology.Default), WorkflowView)
                Me.workflowViewSplitter.Panel1.Controls.Add(Me.m_workflowView)

                WorkflowView.Dock = DockStyle.Fill
                WorkflowView.TabIndex = 1
                WorkflowView.TabStop = True
                WorkflowView.HScrollBar.TabStop = False
                WorkflowView.VScrollBar.TabStop = False
                WorkflowView.Focus()

                Me.propertyGrid.Site = designerHost.RootComponent.Site

                Dim selectionService As ISelectionService = DirectCast(GetService(GetType(ISelectionService)), ISelectionService)
                If (Not selectionService Is Nothing) Then
                    AddHandler selectionService.SelectionChanged, AddressOf OnSelectionChanged
                End If
            End If
        End If
        ' After a failed load the field still holds the old surface or Nothing, so the unused new
        ' surface is disposed here.
        If (Me.designSurface IsNot designSurface) Then
            designSurface.Dispose()
        End If
        Me.ResumeLayout(True)

        ' Runs even after a failed load; GetService then answers through the previous view, or
        ' returns Nothing when no view exists, in which case nothing happens.
        RefreshXamlCCU()

        OnCurrentEventChanged(Me, EventArgs.Empty)
    End Sub
    Protected Overridable Sub OnCurrentEventChanged(ByVal sender As Object, ByVal arg As EventArgs)
        RaiseEvent CurrentEventChanged(sender, arg)
    End Sub

    Private Sub UnloadWorkflow()
        ' check if we have workflow loaded
        Dim designerHost As IDesignerHost = DirectCast(Me.GetService(GetType(IDesignerHost)), IDesignerHost)
        ' Components are torn down only when the host still holds some, which avoids reading
        ' RootComponent from an empty container.
        If (Not designerHost Is Nothing AndAlso designerHost.Container.Components.Count > 0) Then
            Loader.DestroyObjectGraphFromDesignerHost(designerHost, DirectCast(designerHost.RootComponent, Activity))
        End If

        Dim selectionService As ISelectionService = DirectCast(Me.GetService(GetType(ISelectionService)), ISelectionService)
        If (Not selectionService Is Nothing) Then
            RemoveHandler selectionService.SelectionChanged, AddressOf OnSelectionChanged
        End If

        If (Me.designSurface IsNot Nothing) Then
            Me.designSurface.Dispose()
            Me.designSurface = Nothing
        End If

        If (Me.WorkflowView IsNot Nothing) Then
            Me.Controls.Remove(Me.WorkflowView)
            Me.m_workflowView.Dispose()
            Me.m_workflowView = Nothing
        End If

        XamlCodeCompileUnit = Nothing
    End Sub

    ''' <summary>
    ''' Every service comes from the WorkflowView's provider; with no view loaded, every request
    ''' returns Nothing.
    ''' </summary>
    Public Function GetService(ByVal serviceType As Type) As Object Implements System.IServiceProvider.GetService
        If (Me.WorkflowView IsNot Nothing) Then
            Return DirectCast(Me.WorkflowView, IServiceProvider).GetService(serviceType)
        End If

        Return Nothing
    End Function

    Private Sub OnSelectionChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim service As ISelectionService = DirectCast(Me.GetService(GetType(ISelectionService)), ISelectionService)
        If (service IsNot Nothing) Then
            ' Copies the selected components into an array, because SelectedObjects takes an
            ' object array rather than the collection.
            Me.propertyGrid.SelectedObjects = New ArrayList(service.GetSelectedComponents()).ToArray()
        End If
    End Sub

    Public Sub InvokeStandardCommand(ByVal cmd As CommandID)
        Dim commandService As IMenuCommandService = DirectCast(Me.GetService(GetType(IMenuCommandService)), IMenuCommandService)
        If (Not commandService Is Nothing) Then
            commandService.GlobalInvoke(cmd)
        End If
    End Sub

    ''' <summary>
    ''' Does nothing when no workflow has been loaded; otherwise it writes the designer state back
    ''' through the loader and re-registers the generated type.
    ''' </summary>
    Public Sub Save()
        If (Me.loader IsNot Nothing) Then


            loader.Flush()
            RefreshXamlCCU()
        End If
    End Sub
    Private Sub RefreshXamlCCU()
        ' The type provider is reached through the workflow view, so this is skipped when no view
        ' is loaded.
        Dim typeProvider As TypeProvider = DirectCast(Me.GetService(GetType(Compiler.ITypeProvider)), TypeProvider)
        If (typeProvider IsNot Nothing) Then

            ' Removing the old unit first stops the provider from holding two compile units for
            ' the same generated type.
            If XamlCodeCompileUnit IsNot Nothing Then
                typeProvider.RemoveCodeCompileUnit(XamlCodeCompileUnit)
            End If

            ' Add the type to the type provider
            XamlCodeCompileUnit = New System.CodeDom.CodeCompileUnit()
            XamlCodeCompileUnit.Namespaces.Add(GenerateCodeFromXomlDocument(GetRootActivityFromXoml(loader.ourWFEvent.WorkflowXoml), Me, Xaml_NameSpace, Xaml_typeName))
            typeProvider.AddCodeCompileUnit(XamlCodeCompileUnit)



        End If
    End Sub
    Private Sub propertyGrid_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles propertyGrid.GotFocus
        ' Saving whenever the grid gains focus means that designer edits are flushed and the types
        ' are rebuilt before properties are edited.
        Save()
    End Sub
    Public ReadOnly Property Component() As System.ComponentModel.IComponent Implements System.ComponentModel.ISite.Component
        Get
            ' As the site for the property grid, the control reports itself as the sited
            ' component.
            Return Me
        End Get
    End Property

    Public ReadOnly Property Container() As System.ComponentModel.IContainer Implements System.ComponentModel.ISite.Container
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property DesignMode() As Boolean Implements System.ComponentModel.ISite.DesignMode
        Get
            ' Reports design mode, so anything sited here behaves as at design time.
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Always returns the same fixed text; assigned values are discarded.
    ''' </summary>
    Public Property Name() As String Implements System.ComponentModel.ISite.Name
        Get
            Return "Nazwa Site'u"
        End Get
        Set(ByVal value As String)

        End Set
    End Property
End Class
