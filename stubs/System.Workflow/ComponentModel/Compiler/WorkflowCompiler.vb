' Stand-in for WF3's System.Workflow.ComponentModel.Compiler.WorkflowCompiler,
' WorkflowCompilerParameters, WorkflowCompilerResults and WorkflowCompilerError: compiles workflow
' markup (.xoml) together with C# sources (the code-beside) into an assembly with the C# compiler
' of Microsoft.CSharp.CSharpCodeProvider (Mono's mcs here). Each .xoml is read first (with the
' referenced assemblies), so an unknown type, property or value is an error at its line; it then
' becomes the other half of its partial x:Class: a constructor that reads the markup into the new
' instance, building its activity tree. Resources (the .rules) come in through CompilerOptions
' (/resource:file,name). Errors carry file, line, column and text; warnings are left out, as the
' callers stop on any entry.
Imports System.CodeDom.Compiler
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Xml
Imports System.Xml.Linq
Imports System.Workflow.ComponentModel.Serialization

Namespace System.Workflow.ComponentModel.Compiler

    Public NotInheritable Class WorkflowCompilerParameters
        Inherits CompilerParameters

        Private m_LanguageToUse As String = "CSharp"

        ''' <summary>Only "CSharp" is supported.</summary>
        Public Property LanguageToUse() As String
            Get
                Return m_LanguageToUse
            End Get
            Set(ByVal value As String)
                m_LanguageToUse = value
            End Set
        End Property
    End Class

    Public NotInheritable Class WorkflowCompilerResults
        Inherits CompilerResults

        Friend Sub New(ByVal tempFiles As TempFileCollection)
            MyBase.New(tempFiles)
        End Sub
    End Class

    Public NotInheritable Class WorkflowCompilerError
        Inherits CompilerError

        Public Sub New(ByVal fileName As String, ByVal line As Integer, ByVal column As Integer, ByVal errorNumber As String, ByVal errorText As String)
            MyBase.New(fileName, line, column, errorNumber, errorText)
        End Sub
    End Class

    Public NotInheritable Class WorkflowCompiler

        Public Function Compile(ByVal parameters As WorkflowCompilerParameters, ByVal ParamArray files() As String) As WorkflowCompilerResults
            If parameters.LanguageToUse <> "CSharp" Then Throw New NotSupportedException("LanguageToUse " & parameters.LanguageToUse)
            Dim results As New WorkflowCompilerResults(parameters.TempFiles)
            Dim tempDir As String = parameters.TempFiles.TempDir
            If String.IsNullOrEmpty(tempDir) Then tempDir = Path.GetTempPath()
            Dim sources As New List(Of String)
            Dim generated As New List(Of String)
            Try
                Dim references As List(Of Assembly) = Nothing
                For Each f As String In files
                    If Not f.EndsWith(".xoml", StringComparison.OrdinalIgnoreCase) Then
                        sources.Add(f)
                        Continue For
                    End If
                    If references Is Nothing Then references = LoadReferences(parameters)
                    Try
                        Dim code As String = CodeFromMarkup(f, references)
                        Dim name As String = Path.Combine(tempDir, Path.GetFileName(f) & ".cs")
                        File.WriteAllText(name, code)
                        generated.Add(name)
                    Catch ex As WorkflowMarkupSerializationException
                        results.Errors.Add(New WorkflowCompilerError(f, ex.LineNumber, ex.LinePosition, "WF1000", ex.Message))
                    End Try
                Next
                If results.Errors.Count > 0 Then Return results

                ' The generated half uses this assembly and System.Xml; the code-beside's usings name
                ' System.ComponentModel(.Design) and System.Drawing.
                For Each r As String In {GetType(Activity).Assembly.Location, "System.dll", "System.Xml.dll", "System.Drawing.dll"}
                    If Not parameters.ReferencedAssemblies.Contains(r) Then parameters.ReferencedAssemblies.Add(r)
                Next
                Dim cr As CompilerResults
                Using provider As New Microsoft.CSharp.CSharpCodeProvider
                    cr = provider.CompileAssemblyFromFile(parameters, sources.Concat(generated).ToArray)
                End Using
                For Each ce As CompilerError In cr.Errors
                    If Not ce.IsWarning Then results.Errors.Add(New WorkflowCompilerError(ce.FileName, ce.Line, ce.Column, ce.ErrorNumber, ce.ErrorText))
                Next
                For Each line As String In cr.Output
                    results.Output.Add(line)
                Next
                results.NativeCompilerReturnValue = cr.NativeCompilerReturnValue
                If Not cr.Errors.HasErrors Then
                    If cr.PathToAssembly IsNot Nothing Then results.PathToAssembly = cr.PathToAssembly Else results.CompiledAssembly = cr.CompiledAssembly
                End If
            Finally
                For Each name As String In generated
                    File.Delete(name)
                Next
            End Try
            Return results
        End Function

        ''' <summary>The referenced assemblies given by path, as loaded here (for the types the markup names).</summary>
        Private Shared Function LoadReferences(ByVal parameters As WorkflowCompilerParameters) As List(Of Assembly)
            Dim l As New List(Of Assembly)
            For Each r As String In parameters.ReferencedAssemblies
                If Not Path.IsPathRooted(r) OrElse Not File.Exists(r) Then Continue For
                Dim found As Assembly = Nothing
                For Each asm As Assembly In AppDomain.CurrentDomain.GetAssemblies()
                    If Not asm.IsDynamic AndAlso String.Equals(Path.GetFullPath(asm.Location), Path.GetFullPath(r), StringComparison.OrdinalIgnoreCase) Then found = asm : Exit For
                Next
                l.Add(If(found, Assembly.LoadFrom(r)))
            Next
            Return l
        End Function

        ''' <summary>C# for the markup's half of its x:Class: a constructor that reads the markup into the instance.</summary>
        Private Shared Function CodeFromMarkup(ByVal fileName As String, ByVal references As List(Of Assembly)) As String
            Dim root As Activity
            Using reader As XmlReader = XmlReader.Create(fileName)
                root = TryCast(New WorkflowMarkupSerializer().DeserializeUsing(reader, references), Activity)
            End Using
            Dim doc As XDocument = XDocument.Load(fileName, LoadOptions.SetLineInfo)
            Dim rootLine As Integer = DirectCast(doc.Root, IXmlLineInfo).LineNumber
            If root Is Nothing Then Throw New WorkflowMarkupSerializationException("The root of a workflow must be an activity", rootLine, 1)
            Dim xClass As String = CStr(root.GetValue(WorkflowMarkupSerializer.XClassProperty))
            If String.IsNullOrEmpty(xClass) Then Throw New WorkflowMarkupSerializationException("x:Class is missing", rootLine, 1)

            Dim className As String = xClass.Substring(xClass.LastIndexOf("."c) + 1)
            Dim ns As String = If(xClass.Contains("."), xClass.Substring(0, xClass.LastIndexOf("."c)), Nothing)
            Dim markup As String = doc.Root.ToString(SaveOptions.DisableFormatting)
            Dim sb As New StringBuilder
            If ns IsNot Nothing Then sb.AppendLine("namespace " & ns & " {")
            ' Errors about the class (e.g. another base class in the code-beside) point at the root element.
            sb.AppendLine("#line " & rootLine & " """ & fileName & """")
            sb.AppendLine("public partial class " & className & " : global::" & root.GetType().FullName.Replace("+"c, "."c) & " {")
            sb.AppendLine("public " & className & "() {")
            sb.AppendLine("new global::System.Workflow.ComponentModel.Serialization.WorkflowMarkupSerializer().Deserialize(global::System.Xml.XmlReader.Create(new global::System.IO.StringReader(@""" & markup.Replace("""", """""") & """)), this);")
            sb.AppendLine("}")
            sb.AppendLine("}")
            If ns IsNot Nothing Then sb.AppendLine("}")
            Return sb.ToString
        End Function
    End Class

End Namespace
