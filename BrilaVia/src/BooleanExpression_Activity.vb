' Evaluates a chain of five Boolean arguments joined by four operators as a workflow activity, and
' publishes the result in Boolean, Integer, Double and String form. Every input and output is a
' workflow dependency property, so designers and bindings can set and read them. Execute may
' temporarily switch the workflow's active block and train by name, first while the arguments are
' read and then while the results are written. It restores the saved originals after each phase.
' ExecOp applies one operator, and Execute folds it strictly left to right with no precedence.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Workflow.ComponentModel.Compiler
Imports System.Workflow.ComponentModel.Serialization
Imports System.Workflow.ComponentModel
Imports System.Workflow.ComponentModel.Design
Imports System.Workflow.Runtime

Partial Public Class BooleanExpression_Activity
    Inherits System.Workflow.ComponentModel.Activity


    ''' <summary>
    ''' Backing stores for the five operands; the registered name strings must match the CLR
    ''' property names below so that workflow binding and serialization find the same value.
    ''' </summary>
    Public Shared Argument1Property As DependencyProperty = DependencyProperty.Register("Argument1", GetType(System.Boolean), GetType(BooleanExpression_Activity))
    Public Shared Argument2Property As DependencyProperty = DependencyProperty.Register("Argument2", GetType(System.Boolean), GetType(BooleanExpression_Activity))
    Public Shared Argument3Property As DependencyProperty = DependencyProperty.Register("Argument3", GetType(System.Boolean), GetType(BooleanExpression_Activity))
    Public Shared Argument4Property As DependencyProperty = DependencyProperty.Register("Argument4", GetType(System.Boolean), GetType(BooleanExpression_Activity))
    Public Shared Argument5Property As DependencyProperty = DependencyProperty.Register("Argument5", GetType(System.Boolean), GetType(BooleanExpression_Activity))

    ''' <summary>
    ''' Names used only by Execute to replace the workflow's active block and train while the
    ''' operands are read; an empty or Nothing name leaves the current one in place.
    ''' </summary>
    Public Shared Argument_ActiveBlockNameProperty As DependencyProperty = DependencyProperty.Register("Argument_ActiveBlockName", GetType(System.String), GetType(BooleanExpression_Activity))
    Public Shared Argument_ActiveTrainNameProperty As DependencyProperty = DependencyProperty.Register("Argument_ActiveTrainName", GetType(System.String), GetType(BooleanExpression_Activity))

    ''' <summary>
    ''' Operation n joins the running result with Argument n+1, so Operation1 pairs Argument1 with
    ''' Argument2 and Operation4 brings in Argument5.
    ''' </summary>
    Public Shared Operation1Property As DependencyProperty = DependencyProperty.Register("Operation1", GetType(Operations), GetType(BooleanExpression_Activity))
    Public Shared Operation2Property As DependencyProperty = DependencyProperty.Register("Operation2", GetType(Operations), GetType(BooleanExpression_Activity))
    Public Shared Operation3Property As DependencyProperty = DependencyProperty.Register("Operation3", GetType(Operations), GetType(BooleanExpression_Activity))
    Public Shared Operation4Property As DependencyProperty = DependencyProperty.Register("Operation4", GetType(Operations), GetType(BooleanExpression_Activity))

    ''' <summary>
    ''' Four output stores, each overwritten on every Execute with the same result in a different
    ''' type.
    ''' </summary>
    Public Shared SaveAsIntegerProperty As DependencyProperty = DependencyProperty.Register("SaveAsInteger", GetType(System.Int32), GetType(BooleanExpression_Activity))
    Public Shared SaveAsStringProperty As DependencyProperty = DependencyProperty.Register("SaveAsString", GetType(System.String), GetType(BooleanExpression_Activity))
    Public Shared SaveAsDoubleProperty As DependencyProperty = DependencyProperty.Register("SaveAsDouble", GetType(System.Double), GetType(BooleanExpression_Activity))
    Public Shared SaveAsBooleanProperty As DependencyProperty = DependencyProperty.Register("SaveAsBoolean", GetType(System.Boolean), GetType(BooleanExpression_Activity))

    ''' <summary>
    ''' Names used only by Execute to replace the active block and train while the outputs are
    ''' written, independent of the Argument_ overrides.
    ''' </summary>
    Public Shared SaveAs_ActiveBlockNameProperty As DependencyProperty = DependencyProperty.Register("SaveAs_ActiveBlockName", GetType(System.String), GetType(BooleanExpression_Activity))
    Public Shared SaveAs_ActiveTrainNameProperty As DependencyProperty = DependencyProperty.Register("SaveAs_ActiveTrainName", GetType(System.String), GetType(BooleanExpression_Activity))


    ''' <summary>
    ''' Browsable(True) shows the property in the property grid, and
    ''' DesignerSerializationVisibility.Visible makes the designer serialize its value; every
    ''' property in this class carries the same pair.
    ''' </summary>
    <PROPCategory("Expressions_GROUP_Expression")> _
    <PROPDescription("Expressions_Argument1_Desc")> _
    <PROPName("Expressions_Argument1_Name")> _
   <System.ComponentModel.Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)> _
   Public Property Argument1() As System.Boolean
        Get
            ' Reads through the dependency property rather than a field, so a value supplied by a
            ' workflow binding is what Execute sees.
            Return CType(Me.GetValue(Argument1Property), System.Boolean)
        End Get
        Set(ByVal value As System.Boolean)
            Me.SetValue(Argument1Property, value)
        End Set
    End Property

    <PROPCategory("Expressions_GROUP_Expression")> _
    <PROPDescription("Expressions_Argument2_Desc")> _
    <PROPName("Expressions_Argument2_Name")> _
   <System.ComponentModel.Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)> _
    Public Property Argument2() As System.Boolean
        Get
            Return CType(Me.GetValue(Argument2Property), System.Boolean)
        End Get
        Set(ByVal value As System.Boolean)
            Me.SetValue(Argument2Property, value)
        End Set
    End Property

    <PROPCategory("Expressions_GROUP_Expression")> _
    <PROPDescription("Expressions_Argument3_Desc")> _
    <PROPName("Expressions_Argument3_Name")> _
   <System.ComponentModel.Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)> _
    Public Property Argument3() As System.Boolean
        Get
            Return CType(Me.GetValue(Argument3Property), System.Boolean)
        End Get
        Set(ByVal value As System.Boolean)
            Me.SetValue(Argument3Property, value)
        End Set
    End Property

    <PROPCategory("Expressions_GROUP_Expression")> _
    <PROPDescription("Expressions_Argument4_Desc")> _
    <PROPName("Expressions_Argument4_Name")> _
   <System.ComponentModel.Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)> _
    Public Property Argument4() As System.Boolean
        Get
            Return CType(Me.GetValue(Argument4Property), System.Boolean)
        End Get
        Set(ByVal value As System.Boolean)
            Me.SetValue(Argument4Property, value)
        End Set
    End Property

    <PROPCategory("Expressions_GROUP_Expression")> _
    <PROPDescription("Expressions_Argument5_Desc")> _
    <PROPName("Expressions_Argument5_Name")> _
   <System.ComponentModel.Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)> _
    Public Property Argument5() As System.Boolean
        Get
            Return CType(Me.GetValue(Argument5Property), System.Boolean)
        End Get
        Set(ByVal value As System.Boolean)
            Me.SetValue(Argument5Property, value)
        End Set
    End Property


    ''' <summary>
    ''' Read at the start of Execute; a non-empty value is looked up with the engine's BlockByName
    ''' and becomes the active block only for the duration of operand evaluation.
    ''' </summary>
    <PROPCategory("Expressions_GROUP_ArgumentOverrides")> _
    <PROPDescription("Expressions_Argument_ActiveBlock_Desc")> _
    <PROPName("Expressions_Argument_ActiveBlock_Name")> _
   <System.ComponentModel.Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)> _
    Public Property Argument_ActiveBlockName() As System.String
        Get
            Return CType(Me.GetValue(Argument_ActiveBlockNameProperty), System.String)
        End Get
        Set(ByVal value As System.String)
            Me.SetValue(Argument_ActiveBlockNameProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Same as Argument_ActiveBlockName but for the active train, looked up with TrainByName.
    ''' </summary>
    <PROPCategory("Expressions_GROUP_ArgumentOverrides")> _
    <PROPDescription("Expressions_Argument_ActiveTrain_Desc")> _
    <PROPName("Expressions_Argument_ActiveTrain_Name")> _
   <System.ComponentModel.Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)> _
    Public Property Argument_ActiveTrainName() As System.String
        Get
            Return CType(Me.GetValue(Argument_ActiveTrainNameProperty), System.String)
        End Get
        Set(ByVal value As System.String)
            Me.SetValue(Argument_ActiveTrainNameProperty, value)
        End Set
    End Property


    ''' <summary>
    ''' Each of the four operations is always applied, so a step can only be made neutral through
    ''' its values: And with True, or Or or Xor with False, leaves the running result unchanged.
    ''' </summary>
    <PROPCategory("Expressions_GROUP_Expression")> _
    <PROPDescription("Expressions_Operation1_Desc")> _
    <PROPName("Expressions_Operation1_Name")> _
   <System.ComponentModel.Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)> _
    Public Property Operation1() As Operations
        Get
            Return CType(Me.GetValue(Operation1Property), Operations)
        End Get
        Set(ByVal value As Operations)
            Me.SetValue(Operation1Property, value)
        End Set
    End Property

    <PROPCategory("Expressions_GROUP_Expression")> _
    <PROPDescription("Expressions_Operation2_Desc")> _
    <PROPName("Expressions_Operation2_Name")> _
   <System.ComponentModel.Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)> _
    Public Property Operation2() As Operations
        Get
            Return CType(Me.GetValue(Operation2Property), Operations)
        End Get
        Set(ByVal value As Operations)
            Me.SetValue(Operation2Property, value)
        End Set
    End Property

    <PROPCategory("Expressions_GROUP_Expression")> _
    <PROPDescription("Expressions_Operation3_Desc")> _
    <PROPName("Expressions_Operation3_Name")> _
   <System.ComponentModel.Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)> _
    Public Property Operation3() As Operations
        Get
            Return CType(Me.GetValue(Operation3Property), Operations)
        End Get
        Set(ByVal value As Operations)
            Me.SetValue(Operation3Property, value)
        End Set
    End Property

    <PROPCategory("Expressions_GROUP_Expression")> _
    <PROPDescription("Expressions_Operation4_Desc")> _
    <PROPName("Expressions_Operation4_Name")> _
   <System.ComponentModel.Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)> _
    Public Property Operation4() As Operations
        Get
            Return CType(Me.GetValue(Operation4Property), Operations)
        End Get
        Set(ByVal value As Operations)
            Me.SetValue(Operation4Property, value)
        End Set
    End Property

    ''' <summary>
    ''' Written as 1 for True and 0 for False by Execute, never as VB's CInt(True) value of -1.
    ''' </summary>
    <PROPCategory("Expressions_GROUP_SaveTo")> _
    <PROPDescription("Expressions_SaveAsInteger_Desc")> _
    <PROPName("Expressions_SaveAsInteger_Name")> _
   <System.ComponentModel.Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)> _
    Public Property SaveAsInteger() As Integer
        Get
            Return CType(Me.GetValue(SaveAsIntegerProperty), Integer)
        End Get
        Set(ByVal value As Integer)
            Me.SetValue(SaveAsIntegerProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Receives Boolean.ToString of the result, which is "True" or "False".
    ''' </summary>
    <PROPCategory("Expressions_GROUP_SaveTo")> _
    <PROPDescription("Expressions_SaveAsString_Desc")> _
    <PROPName("Expressions_SaveAsString_Name")> _
   <System.ComponentModel.Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)> _
    Public Property SaveAsString() As String
        Get
            Return CType(Me.GetValue(SaveAsStringProperty), String)
        End Get
        Set(ByVal value As String)
            Me.SetValue(SaveAsStringProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Holds 1.0 or 0.0, matching SaveAsInteger.
    ''' </summary>
    <PROPCategory("Expressions_GROUP_SaveTo")> _
    <PROPDescription("Expressions_SaveAsDouble_Desc")> _
    <PROPName("Expressions_SaveAsDouble_Name")> _
   <System.ComponentModel.Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)> _
    Public Property SaveAsDouble() As Double
        Get
            Return CType(Me.GetValue(SaveAsDoubleProperty), Double)
        End Get
        Set(ByVal value As Double)
            Me.SetValue(SaveAsDoubleProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Receives the raw result of the five-operand chain.
    ''' </summary>
    <PROPCategory("Expressions_GROUP_SaveTo")> _
    <PROPDescription("Expressions_SaveAsBoolean_Desc")> _
    <PROPName("Expressions_SaveAsBoolean_Name")> _
   <System.ComponentModel.Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)> _
    Public Property SaveAsBoolean() As Boolean
        Get
            Return CType(Me.GetValue(SaveAsBooleanProperty), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me.SetValue(SaveAsBooleanProperty, value)
        End Set
    End Property


    ''' <summary>
    ''' When set, this block is active while the four SaveAs properties are written; otherwise the
    ''' original active block is used.
    ''' </summary>
    <PROPCategory("Expressions_GROUP_SaveAsOverrides")> _
    <PROPDescription("Expressions_SaveAs_ActiveBlock_Desc")> _
    <PROPName("Expressions_SaveAs_ActiveBlock_Name")> _
   <System.ComponentModel.Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)> _
    Public Property SaveAs_ActiveBlockName() As System.String
        Get
            Return CType(Me.GetValue(SaveAs_ActiveBlockNameProperty), System.String)
        End Get
        Set(ByVal value As System.String)
            Me.SetValue(SaveAs_ActiveBlockNameProperty, value)
        End Set
    End Property

    <PROPCategory("Expressions_GROUP_SaveAsOverrides")> _
    <PROPDescription("Expressions_SaveAs_ActiveTrain_Desc")> _
    <PROPName("Expressions_SaveAs_ActiveTrain_Name")> _
   <System.ComponentModel.Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)> _
    Public Property SaveAs_ActiveTrainName() As System.String
        Get
            Return CType(Me.GetValue(SaveAs_ActiveTrainNameProperty), System.String)
        End Get
        Set(ByVal value As System.String)
            Me.SetValue(SaveAs_ActiveTrainNameProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Values selected by Operation1 to Operation4 and handled by ExecOp.
    ''' </summary>
    Public Enum Operations
        OrOperation
        AndOperation
        XorOperation
    End Enum


    ''' <summary>
    ''' Runs synchronously and finishes in one call: override context for operands, evaluate,
    ''' restore, override context for outputs, write, restore.
    ''' </summary>
    Protected Overrides Function Execute(ByVal executionContext As System.Workflow.ComponentModel.ActivityExecutionContext) As System.Workflow.ComponentModel.ActivityExecutionStatus
        ' The workflow base owns the shared ActiveBlock and ActiveTrain state that both override
        ' phases change and then put back.
        Dim _wfBase As WorkflowBase = WFEngine.GetWorkflowBase(Me)

        'Switch to other ActiveBlock during expression evaluation
        Dim savedActiveBlock As WelraTix.Block = _wfBase.ActiveBlock
        ' The originals are captured once and used for both restorations, so neither phase's
        ' overrides survive the call.
        Dim savedActiveTrain As WelraTix.Train = _wfBase.ActiveTrain

        ' Only a non-empty name switches the block; the returned block is assigned as is.
        If (Not String.IsNullOrEmpty(Argument_ActiveBlockName)) Then
            _wfBase.ActiveBlock = _wfBase.Engine.BlockByName(Argument_ActiveBlockName)
        End If

        If (Not String.IsNullOrEmpty(Argument_ActiveTrainName)) Then
            _wfBase.ActiveTrain = _wfBase.Engine.TrainByName(Argument_ActiveTrainName)
        End If

        ' Running accumulator; it starts at Argument1 and each step combines it with the next
        ' argument.
        Dim tmpValue As Boolean

        ' Example: Argument1=True, And Argument2=False gives False; Or Argument3=True gives True;
        ' Xor Argument4=True gives False; Or Argument5=False gives False.
        tmpValue = Argument1
        tmpValue = ExecOp(Operation1, tmpValue, Argument2)

        tmpValue = ExecOp(Operation2, tmpValue, Argument3)
        tmpValue = ExecOp(Operation3, tmpValue, Argument4)
        tmpValue = ExecOp(Operation4, tmpValue, Argument5)

        'Switch back...
        _wfBase.ActiveBlock = savedActiveBlock
        ' Restoring here ensures an Argument_ override does not remain active in the save phase
        ' when the SaveAs_ names are empty.
        _wfBase.ActiveTrain = savedActiveTrain

        'Save in override location
        If (Not String.IsNullOrEmpty(SaveAs_ActiveBlockName)) Then
            ' Applied after the restore, so the save phase starts from the original context plus
            ' only the SaveAs_ overrides.
            _wfBase.ActiveBlock = _wfBase.Engine.BlockByName(SaveAs_ActiveBlockName)
        End If

        If (Not String.IsNullOrEmpty(SaveAs_ActiveTrainName)) Then
            _wfBase.ActiveTrain = _wfBase.Engine.TrainByName(SaveAs_ActiveTrainName)
        End If

        ' All four outputs are written while the SaveAs_ overrides are in place.
        SaveAsBoolean = tmpValue
        ' Explicit branches give 1 and 0 rather than a Boolean-to-number conversion, which in VB
        ' would give -1 for True.
        If tmpValue Then
            SaveAsDouble = 1
            SaveAsInteger = 1
        Else
            SaveAsDouble = 0
            SaveAsInteger = 0
        End If

        ' Boolean.ToString gives "True" or "False" regardless of culture.
        SaveAsString = tmpValue.ToString

        'Switch back...
        _wfBase.ActiveBlock = savedActiveBlock
        ' Second restoration puts back the same originals captured before evaluation.
        _wfBase.ActiveTrain = savedActiveTrain

        ' Closed tells the workflow runtime the activity is done, with no further scheduling.
        Return ActivityExecutionStatus.Closed

    End Function

    ''' <summary>
    ''' Combines two operands with the chosen operator using VB's non-short-circuit Boolean And, Or
    ''' and Xor; with Boolean operands these act as logical operators.
    ''' </summary>
    Private Function ExecOp(ByVal op As Operations, ByVal value1 As Boolean, ByVal value2 As Boolean) As Boolean
        Dim tmp As Boolean

        ' No Case Else: an op value outside the three enum members leaves tmp at its default,
        ' False.
        Select Case op
            Case Operations.AndOperation
                tmp = value1 And value2
            Case Operations.OrOperation
                tmp = value1 Or value2
            Case Operations.XorOperation
                tmp = value1 Xor value2
        End Select
        Return tmp
    End Function

End Class
