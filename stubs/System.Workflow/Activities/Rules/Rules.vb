' Stand-in for WF3's System.Workflow.Activities.Rules: RuleConditionReference (a condition named in
' the workflow's rules), RuleDefinitions, RuleConditionCollection and RuleExpressionCondition.
' The rules of a compiled workflow are the resource "<workflow type>.rules" of its assembly, or
' the RuleDefinitions attached to the root (RuleDefinitionsProperty). Format: the markup
' WorkflowMarkupSerializer writes for a RuleDefinitions, e.g.
'   <RuleDefinitions xmlns="http://schemas.microsoft.com/winfx/2006/xaml/workflow">
'     <RuleDefinitions.Conditions>
'       <RuleExpressionCondition Name="Condition1" Expression="this.Globals.X &gt; 3 &amp;&amp; !this.IsNull(this.ActiveTrain)" />
'     </RuleDefinitions.Conditions>
'   </RuleDefinitions>
' An expression is evaluated with "this" as the root activity: members of this (this.X, this.Globals.X,
' or X alone), method calls (this.IsNull(this.ActiveTrain)), literals (numbers, "text", true, false,
' null), + - * / %, comparisons == != < <= > >= (also = and <>), && || ! (also AND OR NOT) and
' parentheses. An enum compares with its name given as text.
Imports System.Collections.ObjectModel
Imports System.Globalization
Imports System.Xml
Imports System.Workflow.ComponentModel
Imports System.Workflow.ComponentModel.Serialization

