' Evaluates a chain of up to four arithmetic steps over five Double arguments as a workflow
' activity, then writes the result into four typed output properties. Every input and output is a
' workflow dependency property, reached through the wrapper properties below, so the designer and
' serializer can see it. Execute may point the workflow's active block and train at named ones
' while it reads the arguments. It then puts the originals back and may switch again, by separate
' names, while it writes the outputs. ExecOp performs each step, and Execute calls it four times
' in a fixed order, so the operators have no precedence.
Imports System.Workflow.ComponentModel
Imports System.Workflow.ComponentModel.Compiler
Imports System.Workflow.ComponentModel.Serialization
Imports System.Workflow.ComponentModel.Design
Imports System.CodeDom
Imports System.ComponentModel

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class DoubleExpression_Activity
    Inherits Activity

    ''' <summary>
    ''' Reordering these members changes their underlying integers, so any operation kept as a
    ''' number would map to a different member.
    ''' </summary>
    Public Enum Operations
        Add
        Substract
        Multiply
        Divide
    End Enum

#Region " Dependency properties "

    ''' <summary>
    ''' Each Register call ties a property name, its value type and this owner type together, and
    ''' the name string is the one the public wrapper property below uses.
    ''' </summary>
    Public Shared Argument1Property As DependencyProperty = DependencyProperty.Register("Argument1", GetType(Double), GetType(DoubleExpression_Activity))
    Public Shared Argument2Property As DependencyProperty = DependencyProperty.Register("Argument2", GetType(Double), GetType(DoubleExpression_Activity))
    Public Shared Argument3Property As DependencyProperty = DependencyProperty.Register("Argument3", GetType(Double), GetType(DoubleExpression_Activity))
    Public Shared Argument4Property As DependencyProperty = DependencyProperty.Register("Argument4", GetType(Double), GetType(DoubleExpression_Activity))
    Public Shared Argument5Property As DependencyProperty = DependencyProperty.Register("Argument5", GetType(Double), GetType(DoubleExpression_Activity))
    ''' <summary>
    ''' These names are optional. When one is non-empty, Execute looks up the block or train with
    ''' that name and makes it active only while the five arguments are read.
    ''' </summary>
    Public Shared Argument_ActiveBlockNameProperty As DependencyProperty = DependencyProperty.Register("Argument_ActiveBlockName", GetType(String), GetType(DoubleExpression_Activity))
    Public Shared Argument_ActiveTrainNameProperty As DependencyProperty = DependencyProperty.Register("Argument_ActiveTrainName", GetType(String), GetType(DoubleExpression_Activity))
    ''' <summary>
    ''' Operation1 joins Argument1 and Argument2, Operation2 joins that result with Argument3, and
    ''' so on up to Operation4 with Argument5.
    ''' </summary>
    Public Shared Operation1Property As DependencyProperty = DependencyProperty.Register("Operation1", GetType(Operations), GetType(DoubleExpression_Activity))
    Public Shared Operation2Property As DependencyProperty = DependencyProperty.Register("Operation2", GetType(Operations), GetType(DoubleExpression_Activity))
    Public Shared Operation3Property As DependencyProperty = DependencyProperty.Register("Operation3", GetType(Operations), GetType(DoubleExpression_Activity))
    Public Shared Operation4Property As DependencyProperty = DependencyProperty.Register("Operation4", GetType(Operations), GetType(DoubleExpression_Activity))
    ''' <summary>
    ''' Execute writes the same result into all four outputs, converted to each type, so the
    ''' workflow can use whichever type it needs.
    ''' </summary>
    Public Shared SaveAsIntegerProperty As DependencyProperty = DependencyProperty.Register("SaveAsInteger", GetType(Integer), GetType(DoubleExpression_Activity))
    Public Shared SaveAsStringProperty As DependencyProperty = DependencyProperty.Register("SaveAsString", GetType(String), GetType(DoubleExpression_Activity))
    Public Shared SaveAsDoubleProperty As DependencyProperty = DependencyProperty.Register("SaveAsDouble", GetType(Double), GetType(DoubleExpression_Activity))
    Public Shared SaveAsBooleanProperty As DependencyProperty = DependencyProperty.Register("SaveAsBoolean", GetType(Boolean), GetType(DoubleExpression_Activity))
    ''' <summary>
    ''' These optional names select the active block or train only while the outputs are being
    ''' written.
    ''' </summary>
    Public Shared SaveAs_ActiveBlockNameProperty As DependencyProperty = DependencyProperty.Register("SaveAs_ActiveBlockName", GetType(String), GetType(DoubleExpression_Activity))
    Public Shared SaveAs_ActiveTrainNameProperty As DependencyProperty = DependencyProperty.Register("SaveAs_ActiveTrainName", GetType(String), GetType(DoubleExpression_Activity))


    <PROPCategory("Expressions_GROUP_Expression"), PROPName("Expressions_Argument1_Name"), _
    PROPDescription("Expressions_Argument1_Desc"), Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property Argument1() As Double
        Get
            ' GetValue returns Object, and CDbl unboxes it to Double.
            Return CDbl(Me.GetValue(Argument1Property))
        End Get
        Set(ByVal value As Double)
            Me.SetValue(Argument1Property, value)
        End Set
    End Property
    <PROPCategory("Expressions_GROUP_Expression"), PROPName("Expressions_Argument2_Name"), _
    PROPDescription("Expressions_Argument2_Desc"), Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property Argument2() As Double
        Get
            Return CDbl(Me.GetValue(Argument2Property))
        End Get
        Set(ByVal value As Double)
            Me.SetValue(Argument2Property, value)
        End Set
    End Property
    <PROPCategory("Expressions_GROUP_Expression"), PROPName("Expressions_Argument3_Name"), _
    PROPDescription("Expressions_Argument3_Desc"), Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property Argument3() As Double
        Get
            Return CDbl(Me.GetValue(Argument3Property))
        End Get
        Set(ByVal value As Double)
            Me.SetValue(Argument3Property, value)
        End Set
    End Property
    <PROPCategory("Expressions_GROUP_Expression"), PROPName("Expressions_Argument4_Name"), _
    PROPDescription("Expressions_Argument4_Desc"), Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property Argument4() As Double
        Get
            Return CDbl(Me.GetValue(Argument4Property))
        End Get
        Set(ByVal value As Double)
            Me.SetValue(Argument4Property, value)
        End Set
    End Property
    <PROPCategory("Expressions_GROUP_Expression"), PROPName("Expressions_Argument5_Name"), _
    PROPDescription("Expressions_Argument5_Desc"), Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property Argument5() As Double
        Get
            Return CDbl(Me.GetValue(Argument5Property))
        End Get
        Set(ByVal value As Double)
            Me.SetValue(Argument5Property, value)
        End Set
    End Property
    ''' <summary>
    ''' The PROP attributes carry key strings for category, name and description, and the groups
    ''' keep the expression inputs apart from the block and train overrides and from the outputs.
    ''' </summary>
    <PROPCategory("Expressions_GROUP_ArgumentOverrides"), PROPName("Expressions_Argument_ActiveBlock_Name"), _
    PROPDescription("Expressions_Argument_ActiveBlock_Desc"), Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property Argument_ActiveBlockName() As String
        Get
            Return CStr(Me.GetValue(Argument_ActiveBlockNameProperty))
        End Get
        Set(ByVal value As String)
            Me.SetValue(Argument_ActiveBlockNameProperty, value)
        End Set
    End Property
    <PROPCategory("Expressions_GROUP_ArgumentOverrides"), PROPName("Expressions_Argument_ActiveTrain_Name"), _
    PROPDescription("Expressions_Argument_ActiveTrain_Desc"), Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property Argument_ActiveTrainName() As String
        Get
            Return CStr(Me.GetValue(Argument_ActiveTrainNameProperty))
        End Get
        Set(ByVal value As String)
            Me.SetValue(Argument_ActiveTrainNameProperty, value)
        End Set
    End Property
    <PROPCategory("Expressions_GROUP_Expression"), PROPName("Expressions_Operation1_Name"), _
    PROPDescription("Expressions_Operation1_Desc"), Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property Operation1() As Operations
        Get
            ' There is no explicit cast here: the Object from GetValue is converted to Operations
            ' implicitly, which depends on Option Strict being off.
            Return Me.GetValue(Operation1Property)
        End Get
        Set(ByVal value As Operations)
            Me.SetValue(Operation1Property, value)
        End Set
    End Property
    <PROPCategory("Expressions_GROUP_Expression"), PROPName("Expressions_Operation2_Name"), _
    PROPDescription("Expressions_Operation2_Desc"), Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property Operation2() As Operations
        Get
            Return Me.GetValue(Operation2Property)
        End Get
        Set(ByVal value As Operations)
            Me.SetValue(Operation2Property, value)
        End Set
    End Property
    <PROPCategory("Expressions_GROUP_Expression"), PROPName("Expressions_Operation3_Name"), _
    PROPDescription("Expressions_Operation3_Desc"), Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property Operation3() As Operations
        Get
            Return Me.GetValue(Operation3Property)
        End Get
        Set(ByVal value As Operations)
            Me.SetValue(Operation3Property, value)
        End Set
    End Property
    <PROPCategory("Expressions_GROUP_Expression"), PROPName("Expressions_Operation4_Name"), _
    PROPDescription("Expressions_Operation4_Desc"), Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property Operation4() As Operations
        Get
            Return Me.GetValue(Operation4Property)
        End Get
        Set(ByVal value As Operations)
            Me.SetValue(Operation4Property, value)
        End Set
    End Property
    <PROPCategory("Expressions_GROUP_SaveTo"), PROPName("Expressions_SaveAsInteger_Name"), _
    PROPDescription("Expressions_SaveAsInteger_Desc"), Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property SaveAsInteger() As Integer
        Get
            Return CInt(Me.GetValue(SaveAsIntegerProperty))
        End Get
        Set(ByVal value As Integer)
            Me.SetValue(SaveAsIntegerProperty, value)
        End Set
    End Property

    <PROPCategory("Expressions_GROUP_SaveTo"), PROPName("Expressions_SaveAsString_Name"), _
    PROPDescription("Expressions_SaveAsString_Desc"), Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property SaveAsString() As String
        Get
            Return CStr(Me.GetValue(SaveAsStringProperty))
        End Get
        Set(ByVal value As String)
            Me.SetValue(SaveAsStringProperty, value)
        End Set
    End Property
    <PROPCategory("Expressions_GROUP_SaveTo"), PROPName("Expressions_SaveAsDouble_Name"), _
    PROPDescription("Expressions_SaveAsDouble_Desc"), Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property SaveAsDouble() As Double
        Get
            Return CDbl(Me.GetValue(SaveAsDoubleProperty))
        End Get
        Set(ByVal value As Double)
            Me.SetValue(SaveAsDoubleProperty, value)
        End Set
    End Property

    <PROPCategory("Expressions_GROUP_SaveTo"), PROPName("Expressions_SaveAsBoolean_Name"), _
    PROPDescription("Expressions_SaveAsBoolean_Desc"), Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property SaveAsBoolean() As Boolean
        Get
            Return CBool(Me.GetValue(SaveAsBooleanProperty))
        End Get
        Set(ByVal value As Boolean)
            Me.SetValue(SaveAsBooleanProperty, value)
        End Set
    End Property
    <PROPCategory("Expressions_GROUP_SaveAsOverrides"), PROPName("Expressions_SaveAs_ActiveBlock_Name"), _
    PROPDescription("Expressions_SaveAs_ActiveBlock_Desc"), Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property SaveAs_ActiveBlockName() As String
        Get
            Return CStr(Me.GetValue(SaveAs_ActiveBlockNameProperty))
        End Get
        Set(ByVal value As String)
            Me.SetValue(SaveAs_ActiveBlockNameProperty, value)
        End Set
    End Property
    <PROPCategory("Expressions_GROUP_SaveAsOverrides"), PROPName("Expressions_SaveAs_ActiveTrain_Name"), _
    PROPDescription("Expressions_SaveAs_ActiveTrain_Desc"), Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property SaveAs_ActiveTrainName() As String
        Get
            Return CStr(Me.GetValue(SaveAs_ActiveTrainNameProperty))
        End Get
        Set(ByVal value As String)
            Me.SetValue(SaveAs_ActiveTrainNameProperty, value)
        End Set
    End Property
