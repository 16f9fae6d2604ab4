' Sets a passage between two blocks. Each end is chosen in one of three ways: the workflow's
' active block, a block in the engine list whose name matches, or a 1-based position in that list.
' Both ends are resolved the same way but independently, so they may be the same block.
' SetPassageToBlock is then called on the first block with the chosen start end, the second block,
' the chosen stop end and a callback. The activity waits up to 20 seconds and wraps any error that
' comes back with both block names.
Imports System.Workflow.ComponentModel
Imports System.Workflow.ComponentModel.Design
Imports System.Workflow.ComponentModel.Compiler
Imports System.Workflow.Runtime
Imports System.Workflow.Activities
Imports System.Workflow.Activities.Rules

Imports System.ComponentModel

Imports WelraTix
Partial Public Class Block_SetPassage
    Inherits System.Workflow.ComponentModel.Activity

    ''' <summary>
    ''' These four properties pick the first block and its end; the second group below, ending in 2,
    ''' picks the second block and its end in the same way.
    ''' </summary>
    Public Shared UseActiveBlockProperty As DependencyProperty = DependencyProperty.Register("UseActiveBlock", GetType(Boolean), GetType(Block_SetPassage))
    Public Shared BlockNameProperty As DependencyProperty = DependencyProperty.Register("BlockName", GetType(String), GetType(Block_SetPassage))
    Public Shared BlockOrdinalNoProperty As DependencyProperty = DependencyProperty.Register("BlockOrdinalNo", GetType(Integer), GetType(Block_SetPassage))
    Public Shared StartEndProperty As DependencyProperty = DependencyProperty.Register("StartEnd", GetType([WelraTix].Block.BlockEnds), GetType(Block_SetPassage))

    ''' <summary>
    ''' UseActiveBlock2 is not given a value in the constructor, unlike UseActiveBlock.
    ''' </summary>
    Public Shared UseActiveBlock2Property As DependencyProperty = DependencyProperty.Register("UseActiveBlock2", GetType(Boolean), GetType(Block_SetPassage))
    Public Shared Block2NameProperty As DependencyProperty = DependencyProperty.Register("Block2Name", GetType(String), GetType(Block_SetPassage))
    Public Shared Block2OrdinalNoProperty As DependencyProperty = DependencyProperty.Register("Block2OrdinalNo", GetType(Integer), GetType(Block_SetPassage))
    Public Shared StopEndProperty As DependencyProperty = DependencyProperty.Register("StopEnd", GetType([WelraTix].Block.BlockEnds), GetType(Block_SetPassage))

#Region "properties"

    <PROPCategory("Block_SetPassage_GROUP_Block1Start")> _
    <PROPDescription("Block_SetPassage_UseActiveBlock_Desc")> _
    <PROPName("Block_SetPassage_UseActiveBlock_Name")> _
    <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)> _
    Public Property UseActiveBlock() As Boolean
        Get
            Return CType(GetValue(UseActiveBlockProperty), Boolean)
        End Get
        Set(ByVal value As Boolean)
            SetValue(UseActiveBlockProperty, value)
        End Set
    End Property

    <PROPCategory("Block_SetPassage_GROUP_Block1Start")> _
    <PROPDescription("Block_SetPassage_BlockName_Desc")> _
    <PROPName("Block_SetPassage_BlockName_Name")> _
    <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)> _
    Public Property BlockName() As String
        Get
            Return CType(GetValue(BlockNameProperty), String)
        End Get
        Set(ByVal value As String)
            SetValue(BlockNameProperty, value)
            ' A non-empty name clears UseActiveBlock, because Execute tests the flag first and
            ' would otherwise ignore the name. If the flag is set back to True after the name, the
            ' name is ignored again.
            If value IsNot Nothing AndAlso value.Length > 0 Then
                Me.UseActiveBlock = False
            End If
        End Set
    End Property

    <PROPCategory("Block_SetPassage_GROUP_Block1Start")> _
    <PROPDescription("Block_SetPassage_BlockOrdinalNo_Desc")> _
    <PROPName("Block_SetPassage_BlockOrdinalNo_Name")> _
    <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)> _
    Public Property BlockOrdinalNo() As Integer
        Get
            Return CType(GetValue(BlockOrdinalNoProperty), Integer)
        End Get
        Set(ByVal value As Integer)
            SetValue(BlockOrdinalNoProperty, value)
            ' Comparing an Integer with Nothing compares it with 0, so any non-zero ordinal, even
            ' a negative one, clears UseActiveBlock, while setting 0 leaves the flag as it was.
            If value <> Nothing Then
                Me.UseActiveBlock = False
            End If
        End Set
    End Property

    <PROPCategory("Block_SetPassage_GROUP_Block1Start")> _
    <PROPDescription("Block_SetPassage_StartEnd_Desc")> _
    <PROPName("Block_SetPassage_StartEnd_Name")> _
    <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)> _
    Public Property StartEnd() As [WelraTix].Block.BlockEnds
        Get
            Return CType(GetValue(StartEndProperty), [WelraTix].Block.BlockEnds)
        End Get
        Set(ByVal value As [WelraTix].Block.BlockEnds)
            SetValue(StartEndProperty, value)
        End Set
    End Property

    <PROPCategory("Block_SetPassage_GROUP_Block1End")> _
    <PROPDescription("Block_SetPassage_UseActiveBlock2_Desc")> _
    <PROPName("Block_SetPassage_UseActiveBlock2_Name")> _
    <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)> _
    Public Property UseActiveBlock2() As Boolean
        Get
            Return CType(GetValue(UseActiveBlock2Property), Boolean)
        End Get
        Set(ByVal value As Boolean)
            SetValue(UseActiveBlock2Property, value)
        End Set
    End Property

    <PROPCategory("Block_SetPassage_GROUP_Block1End")> _
    <PROPDescription("Block_SetPassage_Block2Name_Desc")> _
    <PROPName("Block_SetPassage_Block2Name_Name")> _
    <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)> _
    Public Property Block2Name() As String
        Get
            Return CType(GetValue(Block2NameProperty), String)
        End Get
        Set(ByVal value As String)
            SetValue(Block2NameProperty, value)
            ' Same rule as BlockName: a non-empty name turns off UseActiveBlock2 so that Execute
            ' uses the name.
            If value IsNot Nothing AndAlso value.Length > 0 Then
                Me.UseActiveBlock2 = False
            End If
        End Set
    End Property

    <PROPCategory("Block_SetPassage_GROUP_Block1End")> _
    <PROPDescription("Block_SetPassage_Block2OrdinalNo_Desc")> _
    <PROPName("Block_SetPassage_Block2OrdinalNo_Name")> _
    <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)> _
    Public Property Block2OrdinalNo() As Integer
        Get
            Return CType(GetValue(Block2OrdinalNoProperty), Integer)
        End Get
        Set(ByVal value As Integer)
            SetValue(Block2OrdinalNoProperty, value)
            ' As for BlockOrdinalNo, any value other than 0 clears UseActiveBlock2.
            If value <> Nothing Then
                Me.UseActiveBlock2 = False
            End If
        End Set
    End Property

    <PROPCategory("Block_SetPassage_GROUP_Block1End")> _
    <PROPDescription("Block_SetPassage_StopEnd_Desc")> _
    <PROPName("Block_SetPassage_StopEnd_Name")> _
    <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)> _
    Public Property StopEnd() As [WelraTix].Block.BlockEnds
        Get
            Return CType(GetValue(StopEndProperty), [WelraTix].Block.BlockEnds)
        End Get
        Set(ByVal value As [WelraTix].Block.BlockEnds)
            SetValue(StopEndProperty, value)
        End Set
    End Property

#End Region

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' With the flag on by default, an activity that has neither a name nor an ordinal acts on
        ' the active block.
        Me.UseActiveBlock = True
    End Sub
    Protected Overrides Function Execute(ByVal ctx As ActivityExecutionContext) As ActivityExecutionStatus
        Dim wf As WorkflowBase = WFEngine.GetWorkflowBase(Me)
        Dim Block As Block = Nothing
        ' The order of choice is: the active-block flag first, then a non-empty name, then the
        ' ordinal. A name and an ordinal can both be set, but the ordinal is read only when the
        ' name is empty.
        If Me.UseActiveBlock Then
            If wf.ActiveBlock Is Nothing Then
                Throw New ApplicationException(My.Resources.Block_StartTrain_Err)
            Else
                Block = wf.ActiveBlock
            End If
        ElseIf Me.BlockName IsNot Nothing AndAlso Me.BlockName.Length > 0 Then
            ' Linear search of the engine's block list. The first block with an equal name wins,
            ' so a duplicate name later in the list is never reached.
            For Each bk As Block In wf.Engine.Blocks
                If bk.Name = Me.BlockName Then
                    Block = bk
                    Exit For
                End If
            Next
            If Block Is Nothing Then Throw New ApplicationException(String.Format(My.Resources.Block_StartTrain_CantFind, BlockName))
        Else
            ' The ordinal is 1-based. With 5 blocks, an ordinal of 5 maps to index 4, while 0 or 6
            ' throws. An unset ordinal is 0, so it lands here and throws when no name is given and
            ' the flag is off.
            If BlockOrdinalNo < 1 OrElse BlockOrdinalNo > wf.Engine.Blocks.Count Then
                Throw New ApplicationException(My.Resources.Block_StartTrain_CantFind2)
            End If
            Block = wf.Engine.Blocks(Me.BlockOrdinalNo - 1)
        End If


        ' The second block is resolved by the same three rules, using the properties ending in 2
        ' and the same resource messages.
        Dim Block2 As Block = Nothing
        If Me.UseActiveBlock2 Then
            If wf.ActiveBlock Is Nothing Then
                Throw New ApplicationException(My.Resources.Block_StartTrain_Err)
            Else
                Block2 = wf.ActiveBlock
            End If
        ElseIf Me.Block2Name IsNot Nothing AndAlso Me.Block2Name.Length > 0 Then
            For Each bk2 As Block In wf.Engine.Blocks
                If bk2.Name = Me.Block2Name Then
                    Block2 = bk2
                    Exit For
                End If
            Next
            If Block2 Is Nothing Then Throw New ApplicationException(String.Format(My.Resources.Block_StartTrain_CantFind, Block2Name))
        Else
            If Block2OrdinalNo < 1 OrElse Block2OrdinalNo > wf.Engine.Blocks.Count Then
                Throw New ApplicationException(My.Resources.Block_StartTrain_CantFind2)
            End If
            Block2 = wf.Engine.Blocks(Me.Block2OrdinalNo - 1)
        End If

        Dim cb As New EndOfJobCallback
        ' The call is made directly, not through the engine's SynchContx as in the auto-run and
        ' semaphore activities, and completion is reported through cb.
        Block.SetPassageToBlock(StartEnd, Block2, StopEnd, cb)
        ' Waits up to 20000 ms, which is 20 seconds. A non-null result is the error reported for
        ' the passage.
        Dim R As Exception = cb.WaitForEndOfJob(20000)
        ' The returned exception becomes the inner exception, and the message names the start
        ' block first and the stop block second.
        If R IsNot Nothing Then Throw New ApplicationException(String.Format(My.Resources.Block_StartTrain_SetErr, Block.Name, Block2.Name), R)
        Return ActivityExecutionStatus.Closed
    End Function

End Class
