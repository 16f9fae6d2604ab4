' Defines a workflow activity that evaluates a fixed five-operand integer expression and writes
' the result to five typed output properties. Every input and output is a dependency property, so
' the designer can edit or bind it and the workflow runtime stores it per activity instance.
' Execute uses ExecOp to fold Argument1 through Argument5 strictly left to right with Operation1
' through Operation4 into a Double, with no operator precedence. Optional block and train names
' temporarily replace the workflow's active block and train, first while the arguments are
' combined and again while the results are written, and the original pair is restored after each
' phase.
Imports System
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Workflow.ComponentModel.Compiler
Imports System.Workflow.ComponentModel.Serialization
Imports System.Workflow.ComponentModel
Imports System.Workflow.ComponentModel.Design
Imports System.Workflow.Runtime
Imports System.Workflow.Activities
Imports System.Workflow.Activities.Rules

Imports WelraTix


Partial Public Class IntegerExpression_Activity
    Inherits System.Workflow.ComponentModel.Activity
#Region "Operation Properties"
    ''' <summary>
    ''' Argument1 is the starting value of the chain. Each later argument is combined into the
    ''' running total by the operation numbered one lower, so Argument2 uses Operation1.
    ''' Browsable(True) and the Visible serialization setting keep it in the property grid and in
    ''' the saved workflow markup.
    ''' </summary>
    <PROPCategory("Expressions_GROUP_Expression")> _
      <PROPDescription("Expressions_Argument1_Desc")> _
      <PROPName("Expressions_Argument1_Name")> _
    <System.ComponentModel.Browsable(True)> _
<System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Shadows Property Argument1() As Integer
        Get
            ' CInt turns the stored object back into an Integer, and CInt of Nothing is 0, so an
            ' argument that was never set reads as zero.
            Return CInt(MyBase.GetValue(IntegerExpression_Activity.Argument1Property))
        End Get
        Set(ByVal value As Integer)
            MyBase.SetValue(IntegerExpression_Activity.Argument1Property, value)
        End Set
    End Property
    ''' <summary>
    ''' The name passed to Register must equal the property name, because the workflow designer and
    ''' serializer match the two by name. The Shared field is created once, at type initialisation,
    ''' and every instance shares it.
    ''' </summary>
    Public Shared Shadows Argument1Property As System.Workflow.ComponentModel.DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("Argument1", GetType(Integer), GetType(IntegerExpression_Activity))
    ''' <summary>
    ''' Second operand, applied to Argument1 through Operation1.
    ''' </summary>
    <PROPCategory("Expressions_GROUP_Expression")> _
      <PROPDescription("Expressions_Argument2_Desc")> _
      <PROPName("Expressions_Argument2_Name")> _
    <System.ComponentModel.Browsable(True)> _