#End Region

    ''' <summary>
    ''' InitializeComponent gives the activity its default Name.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        Me.InitializeComponent()
    End Sub

    ''' <summary>
    ''' The only return value is Closed, so the activity finishes in a single call. An exception
    ''' from a lookup, a conversion or a setter propagates instead.
    ''' </summary>
    Protected Overrides Function Execute(ByVal executionContext As ActivityExecutionContext) As ActivityExecutionStatus
        ' The current block and train are saved so that both can be put back after each temporary
        ' override.
        Dim WfBase As WorkflowBase = WFEngine.GetWorkflowBase(Me)
        Dim oldb As WelraTix.Block = WfBase.ActiveBlock
        Dim oldt As WelraTix.Train = WfBase.ActiveTrain

        ' A Nothing or empty name leaves the current block or train in place.
        If Not String.IsNullOrEmpty(Argument_ActiveBlockName) Then
            WfBase.ActiveBlock = WfBase.Engine.BlockByName(Argument_ActiveBlockName)
        End If
        If Not String.IsNullOrEmpty(Argument_ActiveTrainName) Then
            WfBase.ActiveTrain = WfBase.Engine.TrainByName(Argument_ActiveTrainName)
        End If
        ' Evaluation runs strictly left to right with no precedence. With Argument1=2,
        ' Operation1=Add, Argument2=3, Operation2=Multiply, Argument3=4 and Add with 0 for the
        ' last two steps, the result is (2+3)*4=20, not 2+3*4=14.
        Dim value As Double = Argument1
        value = ExecOp(Operation1, value, Argument2)
        value = ExecOp(Operation2, value, Argument3)
        value = ExecOp(Operation3, value, Argument4)
        ' The argument getters all run before this point, so the argument overrides cover exactly
        ' their reads.
        value = ExecOp(Operation4, value, Argument5)
        ' The originals are restored first so that the SaveAs overrides start from the workflow's
        ' own block and train, not from the argument overrides.
        WfBase.ActiveBlock = oldb
        WfBase.ActiveTrain = oldt
        ' The Finally block restores the originals even when a lookup, a conversion or an output
        ' setter throws, so a failure here does not leave the workflow on an override.
        Try
        If Not String.IsNullOrEmpty(SaveAs_ActiveBlockName) Then
            WfBase.ActiveBlock = WfBase.Engine.BlockByName(SaveAs_ActiveBlockName)
        End If
        If Not String.IsNullOrEmpty(SaveAs_ActiveTrainName) Then
            WfBase.ActiveTrain = WfBase.Engine.TrainByName(SaveAs_ActiveTrainName)
        End If
        ' Any non-zero result counts as True, including NaN from 0/0 and the infinities from
        ' dividing by zero.
        SaveAsBoolean = (value <> 0)
        SaveAsDouble = value
        ' The implicit Double-to-Integer conversion rounds to the nearest value with ties to even,
        ' so 2.5 gives 2 and 3.5 gives 4. It throws OverflowException for NaN, infinity or values
        ' outside the Integer range.
        SaveAsInteger = value
        ' ToString with no arguments formats with the current culture, so the decimal separator
        ' depends on the machine's settings.
        SaveAsString = value.ToString
        Finally
        WfBase.ActiveBlock = oldb
        WfBase.ActiveTrain = oldt
        End Try
        Return ActivityExecutionStatus.Closed
    End Function

    ''' <summary>
    ''' This Double arithmetic never throws: dividing by zero gives positive or negative infinity,
    ''' or NaN for 0/0, and that value flows into the next step. An Operations value outside the
    ''' four members matches no Case, so the function returns 0, the Double default.
    ''' </summary>
    Private Function ExecOp(ByVal op As Operations, ByVal value1 As Double, ByVal value2 As Double) As Double
        Select Case op
            Case Operations.Add
                Return value1 + value2
            Case Operations.Divide
                Return value1 / value2
            Case Operations.Multiply
                Return value1 * value2
            Case Operations.Substract
                Return value1 - value2
        End Select
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub InitializeComponent()
        Me.Name = "DoubleExpression_Activity"
    End Sub
End Class
