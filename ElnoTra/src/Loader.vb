Imports System.ComponentModel.Design
Imports System.ComponentModel.Design.Serialization
Imports System.IO
Imports System.Workflow.ComponentModel
Imports System.Workflow.ComponentModel.Compiler
Imports System.Workflow.ComponentModel.Design

''' <summary>
''' Loads one WFEvent (its XOML and .rules) into a designer host and, on Flush, writes them back
''' to the event. The host gets the type provider (the event's code-beside and the engine's
''' Globals code) and the menu command service.
''' </summary>
Public Class Loader
    Inherits WorkflowDesignerLoader

    Private ReadOnly m_WFEvent As WelraTix.WFEvent
    Private m_XomlWriter As StringWriter
    Private m_RulesWriter As StringWriter
    Private m_GlobalsCCU As CodeDom.CodeCompileUnit

    Public Sub New(ByVal ev As WelraTix.WFEvent)
        m_WFEvent = ev
    End Sub

    Public ReadOnly Property OurWFEvent() As WelraTix.WFEvent
        Get
            Return m_WFEvent
        End Get
    End Property

    Public Overrides ReadOnly Property FileName() As String
        Get
            Return m_WFEvent.TypeName & ".xoml"
        End Get
    End Property

    Protected Overrides Sub Initialize()
        MyBase.Initialize()
        Dim typeProvider As New TypeProvider(LoaderHost)
        LoaderHost.AddService(GetType(ITypeProvider), typeProvider, True)
        typeProvider.AddCodeCompileUnit(m_WFEvent.CodeBesideUnit)
        m_GlobalsCCU = m_WFEvent.Engine.GlobalVariables.CodeCompiledUnit
        typeProvider.AddCodeCompileUnit(m_GlobalsCCU)
        LoaderHost.AddService(GetType(IMenuCommandService), New MenuCommandSrv(LoaderHost))
    End Sub

    Public Overrides Function GetFileReader(ByVal filePath As String) As TextReader
        If filePath.EndsWith(".rules") Then
            If String.IsNullOrEmpty(m_WFEvent.RulesData) Then Return Nothing
            Return New StringReader(m_WFEvent.RulesData)
        End If
        Return New StringReader(m_WFEvent.WorkflowXoml)
    End Function

    Public Overrides Function GetFileWriter(ByVal filePath As String) As TextWriter
        If filePath.EndsWith(".rules") Then
            m_RulesWriter = New StringWriter
            Return m_RulesWriter
        End If
        m_XomlWriter = New StringWriter
        Return m_XomlWriter
    End Function

    ''' <summary>
    ''' Mono's BasicDesignerLoader swallows what PerformLoad throws (the surface just stays empty),
    ''' so the reason goes to the engine's log here.
    ''' </summary>
    Protected Overrides Sub PerformLoad(ByVal serializationManager As IDesignerSerializationManager)
        Try
            MyBase.PerformLoad(serializationManager)
        Catch ex As Exception
            m_WFEvent.Engine.Log_Exception(ex, "Designer " & m_WFEvent.Name)
            Throw
        End Try
    End Sub

    Protected Overrides Sub PerformFlush(ByVal serializationManager As IDesignerSerializationManager)
        m_XomlWriter = Nothing
        m_RulesWriter = Nothing
        MyBase.PerformFlush(serializationManager)
        If m_XomlWriter IsNot Nothing Then m_WFEvent.WorkflowXoml = m_XomlWriter.ToString
        If m_RulesWriter IsNot Nothing Then m_WFEvent.RulesData = m_RulesWriter.ToString
    End Sub

    ''' <summary>
    ''' Puts the engine's current Globals code in the type provider in place of the one loaded.
    ''' </summary>
    Public Sub RefreshGlobalsCCU()
        Dim typeProvider As TypeProvider = DirectCast(LoaderHost.GetService(GetType(ITypeProvider)), TypeProvider)
        typeProvider.RemoveCodeCompileUnit(m_GlobalsCCU)
        m_GlobalsCCU = m_WFEvent.Engine.GlobalVariables.CodeCompiledUnit
        typeProvider.AddCodeCompileUnit(m_GlobalsCCU)
    End Sub

    ''' <summary>
    ''' Takes an activity and everything below it out of the host, children first.
    ''' </summary>
    Public Shared Sub DestroyObjectGraphFromDesignerHost(ByVal host As IDesignerHost, ByVal activity As Activity)
        Dim composite As CompositeActivity = TryCast(activity, CompositeActivity)
        If composite IsNot Nothing Then
            For Each child As Activity In composite.Activities.ToArray
                DestroyObjectGraphFromDesignerHost(host, child)
            Next
        End If
        host.DestroyComponent(activity)
    End Sub
End Class