<System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Shadows Property Argument2() As Integer
        Get
            Return CInt(MyBase.GetValue(IntegerExpression_Activity.Argument2Property))
        End Get
        Set(ByVal value As Integer)
            MyBase.SetValue(IntegerExpression_Activity.Argument2Property, value)
        End Set
    End Property
    Public Shared Shadows Argument2Property As System.Workflow.ComponentModel.DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("Argument2", GetType(Integer), GetType(IntegerExpression_Activity))
    ''' <summary>
    ''' Third operand, combined with the running result of the first two by Operation2. Because
    ''' there is no precedence, Argument1 - Argument2 * Argument3 is evaluated as (Argument1 -
    ''' Argument2) * Argument3.
    ''' </summary>
    <PROPCategory("Expressions_GROUP_Expression")> _
      <PROPDescription("Expressions_Argument3_Desc")> _
      <PROPName("Expressions_Argument3_Name")> _
    <System.ComponentModel.Browsable(True)> _
<System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Shadows Property Argument3() As Integer
        Get
            Return CInt(MyBase.GetValue(IntegerExpression_Activity.Argument3Property))
        End Get
        Set(ByVal value As Integer)
            MyBase.SetValue(IntegerExpression_Activity.Argument3Property, value)
        End Set
    End Property
    Public Shared Shadows Argument3Property As System.Workflow.ComponentModel.DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("Argument3", GetType(Integer), GetType(IntegerExpression_Activity))
    ''' <summary>
    ''' Fourth operand, used by Operation3. If it is the divisor of Divide it may be zero, which in
    ''' the Double arithmetic of ExecOp yields infinity or NaN instead of an exception.
    ''' </summary>
    <PROPCategory("Expressions_GROUP_Expression")> _
      <PROPDescription("Expressions_Argument4_Desc")> _
      <PROPName("Expressions_Argument4_Name")> _
    <System.ComponentModel.Browsable(True)> _
<System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Shadows Property Argument4() As Integer
        Get
            Return CInt(MyBase.GetValue(IntegerExpression_Activity.Argument4Property))
        End Get
        Set(ByVal value As Integer)
            MyBase.SetValue(IntegerExpression_Activity.Argument4Property, value)
        End Set
    End Property
    Public Shared Shadows Argument4Property As System.Workflow.ComponentModel.DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("Argument4", GetType(Integer), GetType(IntegerExpression_Activity))
    ''' <summary>
    ''' Last operand, consumed by Operation4. All four operations always run, so a shorter chain
    ''' leaves the trailing operands at 0 with Add, which keeps the result unchanged.
    ''' </summary>
    <PROPCategory("Expressions_GROUP_Expression")> _
      <PROPDescription("Expressions_Argument5_Desc")> _
      <PROPName("Expressions_Argument5_Name")> _
    <System.ComponentModel.Browsable(True)> _
<System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Shadows Property Argument5() As Integer
        Get
            Return CInt(MyBase.GetValue(IntegerExpression_Activity.Argument5Property))
        End Get
        Set(ByVal value As Integer)
            MyBase.SetValue(IntegerExpression_Activity.Argument5Property, value)
        End Set
    End Property
    Public Shared Shadows Argument5Property As System.Workflow.ComponentModel.DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("Argument5", GetType(Integer), GetType(IntegerExpression_Activity))
#End Region


#Region "Argument Override Properties"
    ''' <summary>
    ''' When set, names the block that Execute makes the workflow's ActiveBlock while the arguments
    ''' are read and the operations run. Nothing or an empty string leaves the current block in
    ''' place.
    ''' </summary>
    <PROPCategory("Expressions_GROUP_ArgumentOverrides")> _
      <PROPDescription("Expressions_Argument_ActiveBlock_Desc")> _
      <PROPName("Expressions_Argument_ActiveBlock_Name")> _
      <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Shadows Property Argument_ActiveBlockName() As String
        Get
            Return CStr(MyBase.GetValue(IntegerExpression_Activity.Argument_ActiveBlockNameProperty))
        End Get
        Set(ByVal value As String)
            MyBase.SetValue(IntegerExpression_Activity.Argument_ActiveBlockNameProperty, value)
        End Set
    End Property
    Public Shared Shadows Argument_ActiveBlockNameProperty As System.Workflow.ComponentModel.DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("Argument_ActiveBlockName", GetType(String), GetType(IntegerExpression_Activity))

    ''' <summary>
    ''' Same role for the train: a non-empty name is looked up on the engine and made ActiveTrain
    ''' for the evaluation phase only, and the previous train is restored before saving.
    ''' </summary>
    <PROPCategory("Expressions_GROUP_ArgumentOverrides")> _
      <PROPDescription("Expressions_Argument_ActiveTrain_Desc")> _
      <PROPName("Expressions_Argument_ActiveTrain_Name")> _
      <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Shadows Property Argument_ActiveTrainName() As String
        Get
            Return CStr(MyBase.GetValue(IntegerExpression_Activity.Argument_ActiveTrainNameProperty))
        End Get
        Set(ByVal value As String)
            MyBase.SetValue(IntegerExpression_Activity.Argument_ActiveTrainNameProperty, value)
        End Set
    End Property
    Public Shared Shadows Argument_ActiveTrainNameProperty As System.Workflow.ComponentModel.DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("Argument_ActiveTrainName", GetType(String), GetType(IntegerExpression_Activity))
