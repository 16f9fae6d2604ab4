' Chooses a block and starts it with a STARTInfo request. The block is picked in one of three
' ways: the workflow's active block, the first block in the engine list whose name matches, or a
' 1-based position in that list. The request carries the chosen direction, a start or don't-start
' mode, and the fixed source name "Event". It is passed to the block's RUN method, and the
' activity closes straight away without waiting for any completion.
Imports System.Workflow.ComponentModel
Imports System.Workflow.ComponentModel.Design
Imports System.Workflow.ComponentModel.Compiler
Imports System.Workflow.Runtime
Imports System.Workflow.Activities
Imports System.Workflow.Activities.Rules

Imports System.ComponentModel

Imports WelraTix
Partial Public Class Block_StartTrain
    Inherits System.Workflow.ComponentModel.Activity

    ''' <summary>
    ''' Backing stores for the five designer properties. UseActiveBlock, BlockName and
    ''' BlockOrdinalNo choose the block; Direction and StartTrain fill the request.
    ''' </summary>
    Public Shared UseActiveBlockProperty As DependencyProperty = DependencyProperty.Register("UseActiveBlock", GetType(Boolean), GetType(Block_StartTrain))
    Public Shared BlockNameProperty As DependencyProperty = DependencyProperty.Register("BlockName", GetType(String), GetType(Block_StartTrain))
    Public Shared BlockOrdinalNoProperty As DependencyProperty = DependencyProperty.Register("BlockOrdinalNo", GetType(Integer), GetType(Block_StartTrain))
    Public Shared DirectionProperty As DependencyProperty = DependencyProperty.Register("Direction", GetType([WelraTix].Block.STARTInfo_Direction), GetType(Block_StartTrain))
    Public Shared StartTrainProperty As DependencyProperty = DependencyProperty.Register("StartTrain", GetType(Boolean), GetType(Block_StartTrain))

#Region "properties"

    <PROPCategory("Block_SetTrain_GROUP_Block")> _
    <PROPDescription("Block_SetTrain_UseActiveBlock_Desc")> _
    <PROPName("Block_SetTrain_UseActiveBlock_Name")> _
    <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)> _
    Public Property UseActiveBlock() As Boolean
        Get
            Return CType(GetValue(UseActiveBlockProperty), Boolean)
        End Get
        Set(ByVal value As Boolean)
            SetValue(UseActiveBlockProperty, value)
        End Set
    End Property

    <PROPCategory("Block_SetTrain_GROUP_Block")> _
    <PROPDescription("Block_SetTrain_BlockName_Desc")> _
    <PROPName("Block_SetTrain_BlockName_Name")> _
    <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)> _
    Public Property BlockName() As String
        Get
            Return CType(GetValue(BlockNameProperty), String)
        End Get
        Set(ByVal value As String)
            SetValue(BlockNameProperty, value)
            ' A non-empty name switches off UseActiveBlock, because Execute checks that flag
            ' before looking at the name.
            If value IsNot Nothing AndAlso value.Length > 0 Then
                Me.UseActiveBlock = False
            End If
        End Set
    End Property

    <PROPCategory("Block_SetTrain_GROUP_Block")> _
    <PROPDescription("Block_SetTrain_BlockOrdinalNo_Desc")> _
    <PROPName("Block_SetTrain_BlockOrdinalNo_Name")> _
    <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)> _
    Public Property BlockOrdinalNo() As Integer
        Get
            Return CType(GetValue(BlockOrdinalNoProperty), Integer)
        End Get
        Set(ByVal value As Integer)
            SetValue(BlockOrdinalNoProperty, value)
            ' An Integer compared with Nothing is compared with 0, so any non-zero value, even a
            ' negative one, turns the flag off, while 0 leaves it unchanged.
            If value <> Nothing Then
                Me.UseActiveBlock = False
            End If
        End Set
    End Property

    <PROPCategory("Block_SetTrain_GROUP_Start")> _
    <PROPDescription("Block_SetTrain_Direction_Desc")> _
    <PROPName("Block_SetTrain_Direction_Name")> _
    <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)> _
    Public Property Direction() As [WelraTix].Block.STARTInfo_Direction
        Get
            Return CType(GetValue(DirectionProperty), [WelraTix].Block.STARTInfo_Direction)
        End Get
        Set(ByVal value As [WelraTix].Block.STARTInfo_Direction)
            SetValue(DirectionProperty, value)
        End Set
    End Property

    <PROPCategory("Block_SetTrain_GROUP_Start")> _
    <PROPDescription("Block_SetTrain_StartTrain_Desc")> _
    <PROPName("Block_SetTrain_StartTrain_Name")> _
    <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)> _
    Public Property StartTrain() As Boolean
        Get
            Return CType(GetValue(StartTrainProperty), Boolean)
        End Get
        Set(ByVal value As Boolean)
            SetValue(StartTrainProperty, value)
        End Set
    End Property

#End Region

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' The defaults make a new activity start the active block's train without changing its
        ' direction.
        UseActiveBlock = True
        Direction = [WelraTix].Block.STARTInfo_Direction.DontChange
        StartTrain = True
    End Sub
    Protected Overrides Function Execute(ByVal ctx As ActivityExecutionContext) As ActivityExecutionStatus
        Dim wf As WorkflowBase = WFEngine.GetWorkflowBase(Me)
        Dim bk As Block = Nothing
        ' The order of choice is: active-block flag, then a non-empty name, then the ordinal.
        If Me.UseActiveBlock Then
            If wf.ActiveBlock Is Nothing Then
                Throw New ApplicationException(My.Resources.Block_StartTrain_Err)
            Else
                bk = wf.ActiveBlock
            End If
        ElseIf Me.BlockName IsNot Nothing AndAlso Me.BlockName.Length > 0 Then
            ' The first exact name match is taken. A later block with the same name is never used,
            ' and no match throws with the searched name in the message.
            For Each bk2 As Block In wf.Engine.Blocks
                If bk2.Name = BlockName Then
                    bk = bk2
                    Exit For
                End If
            Next
            If bk Is Nothing Then Throw New ApplicationException(String.Format(My.Resources.Block_StartTrain_CantFind, BlockName))
        Else
            ' The ordinal counts from 1, so with 3 blocks the values 1 to 3 map to indexes 0 to 2.
            ' An unset ordinal of 0 throws here.
            If BlockOrdinalNo < 1 OrElse BlockOrdinalNo > wf.Engine.Blocks.Count Then
                Throw New ApplicationException(My.Resources.Block_StartTrain_CantFind2)
            End If
            bk = wf.Engine.Blocks(BlockOrdinalNo - 1)
        End If

        Dim argin As New Block.STARTInfo
        argin.Direction = Me.Direction
        ' The Boolean chooses between the two modes only; the direction is copied as it is,
        ' including DontChange.
        If Me.StartTrain Then argin.Mode = Block.STARTInfo_Modes.StartTrain Else argin.Mode = Block.STARTInfo_Modes.DontStartTrain
        argin.SourceName = "Event"
        ' RUN is called directly with no callback and no wait. Only an exception thrown during
        ' this call faults the activity.
        bk.RUN(argin)

        Return ActivityExecutionStatus.Closed
    End Function

End Class
