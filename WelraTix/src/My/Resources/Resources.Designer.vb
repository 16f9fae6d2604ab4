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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("WelraTix.Resources", GetType(Resources).Assembly)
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

        Friend ReadOnly Property AutoPrzejazdy_BaseName() As String
            Get
                Return ResourceManager.GetString("AutoPrzejazdy_BaseName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AutoPrzejazdy_MinNoOfBlocks() As String
            Get
                Return ResourceManager.GetString("AutoPrzejazdy_MinNoOfBlocks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AutoPrzejazdy_MinTime() As String
            Get
                Return ResourceManager.GetString("AutoPrzejazdy_MinTime", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AutoPrzejazdy_SzukajPrzebiegu_CantFind() As String
            Get
                Return ResourceManager.GetString("AutoPrzejazdy_SzukajPrzebiegu_CantFind", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AutoPrzejazdy_SzukajPrzebiegu_Err() As String
            Get
                Return ResourceManager.GetString("AutoPrzejazdy_SzukajPrzebiegu_Err", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AutoPrzejazdy_SzukajPrzebiegu_NoEndBlock() As String
            Get
                Return ResourceManager.GetString("AutoPrzejazdy_SzukajPrzebiegu_NoEndBlock", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AutoPrzejazdy_SzukajPrzebiegu_NoOutgoingBlocks() As String
            Get
                Return ResourceManager.GetString("AutoPrzejazdy_SzukajPrzebiegu_NoOutgoingBlocks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AutoPrzejazdy_UstawionoPrzebieg_CantNextCourse() As String
            Get
                Return ResourceManager.GetString("AutoPrzejazdy_UstawionoPrzebieg_CantNextCourse", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AutoPrzejazdy_UstawionoPrzebieg_CantStartEngine() As String
            Get
                Return ResourceManager.GetString("AutoPrzejazdy_UstawionoPrzebieg_CantStartEngine", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AutoPrzejazdy_UstawPrzebieg_CantApply() As String
            Get
                Return ResourceManager.GetString("AutoPrzejazdy_UstawPrzebieg_CantApply", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AutoPrzejazdyBloki_BlokNotOnPanel() As String
            Get
                Return ResourceManager.GetString("AutoPrzejazdyBloki_BlokNotOnPanel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AutoPrzejazdyBloki_Letter_Reservation() As String
            Get
                Return ResourceManager.GetString("AutoPrzejazdyBloki_Letter_Reservation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AutoPrzejazdyBloki_Letter_Reverse() As String
            Get
                Return ResourceManager.GetString("AutoPrzejazdyBloki_Letter_Reverse", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AutoPrzejazdyBloki_NoEngine() As String
            Get
                Return ResourceManager.GetString("AutoPrzejazdyBloki_NoEngine", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AutoPrzejazdyBloki_Running() As String
            Get
                Return ResourceManager.GetString("AutoPrzejazdyBloki_Running", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AutoPrzejazdyBloki_WrongEngine() As String
            Get
                Return ResourceManager.GetString("AutoPrzejazdyBloki_WrongEngine", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Block_BlockEnds_0RightTopEnd() As String
            Get
                Return ResourceManager.GetString("Block_BlockEnds_0RightTopEnd", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Block_BlockEnds_1LeftBottomEnd() As String
            Get
                Return ResourceManager.GetString("Block_BlockEnds_1LeftBottomEnd", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BobEngine_CheckLib_LockedGUID() As String
            Get
                Return ResourceManager.GetString("BobEngine_CheckLib_LockedGUID", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BobEngine_CheckLib_LockedLicNo() As String
            Get
                Return ResourceManager.GetString("BobEngine_CheckLib_LockedLicNo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BobEngine_CheckLib_WrongFile() As String
            Get
                Return ResourceManager.GetString("BobEngine_CheckLib_WrongFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BobEngine_CheckLib_WrongLockFile() As String
            Get
                Return ResourceManager.GetString("BobEngine_CheckLib_WrongLockFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BobEngine_CheckLic_WrongFileType() As String
            Get
                Return ResourceManager.GetString("BobEngine_CheckLic_WrongFileType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BobEngine_CheckLic_WrongGUID() As String
            Get
                Return ResourceManager.GetString("BobEngine_CheckLic_WrongGUID", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BobEngine_CheckLic_WrongLicNo() As String
            Get
                Return ResourceManager.GetString("BobEngine_CheckLic_WrongLicNo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BobEngine_CheckLic_WrongPackageSymbol() As String
            Get
                Return ResourceManager.GetString("BobEngine_CheckLic_WrongPackageSymbol", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BobEngine_CheckLic_WrongProgramSymbol() As String
            Get
                Return ResourceManager.GetString("BobEngine_CheckLic_WrongProgramSymbol", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BobEngine_CheckLic_WrongVersion() As String
            Get
                Return ResourceManager.GetString("BobEngine_CheckLic_WrongVersion", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BobEngine_CopyReg_NoReg() As String
            Get
                Return ResourceManager.GetString("BobEngine_CopyReg_NoReg", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BobEngine_CreateReg_FileExists() As String
            Get
                Return ResourceManager.GetString("BobEngine_CreateReg_FileExists", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BobEngine_CreateReg_NoGuid() As String
            Get
                Return ResourceManager.GetString("BobEngine_CreateReg_NoGuid", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BobEngine_CreateReg_WrongCity() As String
            Get
                Return ResourceManager.GetString("BobEngine_CreateReg_WrongCity", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BobEngine_CreateReg_WrongCountry() As String
            Get
                Return ResourceManager.GetString("BobEngine_CreateReg_WrongCountry", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BobEngine_CreateReg_WrongEmail() As String
            Get
                Return ResourceManager.GetString("BobEngine_CreateReg_WrongEmail", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BobEngine_CreateReg_WrongLicNo() As String
            Get
                Return ResourceManager.GetString("BobEngine_CreateReg_WrongLicNo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BobEngine_CreateReg_WrongOwner() As String
            Get
                Return ResourceManager.GetString("BobEngine_CreateReg_WrongOwner", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BobEngine_Init_OutOfDate() As String
            Get
                Return ResourceManager.GetString("BobEngine_Init_OutOfDate", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BobEngine_Init_WrongVersion() As String
            Get
                Return ResourceManager.GetString("BobEngine_Init_WrongVersion", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BobEngine_Init_WrongYourDate() As String
            Get
                Return ResourceManager.GetString("BobEngine_Init_WrongYourDate", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BobEngine_Load_WrongFileType() As String
            Get
                Return ResourceManager.GetString("BobEngine_Load_WrongFileType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BobEngine_RegFile_Wrong() As String
            Get
                Return ResourceManager.GetString("BobEngine_RegFile_Wrong", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Corner0_LeftTop() As String
            Get
                Return ResourceManager.GetString("Corner0_LeftTop", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Corner1_Top() As String
            Get
                Return ResourceManager.GetString("Corner1_Top", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Corner2_RightTop() As String
            Get
                Return ResourceManager.GetString("Corner2_RightTop", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Corner3_Right() As String
            Get
                Return ResourceManager.GetString("Corner3_Right", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Corner4_RightBottom() As String
            Get
                Return ResourceManager.GetString("Corner4_RightBottom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Corner5_Bottom() As String
            Get
                Return ResourceManager.GetString("Corner5_Bottom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Corner6_LeftBottom() As String
            Get
                Return ResourceManager.GetString("Corner6_LeftBottom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Corner7_Left() As String
            Get
                Return ResourceManager.GetString("Corner7_Left", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CVSet_DefaultName() As String
            Get
                Return ResourceManager.GetString("CVSet_DefaultName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CVSet_ImportFromProlok_Desc1() As String
            Get
                Return ResourceManager.GetString("CVSet_ImportFromProlok_Desc1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CVSet_ImportFromProlok_Desc2() As String
            Get
                Return ResourceManager.GetString("CVSet_ImportFromProlok_Desc2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CVSet_ImportFromProlok_Desc3() As String
            Get
                Return ResourceManager.GetString("CVSet_ImportFromProlok_Desc3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CVSet_ImportFromProlok_GroupName() As String
            Get
                Return ResourceManager.GetString("CVSet_ImportFromProlok_GroupName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CVSet_ImportFromProlok_WrongFile() As String
            Get
                Return ResourceManager.GetString("CVSet_ImportFromProlok_WrongFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CVSet_List_ImportXML_NoCVs() As String
            Get
                Return ResourceManager.GetString("CVSet_List_ImportXML_NoCVs", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CVSet_List_SetUsedInLoc() As String
            Get
                Return ResourceManager.GetString("CVSet_List_SetUsedInLoc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CVSetGroup_DefaultName() As String
            Get
                Return ResourceManager.GetString("CVSetGroup_DefaultName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DCCItemName_AccessoryDecoder() As String
            Get
                Return ResourceManager.GetString("DCCItemName_AccessoryDecoder", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DCCItemName_AccessoryDecoderF1() As String
            Get
                Return ResourceManager.GetString("DCCItemName_AccessoryDecoderF1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DCCItemName_AccessoryDecoderFeedback() As String
            Get
                Return ResourceManager.GetString("DCCItemName_AccessoryDecoderFeedback", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DCCItemName_AccessoryDecoderOneFeed_NotStraight() As String
            Get
                Return ResourceManager.GetString("DCCItemName_AccessoryDecoderOneFeed_NotStraight", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DCCItemName_AccessoryDecoderOneFeed_Straight() As String
            Get
                Return ResourceManager.GetString("DCCItemName_AccessoryDecoderOneFeed_Straight", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DCCItemname_AccessoryDekoderAndFeedback() As String
            Get
                Return ResourceManager.GetString("DCCItemname_AccessoryDekoderAndFeedback", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DCCItemName_Feedback() As String
            Get
                Return ResourceManager.GetString("DCCItemName_Feedback", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DCCItemName_SwitchDecoder() As String
            Get
                Return ResourceManager.GetString("DCCItemName_SwitchDecoder", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DCCItemName_TwoAccessoryDecoders() As String
            Get
                Return ResourceManager.GetString("DCCItemName_TwoAccessoryDecoders", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DCCItemname_TwoAccessoryDekoderAndFeedback() As String
            Get
                Return ResourceManager.GetString("DCCItemname_TwoAccessoryDekoderAndFeedback", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EndOfJobCallback_TimeOut() As String
            Get
                Return ResourceManager.GetString("EndOfJobCallback_TimeOut", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Engine_Clock_SetFX_FY() As String
            Get
                Return ResourceManager.GetString("Engine_Clock_SetFX_FY", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Engine_DemoLimit1() As String
            Get
                Return ResourceManager.GetString("Engine_DemoLimit1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Engine_DemoLimit2() As String
            Get
                Return ResourceManager.GetString("Engine_DemoLimit2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Engine_exDisconection() As String
            Get
                Return ResourceManager.GetString("Engine_exDisconection", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Engine_exEnterEditMode() As String
            Get
                Return ResourceManager.GetString("Engine_exEnterEditMode", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Engine_exPowerOff() As String
            Get
                Return ResourceManager.GetString("Engine_exPowerOff", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Engine_PodswietleniePrzebieg_Err() As String
            Get
                Return ResourceManager.GetString("Engine_PodswietleniePrzebieg_Err", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Engine_TwoReadClock() As String
            Get
                Return ResourceManager.GetString("Engine_TwoReadClock", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Engine_UstawPrzebieg_Err() As String
            Get
                Return ResourceManager.GetString("Engine_UstawPrzebieg_Err", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EngineLoc_CV_CantRepeat() As String
            Get
                Return ResourceManager.GetString("EngineLoc_CV_CantRepeat", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EngineLoc_Engine_CantChange() As String
            Get
                Return ResourceManager.GetString("EngineLoc_Engine_CantChange", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EngineLoc_Event_AfterDirectionChanged_Name() As String
            Get
                Return ResourceManager.GetString("EngineLoc_Event_AfterDirectionChanged_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EngineLoc_Event_AfterFunctionChange_Name() As String
            Get
                Return ResourceManager.GetString("EngineLoc_Event_AfterFunctionChange_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EngineLoc_Event_AfterSpeedChanged_Name() As String
            Get
                Return ResourceManager.GetString("EngineLoc_Event_AfterSpeedChanged_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EngineLoc_Event_AfterStartOnBlock_Name() As String
            Get
                Return ResourceManager.GetString("EngineLoc_Event_AfterStartOnBlock_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EngineLoc_Event_AfterStopOnBlock_Name() As String
            Get
                Return ResourceManager.GetString("EngineLoc_Event_AfterStopOnBlock_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EngineLoc_Event_BeforeBlockEnter_Name() As String
            Get
                Return ResourceManager.GetString("EngineLoc_Event_BeforeBlockEnter_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EngineLoc_Event_BeforeStartOnBlock_Name() As String
            Get
                Return ResourceManager.GetString("EngineLoc_Event_BeforeStartOnBlock_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EngineLoc_Event_OnBlockEnter_Name() As String
            Get
                Return ResourceManager.GetString("EngineLoc_Event_OnBlockEnter_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EngineLoc_Event_OnBlockPass_Name() As String
            Get
                Return ResourceManager.GetString("EngineLoc_Event_OnBlockPass_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EngineLoc_Name_Default() As String
            Get
                Return ResourceManager.GetString("EngineLoc_Name_Default", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EngineLoc_SetGaugeDistance_NoLessZero() As String
            Get
                Return ResourceManager.GetString("EngineLoc_SetGaugeDistance_NoLessZero", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EngineLoc_SetMaxSpeed_NoLessZero() As String
            Get
                Return ResourceManager.GetString("EngineLoc_SetMaxSpeed_NoLessZero", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EngineLoc_SetNormSpeed_NoLessZero() As String
            Get
                Return ResourceManager.GetString("EngineLoc_SetNormSpeed_NoLessZero", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EngineLoc_SetProfileSpeed_NoLessZero() As String
            Get
                Return ResourceManager.GetString("EngineLoc_SetProfileSpeed_NoLessZero", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EngineLoc_SetScale_NoEngine() As String
            Get
                Return ResourceManager.GetString("EngineLoc_SetScale_NoEngine", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EngineLoc_SetScale_WrongEngine() As String
            Get
                Return ResourceManager.GetString("EngineLoc_SetScale_WrongEngine", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EngineLoc_SetStopSpeed_NoLessZero() As String
            Get
                Return ResourceManager.GetString("EngineLoc_SetStopSpeed_NoLessZero", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EngineLoc_SetSystem_DiffEngine() As String
            Get
                Return ResourceManager.GetString("EngineLoc_SetSystem_DiffEngine", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EngineLoc_SetSystem_NoEngine() As String
            Get
                Return ResourceManager.GetString("EngineLoc_SetSystem_NoEngine", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EngineLoc_TrainLen_NoLessZero() As String
            Get
                Return ResourceManager.GetString("EngineLoc_TrainLen_NoLessZero", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EnginePassage_FindTo_NoEmpty() As String
            Get
                Return ResourceManager.GetString("EnginePassage_FindTo_NoEmpty", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EnginePassage_RemoveToEnd_WrongItem() As String
            Get
                Return ResourceManager.GetString("EnginePassage_RemoveToEnd_WrongItem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EnginePassageItem_SetItem_NoBindToPanel() As String
            Get
                Return ResourceManager.GetString("EnginePassageItem_SetItem_NoBindToPanel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EnginePassageItem_SetItem_NoEngine() As String
            Get
                Return ResourceManager.GetString("EnginePassageItem_SetItem_NoEngine", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EnginePassageItem_SetItem_WrongEngine() As String
            Get
                Return ResourceManager.GetString("EnginePassageItem_SetItem_WrongEngine", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EnginePassageItem_SetPassage_NoEngine() As String
            Get
                Return ResourceManager.GetString("EnginePassageItem_SetPassage_NoEngine", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EngineProfPlace_Name_Default() As String
            Get
                Return ResourceManager.GetString("EngineProfPlace_Name_Default", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EngineProfPlace_SetDistance_NoLessZero() As String
            Get
                Return ResourceManager.GetString("EngineProfPlace_SetDistance_NoLessZero", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EngineProfPlace_SetGauge_NoEngine() As String
            Get
                Return ResourceManager.GetString("EngineProfPlace_SetGauge_NoEngine", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EngineProfPlace_SetGauge_WrongEngine() As String
            Get
                Return ResourceManager.GetString("EngineProfPlace_SetGauge_WrongEngine", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EngineProfPlace_SetGauge_WrongGauge() As String
            Get
                Return ResourceManager.GetString("EngineProfPlace_SetGauge_WrongGauge", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EngineProfPlace_SetStopDelay_NoLessZero() As String
            Get
                Return ResourceManager.GetString("EngineProfPlace_SetStopDelay_NoLessZero", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EngineScale_SetEngine_CantDeleteDefault() As String
            Get
                Return ResourceManager.GetString("EngineScale_SetEngine_CantDeleteDefault", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EngineScale_SetEngine_CantDeleteUsed() As String
            Get
                Return ResourceManager.GetString("EngineScale_SetEngine_CantDeleteUsed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Plansza_ItemAdd_AlreadyOnPanel() As String
            Get
                Return ResourceManager.GetString("Plansza_ItemAdd_AlreadyOnPanel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Plansza_ItemAdd_NoEngine() As String
            Get
                Return ResourceManager.GetString("Plansza_ItemAdd_NoEngine", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Plansza_ItemAdd_WrongCoordinates() As String
            Get
                Return ResourceManager.GetString("Plansza_ItemAdd_WrongCoordinates", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Plansza_ItemDelete_UsedInPassage() As String
            Get
                Return ResourceManager.GetString("Plansza_ItemDelete_UsedInPassage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Plansza_Name_Default() As String
            Get
                Return ResourceManager.GetString("Plansza_Name_Default", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Plansza_SetEngine_CantDelete() As String
            Get
                Return ResourceManager.GetString("Plansza_SetEngine_CantDelete", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Plansza_SetEngine_CantMove() As String
            Get
                Return ResourceManager.GetString("Plansza_SetEngine_CantMove", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlock_SignalSetDelay_From_Less0() As String
            Get
                Return ResourceManager.GetString("PlanszaBlock_SignalSetDelay_From_Less0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlock_TrainStartDelay_From_Less0() As String
            Get
                Return ResourceManager.GetString("PlanszaBlock_TrainStartDelay_From_Less0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_AddItem_NoEngine() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_AddItem_NoEngine", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_AddItem_NoHorVerTrack() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_AddItem_NoHorVerTrack", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_AddItem_NoOnPanel() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_AddItem_NoOnPanel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_AddItem_SignalOnEnd() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_AddItem_SignalOnEnd", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_AddItem_WrongItem() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_AddItem_WrongItem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_AddItem_WrongSignalDir() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_AddItem_WrongSignalDir", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Planszablok_BeforeStopSpeed_NoLessThanZero() As String
            Get
                Return ResourceManager.GetString("Planszablok_BeforeStopSpeed_NoLessThanZero", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_BindType_1Sensor() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_BindType_1Sensor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_BindType_2SensorA() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_BindType_2SensorA", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_BindType_2SensorB() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_BindType_2SensorB", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_BlockTooShort() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_BlockTooShort", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_ByPassSpeed_NoLessThanZero() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_ByPassSpeed_NoLessThanZero", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_DCCType_1Sensor() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_DCCType_1Sensor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_DCCType_2Sensors() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_DCCType_2Sensors", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_Event_AfterStartOnBlock_Name() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_Event_AfterStartOnBlock_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_Event_AfterStopOnBlock_Name() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_Event_AfterStopOnBlock_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_Event_BeforeBlockEnter_Name() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_Event_BeforeBlockEnter_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_Event_BeforeStartOnBlock_Name() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_Event_BeforeStartOnBlock_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_Event_OnBlockEnter_Name() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_Event_OnBlockEnter_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_Event_OnBlockPass_Name() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_Event_OnBlockPass_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_Event_OnFeedbackOff_Name() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_Event_OnFeedbackOff_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_Event_OnFeedbackOn_Name() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_Event_OnFeedbackOn_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_ItemChangeState_TooShort() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_ItemChangeState_TooShort", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_Length_NoLessThanZero() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_Length_NoLessThanZero", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_LengthBeforeBreak_NoLessZero() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_LengthBeforeBreak_NoLessZero", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_Name_Default() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_Name_Default", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_RemoveItem_Wrong() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_RemoveItem_Wrong", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_RezSet_Empty() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_RezSet_Empty", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_RezSet_MustStop() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_RezSet_MustStop", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_RezSet_NoEngine() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_RezSet_NoEngine", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_RezSet_WrongStart() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_RezSet_WrongStart", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_RunCheck_BlockCantBeEmpty() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_RunCheck_BlockCantBeEmpty", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_RunCheck_NoEditMode() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_RunCheck_NoEditMode", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_RunCheck_NoEngine() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_RunCheck_NoEngine", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_RunCheck_NoTrain() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_RunCheck_NoTrain", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_RunCheck_Reserved() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_RunCheck_Reserved", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_RunMove_NoTrain() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_RunMove_NoTrain", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_RunMove_TrainCantStop() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_RunMove_TrainCantStop", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_RunStart_NoNextBlock() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_RunStart_NoNextBlock", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_SetDir_LocoOnMove() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_SetDir_LocoOnMove", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_SetDir2_LocoOnMove() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_SetDir2_LocoOnMove", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_SetEngine_NoEmpty() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_SetEngine_NoEmpty", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_SetEngine_UseInAutoRun() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_SetEngine_UseInAutoRun", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_SetLoco_NoProf() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_SetLoco_NoProf", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_SetLoco_NotStoped() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_SetLoco_NotStoped", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_SetPos_LocoOnMove() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_SetPos_LocoOnMove", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_StartSpeed_NoLessThanZero() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_StartSpeed_NoLessThanZero", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_ToString_Prefix() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_ToString_Prefix", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_Train_MissingCV4() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_Train_MissingCV4", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaBlok_Train_MissingProfile() As String
            Get
                Return ResourceManager.GetString("PlanszaBlok_Train_MissingProfile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaElemBaza_GotoNeighor_NoOnPanel() As String
            Get
                Return ResourceManager.GetString("PlanszaElemBaza_GotoNeighor_NoOnPanel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaElemBaza_SetStatus_WrongItem() As String
            Get
                Return ResourceManager.GetString("PlanszaElemBaza_SetStatus_WrongItem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaSemafor_BindType_1Arm() As String
            Get
                Return ResourceManager.GetString("PlanszaSemafor_BindType_1Arm", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaSemafor_BindType_1Arm_Down() As String
            Get
                Return ResourceManager.GetString("PlanszaSemafor_BindType_1Arm_Down", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaSemafor_BindType_1Arm_Down_FB() As String
            Get
                Return ResourceManager.GetString("PlanszaSemafor_BindType_1Arm_Down_FB", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaSemafor_BindType_1Arm_Up() As String
            Get
                Return ResourceManager.GetString("PlanszaSemafor_BindType_1Arm_Up", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaSemafor_BindType_1Arm_Up_FB() As String
            Get
                Return ResourceManager.GetString("PlanszaSemafor_BindType_1Arm_Up_FB", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaSemafor_BindType_2Arm() As String
            Get
                Return ResourceManager.GetString("PlanszaSemafor_BindType_2Arm", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaSemafor_BindType_2Arm_Down() As String
            Get
                Return ResourceManager.GetString("PlanszaSemafor_BindType_2Arm_Down", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaSemafor_BindType_2Arm_Down_FB() As String
            Get
                Return ResourceManager.GetString("PlanszaSemafor_BindType_2Arm_Down_FB", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaSemafor_BindType_2Arm_Up() As String
            Get
                Return ResourceManager.GetString("PlanszaSemafor_BindType_2Arm_Up", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaSemafor_BindType_2Arm_Up_FB() As String
            Get
                Return ResourceManager.GetString("PlanszaSemafor_BindType_2Arm_Up_FB", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaSemafor_BindType_SignalGreen() As String
            Get
                Return ResourceManager.GetString("PlanszaSemafor_BindType_SignalGreen", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaSemafor_BindType_SignalOrange() As String
            Get
                Return ResourceManager.GetString("PlanszaSemafor_BindType_SignalOrange", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaSemafor_BindType_SignalRed() As String
            Get
                Return ResourceManager.GetString("PlanszaSemafor_BindType_SignalRed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaSemafor_Change_CantChange() As String
            Get
                Return ResourceManager.GetString("PlanszaSemafor_Change_CantChange", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaSemafor_Name_Default() As String
            Get
                Return ResourceManager.GetString("PlanszaSemafor_Name_Default", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaSemafor_ToString_Prefix() As String
            Get
                Return ResourceManager.GetString("PlanszaSemafor_ToString_Prefix", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaSemafor_Type_Light2RedGreet() As String
            Get
                Return ResourceManager.GetString("PlanszaSemafor_Type_Light2RedGreet", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaSemafor_Type_Light3RedGreenOrange() As String
            Get
                Return ResourceManager.GetString("PlanszaSemafor_Type_Light3RedGreenOrange", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaSemafor_Type_Sem1Arm() As String
            Get
                Return ResourceManager.GetString("PlanszaSemafor_Type_Sem1Arm", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaSemafor_Type_Sem2Arm() As String
            Get
                Return ResourceManager.GetString("PlanszaSemafor_Type_Sem2Arm", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaSemafor_Type_Sem2ArmCoup() As String
            Get
                Return ResourceManager.GetString("PlanszaSemafor_Type_Sem2ArmCoup", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaTorSkok_Name_Default() As String
            Get
                Return ResourceManager.GetString("PlanszaTorSkok_Name_Default", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaTorSkok_SetOther_Err() As String
            Get
                Return ResourceManager.GetString("PlanszaTorSkok_SetOther_Err", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaTorSkok_ToString_To() As String
            Get
                Return ResourceManager.GetString("PlanszaTorSkok_ToString_To", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaUrzadzenie_BindType() As String
            Get
                Return ResourceManager.GetString("PlanszaUrzadzenie_BindType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaUrzadzenie_BindType_Decoder() As String
            Get
                Return ResourceManager.GetString("PlanszaUrzadzenie_BindType_Decoder", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaUrzadzenie_BindType_Feedback() As String
            Get
                Return ResourceManager.GetString("PlanszaUrzadzenie_BindType_Feedback", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaUrzadzenie_BindType_Off() As String
            Get
                Return ResourceManager.GetString("PlanszaUrzadzenie_BindType_Off", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaUrzadzenie_BindType_Off_FB() As String
            Get
                Return ResourceManager.GetString("PlanszaUrzadzenie_BindType_Off_FB", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaUrzadzenie_BindType_On() As String
            Get
                Return ResourceManager.GetString("PlanszaUrzadzenie_BindType_On", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaUrzadzenie_BindType_On_FB() As String
            Get
                Return ResourceManager.GetString("PlanszaUrzadzenie_BindType_On_FB", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaUrzadzenie_BindType_Start() As String
            Get
                Return ResourceManager.GetString("PlanszaUrzadzenie_BindType_Start", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaUrzadzenie_BindType_Stop() As String
            Get
                Return ResourceManager.GetString("PlanszaUrzadzenie_BindType_Stop", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaUrzadzenie_Event_AfterStart_Name() As String
            Get
                Return ResourceManager.GetString("PlanszaUrzadzenie_Event_AfterStart_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaUrzadzenie_Event_AfterStop_Name() As String
            Get
                Return ResourceManager.GetString("PlanszaUrzadzenie_Event_AfterStop_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaUrzadzenie_LoopError() As String
            Get
                Return ResourceManager.GetString("PlanszaUrzadzenie_LoopError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaUrzadzenie_Name_Default() As String
            Get
                Return ResourceManager.GetString("PlanszaUrzadzenie_Name_Default", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaUrzadzenie_Name_Prefix() As String
            Get
                Return ResourceManager.GetString("PlanszaUrzadzenie_Name_Prefix", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaUrzadzenie_SetTimeOff() As String
            Get
                Return ResourceManager.GetString("PlanszaUrzadzenie_SetTimeOff", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaUrzadzenie_SetTimeOn() As String
            Get
                Return ResourceManager.GetString("PlanszaUrzadzenie_SetTimeOn", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaZwrotnica_BindType_GoFlank() As String
            Get
                Return ResourceManager.GetString("PlanszaZwrotnica_BindType_GoFlank", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaZwrotnica_BindType_GoFlank_FB() As String
            Get
                Return ResourceManager.GetString("PlanszaZwrotnica_BindType_GoFlank_FB", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaZwrotnica_BindType_GoStraight() As String
            Get
                Return ResourceManager.GetString("PlanszaZwrotnica_BindType_GoStraight", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaZwrotnica_BindType_GoStraight_FB() As String
            Get
                Return ResourceManager.GetString("PlanszaZwrotnica_BindType_GoStraight_FB", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaZwrotnica_BindType_SwitchDecoder() As String
            Get
                Return ResourceManager.GetString("PlanszaZwrotnica_BindType_SwitchDecoder", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaZwrotnica_CantChange() As String
            Get
                Return ResourceManager.GetString("PlanszaZwrotnica_CantChange", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaZwrotnica_Event_AfterChange_Name() As String
            Get
                Return ResourceManager.GetString("PlanszaZwrotnica_Event_AfterChange_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaZwrotnica_Name_Default() As String
            Get
                Return ResourceManager.GetString("PlanszaZwrotnica_Name_Default", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaZwrotnica_Name_Prefix() As String
            Get
                Return ResourceManager.GetString("PlanszaZwrotnica_Name_Prefix", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaZwrotnica_SetSearchPref() As String
            Get
                Return ResourceManager.GetString("PlanszaZwrotnica_SetSearchPref", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlanszaZwrotnica_SetSearchPref_TooBig() As String
            Get
                Return ResourceManager.GetString("PlanszaZwrotnica_SetSearchPref_TooBig", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Route_DefaultName() As String
            Get
                Return ResourceManager.GetString("Route_DefaultName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Semaphore_Light_Go() As String
            Get
                Return ResourceManager.GetString("Semaphore_Light_Go", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Semaphore_Light_Slowly() As String
            Get
                Return ResourceManager.GetString("Semaphore_Light_Slowly", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Semaphore_Light_Stop() As String
            Get
                Return ResourceManager.GetString("Semaphore_Light_Stop", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Semaphore2_Mode_Off_Sufix() As String
            Get
                Return ResourceManager.GetString("Semaphore2_Mode_Off_Sufix", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Semaphore2_Mode_On_Sufix() As String
            Get
                Return ResourceManager.GetString("Semaphore2_Mode_On_Sufix", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Semaphore2_Mode_OnOff() As String
            Get
                Return ResourceManager.GetString("Semaphore2_Mode_OnOff", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Semaphore2_Mode_Toggle() As String
            Get
                Return ResourceManager.GetString("Semaphore2_Mode_Toggle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Semaphore2_NoSignals() As String
            Get
                Return ResourceManager.GetString("Semaphore2_NoSignals", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Semaphore2_SystemDCC_CantChange() As String
            Get
                Return ResourceManager.GetString("Semaphore2_SystemDCC_CantChange", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Semaphore2Light_ReadFromXML_UnknownLight() As String
            Get
                Return ResourceManager.GetString("Semaphore2Light_ReadFromXML_UnknownLight", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Semaphore2Matrix_Name() As String
            Get
                Return ResourceManager.GetString("Semaphore2Matrix_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Semaphore2Speed_Speed_DoesntMatter() As String
            Get
                Return ResourceManager.GetString("Semaphore2Speed_Speed_DoesntMatter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Semaphore2Speed_Speed_NoSpeedLimit() As String
            Get
                Return ResourceManager.GetString("Semaphore2Speed_Speed_NoSpeedLimit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Semaphore2Speed_Speed_Shunting() As String
            Get
                Return ResourceManager.GetString("Semaphore2Speed_Speed_Shunting", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Semaphore2Speed_Speed_Stop() As String
            Get
                Return ResourceManager.GetString("Semaphore2Speed_Speed_Stop", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Semaphore2Speed_Speed_Substitute() As String
            Get
                Return ResourceManager.GetString("Semaphore2Speed_Speed_Substitute", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Sheet_CantMoveAll() As String
            Get
                Return ResourceManager.GetString("Sheet_CantMoveAll", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SystemBaza_SetEngine_CantDelete() As String
            Get
                Return ResourceManager.GetString("SystemBaza_SetEngine_CantDelete", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_DDW_CheckString_Err() As String
            Get
                Return ResourceManager.GetString("Systemy_DDW_CheckString_Err", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_DDW_INFO_Desc() As String
            Get
                Return ResourceManager.GetString("Systemy_DDW_INFO_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_DDW_INFO_End() As String
            Get
                Return ResourceManager.GetString("Systemy_DDW_INFO_End", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_DDW_INFO_EndDesc() As String
            Get
                Return ResourceManager.GetString("Systemy_DDW_INFO_EndDesc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_DDW_TCPIP_NoConnection() As String
            Get
                Return ResourceManager.GetString("Systemy_DDW_TCPIP_NoConnection", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_DDW_TCPIP_Received() As String
            Get
                Return ResourceManager.GetString("Systemy_DDW_TCPIP_Received", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_DDW_TCPIP_Sending() As String
            Get
                Return ResourceManager.GetString("Systemy_DDW_TCPIP_Sending", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_DDW_TCPIP_UknownAnswer() As String
            Get
                Return ResourceManager.GetString("Systemy_DDW_TCPIP_UknownAnswer", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_DDWDekAkces_Name() As String
            Get
                Return ResourceManager.GetString("Systemy_DDWDekAkces_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_DDWFeedback_Name() As String
            Get
                Return ResourceManager.GetString("Systemy_DDWFeedback_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_ECoS_NoIpAddress() As String
            Get
                Return ResourceManager.GetString("Systemy_ECoS_NoIpAddress", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_ECoSFeedback_Name() As String
            Get
                Return ResourceManager.GetString("Systemy_ECoSFeedback_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_ECoSPulse_NameG() As String
            Get
                Return ResourceManager.GetString("Systemy_ECoSPulse_NameG", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_ECoSPulse_NameR() As String
            Get
                Return ResourceManager.GetString("Systemy_ECoSPulse_NameR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_ECoSSwitch_Name() As String
            Get
                Return ResourceManager.GetString("Systemy_ECoSSwitch_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_HSI88_Connect_Err() As String
            Get
                Return ResourceManager.GetString("Systemy_HSI88_Connect_Err", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_HSI88_Driver_Err() As String
            Get
                Return ResourceManager.GetString("Systemy_HSI88_Driver_Err", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_HSI88_Driver_Received() As String
            Get
                Return ResourceManager.GetString("Systemy_HSI88_Driver_Received", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_HSI88_Driver_Sending() As String
            Get
                Return ResourceManager.GetString("Systemy_HSI88_Driver_Sending", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_HSI88_Driver_Skipped() As String
            Get
                Return ResourceManager.GetString("Systemy_HSI88_Driver_Skipped", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_HSI88Feedback_Name() As String
            Get
                Return ResourceManager.GetString("Systemy_HSI88Feedback_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_Lenz_Accessory_LI101F() As String
            Get
                Return ResourceManager.GetString("Systemy_Lenz_Accessory_LI101F", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_Lenz_Accessory_LINET() As String
            Get
                Return ResourceManager.GetString("Systemy_Lenz_Accessory_LINET", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_Lenz_Accessory_LIUSB() As String
            Get
                Return ResourceManager.GetString("Systemy_Lenz_Accessory_LIUSB", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_Lenz_ChangeStatus_Desc1() As String
            Get
                Return ResourceManager.GetString("Systemy_Lenz_ChangeStatus_Desc1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_Lenz_ChangeStatus_Desc2() As String
            Get
                Return ResourceManager.GetString("Systemy_Lenz_ChangeStatus_Desc2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_Lenz_ChangeStatus_Desc3() As String
            Get
                Return ResourceManager.GetString("Systemy_Lenz_ChangeStatus_Desc3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_Lenz_Connect_Desc1() As String
            Get
                Return ResourceManager.GetString("Systemy_Lenz_Connect_Desc1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_Lenz_Connect_Err() As String
            Get
                Return ResourceManager.GetString("Systemy_Lenz_Connect_Err", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_Lenz_Connect_Err1() As String
            Get
                Return ResourceManager.GetString("Systemy_Lenz_Connect_Err1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_Lenz_Connect_Err2() As String
            Get
                Return ResourceManager.GetString("Systemy_Lenz_Connect_Err2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_Lenz_Connect_ErrNet() As String
            Get
                Return ResourceManager.GetString("Systemy_Lenz_Connect_ErrNet", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_Lenz_Driver_Err() As String
            Get
                Return ResourceManager.GetString("Systemy_Lenz_Driver_Err", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_Lenz_LocNo_Err() As String
            Get
                Return ResourceManager.GetString("Systemy_Lenz_LocNo_Err", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_Lenz_Prog_CVTooSmall() As String
            Get
                Return ResourceManager.GetString("Systemy_Lenz_Prog_CVTooSmall", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_Lenz_Prog_NoConnection() As String
            Get
                Return ResourceManager.GetString("Systemy_Lenz_Prog_NoConnection", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_Lenz_ProgEnd_Desc() As String
            Get
                Return ResourceManager.GetString("Systemy_Lenz_ProgEnd_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_Lenz_ProgRead_Desc1() As String
            Get
                Return ResourceManager.GetString("Systemy_Lenz_ProgRead_Desc1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_Lenz_ProgRead_Desc2() As String
            Get
                Return ResourceManager.GetString("Systemy_Lenz_ProgRead_Desc2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_Lenz_ProgRead_Err() As String
            Get
                Return ResourceManager.GetString("Systemy_Lenz_ProgRead_Err", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_Lenz_ProgRead_Unsupported() As String
            Get
                Return ResourceManager.GetString("Systemy_Lenz_ProgRead_Unsupported", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_Lenz_ProgWrite_Desc1() As String
            Get
                Return ResourceManager.GetString("Systemy_Lenz_ProgWrite_Desc1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_Lenz_ProgWrite_POMDesc() As String
            Get
                Return ResourceManager.GetString("Systemy_Lenz_ProgWrite_POMDesc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_Lenz_Send_DescPrefix() As String
            Get
                Return ResourceManager.GetString("Systemy_Lenz_Send_DescPrefix", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_Lenz_Send_Error() As String
            Get
                Return ResourceManager.GetString("Systemy_Lenz_Send_Error", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_Lenz_Send_IncorrectFormat() As String
            Get
                Return ResourceManager.GetString("Systemy_Lenz_Send_IncorrectFormat", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_Lenz_Send_LI_1() As String
            Get
                Return ResourceManager.GetString("Systemy_Lenz_Send_LI_1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_Lenz_Send_LI_2() As String
            Get
                Return ResourceManager.GetString("Systemy_Lenz_Send_LI_2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_Lenz_Send_LI_3() As String
            Get
                Return ResourceManager.GetString("Systemy_Lenz_Send_LI_3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_Lenz_Send_LI_4() As String
            Get
                Return ResourceManager.GetString("Systemy_Lenz_Send_LI_4", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_Lenz_Send_LI_5() As String
            Get
                Return ResourceManager.GetString("Systemy_Lenz_Send_LI_5", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_Lenz_Send_LI_6() As String
            Get
                Return ResourceManager.GetString("Systemy_Lenz_Send_LI_6", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_Lenz_Send_LI_7() As String
            Get
                Return ResourceManager.GetString("Systemy_Lenz_Send_LI_7", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_Lenz_Send_LI_8() As String
            Get
                Return ResourceManager.GetString("Systemy_Lenz_Send_LI_8", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_Lenz_Send_LI_9() As String
            Get
                Return ResourceManager.GetString("Systemy_Lenz_Send_LI_9", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_Lenz_Send_Prog_NoAnswer() As String
            Get
                Return ResourceManager.GetString("Systemy_Lenz_Send_Prog_NoAnswer", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_Lenz_Send_Prog_ShortCircuit() As String
            Get
                Return ResourceManager.GetString("Systemy_Lenz_Send_Prog_ShortCircuit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_Lenz_Send_Timout() As String
            Get
                Return ResourceManager.GetString("Systemy_Lenz_Send_Timout", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_Lenz_SendFx_Desc1() As String
            Get
                Return ResourceManager.GetString("Systemy_Lenz_SendFx_Desc1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_Lenz_SendSpeed_Desc1() As String
            Get
                Return ResourceManager.GetString("Systemy_Lenz_SendSpeed_Desc1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_Lenz_ToLog_Received() As String
            Get
                Return ResourceManager.GetString("Systemy_Lenz_ToLog_Received", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_Lenz_ToLog_Sent() As String
            Get
                Return ResourceManager.GetString("Systemy_Lenz_ToLog_Sent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_Lenz_UpdateLok_Desc1() As String
            Get
                Return ResourceManager.GetString("Systemy_Lenz_UpdateLok_Desc1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_LenzDekAkces_Name() As String
            Get
                Return ResourceManager.GetString("Systemy_LenzDekAkces_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_LenzDekAkces_ReadingState() As String
            Get
                Return ResourceManager.GetString("Systemy_LenzDekAkces_ReadingState", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_LenzDekAkces_StateChange() As String
            Get
                Return ResourceManager.GetString("Systemy_LenzDekAkces_StateChange", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_LenzDekAkcesF1_Name() As String
            Get
                Return ResourceManager.GetString("Systemy_LenzDekAkcesF1_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_LenzDekAkcesF1_NoPower() As String
            Get
                Return ResourceManager.GetString("Systemy_LenzDekAkcesF1_NoPower", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_LenzDekAkcesF1_Read() As String
            Get
                Return ResourceManager.GetString("Systemy_LenzDekAkcesF1_Read", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_LenzDekAkcesF1_ReadingState() As String
            Get
                Return ResourceManager.GetString("Systemy_LenzDekAkcesF1_ReadingState", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_LenzDekAkcesF1_Write() As String
            Get
                Return ResourceManager.GetString("Systemy_LenzDekAkcesF1_Write", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_LenzFeedback_Init() As String
            Get
                Return ResourceManager.GetString("Systemy_LenzFeedback_Init", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_LenzFeedback_Name() As String
            Get
                Return ResourceManager.GetString("Systemy_LenzFeedback_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_LenzZwrotnica_Change() As String
            Get
                Return ResourceManager.GetString("Systemy_LenzZwrotnica_Change", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_LenzZwrotnica_Init() As String
            Get
                Return ResourceManager.GetString("Systemy_LenzZwrotnica_Init", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_LenzZwrotnica_Name() As String
            Get
                Return ResourceManager.GetString("Systemy_LenzZwrotnica_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_LenzZwrotnicaRoco_Init() As String
            Get
                Return ResourceManager.GetString("Systemy_LenzZwrotnicaRoco_Init", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_LenzZwrotnicaRoco_Name() As String
            Get
                Return ResourceManager.GetString("Systemy_LenzZwrotnicaRoco_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_LenzZwrotnicaRoco_NoPower() As String
            Get
                Return ResourceManager.GetString("Systemy_LenzZwrotnicaRoco_NoPower", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_LenzZwrotnicaRoco_Read() As String
            Get
                Return ResourceManager.GetString("Systemy_LenzZwrotnicaRoco_Read", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_LenzZwrotnicaRoco_Write() As String
            Get
                Return ResourceManager.GetString("Systemy_LenzZwrotnicaRoco_Write", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_Loconet_Unknown() As String
            Get
                Return ResourceManager.GetString("Systemy_Loconet_Unknown", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_LoconetDecoderAccessory_Name() As String
            Get
                Return ResourceManager.GetString("Systemy_LoconetDecoderAccessory_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_LoconetDecoderSwitch_Name() As String
            Get
                Return ResourceManager.GetString("Systemy_LoconetDecoderSwitch_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Systemy_LoconetFeedback_Name() As String
            Get
                Return ResourceManager.GetString("Systemy_LoconetFeedback_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TimeTable_Check_MissingTimeTableRef() As String
            Get
                Return ResourceManager.GetString("TimeTable_Check_MissingTimeTableRef", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TimeTable_Check_WrongClockTime() As String
            Get
                Return ResourceManager.GetString("TimeTable_Check_WrongClockTime", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TimeTable_Check_WrongStartTime() As String
            Get
                Return ResourceManager.GetString("TimeTable_Check_WrongStartTime", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TimeTable_Name() As String
            Get
                Return ResourceManager.GetString("TimeTable_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TimeTable_NoExitBlocks() As String
            Get
                Return ResourceManager.GetString("TimeTable_NoExitBlocks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TimeTableNode_ErrorModes_0Wait() As String
            Get
                Return ResourceManager.GetString("TimeTableNode_ErrorModes_0Wait", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TimeTableNode_ErrorModes_1StopOnError() As String
            Get
                Return ResourceManager.GetString("TimeTableNode_ErrorModes_1StopOnError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TimeTableNode_ErrorModes_2SkipOnError() As String
            Get
                Return ResourceManager.GetString("TimeTableNode_ErrorModes_2SkipOnError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TimeTableNode_TimeModes_000StartTime() As String
            Get
                Return ResourceManager.GetString("TimeTableNode_TimeModes_000StartTime", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TimeTableNode_TimeModes_001ClockTime() As String
            Get
                Return ResourceManager.GetString("TimeTableNode_TimeModes_001ClockTime", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TimeTableNode_TimeModes_100WaitTime() As String
            Get
                Return ResourceManager.GetString("TimeTableNode_TimeModes_100WaitTime", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TracktableTrack_CantChangeExitSite() As String
            Get
                Return ResourceManager.GetString("TracktableTrack_CantChangeExitSite", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Train_Group_DefaultName() As String
            Get
                Return ResourceManager.GetString("Train_Group_DefaultName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Train_Group_UniqueGroup() As String
            Get
                Return ResourceManager.GetString("Train_Group_UniqueGroup", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Train_Group_UniqueTrain() As String
            Get
                Return ResourceManager.GetString("Train_Group_UniqueTrain", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Train_Tab_DefaultName() As String
            Get
                Return ResourceManager.GetString("Train_Tab_DefaultName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Train_Tab_FirstName() As String
            Get
                Return ResourceManager.GetString("Train_Tab_FirstName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Train_Tab_List_DeleteLast() As String
            Get
                Return ResourceManager.GetString("Train_Tab_List_DeleteLast", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Train_Tab_List_DeleteNotEmpty() As String
            Get
                Return ResourceManager.GetString("Train_Tab_List_DeleteNotEmpty", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TurnTable_BaseName() As String
            Get
                Return ResourceManager.GetString("TurnTable_BaseName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TurnTable_CantChange() As String
            Get
                Return ResourceManager.GetString("TurnTable_CantChange", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TurnTable_Dcc_BackwardDirection() As String
            Get
                Return ResourceManager.GetString("TurnTable_Dcc_BackwardDirection", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TurnTable_Dcc_ForwardDirection() As String
            Get
                Return ResourceManager.GetString("TurnTable_Dcc_ForwardDirection", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TurnTable_Dcc_RunMotor() As String
            Get
                Return ResourceManager.GetString("TurnTable_Dcc_RunMotor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TurnTable_Dcc_Turn180() As String
            Get
                Return ResourceManager.GetString("TurnTable_Dcc_Turn180", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Turntable_DriverName_General() As String
            Get
                Return ResourceManager.GetString("Turntable_DriverName_General", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Turntable_DriverName_NoDriver() As String
            Get
                Return ResourceManager.GetString("Turntable_DriverName_NoDriver", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Turntable_DriverName_TrainDecoder() As String
            Get
                Return ResourceManager.GetString("Turntable_DriverName_TrainDecoder", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TurnTable_ExitModes_Backwards() As String
            Get
                Return ResourceManager.GetString("TurnTable_ExitModes_Backwards", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TurnTable_ExitModes_Default() As String
            Get
                Return ResourceManager.GetString("TurnTable_ExitModes_Default", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TurnTable_ExitModes_Forwards() As String
            Get
                Return ResourceManager.GetString("TurnTable_ExitModes_Forwards", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TurnTable_ExitModes_Shortest() As String
            Get
                Return ResourceManager.GetString("TurnTable_ExitModes_Shortest", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TurnTable_NoTrain() As String
            Get
                Return ResourceManager.GetString("TurnTable_NoTrain", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Zadanie_SynchUrzadzen_NoConn() As String
            Get
                Return ResourceManager.GetString("Zadanie_SynchUrzadzen_NoConn", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Zadanie_SynchUrzadzen_NoRerun() As String
            Get
                Return ResourceManager.GetString("Zadanie_SynchUrzadzen_NoRerun", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
