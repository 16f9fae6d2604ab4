Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("BrilaVia.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property AutoRun_Change_CantFind() As String
            Get
                Return ResourceManager.GetString("AutoRun_Change_CantFind", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AutoRun_Change_DeviceName_Desc() As String
            Get
                Return ResourceManager.GetString("AutoRun_Change_DeviceName_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AutoRun_Change_DeviceName_Name() As String
            Get
                Return ResourceManager.GetString("AutoRun_Change_DeviceName_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AutoRun_Change_GROUP_AutoRun() As String
            Get
                Return ResourceManager.GetString("AutoRun_Change_GROUP_AutoRun", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AutoRun_Change_State_Desc() As String
            Get
                Return ResourceManager.GetString("AutoRun_Change_State_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AutoRun_Change_State_Name() As String
            Get
                Return ResourceManager.GetString("AutoRun_Change_State_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Block_SetPassage_Block2Name_Desc() As String
            Get
                Return ResourceManager.GetString("Block_SetPassage_Block2Name_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Block_SetPassage_Block2Name_Name() As String
            Get
                Return ResourceManager.GetString("Block_SetPassage_Block2Name_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Block_SetPassage_Block2OrdinalNo_Desc() As String
            Get
                Return ResourceManager.GetString("Block_SetPassage_Block2OrdinalNo_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Block_SetPassage_Block2OrdinalNo_Name() As String
            Get
                Return ResourceManager.GetString("Block_SetPassage_Block2OrdinalNo_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Block_SetPassage_BlockName_Desc() As String
            Get
                Return ResourceManager.GetString("Block_SetPassage_BlockName_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Block_SetPassage_BlockName_Name() As String
            Get
                Return ResourceManager.GetString("Block_SetPassage_BlockName_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Block_SetPassage_BlockOrdinalNo_Desc() As String
            Get
                Return ResourceManager.GetString("Block_SetPassage_BlockOrdinalNo_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Block_SetPassage_BlockOrdinalNo_Name() As String
            Get
                Return ResourceManager.GetString("Block_SetPassage_BlockOrdinalNo_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Block_SetPassage_GROUP_Block1End() As String
            Get
                Return ResourceManager.GetString("Block_SetPassage_GROUP_Block1End", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Block_SetPassage_GROUP_Block1Start() As String
            Get
                Return ResourceManager.GetString("Block_SetPassage_GROUP_Block1Start", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Block_SetPassage_StartEnd_Desc() As String
            Get
                Return ResourceManager.GetString("Block_SetPassage_StartEnd_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Block_SetPassage_StartEnd_Name() As String
            Get
                Return ResourceManager.GetString("Block_SetPassage_StartEnd_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Block_SetPassage_StopEnd_Desc() As String
            Get
                Return ResourceManager.GetString("Block_SetPassage_StopEnd_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Block_SetPassage_StopEnd_Name() As String
            Get
                Return ResourceManager.GetString("Block_SetPassage_StopEnd_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Block_SetPassage_UseActiveBlock_Desc() As String
            Get
                Return ResourceManager.GetString("Block_SetPassage_UseActiveBlock_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Block_SetPassage_UseActiveBlock_Name() As String
            Get
                Return ResourceManager.GetString("Block_SetPassage_UseActiveBlock_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Block_SetPassage_UseActiveBlock2_Desc() As String
            Get
                Return ResourceManager.GetString("Block_SetPassage_UseActiveBlock2_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Block_SetPassage_UseActiveBlock2_Name() As String
            Get
                Return ResourceManager.GetString("Block_SetPassage_UseActiveBlock2_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Block_SetTrain_BlockName_Desc() As String
            Get
                Return ResourceManager.GetString("Block_SetTrain_BlockName_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Block_SetTrain_BlockName_Name() As String
            Get
                Return ResourceManager.GetString("Block_SetTrain_BlockName_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Block_SetTrain_BlockOrdinalNo_Desc() As String
            Get
                Return ResourceManager.GetString("Block_SetTrain_BlockOrdinalNo_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Block_SetTrain_BlockOrdinalNo_Name() As String
            Get
                Return ResourceManager.GetString("Block_SetTrain_BlockOrdinalNo_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Block_SetTrain_Direction_Desc() As String
            Get
                Return ResourceManager.GetString("Block_SetTrain_Direction_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Block_SetTrain_Direction_Name() As String
            Get
                Return ResourceManager.GetString("Block_SetTrain_Direction_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Block_SetTrain_GROUP_Block() As String
            Get
                Return ResourceManager.GetString("Block_SetTrain_GROUP_Block", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Block_SetTrain_GROUP_Start() As String
            Get
                Return ResourceManager.GetString("Block_SetTrain_GROUP_Start", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Block_SetTrain_StartTrain_Desc() As String
            Get
                Return ResourceManager.GetString("Block_SetTrain_StartTrain_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Block_SetTrain_StartTrain_Name() As String
            Get
                Return ResourceManager.GetString("Block_SetTrain_StartTrain_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Block_SetTrain_UseActiveBlock_Desc() As String
            Get
                Return ResourceManager.GetString("Block_SetTrain_UseActiveBlock_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Block_SetTrain_UseActiveBlock_Name() As String
            Get
                Return ResourceManager.GetString("Block_SetTrain_UseActiveBlock_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Block_StartTrain_CantFind() As String
            Get
                Return ResourceManager.GetString("Block_StartTrain_CantFind", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Block_StartTrain_CantFind2() As String
            Get
                Return ResourceManager.GetString("Block_StartTrain_CantFind2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Block_StartTrain_Err() As String
            Get
                Return ResourceManager.GetString("Block_StartTrain_Err", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Block_StartTrain_SetErr() As String
            Get
                Return ResourceManager.GetString("Block_StartTrain_SetErr", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Device_Change_CantFind() As String
            Get
                Return ResourceManager.GetString("Device_Change_CantFind", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Device_Change_CantFind2() As String
            Get
                Return ResourceManager.GetString("Device_Change_CantFind2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Device_Change_DeviceName_Desc() As String
            Get
                Return ResourceManager.GetString("Device_Change_DeviceName_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Device_Change_DeviceName_Name() As String
            Get
                Return ResourceManager.GetString("Device_Change_DeviceName_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Device_Change_DeviceOrdinalNo_Desc() As String
            Get
                Return ResourceManager.GetString("Device_Change_DeviceOrdinalNo_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Device_Change_DeviceOrdinalNo_Name() As String
            Get
                Return ResourceManager.GetString("Device_Change_DeviceOrdinalNo_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Device_Change_Err() As String
            Get
                Return ResourceManager.GetString("Device_Change_Err", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Device_Change_GROUP_Device() As String
            Get
                Return ResourceManager.GetString("Device_Change_GROUP_Device", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Device_Change_GROUP_State() As String
            Get
                Return ResourceManager.GetString("Device_Change_GROUP_State", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Device_Change_State_Desc() As String
            Get
                Return ResourceManager.GetString("Device_Change_State_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Device_Change_State_Name() As String
            Get
                Return ResourceManager.GetString("Device_Change_State_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Device_Change_UseActiveDevice_Desc() As String
            Get
                Return ResourceManager.GetString("Device_Change_UseActiveDevice_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Device_Change_UseActiveDevice_Name() As String
            Get
                Return ResourceManager.GetString("Device_Change_UseActiveDevice_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Engine_Change_Direction_Desc() As String
            Get
                Return ResourceManager.GetString("Engine_Change_Direction_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Engine_Change_Direction_Name() As String
            Get
                Return ResourceManager.GetString("Engine_Change_Direction_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Engine_Change_EmergencyStop_Desc() As String
            Get
                Return ResourceManager.GetString("Engine_Change_EmergencyStop_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Engine_Change_EmergencyStop_Name() As String
            Get
                Return ResourceManager.GetString("Engine_Change_EmergencyStop_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Engine_Change_EngineAddress_Desc() As String
            Get
                Return ResourceManager.GetString("Engine_Change_EngineAddress_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Engine_Change_EngineAddress_Name() As String
            Get
                Return ResourceManager.GetString("Engine_Change_EngineAddress_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Engine_Change_EngineName_Desc() As String
            Get
                Return ResourceManager.GetString("Engine_Change_EngineName_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Engine_Change_EngineName_Name() As String
            Get
                Return ResourceManager.GetString("Engine_Change_EngineName_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Engine_Change_EngineOrdinalNo_Desc() As String
            Get
                Return ResourceManager.GetString("Engine_Change_EngineOrdinalNo_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Engine_Change_EngineOrdinalNo_Name() As String
            Get
                Return ResourceManager.GetString("Engine_Change_EngineOrdinalNo_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Engine_Change_Fx_Desc() As String
            Get
                Return ResourceManager.GetString("Engine_Change_Fx_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Engine_Change_GROUP_Engine() As String
            Get
                Return ResourceManager.GetString("Engine_Change_GROUP_Engine", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Engine_Change_GROUP_Funtions() As String
            Get
                Return ResourceManager.GetString("Engine_Change_GROUP_Funtions", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Engine_Change_GROUP_Speed() As String
            Get
                Return ResourceManager.GetString("Engine_Change_GROUP_Speed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Engine_Change_GROUP_SpeedRandom() As String
            Get
                Return ResourceManager.GetString("Engine_Change_GROUP_SpeedRandom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Engine_Change_GROUP_Stop() As String
            Get
                Return ResourceManager.GetString("Engine_Change_GROUP_Stop", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Engine_Change_Lights_Desc() As String
            Get
                Return ResourceManager.GetString("Engine_Change_Lights_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Engine_Change_Lights_Name() As String
            Get
                Return ResourceManager.GetString("Engine_Change_Lights_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Engine_Change_Speed_Desc() As String
            Get
                Return ResourceManager.GetString("Engine_Change_Speed_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Engine_Change_Speed_Name() As String
            Get
                Return ResourceManager.GetString("Engine_Change_Speed_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Engine_Change_SpeedMax_Desc() As String
            Get
                Return ResourceManager.GetString("Engine_Change_SpeedMax_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Engine_Change_SpeedMax_Name() As String
            Get
                Return ResourceManager.GetString("Engine_Change_SpeedMax_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Engine_Change_SpeedMin_Desc() As String
            Get
                Return ResourceManager.GetString("Engine_Change_SpeedMin_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Engine_Change_SpeedMin_Name() As String
            Get
                Return ResourceManager.GetString("Engine_Change_SpeedMin_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Engine_Change_SpeedValue_Desc() As String
            Get
                Return ResourceManager.GetString("Engine_Change_SpeedValue_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Engine_Change_SpeedValue_Name() As String
            Get
                Return ResourceManager.GetString("Engine_Change_SpeedValue_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Engine_Change_UseActiveEngine_Desc() As String
            Get
                Return ResourceManager.GetString("Engine_Change_UseActiveEngine_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Engine_Change_UseActiveEngine_Name() As String
            Get
                Return ResourceManager.GetString("Engine_Change_UseActiveEngine_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Engine_ChangeSpDir_CantFind() As String
            Get
                Return ResourceManager.GetString("Engine_ChangeSpDir_CantFind", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Engine_ChangeSpDir_CantFind2() As String
            Get
                Return ResourceManager.GetString("Engine_ChangeSpDir_CantFind2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Engine_ChangeSpDir_CantFind3() As String
            Get
                Return ResourceManager.GetString("Engine_ChangeSpDir_CantFind3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Engine_ChangeSpDir_Err() As String
            Get
                Return ResourceManager.GetString("Engine_ChangeSpDir_Err", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Expressions_Argument_ActiveBlock_Desc() As String
            Get
                Return ResourceManager.GetString("Expressions_Argument_ActiveBlock_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Expressions_Argument_ActiveBlock_Name() As String
            Get
                Return ResourceManager.GetString("Expressions_Argument_ActiveBlock_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Expressions_Argument_ActiveTrain_Desc() As String
            Get
                Return ResourceManager.GetString("Expressions_Argument_ActiveTrain_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Expressions_Argument_ActiveTrain_Name() As String
            Get
                Return ResourceManager.GetString("Expressions_Argument_ActiveTrain_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Expressions_Argument1_Desc() As String
            Get
                Return ResourceManager.GetString("Expressions_Argument1_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Expressions_Argument1_Name() As String
            Get
                Return ResourceManager.GetString("Expressions_Argument1_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Expressions_Argument2_Desc() As String
            Get
                Return ResourceManager.GetString("Expressions_Argument2_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Expressions_Argument2_Name() As String
            Get
                Return ResourceManager.GetString("Expressions_Argument2_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Expressions_Argument3_Desc() As String
            Get
                Return ResourceManager.GetString("Expressions_Argument3_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Expressions_Argument3_Name() As String
            Get
                Return ResourceManager.GetString("Expressions_Argument3_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Expressions_Argument4_Desc() As String
            Get
                Return ResourceManager.GetString("Expressions_Argument4_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Expressions_Argument4_Name() As String
            Get
                Return ResourceManager.GetString("Expressions_Argument4_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Expressions_Argument5_Desc() As String
            Get
                Return ResourceManager.GetString("Expressions_Argument5_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Expressions_Argument5_Name() As String
            Get
                Return ResourceManager.GetString("Expressions_Argument5_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Expressions_GROUP_ArgumentOverrides() As String
            Get
                Return ResourceManager.GetString("Expressions_GROUP_ArgumentOverrides", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Expressions_GROUP_Expression() As String
            Get
                Return ResourceManager.GetString("Expressions_GROUP_Expression", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Expressions_GROUP_SaveAsOverrides() As String
            Get
                Return ResourceManager.GetString("Expressions_GROUP_SaveAsOverrides", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Expressions_GROUP_SaveTo() As String
            Get
                Return ResourceManager.GetString("Expressions_GROUP_SaveTo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Expressions_Op_Add() As String
            Get
                Return ResourceManager.GetString("Expressions_Op_Add", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Expressions_Operation1_Desc() As String
            Get
                Return ResourceManager.GetString("Expressions_Operation1_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Expressions_Operation1_Name() As String
            Get
                Return ResourceManager.GetString("Expressions_Operation1_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Expressions_Operation2_Desc() As String
            Get
                Return ResourceManager.GetString("Expressions_Operation2_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Expressions_Operation2_Name() As String
            Get
                Return ResourceManager.GetString("Expressions_Operation2_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Expressions_Operation3_Desc() As String
            Get
                Return ResourceManager.GetString("Expressions_Operation3_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Expressions_Operation3_Name() As String
            Get
                Return ResourceManager.GetString("Expressions_Operation3_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Expressions_Operation4_Desc() As String
            Get
                Return ResourceManager.GetString("Expressions_Operation4_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Expressions_Operation4_Name() As String
            Get
                Return ResourceManager.GetString("Expressions_Operation4_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Expressions_SaveAs_ActiveBlock_Desc() As String
            Get
                Return ResourceManager.GetString("Expressions_SaveAs_ActiveBlock_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Expressions_SaveAs_ActiveBlock_Name() As String
            Get
                Return ResourceManager.GetString("Expressions_SaveAs_ActiveBlock_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Expressions_SaveAs_ActiveTrain_Desc() As String
            Get
                Return ResourceManager.GetString("Expressions_SaveAs_ActiveTrain_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Expressions_SaveAs_ActiveTrain_Name() As String
            Get
                Return ResourceManager.GetString("Expressions_SaveAs_ActiveTrain_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Expressions_SaveAsBoolean_Desc() As String
            Get
                Return ResourceManager.GetString("Expressions_SaveAsBoolean_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Expressions_SaveAsBoolean_Name() As String
            Get
                Return ResourceManager.GetString("Expressions_SaveAsBoolean_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Expressions_SaveAsDouble_Desc() As String
            Get
                Return ResourceManager.GetString("Expressions_SaveAsDouble_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Expressions_SaveAsDouble_Name() As String
            Get
                Return ResourceManager.GetString("Expressions_SaveAsDouble_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Expressions_SaveAsInteger_Desc() As String
            Get
                Return ResourceManager.GetString("Expressions_SaveAsInteger_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Expressions_SaveAsInteger_Name() As String
            Get
                Return ResourceManager.GetString("Expressions_SaveAsInteger_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Expressions_SaveAsString_Desc() As String
            Get
                Return ResourceManager.GetString("Expressions_SaveAsString_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Expressions_SaveAsString_Name() As String
            Get
                Return ResourceManager.GetString("Expressions_SaveAsString_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Expressions_SaveAsTimeSpan_Desc() As String
            Get
                Return ResourceManager.GetString("Expressions_SaveAsTimeSpan_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Expressions_SaveAsTimeSpan_Name() As String
            Get
                Return ResourceManager.GetString("Expressions_SaveAsTimeSpan_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ForLoop_Activity_CurrentValue_Desc() As String
            Get
                Return ResourceManager.GetString("ForLoop_Activity_CurrentValue_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ForLoop_Activity_CurrentValue_Name() As String
            Get
                Return ResourceManager.GetString("ForLoop_Activity_CurrentValue_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ForLoop_Activity_EndValue_Desc() As String
            Get
                Return ResourceManager.GetString("ForLoop_Activity_EndValue_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ForLoop_Activity_EndValue_Name() As String
            Get
                Return ResourceManager.GetString("ForLoop_Activity_EndValue_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ForLoop_Activity_GROUP_SaveTo() As String
            Get
                Return ResourceManager.GetString("ForLoop_Activity_GROUP_SaveTo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ForLoop_Activity_GROUP_Values() As String
            Get
                Return ResourceManager.GetString("ForLoop_Activity_GROUP_Values", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ForLoop_Activity_HelpText() As String
            Get
                Return ResourceManager.GetString("ForLoop_Activity_HelpText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ForLoop_Activity_StartValue_Desc() As String
            Get
                Return ResourceManager.GetString("ForLoop_Activity_StartValue_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ForLoop_Activity_StartValue_Name() As String
            Get
                Return ResourceManager.GetString("ForLoop_Activity_StartValue_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ForLoop_Activity_StepValue_Desc() As String
            Get
                Return ResourceManager.GetString("ForLoop_Activity_StepValue_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ForLoop_Activity_StepValue_Name() As String
            Get
                Return ResourceManager.GetString("ForLoop_Activity_StepValue_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Message_Activity_GROUP() As String
            Get
                Return ResourceManager.GetString("Message_Activity_GROUP", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Message_Activity_Message_Desc() As String
            Get
                Return ResourceManager.GetString("Message_Activity_Message_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Message_Activity_Message_Name() As String
            Get
                Return ResourceManager.GetString("Message_Activity_Message_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlaySound_Activity_FileToPlay_Desc() As String
            Get
                Return ResourceManager.GetString("PlaySound_Activity_FileToPlay_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlaySound_Activity_FileToPlay_Name() As String
            Get
                Return ResourceManager.GetString("PlaySound_Activity_FileToPlay_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlaySound_Activity_GROUP() As String
            Get
                Return ResourceManager.GetString("PlaySound_Activity_GROUP", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlaySound_Activity_WaitToComplete_Desc() As String
            Get
                Return ResourceManager.GetString("PlaySound_Activity_WaitToComplete_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlaySound_Activity_WaitToComplete_Name() As String
            Get
                Return ResourceManager.GetString("PlaySound_Activity_WaitToComplete_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Semaphore_Change_CantFind() As String
            Get
                Return ResourceManager.GetString("Semaphore_Change_CantFind", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Semaphore_Change_GROUP_Semaphore() As String
            Get
                Return ResourceManager.GetString("Semaphore_Change_GROUP_Semaphore", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Semaphore_Change_GROUP_Signal() As String
            Get
                Return ResourceManager.GetString("Semaphore_Change_GROUP_Signal", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Semaphore_Change_SemaphoreName_Desc() As String
            Get
                Return ResourceManager.GetString("Semaphore_Change_SemaphoreName_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Semaphore_Change_SemaphoreName_Name() As String
            Get
                Return ResourceManager.GetString("Semaphore_Change_SemaphoreName_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Semaphore_Change_SignalNo_Desc() As String
            Get
                Return ResourceManager.GetString("Semaphore_Change_SignalNo_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Semaphore_Change_SignalNo_Name() As String
            Get
                Return ResourceManager.GetString("Semaphore_Change_SignalNo_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Switch_Change_CantFind() As String
            Get
                Return ResourceManager.GetString("Switch_Change_CantFind", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Switch_Change_CantFind2() As String
            Get
                Return ResourceManager.GetString("Switch_Change_CantFind2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Switch_Change_Err() As String
            Get
                Return ResourceManager.GetString("Switch_Change_Err", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Switch_Change_GROUP_3WaySwitch() As String
            Get
                Return ResourceManager.GetString("Switch_Change_GROUP_3WaySwitch", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Switch_Change_GROUP_State() As String
            Get
                Return ResourceManager.GetString("Switch_Change_GROUP_State", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Switch_Change_GROUP_Switch() As String
            Get
                Return ResourceManager.GetString("Switch_Change_GROUP_Switch", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Switch_Change_State_Desc() As String
            Get
                Return ResourceManager.GetString("Switch_Change_State_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Switch_Change_State_Name() As String
            Get
                Return ResourceManager.GetString("Switch_Change_State_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Switch_Change_SwitchName_Desc() As String
            Get
                Return ResourceManager.GetString("Switch_Change_SwitchName_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Switch_Change_SwitchName_Name() As String
            Get
                Return ResourceManager.GetString("Switch_Change_SwitchName_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Switch_Change_SwitchOrdinalNo_Desc() As String
            Get
                Return ResourceManager.GetString("Switch_Change_SwitchOrdinalNo_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Switch_Change_SwitchOrdinalNo_Name() As String
            Get
                Return ResourceManager.GetString("Switch_Change_SwitchOrdinalNo_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Switch_Change_SwitchSubNumber_Desc() As String
            Get
                Return ResourceManager.GetString("Switch_Change_SwitchSubNumber_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Switch_Change_SwitchSubNumber_Name() As String
            Get
                Return ResourceManager.GetString("Switch_Change_SwitchSubNumber_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Switch_Change_UseActiveSwitch_Desc() As String
            Get
                Return ResourceManager.GetString("Switch_Change_UseActiveSwitch_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Switch_Change_UseActiveSwitch_Name() As String
            Get
                Return ResourceManager.GetString("Switch_Change_UseActiveSwitch_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TimeTable_Change_CantFind() As String
            Get
                Return ResourceManager.GetString("TimeTable_Change_CantFind", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TimeTable_Change_DeviceName_Desc() As String
            Get
                Return ResourceManager.GetString("TimeTable_Change_DeviceName_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TimeTable_Change_DeviceName_Name() As String
            Get
                Return ResourceManager.GetString("TimeTable_Change_DeviceName_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TimeTable_Change_GROUP_TimeTable() As String
            Get
                Return ResourceManager.GetString("TimeTable_Change_GROUP_TimeTable", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TimeTable_Change_State_Desc() As String
            Get
                Return ResourceManager.GetString("TimeTable_Change_State_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TimeTable_Change_State_Name() As String
            Get
                Return ResourceManager.GetString("TimeTable_Change_State_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property WFEngine_Compilling() As String
            Get
                Return ResourceManager.GetString("WFEngine_Compilling", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property WFEngine_ErrorInCom() As String
            Get
                Return ResourceManager.GetString("WFEngine_ErrorInCom", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
