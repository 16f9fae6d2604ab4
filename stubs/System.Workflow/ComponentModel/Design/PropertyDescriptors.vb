' Stand-in for the property-grid side of WF3's designer (its bind and condition editors): the
' activity designer gives the grid these descriptors in place of the plain ones of an activity's
' dependency properties (IDesignerFilter.PreFilterProperties), so that
' - a bindable property takes, beside its own values, a bind typed as a member path: "Globals.X",
'   "ActiveTrain.Name" (members of the workflow's root) or "ForLoop_Activity1.CurrentValue" (a
'   property of another activity), and shows a bind the same way. The path's members are checked
'   against the root's class, the code the type provider holds (the code-beside that declares
'   Globals, the Globals class) and loaded types; text whose first member is no member of the root
'   is a plain value for the property's own converter;
' - a condition property (ActivityCondition) takes the condition's expression as text (see
'   Activities/Rules/Rules.vb for its form). It is kept as a RuleExpressionCondition in the root's
'   RuleDefinitions (RuleDefinitionsProperty), referenced by a RuleConditionReference; empty text
'   removes the condition.
Imports System.CodeDom
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Globalization
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Workflow.Activities.Rules
Imports System.Workflow.ComponentModel.Compiler
Imports System.Workflow.ComponentModel.Serialization

Namespace System.Workflow.ComponentModel.Design

    Friend NotInheritable Class ActivityPropertyDescriptor
        Inherits PropertyDescriptor

        Private ReadOnly m_Inner As PropertyDescriptor
        Private ReadOnly m_Property As DependencyProperty

        ''' <summary>Replaces the descriptors of the activity's own dependency properties (not Name, Enabled, Description).</summary>
        Friend Shared Sub Wrap(ByVal activity As Activity, ByVal properties As IDictionary)
            For Each key As Object In New ArrayList(properties.Keys)
                Dim pd As PropertyDescriptor = TryCast(properties(key), PropertyDescriptor)
                If pd Is Nothing OrElse pd.IsReadOnly Then Continue For
                Dim dp As DependencyProperty = DependencyProperty.FromName(pd.Name, activity.GetType())
                If dp Is Nothing OrElse dp.OwnerType Is GetType(Activity) OrElse dp.PropertyType Is GetType(ActivityBind) Then Continue For
                properties(key) = New ActivityPropertyDescriptor(pd, dp)
            Next
        End Sub

        Private Sub New(ByVal inner As PropertyDescriptor, ByVal dp As DependencyProperty)
            MyBase.New(inner)
            m_Inner = inner
            m_Property = dp
        End Sub

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return m_Inner.ComponentType
            End Get
        End Property

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return m_Inner.PropertyType
            End Get
        End Property

        Public Overrides ReadOnly Property Converter() As TypeConverter
            Get
                If GetType(ActivityCondition).IsAssignableFrom(m_Property.PropertyType) Then Return New ConditionConverter
                Return New BindConverter(m_Inner.Converter)
            End Get
        End Property

        ''' <summary>The bind if one is set, else the value.</summary>
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Dim bind As ActivityBind = DirectCast(component, DependencyObject).GetBinding(m_Property)
            If bind IsNot Nothing Then Return bind
            Return m_Inner.GetValue(component)
        End Function

        ''' <summary>A bind is set as the property's bind, any other value through the property (which replaces a bind).</summary>
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            Dim bind As ActivityBind = TryCast(value, ActivityBind)
            ' A grid may hand the text typed for a text property over unconverted: it may be a bind too.
            Dim text As String = TryCast(value, String)
            If text IsNot Nothing AndAlso TypeOf component Is Activity AndAlso m_Property.PropertyType.IsAssignableFrom(GetType(String)) Then bind = BindConverter.ParseBind(DirectCast(component, Activity), text.Trim())
            If bind Is Nothing Then
                m_Inner.SetValue(component, value)
                Return
            End If
            Dim site As ISite = DirectCast(component, IComponent).Site
            Dim changes As IComponentChangeService = If(site Is Nothing, Nothing, DirectCast(site.GetService(GetType(IComponentChangeService)), IComponentChangeService))
            Dim old As Object = GetValue(component)
            If changes IsNot Nothing Then changes.OnComponentChanging(component, Me)
            DirectCast(component, DependencyObject).SetBinding(m_Property, bind)
            If changes IsNot Nothing Then changes.OnComponentChanged(component, Me, old, bind)
            OnValueChanged(component, EventArgs.Empty)
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return m_Inner.CanResetValue(component)
        End Function

        Public Overrides Sub ResetValue(ByVal component As Object)
            m_Inner.ResetValue(component)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return m_Inner.ShouldSerializeValue(component)
        End Function

        ''' <summary>The activity the grid shows (the first one when several are selected).</summary>
        Friend Shared Function ActivityOf(ByVal context As ITypeDescriptorContext) As Activity
            If context Is Nothing Then Return Nothing
            Dim o As Object = context.Instance
            Dim many As Object() = TryCast(o, Object())
            If many IsNot Nothing AndAlso many.Length > 0 Then o = many(0)
            Return TryCast(o, Activity)
        End Function
    End Class

    ''' <summary>The property's own converter, which also reads and writes a bind as a member path.</summary>
    Friend NotInheritable Class BindConverter
        Inherits TypeConverter

        Private Shared ReadOnly PathPattern As New Regex("^[A-Za-z_]\w*(\.[A-Za-z_]\w*)*$")
        Private ReadOnly m_Inner As TypeConverter

        Friend Sub New(ByVal inner As TypeConverter)
            m_Inner = inner
        End Sub

        Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
            Return sourceType Is GetType(String) OrElse m_Inner.CanConvertFrom(context, sourceType)
        End Function

        Public Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As Type) As Boolean
            Return destinationType Is GetType(String) OrElse m_Inner.CanConvertTo(context, destinationType)
        End Function

        Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object) As Object
            Dim text As String = TryCast(value, String)
            Dim activity As Activity = ActivityPropertyDescriptor.ActivityOf(context)
            If text IsNot Nothing AndAlso activity IsNot Nothing Then
                Dim bind As ActivityBind = ParseBind(activity, text.Trim())
                If bind IsNot Nothing Then Return bind
            End If
            Return m_Inner.ConvertFrom(context, culture, value)
        End Function

        Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
            Dim bind As ActivityBind = TryCast(value, ActivityBind)
            If bind Is Nothing Then Return m_Inner.ConvertTo(context, culture, value, destinationType)
            Dim activity As Activity = ActivityPropertyDescriptor.ActivityOf(context)
            If activity IsNot Nothing AndAlso activity.RootActivity.Name = bind.Name Then Return bind.Path
            Return bind.Name & "." & bind.Path
        End Function

        ' Lists (enums, booleans) stay open to typing, so a bind can be typed there too.
        Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return m_Inner.GetStandardValuesSupported(context)
        End Function

        Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As StandardValuesCollection
            Return m_Inner.GetStandardValues(context)
        End Function

        Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
            Return False
        End Function

        ''' <summary>The bind text stands for: "Activity.Member..." (another activity) or "Member..." (of the root); Nothing if it is no path.</summary>
        Friend Shared Function ParseBind(ByVal activity As Activity, ByVal text As String) As ActivityBind
            If Not PathPattern.IsMatch(text) Then Return Nothing
            Dim root As Activity = activity.RootActivity
            Dim members() As String = text.Split("."c)
            Dim types As TypeProvider = If(activity.Site Is Nothing, Nothing, TryCast(activity.Site.GetService(GetType(ITypeProvider)), TypeProvider))

            Dim target As Activity = root.GetActivityByName(members(0))
            If target IsNot Nothing AndAlso target IsNot root AndAlso members.Length > 1 Then
                CheckPath(types, target.GetType().FullName, members, 1)
                Return New ActivityBind(target.Name, String.Join(".", members, 1, members.Length - 1))
            End If

            ' The root's members: its class's, and those its code-beside (the x:Class) declares.
            Dim memberType As String = MemberTypeName(types, root.GetType().FullName, members(0))
            Dim xClass As String = CStr(root.GetValue(WorkflowMarkupSerializer.XClassProperty))
            If String.IsNullOrEmpty(memberType) AndAlso Not String.IsNullOrEmpty(xClass) Then
                memberType = MemberTypeName(types, xClass, members(0))
                ' The code-beside is unknown to the designer: a dotted path is taken as a bind unchecked.
                If memberType = "" AndAlso members.Length > 1 Then Return New ActivityBind(root.Name, text)
            End If
            If String.IsNullOrEmpty(memberType) Then Return Nothing
            CheckPath(types, memberType, members, 1)
            Return New ActivityBind(root.Name, text)
        End Function

        ''' <summary>Checks members(start...) one after another, from typeName on, as far as the types are known.</summary>
        Private Shared Sub CheckPath(ByVal types As TypeProvider, ByVal typeName As String, ByVal members() As String, ByVal start As Integer)
            For i As Integer = start To members.Length - 1
                Dim t As String = MemberTypeName(types, typeName, members(i))
                If t Is Nothing Then Throw New ArgumentException(typeName & " has no member " & members(i))
                If t = "" Then Return
                typeName = t
            Next
        End Sub

        ''' <summary>
        ''' The type name of a public property or field of typeName, from the loaded type or from its
        ''' declarations in the type provider's code (and their base types); "" when typeName is not
        ''' known, Nothing when it is known and has no such member.
        ''' </summary>
        Private Shared Function MemberTypeName(ByVal types As TypeProvider, ByVal typeName As String, ByVal member As String) As String
            Dim known As Boolean = False
            Dim t As Type = TypeProvider.LoadedType(typeName)
            If t IsNot Nothing Then
                known = True
                For Each m As MemberInfo In t.GetMember(member, MemberTypes.Property Or MemberTypes.Field, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.IgnoreCase Or BindingFlags.FlattenHierarchy)
                    If TypeOf m Is PropertyInfo Then Return DirectCast(m, PropertyInfo).PropertyType.FullName
                    Return DirectCast(m, FieldInfo).FieldType.FullName
                Next
            End If
            If types IsNot Nothing Then
                For Each declaration As CodeTypeDeclaration In types.DeclaredTypes(typeName)
                    known = True
                    For Each m As CodeTypeMember In declaration.Members
                        If Not String.Equals(m.Name, member, StringComparison.OrdinalIgnoreCase) Then Continue For
                        If TypeOf m Is CodeMemberProperty Then Return DirectCast(m, CodeMemberProperty).Type.BaseType
                        If TypeOf m Is CodeMemberField Then Return DirectCast(m, CodeMemberField).Type.BaseType
                    Next
                    For Each b As CodeTypeReference In declaration.BaseTypes
                        Dim found As String = MemberTypeName(types, b.BaseType, member)
                        If Not String.IsNullOrEmpty(found) Then Return found
                    Next
                Next
            End If
            Return If(known, Nothing, "")
        End Function
    End Class

    ''' <summary>A condition as the text of its expression, kept in the root's rules.</summary>
    Friend NotInheritable Class ConditionConverter
        Inherits TypeConverter

        Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
            Return sourceType Is GetType(String)
        End Function

        Public Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As Type) As Boolean
            Return destinationType Is GetType(String)
        End Function

        Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
            If destinationType IsNot GetType(String) Then Return MyBase.ConvertTo(context, culture, value, destinationType)
            Dim reference As RuleConditionReference = TryCast(value, RuleConditionReference)
            If reference Is Nothing Then Return ""
            Dim rules As RuleDefinitions = RulesOf(ActivityPropertyDescriptor.ActivityOf(context), False)
            If rules IsNot Nothing AndAlso rules.Conditions.Contains(reference.ConditionName) Then Return rules.Conditions(reference.ConditionName).Expression
            Return reference.ConditionName
        End Function

        ''' <summary>Checks the expression and stores it under the property's condition name, or under a new one.</summary>
        Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object) As Object
            Dim text As String = CStr(value).Trim()
            If text = "" Then Return Nothing
            Dim activity As Activity = ActivityPropertyDescriptor.ActivityOf(context)
            If activity Is Nothing Then Throw New NotSupportedException("A condition is typed in for an activity of a workflow")
            Dim rules As RuleDefinitions = RulesOf(activity, True)
            Dim current As RuleConditionReference = If(context.PropertyDescriptor Is Nothing, Nothing, TryCast(context.PropertyDescriptor.GetValue(activity), RuleConditionReference))
            Dim name As String
            If current IsNot Nothing AndAlso rules.Conditions.Contains(current.ConditionName) Then
                name = current.ConditionName
            Else
                Dim n As Integer = 1
                Do While rules.Conditions.Contains("Condition" & n)
                    n += 1
                Loop
                name = "Condition" & n
            End If
            Call New ExpressionParser(name, text).Parse()
            If rules.Conditions.Contains(name) Then rules.Conditions(name).Expression = text Else rules.Conditions.Add(New RuleExpressionCondition(name, text))
            ' A new reference, so that setting it counts as a change even when the name stays.
            Return New RuleConditionReference With {.ConditionName = name}
        End Function

        Private Shared Function RulesOf(ByVal activity As Activity, ByVal create As Boolean) As RuleDefinitions
            If activity Is Nothing Then Return Nothing
            Dim root As Activity = activity.RootActivity
            Dim rules As RuleDefinitions = TryCast(root.GetValue(RuleDefinitions.RuleDefinitionsProperty), RuleDefinitions)
            If rules Is Nothing AndAlso create Then
                rules = New RuleDefinitions
                root.SetValue(RuleDefinitions.RuleDefinitionsProperty, rules)
            End If
            Return rules
        End Function
    End Class

End Namespace