#End Region


   
#Region "Operation Properties"
    ''' <summary>
    ''' The members take the implicit values 0 to 4 in this order, so Add is 0, which is also what
    ''' an operation property that was never set reads as.
    ''' </summary>
    Public Enum Operations
        Add
        Substract
        Multiply
        Divide
        Random
    End Enum
    <PROPCategory("Expressions_GROUP_Expression")> _
  <PROPDescription("Expressions_Operation1_Desc")> _
  <PROPName("Expressions_Operation1_Name")> _
<System.ComponentModel.Browsable(True)> _
<System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
Public Shadows Property Operation1() As Operations
        Get
            ' The getter converts the stored object with CInt and relies on the implicit
            ' Integer-to-enum conversion, so a property that was never set reads as 0, that is
            ' Add.
            Return CInt(MyBase.GetValue(IntegerExpression_Activity.Operation1Property))
        End Get
        Set(ByVal value As Operations)
            MyBase.SetValue(IntegerExpression_Activity.Operation1Property, value)
        End Set
    End Property
    Public Shared Shadows Operation1Property As System.Workflow.ComponentModel.DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("Operation1", GetType(Operations), GetType(IntegerExpression_Activity))

    ''' <summary>
    ''' Second operator; it combines the result of Operation1 with Argument3.
    ''' </summary>
    <PROPCategory("Expressions_GROUP_Expression")> _
  <PROPDescription("Expressions_Operation2_Desc")> _
  <PROPName("Expressions_Operation2_Name")> _
<System.ComponentModel.Browsable(True)> _
<System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
Public Shadows Property Operation2() As Operations
        Get
            Return CInt(MyBase.GetValue(IntegerExpression_Activity.Operation2Property))
        End Get
        Set(ByVal value As Operations)
            MyBase.SetValue(IntegerExpression_Activity.Operation2Property, value)
        End Set
    End Property
    Public Shared Shadows Operation2Property As System.Workflow.ComponentModel.DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("Operation2", GetType(Operations), GetType(IntegerExpression_Activity))

    ''' <summary>
    ''' Third operator, applied to the running result and Argument4.
    ''' </summary>
    <PROPCategory("Expressions_GROUP_Expression")> _
  <PROPDescription("Expressions_Operation3_Desc")> _
  <PROPName("Expressions_Operation3_Name")> _
<System.ComponentModel.Browsable(True)> _
<System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
Public Shadows Property Operation3() As Operations
        Get
            Return CInt(MyBase.GetValue(IntegerExpression_Activity.Operation3Property))
        End Get
        Set(ByVal value As Operations)
            MyBase.SetValue(IntegerExpression_Activity.Operation3Property, value)
        End Set
    End Property
    Public Shared Shadows Operation3Property As System.Workflow.ComponentModel.DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("Operation3", GetType(Operations), GetType(IntegerExpression_Activity))

    ''' <summary>
    ''' Fourth and final operator, applied with Argument5; its result is the value that Execute
    ''' stores.
    ''' </summary>
    <PROPCategory("Expressions_GROUP_Expression")> _
  <PROPDescription("Expressions_Operation4_Desc")> _
  <PROPName("Expressions_Operation4_Name")> _
<System.ComponentModel.Browsable(True)> _
<System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
Public Shadows Property Operation4() As Operations
        Get
            Return CInt(MyBase.GetValue(IntegerExpression_Activity.Operation4Property))
        End Get
        Set(ByVal value As Operations)
            MyBase.SetValue(IntegerExpression_Activity.Operation4Property, value)
        End Set
    End Property
    Public Shared Shadows Operation4Property As System.Workflow.ComponentModel.DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("Operation4", GetType(Operations), GetType(IntegerExpression_Activity))

