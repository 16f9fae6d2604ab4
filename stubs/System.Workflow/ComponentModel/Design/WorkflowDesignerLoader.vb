' Stand-in for WF3's System.Workflow.ComponentModel.Design.WorkflowDesignerLoader: loads a workflow
' into a designer host, over System.ComponentModel.Design.Serialization.BasicDesignerLoader. A
' subclass names the workflow's markup file (FileName) and gives a reader and a writer for it and
' for its rules file (FileName with the extension ".rules"; a reader may be Nothing when there is
' none). Loading reads the markup into the root activity, attaches the rules
' (RuleDefinitions.RuleDefinitionsProperty) and adds the root, then every activity below it, to
' the host, which makes their designers. Flush (once the host reports a change) writes the root's
' markup, and its rules when it has any, back through the writers.
Imports System.ComponentModel.Design
Imports System.ComponentModel.Design.Serialization
Imports System.IO
Imports System.Xml
Imports System.Workflow.Activities.Rules
Imports System.Workflow.ComponentModel.Serialization

Namespace System.Workflow.ComponentModel.Design

    Public MustInherit Class WorkflowDesignerLoader
        Inherits BasicDesignerLoader

        Public MustOverride ReadOnly Property FileName() As String

        Public MustOverride Function GetFileReader(ByVal filePath As String) As TextReader

        Public MustOverride Function GetFileWriter(ByVal filePath As String) As TextWriter

        Private ReadOnly Property RulesFileName() As String
            Get
                Return Path.ChangeExtension(FileName, ".rules")
            End Get
        End Property

        Protected Overrides Sub PerformLoad(ByVal serializationManager As IDesignerSerializationManager)
            Dim root As Activity = Nothing
            Using reader As TextReader = GetFileReader(FileName)
                If reader IsNot Nothing Then root = DirectCast(New WorkflowMarkupSerializer().Deserialize(XmlReader.Create(reader)), Activity)
            End Using
            If root Is Nothing Then Return
            Using reader As TextReader = GetFileReader(RulesFileName)
                If reader IsNot Nothing Then root.SetValue(RuleDefinitions.RuleDefinitionsProperty, New WorkflowMarkupSerializer().Deserialize(XmlReader.Create(reader)))
            End Using
            AddToHost(LoaderHost, root)
        End Sub

        Private Shared Sub AddToHost(ByVal host As IDesignerHost, ByVal activity As Activity)
            host.Container.Add(activity, activity.Name)
            Dim composite As CompositeActivity = TryCast(activity, CompositeActivity)
            If composite Is Nothing Then Return
            For Each child As Activity In composite.Activities
                AddToHost(host, child)
            Next
        End Sub

        Protected Overrides Sub PerformFlush(ByVal serializationManager As IDesignerSerializationManager)
            Dim root As Activity = TryCast(LoaderHost.RootComponent, Activity)
            If root Is Nothing Then Return
            Using writer As TextWriter = GetFileWriter(FileName)
                If writer IsNot Nothing Then Write(writer, root)
            End Using
            Dim rules As Object = root.GetValue(RuleDefinitions.RuleDefinitionsProperty)
            If rules Is Nothing Then Return
            Using writer As TextWriter = GetFileWriter(RulesFileName)
                If writer IsNot Nothing Then Write(writer, rules)
            End Using
        End Sub

        Private Shared Sub Write(ByVal writer As TextWriter, ByVal obj As Object)
            Using xml As XmlWriter = XmlWriter.Create(writer, New XmlWriterSettings With {.Indent = True})
                Dim serializer As New WorkflowMarkupSerializer
                serializer.Serialize(xml, obj)
            End Using
        End Sub
    End Class

End Namespace
