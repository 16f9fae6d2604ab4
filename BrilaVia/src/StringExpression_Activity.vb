' Builds one string from five text arguments and saves it into several typed outputs, as a
' workflow activity that finishes in a single step. Execute reads Argument1 and folds Argument2 to
' Argument5 into it through Operation1 to Operation4, using ExecOp for each step. Before the
' arguments are read, the workflow's active block and train can be switched by name. They are
' restored, and then they can be switched again under separate names before the outputs are
' written. Every setting and output is a dependency property, so the values sit in the activity's
' property store rather than in fields, and the designer shows them under the given category keys.
Imports System
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Workflow.ComponentModel
Imports System.Workflow.ComponentModel.Design
Imports System.Workflow.ComponentModel.Compiler
Imports System.Workflow.Runtime

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class StringExpression_Activity
    Inherits Activity

#Region "Constructors"

    ''' <summary>
    ''' Runs InitializeComponent after the base constructor, so each new instance starts with its
    ''' Name set to the class name.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub InitializeComponent()
        Me.Name = "StringExpression_Activity"
    End Sub

#End Region

    ''' <summary>
    ''' Concatenate is the only member and is pinned to 0, so a stored zero means concatenation.
    ''' ExecOp turns any other value into an empty string.
    ''' </summary>
    Public Enum Operations
        Concatenate = 0
    End Enum

    ''' <summary>
    ''' Registered with no metadata, so an unset argument reads back as Nothing. Argument2 to
    ''' Argument5 follow the same pattern as the second input of each fold step.
    ''' </summary>
    Public Shared Argument1Property As DependencyProperty = DependencyProperty.Register("Argument1", GetType(String), GetType(StringExpression_Activity))
    <PROPCategory("Expressions_GROUP_Expression"), _
         PROPDescription("Expressions_Argument1_Desc"), _
         PROPName("Expressions_Argument1_Name"), _
         System.ComponentModel.Browsable(True), _
         System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property Argument1() As String
        Get
            ' CStr(Nothing) gives Nothing. Execute still works with an unset argument because the
            ' & operator treats Nothing as an empty string.
            Return CStr(Me.GetValue(Argument1Property))
        End Get
        Set(ByVal value As String)
            Me.SetValue(Argument1Property, value)
        End Set
    End Property

    Public Shared Argument2Property As DependencyProperty = DependencyProperty.Register("Argument2", GetType(String), GetType(StringExpression_Activity))
    <PROPCategory("Expressions_GROUP_Expression"), _
         PROPDescription("Expressions_Argument2_Desc"), _
         PROPName("Expressions_Argument2_Name"), _
         System.ComponentModel.Browsable(True), _
         System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property Argument2() As String
        Get
            Return CStr(Me.GetValue(Argument2Property))
        End Get
        Set(ByVal value As String)
            Me.SetValue(Argument2Property, value)
        End Set
    End Property


    Public Shared Argument3Property As DependencyProperty = DependencyProperty.Register("Argument3", GetType(String), GetType(StringExpression_Activity))
    <PROPCategory("Expressions_GROUP_Expression"), _
         PROPDescription("Expressions_Argument3_Desc"), _
         PROPName("Expressions_Argument3_Name"), _
         System.ComponentModel.Browsable(True), _
         System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property Argument3() As String
        Get
            Return CStr(Me.GetValue(Argument3Property))
        End Get
        Set(ByVal value As String)
            Me.SetValue(Argument3Property, value)
        End Set
    End Property


    Public Shared Argument4Property As DependencyProperty = DependencyProperty.Register("Argument4", GetType(String), GetType(StringExpression_Activity))
    <PROPCategory("Expressions_GROUP_Expression"), _
         PROPDescription("Expressions_Argument4_Desc"), _
         PROPName("Expressions_Argument4_Name"), _
         System.ComponentModel.Browsable(True), _
         System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property Argument4() As String
        Get
            Return CStr(Me.GetValue(Argument4Property))
        End Get
        Set(ByVal value As String)
            Me.SetValue(Argument4Property, value)
        End Set
    End Property


    Public Shared Argument5Property As DependencyProperty = DependencyProperty.Register("Argument5", GetType(String), GetType(StringExpression_Activity))
    <PROPCategory("Expressions_GROUP_Expression"), _
         PROPDescription("Expressions_Argument5_Desc"), _
         PROPName("Expressions_Argument5_Name"), _
         System.ComponentModel.Browsable(True), _
         System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property Argument5() As String
        Get
            Return CStr(Me.GetValue(Argument5Property))
        End Get
        Set(ByVal value As String)
            Me.SetValue(Argument5Property, value)
        End Set
    End Property


    ''' <summary>
    ''' This and the train-name property below are optional overrides. A null or empty value leaves
    ''' the workflow's current active block or train in place while the arguments are evaluated.
    ''' </summary>
    Public Shared Argument_ActiveBlockNameProperty As DependencyProperty = DependencyProperty.Register("Argument_ActiveBlockName", GetType(String), _
                                                                                                   GetType(StringExpression_Activity))

    <PROPCategory("Expressions_GROUP_ArgumentOverrides"), _
         PROPDescription("Expressions_Argument_ActiveBlock_Desc"), _
         PROPName("Expressions_Argument_ActiveBlock_Name"), _
         System.ComponentModel.Browsable(True), _
         System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property Argument_ActiveBlockName() As String
        Get
            Return CStr(Me.GetValue(Argument_ActiveBlockNameProperty))
        End Get
        Set(ByVal value As String)
            Me.SetValue(Argument_ActiveBlockNameProperty, value)
        End Set
    End Property


    Public Shared Argument_ActiveTrainNameProperty As DependencyProperty = DependencyProperty.Register("Argument_ActiveTrainName", GetType(String), _
                                                                                                   GetType(StringExpression_Activity))

    <PROPCategory("Expressions_GROUP_ArgumentOverrides"), _
         PROPDescription("Expressions_Argument_ActiveTrain_Desc"), _
         PROPName("Expressions_Argument_ActiveTrain_Name"), _
         System.ComponentModel.Browsable(True), _
         System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property Argument_ActiveTrainName() As String
        Get
            Return CStr(Me.GetValue(Argument_ActiveTrainNameProperty))
        End Get
        Set(ByVal value As String)
            Me.SetValue(Argument_ActiveTrainNameProperty, value)
        End Set
    End Property


    ''' <summary>
    ''' Operation1 joins Argument1 with Argument2, Operation2 joins that result with Argument3, and
    ''' so on. Each operation therefore depends on every step before it.
    ''' </summary>
    Public Shared Operation1Property As DependencyProperty = DependencyProperty.Register("Operation1", GetType(Operations), GetType(StringExpression_Activity))
    <PROPCategory("Expressions_GROUP_Expression"), _
         PROPDescription("Expressions_Operation1_Desc"), _
         PROPName("Expressions_Operation1_Name"), _
         System.ComponentModel.Browsable(True), _
         System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property Operation1() As Operations
        Get
            ' GetValue returns Object, and CType unboxes it to the enum. The Operation2 to
            ' Operation4 getters do the same.
            Return CType(Me.GetValue(Operation1Property), Operations)
        End Get
        Set(ByVal value As Operations)
            Me.SetValue(Operation1Property, value)
        End Set
    End Property


    Public Shared Operation2Property As DependencyProperty = DependencyProperty.Register("Operation2", GetType(Operations), GetType(StringExpression_Activity))
    <PROPCategory("Expressions_GROUP_Expression"), _
         PROPDescription("Expressions_Operation2_Desc"), _
         PROPName("Expressions_Operation2_Name"), _
         System.ComponentModel.Browsable(True), _
         System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property Operation2() As Operations
        Get
            Return CType(Me.GetValue(Operation2Property), Operations)
        End Get
        Set(ByVal value As Operations)
            Me.SetValue(Operation2Property, value)
        End Set
    End Property


    Public Shared Operation3Property As DependencyProperty = DependencyProperty.Register("Operation3", GetType(Operations), GetType(StringExpression_Activity))
    <PROPCategory("Expressions_GROUP_Expression"), _
         PROPDescription("Expressions_Operation3_Desc"), _
         PROPName("Expressions_Operation3_Name"), _
         System.ComponentModel.Browsable(True), _
         System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property Operation3() As Operations
        Get
            Return CType(Me.GetValue(Operation3Property), Operations)
        End Get
        Set(ByVal value As Operations)
            Me.SetValue(Operation3Property, value)
        End Set
    End Property


    Public Shared Operation4Property As DependencyProperty = DependencyProperty.Register("Operation4", GetType(Operations), GetType(StringExpression_Activity))
    <PROPCategory("Expressions_GROUP_Expression"), _
         PROPDescription("Expressions_Operation4_Desc"), _
         PROPName("Expressions_Operation4_Name"), _
         System.ComponentModel.Browsable(True), _
         System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property Operation4() As Operations
        Get
            Return CType(Me.GetValue(Operation4Property), Operations)
        End Get
        Set(ByVal value As Operations)
            Me.SetValue(Operation4Property, value)
        End Set
    End Property

    '--------save as

    Public Shared SaveAsIntegerProperty As DependencyProperty = DependencyProperty.Register("SaveAsInteger", GetType(Integer), GetType(StringExpression_Activity))
    ''' <summary>
    ''' The four SaveAs outputs are written only at the end of Execute. The typed ones change only
    ''' when the result parses as that type, and otherwise they keep whatever value they held
    ''' before.
    ''' </summary>
    <PROPCategory("Expressions_GROUP_SaveTo"), _
         PROPDescription("Expressions_SaveAsInteger_Desc"), _
         PROPName("Expressions_SaveAsInteger_Name"), _
         System.ComponentModel.Browsable(True), _
         System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property SaveAsInteger() As Integer
        Get
            ' CInt unboxes the stored Object. The Double and Boolean outputs below do the same
            ' with CDbl and CBool.
            Return CInt(Me.GetValue(SaveAsIntegerProperty))
        End Get
        Set(ByVal value As Integer)
            Me.SetValue(SaveAsIntegerProperty, value)
        End Set
    End Property


    ''' <summary>
    ''' SaveAsString is the one output that is written on every run, even when the result is
    ''' Nothing.
    ''' </summary>
    Public Shared SaveAsStringProperty As DependencyProperty = DependencyProperty.Register("SaveAsString", GetType(String), GetType(StringExpression_Activity))
    <PROPCategory("Expressions_GROUP_SaveTo"), _
         PROPDescription("Expressions_SaveAsString_Desc"), _
         PROPName("Expressions_SaveAsString_Name"), _
         System.ComponentModel.Browsable(True), _
         System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property SaveAsString() As String
        Get
            Return CStr(Me.GetValue(SaveAsStringProperty))
        End Get
        Set(ByVal value As String)
            Me.SetValue(SaveAsStringProperty, value)
        End Set
    End Property


    Public Shared SaveAsDoubleProperty As DependencyProperty = DependencyProperty.Register("SaveAsDouble", GetType(Double), GetType(StringExpression_Activity))
    <PROPCategory("Expressions_GROUP_SaveTo"), _
         PROPDescription("Expressions_SaveAsDouble_Desc"), _
         PROPName("Expressions_SaveAsDouble_Name"), _
         System.ComponentModel.Browsable(True), _
         System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property SaveAsDouble() As Double
        Get
            Return CDbl(Me.GetValue(SaveAsDoubleProperty))
        End Get
        Set(ByVal value As Double)
            Me.SetValue(SaveAsDoubleProperty, value)
        End Set
    End Property

    Public Shared SaveAsBooleanProperty As DependencyProperty = DependencyProperty.Register("SaveAsBoolean", GetType(Boolean), GetType(StringExpression_Activity))
    <PROPCategory("Expressions_GROUP_SaveTo"), _
         PROPDescription("Expressions_SaveAsBoolean_Desc"), _
         PROPName("Expressions_SaveAsBoolean_Name"), _
         System.ComponentModel.Browsable(True), _
         System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property SaveAsBoolean() As Boolean
        Get
            Return CBool(Me.GetValue(SaveAsBooleanProperty))
        End Get
        Set(ByVal value As Boolean)
            Me.SetValue(SaveAsBooleanProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' These two override names apply only while the outputs are written. They are kept apart from
    ''' the Argument overrides, so results can be read in one block or train context and saved in
    ''' another.
    ''' </summary>
    Public Shared SaveAs_ActiveBlockNameProperty As DependencyProperty = DependencyProperty.Register("SaveAs_ActiveBlockName", GetType(String), _
                                                                                                   GetType(StringExpression_Activity))

    <PROPCategory("Expressions_GROUP_SaveAsOverrides"), _
         PROPDescription("Expressions_SaveAs_ActiveBlock_Desc"), _
         PROPName("Expressions_SaveAs_ActiveBlock_Name"), _
         System.ComponentModel.Browsable(True), _
         System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property SaveAs_ActiveBlockName() As String
        Get
            Return CStr(Me.GetValue(SaveAs_ActiveBlockNameProperty))
        End Get
        Set(ByVal value As String)
            Me.SetValue(SaveAs_ActiveBlockNameProperty, value)
        End Set
    End Property


    Public Shared SaveAs_ActiveTrainNameProperty As DependencyProperty = DependencyProperty.Register("SaveAs_ActiveTrainName", GetType(String), _
                                                                                                   GetType(StringExpression_Activity))

    <PROPCategory("Expressions_GROUP_SaveAsOverrides"), _
         PROPDescription("Expressions_SaveAs_ActiveTrain_Desc"), _
         PROPName("Expressions_SaveAs_ActiveTrain_Name"), _
         System.ComponentModel.Browsable(True), _
         System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property SaveAs_ActiveTrainName() As String
        Get
            Return CStr(Me.GetValue(SaveAs_ActiveTrainNameProperty))
        End Get
        Set(ByVal value As String)
            Me.SetValue(SaveAs_ActiveTrainNameProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Does all its work synchronously and schedules no children. Side effects follow a fixed
    ''' order: switch the argument context, read and fold, restore, switch the save context, write,
    ''' restore.
    ''' </summary>
    Protected Overrides Function Execute(ByVal executionContext As ActivityExecutionContext) As ActivityExecutionStatus
        ' The workflow object found for this activity holds the active block and train that the
        ' override properties change.
        Dim ws As WorkflowBase = WFEngine.GetWorkflowBase(Me)

        'temporarily switch active things

        Dim blk_executing As WelraTix.Block = ws.ActiveBlock
        ' Both current values are captured before any switch, so both restores can put back
        ' exactly what was active when the activity started.
        Dim trn_executing As WelraTix.Train = ws.ActiveTrain
        ' The switch happens before any Argument getter runs. Anything those getters resolve is
        ' therefore read while the overridden block and train are active.
        If (Not String.IsNullOrEmpty(Argument_ActiveBlockName)) Then ws.ActiveBlock = ws.Engine.BlockByName(Argument_ActiveBlockName)
        ' The train override is independent of the block override, so either one, both or neither
        ' can apply.
        If (Not String.IsNullOrEmpty(Argument_ActiveTrainName)) Then ws.ActiveTrain = ws.Engine.TrainByName(Argument_ActiveTrainName)

        ' Worked example: with Argument1 to Argument5 set to "A", "B", Nothing, "D" and Nothing,
        ' and all four operations left at Concatenate, the result is "A", "AB", "AB", "ABD" and
        ' finally "ABD".
        Dim rvalue As String = Argument1
        ' Each call passes the running result as the first value. A non-Concatenate operation
        ' resets the chain to an empty string, and later steps continue from there.
        rvalue = ExecOp(Operation1, rvalue, Argument2)
        rvalue = ExecOp(Operation2, rvalue, Argument3)
        rvalue = ExecOp(Operation3, rvalue, Argument4)
        rvalue = ExecOp(Operation4, rvalue, Argument5)

        ' The original context is restored before the save overrides are applied. Without this, a
        ' run with argument overrides and no save overrides would write its outputs while the
        ' argument block and train were still active.
        ws.ActiveBlock = blk_executing
        ws.ActiveTrain = trn_executing


        ' As on the argument side, an empty name means the original active block stays in place
        ' for the writes.
        If (Not String.IsNullOrEmpty(SaveAs_ActiveBlockName)) Then ws.ActiveBlock = ws.Engine.BlockByName(SaveAs_ActiveBlockName)
        If (Not String.IsNullOrEmpty(SaveAs_ActiveTrainName)) Then ws.ActiveTrain = ws.Engine.TrainByName(SaveAs_ActiveTrainName)

        ' These locals receive the TryParse results. An output property is assigned only when its
        ' parse succeeds.
        Dim parsedBoolean As Boolean
        Dim parsedDouble As Double
        Dim parsedInteger As Integer
        ' Boolean.TryParse accepts "True" or "False" in any letter case, so "true" sets
        ' SaveAsBoolean to True, while "1" or "yes" leave it unchanged.
        If Boolean.TryParse(rvalue, parsedBoolean) Then SaveAsBoolean = parsedBoolean
        ' Double.TryParse uses the current culture. For example, "4.5" sets SaveAsDouble to 4.5
        ' where the decimal separator is a period, and "42" sets it to 42.
        If Double.TryParse(rvalue, parsedDouble) Then SaveAsDouble = parsedDouble
        ' Integer.TryParse rejects decimals, so "42" sets SaveAsInteger but "4.5" leaves it
        ' unchanged. A numeric result can update both the Double and Integer outputs in the same
        ' run.
        If Integer.TryParse(rvalue, parsedInteger) Then SaveAsInteger = parsedInteger
        ' SaveAsString is written last and without parsing, so it always holds the exact folded
        ' text.
        SaveAsString = rvalue

        'switch back
        ws.ActiveBlock = blk_executing
        ' The second restore returns the workflow to the block and train that were active on
        ' entry, whatever save overrides were used.
        ws.ActiveTrain = trn_executing
        ' Closed tells the workflow runtime the activity completed within this call.
        Return ActivityExecutionStatus.Closed
    End Function

    ''' <summary>
    ''' Applies one operation to the running result (value1) and the next argument (value2), and
    ''' returns the new running result.
    ''' </summary>
    Private Function ExecOp(ByVal op As Operations, ByVal value1 As String, ByVal value2 As String) As String
        Select Case op
            Case Operations.Concatenate
                ' With &, Nothing on either side acts as an empty string, so "AB" & Nothing gives
                ' "AB" and Nothing & Nothing gives an empty string.
                Return value1 & value2
            Case Else
                ' Reached only for an enum value that is not a named member, such as an integer
                ' cast to Operations. It discards everything built so far.
                Return ""
        End Select
    End Function

End Class
