Imports System.CodeDom
Imports System.IO
Imports System.Xml
Imports System.Workflow.ComponentModel
Imports System.Workflow.ComponentModel.Serialization

''' <summary>
''' Markup and code-beside helpers shared by the engine (WFEngine) and the designer (ElnoTra).
''' </summary>
Public NotInheritable Class Helpers

    ''' <summary>
    ''' Reads an event's XOML into its activity tree (the root carries x:Class).
    ''' </summary>
    Public Shared Function GetRootActivityFromXoml(ByVal xoml As String) As Activity
        Return New WorkflowMarkupSerializer().Deserialize(XmlReader.Create(New StringReader(xoml)))
    End Function

    ''' <summary>
    ''' Writes a compile unit as C#, the language WFEngine.CompileAll compiles the events in.
    ''' </summary>
    Public Shared Sub CompileCCUToFile(ByVal ccu As CodeCompileUnit, ByVal FileName As String)
        Using provider As New Microsoft.CSharp.CSharpCodeProvider, w As New StreamWriter(FileName, False)
            provider.GenerateCodeFromCompileUnit(ccu, w, New System.CodeDom.Compiler.CodeGeneratorOptions)
        End Using
    End Sub

    ''' <summary>
    ''' The markup's half of the event class as code: the partial class named by x:Class, derived
    ''' from the root activity's type, so the designer's type provider knows the class before it is
    ''' compiled. ns and typeName return the two parts of x:Class.
    ''' </summary>
    Public Shared Function GenerateCodeFromXomlDocument(ByVal root As Activity, ByVal serviceProvider As IServiceProvider, ByRef ns As String, ByRef typeName As String) As CodeNamespace
        Dim xClass As String = CStr(root.GetValue(WorkflowMarkupSerializer.XClassProperty))
        Dim i As Integer = xClass.LastIndexOf("."c)
        ns = If(i < 0, "", xClass.Substring(0, i))
        typeName = xClass.Substring(i + 1)

        Dim cls As New CodeTypeDeclaration(typeName)
        cls.IsPartial = True
        cls.Attributes = MemberAttributes.Public
        cls.BaseTypes.Add(root.GetType().FullName)
        Dim codeNs As New CodeNamespace(ns)
        codeNs.Types.Add(cls)
        Return codeNs
    End Function

End Class