Namespace System.Workflow.Activities.Rules

    Public Class RuleConditionReference
        Inherits ActivityCondition

        Public Shared ReadOnly ConditionNameProperty As DependencyProperty = DependencyProperty.Register("ConditionName", GetType(String), GetType(RuleConditionReference))

        Public Property ConditionName() As String
            Get
                Return CStr(GetValue(ConditionNameProperty))
            End Get
            Set(ByVal value As String)
                SetValue(ConditionNameProperty, value)
            End Set
        End Property

        Public Overrides Function Evaluate(ByVal activity As Activity, ByVal provider As IServiceProvider) As Boolean
            Dim root As Activity = activity.RootActivity
            Dim rules As RuleDefinitions = RuleDefinitions.ForRoot(root)
            If rules Is Nothing OrElse Not rules.Conditions.Contains(ConditionName) Then Throw New InvalidOperationException("Condition '" & ConditionName & "' is not in the rules of " & root.GetType().FullName)
            Return rules.Conditions(ConditionName).Evaluate(root)
        End Function
    End Class

    Public Class RuleDefinitions
        ''' <summary>Rules attached to a root activity that was not compiled (e.g. in the designer).</summary>
        Public Shared ReadOnly RuleDefinitionsProperty As DependencyProperty = DependencyProperty.Register("RuleDefinitions", GetType(RuleDefinitions), GetType(RuleDefinitions))

        Private Shared ReadOnly Compiled As New Dictionary(Of Type, RuleDefinitions)
        Private ReadOnly m_Conditions As New RuleConditionCollection

        Public ReadOnly Property Conditions() As RuleConditionCollection
            Get
                Return m_Conditions
            End Get
        End Property

        Friend Shared Function ForRoot(ByVal root As Activity) As RuleDefinitions
            Dim r As RuleDefinitions = TryCast(root.GetValue(RuleDefinitionsProperty), RuleDefinitions)
            If r IsNot Nothing Then Return r
            Dim t As Type = root.GetType()
            SyncLock Compiled
                If Not Compiled.TryGetValue(t, r) Then
                    Using s As IO.Stream = t.Assembly.GetManifestResourceStream(t.FullName & ".rules")
                        If s IsNot Nothing Then r = DirectCast(New WorkflowMarkupSerializer().Deserialize(XmlReader.Create(s)), RuleDefinitions)
                    End Using
                    Compiled(t) = r
                End If
            End SyncLock
            Return r
        End Function
    End Class

    Public Class RuleConditionCollection
        Inherits KeyedCollection(Of String, RuleExpressionCondition)

        Protected Overrides Function GetKeyForItem(ByVal item As RuleExpressionCondition) As String
            Return item.Name
        End Function
    End Class

    Public Class RuleExpressionCondition
        Private m_Name As String
        Private m_Expression As String
        Private m_Compiled As Func(Of Object, Object)

        Public Sub New()
        End Sub

        Public Sub New(ByVal conditionName As String, ByVal expression As String)
            m_Name = conditionName
            m_Expression = expression
        End Sub

        Public Property Name() As String
            Get
                Return m_Name
            End Get
            Set(ByVal value As String)
                m_Name = value
            End Set
        End Property

        ''' <summary>The condition's text (see the head of this file).</summary>
        Public Property Expression() As String
            Get
                Return m_Expression
            End Get
            Set(ByVal value As String)
                m_Expression = value
                m_Compiled = Nothing
            End Set
        End Property

        Friend Function Evaluate(ByVal root As Object) As Boolean
            If m_Compiled Is Nothing Then m_Compiled = New ExpressionParser(m_Name, m_Expression).Parse()
            Return CBool(m_Compiled(root))
        End Function
    End Class

    ''' <summary>Turns a condition's text into a function of the root activity.</summary>
    Friend NotInheritable Class ExpressionParser
        Private Shared ReadOnly Symbols() As String = {"&&", "||", "==", "!=", "<>", "<=", ">=", "<", ">", "=", "!", "+", "-", "*", "/", "%", "(", ")", ".", ","}
        Private ReadOnly m_Name As String
        Private ReadOnly m_Text As String
        Private ReadOnly m_Tokens As New List(Of String)
        Private ReadOnly m_Starts As New List(Of Integer)
        Private m_Pos As Integer

        Friend Sub New(ByVal name As String, ByVal text As String)
            m_Name = name
            m_Text = If(text, "")
            Tokenize()
        End Sub

        Friend Function Parse() As Func(Of Object, Object)
            Dim f As Func(Of Object, Object) = ParseOr()
            If m_Pos < m_Tokens.Count Then Fail("unexpected '" & m_Tokens(m_Pos) & "'")
            Return f
        End Function

        Private Sub Tokenize()
            Dim i As Integer = 0
            Do While i < m_Text.Length
                Dim c As Char = m_Text(i)
                Dim start As Integer = i
                If Char.IsWhiteSpace(c) Then
                    i += 1
                    Continue Do
                ElseIf Char.IsLetter(c) OrElse c = "_"c Then
                    Do While i < m_Text.Length AndAlso (Char.IsLetterOrDigit(m_Text(i)) OrElse m_Text(i) = "_"c)
                        i += 1
                    Loop
                ElseIf Char.IsDigit(c) Then
                    Do While i < m_Text.Length AndAlso (Char.IsDigit(m_Text(i)) OrElse (m_Text(i) = "."c AndAlso i + 1 < m_Text.Length AndAlso Char.IsDigit(m_Text(i + 1))))
                        i += 1
                    Loop
                ElseIf c = """"c Then
                    i += 1
                    Do While i < m_Text.Length AndAlso m_Text(i) <> """"c
                        If m_Text(i) = "\"c Then i += 1
                        i += 1
                    Loop
                    If i >= m_Text.Length Then m_Pos = m_Tokens.Count : m_Starts.Add(start) : m_Tokens.Add("") : Fail("unterminated text")
                    i += 1
                Else
                    Dim sym As String = Nothing
                    For Each s As String In Symbols
                        If String.CompareOrdinal(m_Text, i, s, 0, s.Length) = 0 Then sym = s : Exit For
                    Next
                    If sym Is Nothing Then m_Pos = m_Tokens.Count : m_Starts.Add(start) : m_Tokens.Add(c) : Fail("unexpected '" & c & "'")
                    i += sym.Length
                End If
                m_Starts.Add(start)
                m_Tokens.Add(m_Text.Substring(start, i - start))
            Loop
        End Sub

        Private Sub Fail(ByVal message As String)
            Dim at As Integer = If(m_Pos < m_Starts.Count, m_Starts(m_Pos), m_Text.Length)
            Throw New InvalidOperationException("Condition '" & m_Name & "' (" & m_Text & "): " & message & " at position " & (at + 1))
        End Sub

        Private Function Peek() As String
            Return If(m_Pos < m_Tokens.Count, m_Tokens(m_Pos), "")
        End Function

        ''' <summary>Takes the next token if it is one of the given symbols or words (words ignore case).</summary>
        Private Function Accept(ByVal ParamArray options() As String) As String
            Dim t As String = Peek()
            For Each o As String In options
                If String.Equals(t, o, If(Char.IsLetter(o(0)), StringComparison.OrdinalIgnoreCase, StringComparison.Ordinal)) Then
                    m_Pos += 1
                    Return o
                End If
            Next
            Return Nothing
        End Function

        Private Sub Expect(ByVal symbol As String)
            If Accept(symbol) Is Nothing Then Fail("'" & symbol & "' expected")
        End Sub

        Private Function ParseOr() As Func(Of Object, Object)
            Dim l As Func(Of Object, Object) = ParseAnd()
            Do While Accept("||", "or") IsNot Nothing
                Dim a As Func(Of Object, Object) = l, b As Func(Of Object, Object) = ParseAnd()
                l = Function(r) CBool(a(r)) OrElse CBool(b(r))
            Loop
            Return l
        End Function

        Private Function ParseAnd() As Func(Of Object, Object)
            Dim l As Func(Of Object, Object) = ParseCompare()
            Do While Accept("&&", "and") IsNot Nothing
                Dim a As Func(Of Object, Object) = l, b As Func(Of Object, Object) = ParseCompare()
                l = Function(r) CBool(a(r)) AndAlso CBool(b(r))
            Loop
            Return l
        End Function

        Private Function ParseCompare() As Func(Of Object, Object)
            Dim l As Func(Of Object, Object) = ParseAdd()
            Dim op As String = Accept("==", "!=", "<>", "<=", ">=", "<", ">", "=")
            If op Is Nothing Then Return l
            Dim b As Func(Of Object, Object) = ParseAdd()
            Return Function(r) Compare(op, l(r), b(r))
        End Function

        Private Function ParseAdd() As Func(Of Object, Object)
            Dim l As Func(Of Object, Object) = ParseMul()
            Do
                Dim op As String = Accept("+", "-")
                If op Is Nothing Then Return l
                Dim a As Func(Of Object, Object) = l, b As Func(Of Object, Object) = ParseMul()
                If op = "+" Then l = Function(r) a(r) + b(r) Else l = Function(r) a(r) - b(r)
            Loop
        End Function

        Private Function ParseMul() As Func(Of Object, Object)
            Dim l As Func(Of Object, Object) = ParseUnary()
            Do
                Dim op As String = Accept("*", "/", "%", "mod")
                If op Is Nothing Then Return l
                Dim a As Func(Of Object, Object) = l, b As Func(Of Object, Object) = ParseUnary()
                Select Case op
                    Case "*" : l = Function(r) a(r) * b(r)
                    Case "/" : l = Function(r) a(r) / b(r)
                    Case Else : l = Function(r) a(r) Mod b(r)
                End Select
            Loop
        End Function

        Private Function ParseUnary() As Func(Of Object, Object)
            If Accept("!", "not") IsNot Nothing Then
                Dim a As Func(Of Object, Object) = ParseUnary()
                Return Function(r) Not CBool(a(r))
            ElseIf Accept("-") IsNot Nothing Then
                Dim a As Func(Of Object, Object) = ParseUnary()
                Return Function(r) -a(r)
            End If
            Return ParsePostfix()
        End Function

        Private Function ParsePostfix() As Func(Of Object, Object)
            Dim e As Func(Of Object, Object) = ParsePrimary()
            Do While Accept(".") IsNot Nothing
                e = ParseMember(e)
            Loop
            Return e
        End Function

        ''' <summary>A member (property, field) or method call named by the next token, on what target gives.</summary>
        Private Function ParseMember(ByVal target As Func(Of Object, Object)) As Func(Of Object, Object)
            Dim name As String = Peek()
            If name = "" OrElse Not (Char.IsLetter(name(0)) OrElse name(0) = "_"c) Then Fail("member name expected")
            m_Pos += 1
            If Accept("(") Is Nothing Then
                Return Function(r) CallByName(NotNull(target(r), name), name, CallType.Get)
            End If
            Dim args As New List(Of Func(Of Object, Object))
            If Accept(")") Is Nothing Then
                Do
                    args.Add(ParseOr())
                Loop While Accept(",") IsNot Nothing
                Expect(")")
            End If
            Return Function(r)
                       Dim values(args.Count - 1) As Object
                       For i As Integer = 0 To args.Count - 1
                           values(i) = args(i)(r)
                       Next
                       Return CallByName(NotNull(target(r), name), name, CallType.Method, values)
                   End Function
        End Function

        Private Function ParsePrimary() As Func(Of Object, Object)
            Dim t As String = Peek()
            If t = "" Then Fail("expression expected")
            If Accept("(") IsNot Nothing Then
                Dim inner As Func(Of Object, Object) = ParseOr()
                Expect(")")
                Return inner
            ElseIf t(0) = """"c Then
                m_Pos += 1
                Dim s As String = t.Substring(1, t.Length - 2).Replace("\\", ChrW(0)).Replace("\""", """").Replace(ChrW(0), "\")
                Return Function(r) s
            ElseIf Char.IsDigit(t(0)) Then
                m_Pos += 1
                Dim n As Object
                Dim i As Integer, l As Long
                If Integer.TryParse(t, NumberStyles.None, CultureInfo.InvariantCulture, i) Then
                    n = i
                ElseIf Long.TryParse(t, NumberStyles.None, CultureInfo.InvariantCulture, l) Then
                    n = l
                Else
                    n = Double.Parse(t, CultureInfo.InvariantCulture)
                End If
                Return Function(r) n
            ElseIf Accept("this") IsNot Nothing Then
                Return Function(r) r
            ElseIf Accept("true") IsNot Nothing Then
                Return Function(r) True
            ElseIf Accept("false") IsNot Nothing Then
                Return Function(r) False
            ElseIf Accept("null", "nothing") IsNot Nothing Then
                Return Function(r) Nothing
            End If
            If Not (Char.IsLetter(t(0)) OrElse t(0) = "_"c) Then Fail("unexpected '" & t & "'")
            ' A bare name is a member of the root.
            Return ParseMember(Function(r) r)
        End Function

        Private Shared Function NotNull(ByVal o As Object, ByVal member As String) As Object
            If o Is Nothing Then Throw New InvalidOperationException("'" & member & "' used on null in a condition")
            Return o
        End Function

        Private Shared Function Compare(ByVal op As String, ByVal a As Object, ByVal b As Object) As Object
            If a Is Nothing OrElse b Is Nothing Then
                If op = "==" OrElse op = "=" Then Return a Is b
                If op = "!=" OrElse op = "<>" Then Return a IsNot b
                Return False
            End If
            If TypeOf a Is [Enum] AndAlso TypeOf b Is String Then b = [Enum].Parse(a.GetType(), CStr(b), True)
            If TypeOf b Is [Enum] AndAlso TypeOf a Is String Then a = [Enum].Parse(b.GetType(), CStr(a), True)
            If TypeOf a Is IConvertible AndAlso TypeOf b Is IConvertible Then
                ' Numbers, text, booleans and enums: compared as Visual Basic does (late bound).
                Select Case op
                    Case "==", "=" : Return a = b
                    Case "!=", "<>" : Return a <> b
                    Case "<" : Return a < b
                    Case "<=" : Return a <= b
                    Case ">" : Return a > b
                    Case Else : Return a >= b
                End Select
            End If
            Select Case op
                Case "==", "=" : Return a.Equals(b)
                Case "!=", "<>" : Return Not a.Equals(b)
            End Select
            Dim c As Integer = DirectCast(a, IComparable).CompareTo(b)
            Select Case op
                Case "<" : Return c < 0
                Case "<=" : Return c <= 0
                Case ">" : Return c > 0
                Case Else : Return c >= 0
            End Select
        End Function
    End Class

End Namespace
