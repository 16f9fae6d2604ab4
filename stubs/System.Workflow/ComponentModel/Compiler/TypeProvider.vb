' Stand-in for WF3's System.Workflow.ComponentModel.Compiler.ITypeProvider and TypeProvider: the
' designer's knowledge of the types a workflow may use: the loaded assemblies' types (GetType, by
' full name) and the code not compiled yet (AddCodeCompileUnit: the event's code-beside, the
' Globals class, the markup's half of the class), whose declarations the designer's property grid
' reads (DeclaredTypes) to check a bind typed as text.
Imports System.CodeDom
Imports System.Reflection

Namespace System.Workflow.ComponentModel.Compiler

    Public Interface ITypeProvider
        Function [GetType](ByVal name As String) As Type
        Function [GetType](ByVal name As String, ByVal throwOnError As Boolean) As Type
    End Interface

    Public NotInheritable Class TypeProvider
        Implements ITypeProvider

        Private ReadOnly m_CompileUnits As New List(Of CodeCompileUnit)

        ''' <summary>serviceProvider: the designer host it serves (it needs none of its services).</summary>
        Public Sub New(ByVal serviceProvider As IServiceProvider)
        End Sub

        Public Sub AddCodeCompileUnit(ByVal codeCompileUnit As CodeCompileUnit)
            m_CompileUnits.Add(codeCompileUnit)
        End Sub

        Public Sub RemoveCodeCompileUnit(ByVal codeCompileUnit As CodeCompileUnit)
            m_CompileUnits.Remove(codeCompileUnit)
        End Sub

        Public Overloads Function [GetType](ByVal name As String) As Type Implements ITypeProvider.GetType
            Return [GetType](name, False)
        End Function

        Public Overloads Function [GetType](ByVal name As String, ByVal throwOnError As Boolean) As Type Implements ITypeProvider.GetType
            Dim t As Type = LoadedType(name)
            If t Is Nothing AndAlso throwOnError Then Throw New TypeLoadException("Type " & name & " is not loaded")
            Return t
        End Function

        Friend Shared Function LoadedType(ByVal name As String) As Type
            For Each asm As Assembly In AppDomain.CurrentDomain.GetAssemblies()
                Dim t As Type = asm.GetType(name, False)
                If t IsNot Nothing Then Return t
            Next
            Return Nothing
        End Function

        ''' <summary>The declarations of the class fullName in the compile units (a partial class may have several).</summary>
        Friend Function DeclaredTypes(ByVal fullName As String) As List(Of CodeTypeDeclaration)
            Dim l As New List(Of CodeTypeDeclaration)
            For Each unit As CodeCompileUnit In m_CompileUnits
                For Each ns As CodeNamespace In unit.Namespaces
                    For Each declaration As CodeTypeDeclaration In ns.Types
                        If If(ns.Name = "", declaration.Name, ns.Name & "." & declaration.Name) = fullName Then l.Add(declaration)
                    Next
                Next
            Next
            Return l
        End Function
    End Class

End Namespace