#End Region

#Region "SaveAs Properties"
    ''' <summary>
    ''' Receives CInt of the Double result, which rounds half to even, so 7.5 becomes 8 and 6.5
    ''' becomes 6. A result outside the Integer range, infinite or NaN makes CInt throw an
    ''' OverflowException.
    ''' </summary>
    <PROPCategory("Expressions_GROUP_SaveTo")> _
      <PROPDescription("Expressions_SaveAsInteger_Desc")> _
      <PROPName("Expressions_SaveAsInteger_Name")> _
      <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Shadows Property SaveAsInteger() As Integer
        Get
            Return CInt(MyBase.GetValue(IntegerExpression_Activity.SaveAsIntegerProperty))
        End Get
        Set(ByVal value As Integer)
            MyBase.SetValue(IntegerExpression_Activity.SaveAsIntegerProperty, value)
        End Set
    End Property
    Public Shared Shadows SaveAsIntegerProperty As System.Workflow.ComponentModel.DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("SaveAsInteger", GetType(Integer), GetType(IntegerExpression_Activity))

    ''' <summary>
    ''' Receives the Double result's ToString, formatted with the current culture, so the decimal
    ''' separator can differ between machines.
    ''' </summary>
    <PROPCategory("Expressions_GROUP_SaveTo")> _
      <PROPDescription("Expressions_SaveAsString_Desc")> _
      <PROPName("Expressions_SaveAsString_Name")> _
      <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Shadows Property SaveAsString() As String
        Get
            Return CStr(MyBase.GetValue(IntegerExpression_Activity.SaveAsStringProperty))
        End Get
        Set(ByVal value As String)
            MyBase.SetValue(IntegerExpression_Activity.SaveAsStringProperty, value)
        End Set
    End Property
    Public Shared Shadows SaveAsStringProperty As System.Workflow.ComponentModel.DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("SaveAsString", GetType(String), GetType(IntegerExpression_Activity))

    ''' <summary>
    ''' Receives the unrounded result; for example, 10 Divide 4 stores 2.5 here while SaveAsInteger
    ''' gets 2.
    ''' </summary>
    <PROPCategory("Expressions_GROUP_SaveTo")> _
      <PROPDescription("Expressions_SaveAsDouble_Desc")> _
      <PROPName("Expressions_SaveAsDouble_Name")> _
      <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Shadows Property SaveAsDouble() As Double
        Get
            Return CDbl(MyBase.GetValue(IntegerExpression_Activity.SaveAsDoubleProperty))
        End Get
        Set(ByVal value As Double)
            MyBase.SetValue(IntegerExpression_Activity.SaveAsDoubleProperty, value)
        End Set
    End Property
    Public Shared Shadows SaveAsDoubleProperty As System.Workflow.ComponentModel.DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("SaveAsDouble", GetType(Double), GetType(IntegerExpression_Activity))


    ''' <summary>
    ''' Set to True for any nonzero result; NaN also compares unequal to 0 and therefore gives True.
    ''' </summary>
    <PROPCategory("Expressions_GROUP_SaveTo")> _
      <PROPDescription("Expressions_SaveAsBoolean_Desc")> _
      <PROPName("Expressions_SaveAsBoolean_Name")> _
      <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Shadows Property SaveAsBoolean() As Boolean
        Get
            Return CBool(MyBase.GetValue(IntegerExpression_Activity.SaveAsBooleanProperty))
        End Get
        Set(ByVal value As Boolean)
            MyBase.SetValue(IntegerExpression_Activity.SaveAsBooleanProperty, value)
        End Set
    End Property
    Public Shared Shadows SaveAsBooleanProperty As System.Workflow.ComponentModel.DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("SaveAsBoolean", GetType(Boolean), GetType(IntegerExpression_Activity))






    ''' <summary>
    ''' Receives the result read as a number of seconds, so 90 becomes a TimeSpan of one minute
    ''' thirty seconds.
    ''' </summary>
    <PROPCategory("Expressions_GROUP_SaveTo")> _
      <PROPDescription("Expressions_SaveAsTimeSpan_Desc")> _
      <PROPName("Expressions_SaveAsTimeSpan_Name")> _
      <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Shadows Property SaveAsTimeSpan() As System.TimeSpan
        Get
            Dim obj = (MyBase.GetValue(IntegerExpression_Activity.SaveAsTimeSpanProperty))
            ' If nothing is stored, the getter returns a zero TimeSpan instead of converting
            ' Nothing.
            If IsNothing(obj) Then
                Return New System.TimeSpan
            Else
                Return DirectCast(obj, System.TimeSpan)
            End If
        End Get
        Set(ByVal value As System.TimeSpan)
            MyBase.SetValue(IntegerExpression_Activity.SaveAsTimeSpanProperty, value)
        End Set
    End Property
    Public Shared Shadows SaveAsTimeSpanProperty As System.Workflow.ComponentModel.DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("SaveAsTimeSpan", GetType(System.TimeSpan), GetType(IntegerExpression_Activity))

