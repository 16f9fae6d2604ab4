' Stand-in for WF3's System.Workflow.ComponentModel.Serialization.WorkflowMarkupSerializer (with
' XClassProperty) and WorkflowMarkupSerializationException: writes an object tree as XOML and
' reads it back. An element is a type: the workflow namespace
' "http://schemas.microsoft.com/winfx/2006/xaml/workflow" holds this assembly's activities and
' rules, "clr-namespace:NS;Assembly=A" any other. Attributes are the values set on a
' DependencyObject (x:Name for Name, x:Class for XClassProperty, "{ActivityBind Name,Path=P}" for
' a bind), or the settable properties of another object; a value with no text form is a property
' element <Type.Property>, as is a read-only list (its items). A composite's children are its
' child elements. Reading sets dependency properties with SetValue (no setter side effects).
Imports System.ComponentModel
Imports System.Reflection
Imports System.Xml
Imports System.Xml.Linq

Namespace System.Workflow.ComponentModel.Serialization

    Public Class WorkflowMarkupSerializationException
        Inherits Exception

        Private ReadOnly m_Line As Integer
        Private ReadOnly m_Position As Integer

        Public Sub New(ByVal message As String, ByVal lineNumber As Integer, ByVal columnNumber As Integer)
            MyBase.New(message)
            m_Line = lineNumber
            m_Position = columnNumber
        End Sub

        Public ReadOnly Property LineNumber() As Integer
            Get
                Return m_Line
            End Get
        End Property

        Public ReadOnly Property LinePosition() As Integer
            Get
                Return m_Position
            End Get
        End Property
    End Class

    Public Class WorkflowMarkupSerializer
        ''' <summary>x:Class: the full name of the class a root's markup is compiled into.</summary>
        Public Shared ReadOnly XClassProperty As DependencyProperty = DependencyProperty.Register("Class", GetType(String), GetType(WorkflowMarkupSerializer))

        Friend Const WorkflowNs As String = "http://schemas.microsoft.com/winfx/2006/xaml/workflow"
        Friend Const XamlNs As String = "http://schemas.microsoft.com/winfx/2006/xaml"
        Private Shared ReadOnly WorkflowNamespaces() As String = {"System.Workflow.ComponentModel", "System.Workflow.Activities", "System.Workflow.Activities.Rules"}

        ' Assemblies searched first for the types of the markup being read.
        Private m_Assemblies As New List(Of Assembly)

        Public Sub Serialize(ByVal writer As XmlWriter, ByVal obj As Object)
            Dim clrNamespaces As New List(Of String)
            Dim root As XElement = ToElement(obj, clrNamespaces)
            Dim attributes As New List(Of XAttribute)(root.Attributes())
            root.RemoveAttributes()
            root.Add(New XAttribute(XNamespace.Xmlns + "x", XamlNs))
            For i As Integer = 0 To clrNamespaces.Count - 1
                root.Add(New XAttribute(XNamespace.Xmlns + ("ns" & i), clrNamespaces(i)))
            Next
            root.Add(New XAttribute("xmlns", WorkflowNs))
            root.Add(attributes)
            root.WriteTo(writer)
        End Sub

        Public Function Deserialize(ByVal reader As XmlReader) As Object
            Return Load(reader, Nothing)
        End Function

        ''' <summary>Reads the markup into root, an instance of its x:Class (the constructor the compiler generates calls this).</summary>
        Public Function Deserialize(ByVal reader As XmlReader, ByVal root As Object) As Object
            Dim t As Type = root.GetType()
            Do While t IsNot Nothing
                m_Assemblies.Add(t.Assembly)
                t = t.BaseType
            Loop
            Return Load(reader, root)
        End Function

        ''' <summary>Reads markup whose types are looked up in assemblies first.</summary>
        Friend Function DeserializeUsing(ByVal reader As XmlReader, ByVal assemblies As IEnumerable(Of Assembly)) As Object
            m_Assemblies.AddRange(assemblies)
            Return Load(reader, Nothing)
        End Function

        Private Function Load(ByVal reader As XmlReader, ByVal root As Object) As Object
            Dim doc As XDocument
            Try
                doc = XDocument.Load(reader, LoadOptions.SetLineInfo)
            Catch ex As XmlException
                Throw New WorkflowMarkupSerializationException(ex.Message, ex.LineNumber, ex.LinePosition)
            End Try
            Return ReadObject(doc.Root, root)
        End Function

#Region "Writing"

        Private Function ToElement(ByVal obj As Object, ByVal clrNamespaces As List(Of String)) As XElement
            Dim t As Type = obj.GetType()
            Dim e As New XElement(NamespaceOf(t, clrNamespaces) + t.Name)
            Dim d As DependencyObject = TryCast(obj, DependencyObject)
            If d IsNot Nothing Then
                For Each kv As KeyValuePair(Of DependencyProperty, Object) In d.m_Values
                    If kv.Value Is Nothing Then Continue For
                    If kv.Key Is XClassProperty Then
                        e.Add(New XAttribute(XNamespace.Get(XamlNs) + "Class", kv.Value))
                    ElseIf kv.Key Is Activity.NameProperty Then
                        e.Add(New XAttribute(XNamespace.Get(XamlNs) + "Name", kv.Value))
                    ElseIf kv.Key.OwnerType.IsAssignableFrom(t) Then
                        AddMember(e, t, kv.Key.Name, kv.Key.PropertyType, kv.Value, clrNamespaces)
                    End If
                Next
            Else
                For Each p As PropertyInfo In t.GetProperties(BindingFlags.Public Or BindingFlags.Instance)
                    If Not p.CanRead OrElse p.GetIndexParameters().Length > 0 Then Continue For
                    Dim v As Object = p.GetValue(obj, Nothing)
                    If TypeOf v Is IList AndAlso Not p.CanWrite Then
                        If DirectCast(v, IList).Count = 0 Then Continue For
                        Dim pe As New XElement(e.Name.Namespace + (t.Name & "." & p.Name))
                        For Each item As Object In DirectCast(v, IList)
                            pe.Add(ToElement(item, clrNamespaces))
                        Next
                        e.Add(pe)
                    ElseIf p.CanWrite AndAlso v IsNot Nothing Then
                        AddMember(e, t, p.Name, p.PropertyType, v, clrNamespaces)
                    End If
                Next
            End If
            Dim c As CompositeActivity = TryCast(obj, CompositeActivity)
            If c IsNot Nothing Then
                For Each child As Activity In c.Activities
                    e.Add(ToElement(child, clrNamespaces))
                Next
            End If
            Return e
        End Function

        Private Sub AddMember(ByVal e As XElement, ByVal t As Type, ByVal name As String, ByVal type As Type, ByVal value As Object, ByVal clrNamespaces As List(Of String))
            If TypeOf value Is ActivityBind Then
                e.Add(New XAttribute(name, value.ToString()))
                Return
            End If
            Dim converter As TypeConverter = TypeDescriptor.GetConverter(type)
            If type IsNot GetType(Object) AndAlso converter.CanConvertFrom(GetType(String)) Then
                Dim text As String = converter.ConvertToInvariantString(value)
                ' As in XAML, "{}" keeps a text that starts with "{" from being read as a bind.
                If text.StartsWith("{") Then text = "{}" & text
                e.Add(New XAttribute(name, text))
            Else
                e.Add(New XElement(e.Name.Namespace + (t.Name & "." & name), ToElement(value, clrNamespaces)))
            End If
        End Sub

        Private Shared Function NamespaceOf(ByVal t As Type, ByVal clrNamespaces As List(Of String)) As XNamespace
            If t.Assembly Is GetType(Activity).Assembly AndAlso Array.IndexOf(WorkflowNamespaces, t.Namespace) >= 0 Then Return XNamespace.Get(WorkflowNs)
            Dim uri As String = "clr-namespace:" & t.Namespace & ";Assembly=" & t.Assembly.GetName().Name
            If Not clrNamespaces.Contains(uri) Then clrNamespaces.Add(uri)
            Return XNamespace.Get(uri)
        End Function

#End Region

#Region "Reading"

        Private Function ReadObject(ByVal e As XElement, ByVal target As Object) As Object
            Dim t As Type = ResolveType(e)
            Dim obj As Object = target
            If obj Is Nothing Then
                Try
                    obj = Activator.CreateInstance(t)
                Catch ex As Exception
                    Throw Fail(e, "Cannot create " & t.FullName & ": " & If(ex.InnerException, ex).Message)
                End Try
            ElseIf Not t.IsInstanceOfType(obj) Then
                Throw Fail(e, obj.GetType().FullName & " is not a " & t.FullName)
            End If

            For Each a As XAttribute In e.Attributes()
                If a.IsNamespaceDeclaration Then Continue For
                If a.Name.NamespaceName = XamlNs AndAlso a.Name.LocalName = "Class" Then
                    ' A compiled root is its x:Class already.
                    If target Is Nothing Then DirectCast(obj, DependencyObject).SetValue(XClassProperty, a.Value)
                ElseIf a.Name.NamespaceName = XamlNs AndAlso a.Name.LocalName = "Name" Then
                    SetMember(obj, t, "Name", a.Value, a)
                ElseIf a.Name.Namespace = XNamespace.None Then
                    SetMember(obj, t, a.Name.LocalName, a.Value, a)
                Else
                    Throw Fail(a, "Unknown attribute " & a.Name.ToString())
                End If
            Next

            For Each c As XElement In e.Elements()
                Dim local As String = c.Name.LocalName
                If local.Contains(".") Then
                    Dim name As String = local.Substring(local.LastIndexOf("."c) + 1)
                    Dim dp As DependencyProperty = If(TypeOf obj Is DependencyObject, DependencyProperty.FromName(name, t), Nothing)
                    Dim p As PropertyInfo = If(dp Is Nothing, t.GetProperty(name), Nothing)
                    If dp Is Nothing AndAlso p Is Nothing Then Throw Fail(c, t.Name & " has no property " & name)
                    Dim current As Object = If(p IsNot Nothing AndAlso p.CanRead, p.GetValue(obj, Nothing), Nothing)
                    If p IsNot Nothing AndAlso Not p.CanWrite AndAlso TypeOf current Is IList Then
                        For Each item As XElement In c.Elements()
                            DirectCast(current, IList).Add(ReadObject(item, Nothing))
                        Next
                    Else
                        Dim items As List(Of XElement) = c.Elements().ToList()
                        If items.Count <> 1 Then Throw Fail(c, local & " must hold one object")
                        Dim v As Object = ReadObject(items(0), Nothing)
                        If dp IsNot Nothing Then DirectCast(obj, DependencyObject).SetValue(dp, v) Else p.SetValue(obj, v, Nothing)
                    End If
                Else
                    Dim composite As CompositeActivity = TryCast(obj, CompositeActivity)
                    If composite Is Nothing Then Throw Fail(c, t.Name & " holds no child activities")
                    Dim child As Activity = TryCast(ReadObject(c, Nothing), Activity)
                    If child Is Nothing Then Throw Fail(c, local & " is not an activity")
                    composite.Activities.Add(child)
                End If
            Next
            Return obj
        End Function

        Private Sub SetMember(ByVal obj As Object, ByVal t As Type, ByVal name As String, ByVal text As String, ByVal a As XAttribute)
            Dim d As DependencyObject = TryCast(obj, DependencyObject)
            Dim dp As DependencyProperty = If(d IsNot Nothing, DependencyProperty.FromName(name, t), Nothing)
            Dim p As PropertyInfo = If(dp Is Nothing, t.GetProperty(name), Nothing)
            If dp Is Nothing AndAlso (p Is Nothing OrElse Not p.CanWrite) Then Throw Fail(a, t.Name & " has no property " & name)
            If text.StartsWith("{ActivityBind") Then
                If dp Is Nothing Then Throw Fail(a, name & " of " & t.Name & " can't be bound")
                d.SetBinding(dp, ParseBind(text))
                Return
            End If
            If text.StartsWith("{}") Then text = text.Substring(2)
            Dim type As Type = If(dp IsNot Nothing, dp.PropertyType, p.PropertyType)
            Dim value As Object
            Try
                value = TypeDescriptor.GetConverter(type).ConvertFromInvariantString(text)
            Catch ex As Exception
                Throw Fail(a, "'" & text & "' is not a valid " & type.Name & " for " & name & ": " & If(ex.InnerException, ex).Message)
            End Try
            If dp IsNot Nothing Then d.SetValue(dp, value) Else p.SetValue(obj, value, Nothing)
        End Sub

        ''' <summary>"{ActivityBind Workflow,Path=Globals.X}" (or Name=Workflow).</summary>
        Private Shared Function ParseBind(ByVal text As String) As ActivityBind
            Dim bind As New ActivityBind
            For Each part As String In text.Trim("{"c, "}"c).Substring("ActivityBind".Length).Split(","c)
                Dim i As Integer = part.IndexOf("="c)
                If i < 0 Then
                    bind.Name = part.Trim()
                ElseIf part.Substring(0, i).Trim() = "Path" Then
                    bind.Path = part.Substring(i + 1).Trim()
                Else
                    bind.Name = part.Substring(i + 1).Trim()
                End If
            Next
            Return bind
        End Function

        Private Function ResolveType(ByVal e As XElement) As Type
            Dim ns As String = e.Name.NamespaceName
            If ns = WorkflowNs Then
                For Each n As String In WorkflowNamespaces
                    Dim t As Type = GetType(Activity).Assembly.GetType(n & "." & e.Name.LocalName)
                    If t IsNot Nothing Then Return t
                Next
            ElseIf ns.StartsWith("clr-namespace:") Then
                Dim clrNs As String = ns.Substring("clr-namespace:".Length)
                Dim assemblyName As String = Nothing
                Dim i As Integer = clrNs.IndexOf(";"c)
                If i >= 0 Then
                    assemblyName = clrNs.Substring(i + 1).Trim()
                    If assemblyName.StartsWith("Assembly=", StringComparison.OrdinalIgnoreCase) Then assemblyName = assemblyName.Substring("Assembly=".Length)
                    clrNs = clrNs.Substring(0, i)
                End If
                For Each asm As Assembly In Candidates(assemblyName)
                    Dim t As Type = asm.GetType(clrNs & "." & e.Name.LocalName)
                    If t IsNot Nothing Then Return t
                Next
            End If
            Throw Fail(e, "Unknown type " & e.Name.LocalName & " in " & ns)
        End Function

        ''' <summary>The assemblies that may hold a type of assemblyName: given ones first, then loaded, then loaded now.</summary>
        Private Function Candidates(ByVal assemblyName As String) As List(Of Assembly)
            Dim simple As String = If(assemblyName Is Nothing, Nothing, assemblyName.Split(","c)(0).Trim())
            Dim l As New List(Of Assembly)
            For Each asm As Assembly In m_Assemblies.Concat(AppDomain.CurrentDomain.GetAssemblies())
                If simple Is Nothing OrElse String.Equals(asm.GetName().Name, simple, StringComparison.OrdinalIgnoreCase) Then l.Add(asm)
            Next
            If l.Count = 0 AndAlso assemblyName IsNot Nothing Then
                Try
                    l.Add(Assembly.Load(assemblyName))
                Catch ex As IO.IOException
                End Try
            End If
            Return l
        End Function

        Private Shared Function Fail(ByVal at As XObject, ByVal message As String) As WorkflowMarkupSerializationException
            Dim li As IXmlLineInfo = at
            Return New WorkflowMarkupSerializationException(message, li.LineNumber, li.LinePosition)
        End Function

#End Region

    End Class

End Namespace