#End Region

#Region "SaveAsOverride Properties"

    ''' <summary>
    ''' When set, the named block is made ActiveBlock only while the results are assigned. This is
    ''' separate from Argument_ActiveBlockName, so inputs and outputs can refer to different blocks.
    ''' </summary>
    <PROPCategory("Expressions_GROUP_SaveAsOverrides")> _
      <PROPDescription("Expressions_SaveAs_ActiveBlock_Desc")> _
      <PROPName("Expressions_SaveAs_ActiveBlock_Name")> _
      <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Shadows Property SaveAs_ActiveBlockName() As String
        Get
            Return CStr(MyBase.GetValue(IntegerExpression_Activity.SaveAs_ActiveBlockNameProperty))
        End Get
        Set(ByVal value As String)
            MyBase.SetValue(IntegerExpression_Activity.SaveAs_ActiveBlockNameProperty, value)
        End Set
    End Property
    Public Shared Shadows SaveAs_ActiveBlockNameProperty As System.Workflow.ComponentModel.DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("SaveAs_ActiveBlockName", GetType(String), GetType(IntegerExpression_Activity))


    ''' <summary>
    ''' Train counterpart of SaveAs_ActiveBlockName, applied and undone in the same Try block.
    ''' </summary>
    <PROPCategory("Expressions_GROUP_SaveAsOverrides")> _
      <PROPDescription("Expressions_SaveAs_ActiveTrain_Desc")> _
      <PROPName("Expressions_SaveAs_ActiveTrain_Name")> _
      <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Shadows Property SaveAs_ActiveTrainName() As String
        Get
            Return CStr(MyBase.GetValue(IntegerExpression_Activity.SaveAs_ActiveTrainNameProperty))
        End Get
        Set(ByVal value As String)
            MyBase.SetValue(IntegerExpression_Activity.SaveAs_ActiveTrainNameProperty, value)
        End Set
    End Property
    Public Shared Shadows SaveAs_ActiveTrainNameProperty As System.Workflow.ComponentModel.DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("SaveAs_ActiveTrainName", GetType(String), GetType(IntegerExpression_Activity))


#End Region

    Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Evaluates the expression, stores it in every SaveAs output and reports the activity as
    ''' Closed, so the runtime treats it as finished in this single call and schedules nothing
    ''' further.
    ''' </summary>
    Protected Overrides Function Execute(ByVal executionContext As System.Workflow.ComponentModel.ActivityExecutionContext) As System.Workflow.ComponentModel.ActivityExecutionStatus
        ' The workflow object holds the current block and train; both are captured here so each
        ' override phase can put them back.
        Dim wf As WorkflowBase = WFEngine.GetWorkflowBase(Me)
        Dim saveblk = wf.ActiveBlock
        Dim savetrn = wf.ActiveTrain

        ' An empty or Nothing name means no override, so the block that was active when the
        ' activity started is used.
        If Not String.IsNullOrEmpty(Argument_ActiveBlockName) Then
            wf.ActiveBlock = wf.Engine.BlockByName(Argument_ActiveBlockName)
        End If
        If Not String.IsNullOrEmpty(Argument_ActiveTrainName) Then
            wf.ActiveTrain = wf.Engine.TrainByName(Argument_ActiveTrainName)
        End If

        ' The arguments are read and combined only while the argument overrides are in force.
        ' Worked example: Argument1 10, then Add 5, Multiply 2, Divide 4, Add 0 gives ((10 + 5) *
        ' 2) / 4 + 0 = 7.5.
        Dim result As Double
        result = Me.Argument1
        result = ExecOp(Operation1, result, Me.Argument2)
        result = ExecOp(Operation2, result, Me.Argument3)
        result = ExecOp(Operation3, result, Me.Argument4)
        result = ExecOp(Operation4, result, Me.Argument5)

        ' Restores the original pair before the SaveAs overrides are applied, so an argument
        ' override never carries over into the output phase.
        wf.ActiveBlock = saveblk
        wf.ActiveTrain = savetrn


        ' The Finally puts back the original block and train even if a lookup or one of the
        ' conversions below throws.
        Try
        If Not String.IsNullOrEmpty(SaveAs_ActiveBlockName) Then
            wf.ActiveBlock = wf.Engine.BlockByName(SaveAs_ActiveBlockName)
        End If
        If Not String.IsNullOrEmpty(SaveAs_ActiveTrainName) Then
            wf.ActiveTrain = wf.Engine.TrainByName(SaveAs_ActiveTrainName)
        End If
        ' Outputs are assigned in this order, so if CInt or TimeSpan.FromSeconds throws, the
        ' outputs already assigned hold the new result and the later ones keep their old values.
        ' For 7.5 the outputs become True, 7.5, 8, "7.5" under a culture that uses a dot, and 7.5
        ' seconds.
        SaveAsBoolean = result <> 0      ' zapisz jako boleon -> wynik: true je¿eli <> 0
        SaveAsDouble = result            ' zapisz jako Double 
        SaveAsInteger = CInt(result)     ' zapisz jako Integer
        SaveAsString = result.ToString   ' ZAPISZ jako string
        ' FromSeconds throws for NaN and for values beyond the TimeSpan range, such as the
        ' infinity left by a division by zero.
        SaveAsTimeSpan = System.TimeSpan.FromSeconds(result) ' zapisz jako czas w sekundach
        Finally
        wf.ActiveBlock = saveblk
        wf.ActiveTrain = savetrn
        End Try
        Return ActivityExecutionStatus.Closed
    End Function


    ''' <summary>
    ''' Applies one operator to the running Double total and the next Integer operand. Keeping the
    ''' total as a Double lets Divide produce fractions, so 7 Divide 2 gives 3.5 rather than 3, and
    ''' the fraction carries into later steps.
    ''' </summary>
    Private Function ExecOp(ByVal op As Operations, ByVal value1 As Double, ByVal value2 As Integer) As Double
        Dim res As Double
        Select Case op
            Case Operations.Add
                res = value1 + value2
            Case Operations.Divide
                ' Both operands are Double here, so a zero divisor gives positive or negative
                ' infinity, or NaN when the total is also 0, without raising an exception.
                res = value1 / value2
            Case Operations.Multiply
                res = value1 * value2
            Case Operations.Substract
                res = value1 - value2
            Case Operations.Random
                ' Adds whatever CydaRio.Util_LiczbyPresudolosowe.Losuj returns for value2 to the
                ' running total, so Random behaves as an addition of that returned number.
                res = value1 + CydaRio.Util_LiczbyPresudolosowe.Losuj(value2)
        End Select
        ' An op value outside the listed members matches no Case, so res keeps its Double default
        ' of 0 and the running total is replaced by 0.
        Return res
    End Function

End Class
