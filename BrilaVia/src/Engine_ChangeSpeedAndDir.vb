' Defines a workflow activity that, when it runs, picks one train from the workflow's engine and
' sends it one combined change of direction, speed, emergency stop and function states. Every
' setting is a workflow dependency property. Each is exposed to the designer and kept through the
' base GetValue and SetValue against a shared registered key. The constructor seeds the enum
' settings with -1 and targets the active train; giving a train name, ordinal or address through
' the setters turns that targeting off. Execute resolves the train and copies the settings into a
' ChangeSpeedAndDirInfo. It then posts the train's ChangeSpeedAndDir call through the engine's
' SynchContx and blocks on a callback, rethrowing any exception it reports before closing.
Imports System.Workflow.ComponentModel
Imports System.Workflow.ComponentModel.Design
Imports System.ComponentModel
Imports WelraTix.Train.ChangeSpeedAndDirInfo

''' <summary>
''' Inheriting Activity means the workflow runtime calls Execute when the activity is scheduled;
''' because Execute returns Closed itself, the activity finishes in that one call and has no
''' children to wait for.
''' </summary>
Public Class Engine_ChangeSpeedAndDir
    Inherits Activity

    ''' <summary>
    ''' Each instance starts aimed at the active train, with Direction, EmergencyStop, Lights and
    ''' F01 to F28 at -1 and Speed at its zero value; values assigned later through the properties
    ''' replace these.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' Runs before the defaults below, so any value it gives these properties is overwritten by
        ' the assignments that follow.
        Me.InitializeComponent()
        ' While True, Execute ignores EngineName, EngineOrdinalNo and EngineAddress; only their
        ' setters, given a non-empty or non-zero value, or a direct assignment clear it.
        Me.UseActiveEngine = True
        ' CType lets -1 be stored whether or not DirectionTypes has a member with that value;
        ' Execute copies it unchanged into ch.Direction, so how -1 is handled is left to the
        ' receiver of ChangeSpeedAndDirInfo.
        Me.Direction = CType(-1, DirectionTypes)
        ' Assigning Nothing to an enum gives its zero value, so Speed starts as whichever
        ' SpeedChangeTypes member equals 0, or a bare 0 if none does.
        Me.Speed = Nothing
        ' Same -1 seed as Direction; Execute passes it to ch.EmergencyStop without looking at it.
        Me.EmergencyStop = CType(-1, EmergencyStopTypes)
        ' Lights and F01 to F28 all start at -1 and end up in ch.Functions(0) to ch.Functions(28),
        ' so a function left untouched in the designer still sends -1.
        Me.Lights = CType(-1, FunctionState)
        Me.F01 = CType(-1, FunctionState)
        Me.F02 = CType(-1, FunctionState)
        Me.F03 = CType(-1, FunctionState)
        Me.F04 = CType(-1, FunctionState)
        Me.F05 = CType(-1, FunctionState)
        Me.F06 = CType(-1, FunctionState)
        Me.F07 = CType(-1, FunctionState)
        Me.F08 = CType(-1, FunctionState)
        Me.F09 = CType(-1, FunctionState)
        Me.F10 = CType(-1, FunctionState)
        Me.F11 = CType(-1, FunctionState)
        Me.F12 = CType(-1, FunctionState)
        Me.F13 = CType(-1, FunctionState)
        Me.F14 = CType(-1, FunctionState)
        Me.F15 = CType(-1, FunctionState)
        Me.F16 = CType(-1, FunctionState)
        Me.F17 = CType(-1, FunctionState)
        Me.F18 = CType(-1, FunctionState)
        Me.F19 = CType(-1, FunctionState)
        Me.F20 = CType(-1, FunctionState)
        Me.F21 = CType(-1, FunctionState)
        Me.F22 = CType(-1, FunctionState)
        Me.F23 = CType(-1, FunctionState)
        Me.F24 = CType(-1, FunctionState)
        Me.F25 = CType(-1, FunctionState)
        Me.F26 = CType(-1, FunctionState)
        Me.F27 = CType(-1, FunctionState)
        ' F28 is the last seeded function; a further function property would need a seed here, its
        ' own registration, and a copy into ch.Functions in Execute, or it would never be sent.
        Me.F28 = CType(-1, FunctionState)
    End Sub

    ''' <summary>
    ''' Browsable(True) lists the property in the property grid and
    ''' DesignerSerializationVisibility.Visible makes the designer persist its value; every setting
    ''' in this class carries the same pair.
    ''' </summary>
    <PROPCategory("Engine_Change_GROUP_Engine")> _
    <PROPDescription("Engine_Change_UseActiveEngine_Desc")> _
    <PROPName("Engine_Change_UseActiveEngine_Name")> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property UseActiveEngine() As Boolean
        Get
            ' CBool turns a Nothing from the store into False, which would mean an explicit engine
            ' choice; the constructor's True assignment is what makes the active train the
            ' starting target.
            Return CBool(MyBase.GetValue(Engine_ChangeSpeedAndDir.UseActiveEngineProperty))
        End Get
        Set(ByVal value As Boolean)
            ' Setting True does not clear EngineName, EngineOrdinalNo or EngineAddress; they keep
            ' their values, but Execute skips them while this flag is True.
            MyBase.SetValue(Engine_ChangeSpeedAndDir.UseActiveEngineProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' Shared key under which each instance's flag is stored; registering it as Boolean for this
    ''' class pairs it with the wrapper property above.
    ''' </summary>
    Public Shared UseActiveEngineProperty As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("UseActiveEngine", GetType(Boolean), GetType(Engine_ChangeSpeedAndDir))

    ''' <summary>
    ''' First of the explicit selectors: when non-empty and UseActiveEngine is False, Execute looks
    ''' the train up by this name and never reads EngineOrdinalNo or EngineAddress.
    ''' </summary>
    <PROPCategory("Engine_Change_GROUP_Engine")> _
    <PROPDescription("Engine_Change_EngineName_Desc")> _
    <PROPName("Engine_Change_EngineName_Name")> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property EngineName() As String
        Get
            ' CStr leaves a Nothing value as Nothing, which Execute treats the same as an empty
            ' name.
            Return CStr(MyBase.GetValue(Engine_ChangeSpeedAndDir.EngineNameProperty))
        End Get
        Set(ByVal value As String)
            MyBase.SetValue(Engine_ChangeSpeedAndDir.EngineNameProperty, value)
            ' Only a non-empty name switches the active-train flag off; storing Nothing or an
            ' empty string leaves the flag as it was, so clearing the name does not turn the
            ' active train back on.
            If (value IsNot Nothing AndAlso value.Length > 0) Then
                UseActiveEngine = False
            End If
        End Set
    End Property
    ''' <summary>
    ''' Registered as String; the getter reads it back through CStr.
    ''' </summary>
    Public Shared EngineNameProperty As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("EngineName", GetType(String), GetType(Engine_ChangeSpeedAndDir))

    ''' <summary>
    ''' A 1-based position in WFb.Engine.Trains, consulted only when UseActiveEngine is False,
    ''' EngineName is empty and the value is above 0.
    ''' </summary>
    <PROPCategory("Engine_Change_GROUP_Engine")> _
    <PROPDescription("Engine_Change_EngineOrdinalNo_Desc")> _
    <PROPName("Engine_Change_EngineOrdinalNo_Name")> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property EngineOrdinalNo() As Integer
        Get
            ' CInt turns a Nothing from the store into 0, the value Execute reads as no ordinal
            ' given.
            Return CInt(MyBase.GetValue(Engine_ChangeSpeedAndDir.EngineOrdinalNoProperty))
        End Get
        Set(ByVal value As Integer)
            MyBase.SetValue(Engine_ChangeSpeedAndDir.EngineOrdinalNoProperty, value)
            ' Any non-zero value clears UseActiveEngine, negatives included, yet Execute only uses
            ' values above 0; e.g. -2 turns off the active train and sends Execute on to the
            ' EngineAddress search.
            If value <> 0 Then
                UseActiveEngine = False
            End If
        End Set
    End Property
    ''' <summary>
    ''' Registered as Integer, matching the CInt in the getter.
    ''' </summary>
    Public Shared EngineOrdinalNoProperty As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("EngineOrdinalNo", GetType(Integer), GetType(Engine_ChangeSpeedAndDir))

    ''' <summary>
    ''' Last selector, compared with each train's Address when no name and no positive ordinal are
    ''' given.
    ''' </summary>
    <PROPCategory("Engine_Change_GROUP_Engine")> _
    <PROPDescription("Engine_Change_EngineAddress_Desc")> _
    <PROPName("Engine_Change_EngineAddress_Name")> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property EngineAddress() As Integer
        Get
            ' As with EngineOrdinalNo, a Nothing in the store reads as 0 through CInt.
            Return CInt(MyBase.GetValue(Engine_ChangeSpeedAndDir.EngineAddressProperty))
        End Get
        Set(ByVal value As Integer)
            MyBase.SetValue(Engine_ChangeSpeedAndDir.EngineAddressProperty, value)
            ' 0 leaves UseActiveEngine as it is, so an address of 0 only takes effect after the
            ' flag is cleared by another setter or set False directly; Execute then looks for a
            ' train whose Address is 0.
            If value <> 0 Then
                UseActiveEngine = False
            End If
        End Set
    End Property
    Public Shared EngineAddressProperty As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("EngineAddress", GetType(Integer), GetType(Engine_ChangeSpeedAndDir))

    ''' <summary>
    ''' Sent as ch.Direction without any check in this class.
    ''' </summary>
    <PROPCategory("Engine_Change_GROUP_Speed")> _
    <PROPDescription("Engine_Change_Direction_Desc")> _
    <PROPName("Engine_Change_Direction_Name")> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property Direction() As DirectionTypes
        Get
            ' CType over the stored value returns the -1 seed as readily as a named member.
            Return CType(MyBase.GetValue(Engine_ChangeSpeedAndDir.DirectionProperty), DirectionTypes)
        End Get
        Set(ByVal value As DirectionTypes)
            MyBase.SetValue(Engine_ChangeSpeedAndDir.DirectionProperty, value)
        End Set
    End Property
    Public Shared DirectionProperty As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("Direction", GetType(DirectionTypes), GetType(Engine_ChangeSpeedAndDir))

    ''' <summary>
    ''' Sent as ch.SpeedChangeType; this class never reads Speed to decide anything, so how it
    ''' combines with the speed value is up to the receiver.
    ''' </summary>
    <PROPCategory("Engine_Change_GROUP_Speed")> _
    <PROPDescription("Engine_Change_Speed_Desc")> _
    <PROPName("Engine_Change_Speed_Name")> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property Speed() As SpeedChangeTypes
        Get
            Return CType(MyBase.GetValue(Engine_ChangeSpeedAndDir.SpeedProperty), SpeedChangeTypes)
        End Get
        Set(ByVal value As SpeedChangeTypes)
            MyBase.SetValue(Engine_ChangeSpeedAndDir.SpeedProperty, value)
        End Set
    End Property
    Public Shared SpeedProperty As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("Speed", GetType(SpeedChangeTypes), GetType(Engine_ChangeSpeedAndDir))

    ''' <summary>
    ''' Sent only when SpeedMax is 0 or below; otherwise Execute replaces it with the result of
    ''' Losuj.
    ''' </summary>
    <PROPCategory("Engine_Change_GROUP_Speed")> _
    <PROPDescription("Engine_Change_SpeedValue_Desc")> _
    <PROPName("Engine_Change_SpeedValue_Name")> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property SpeedValue() As Integer
        Get
            Return CInt(MyBase.GetValue(Engine_ChangeSpeedAndDir.SpeedValueProperty))
        End Get
        Set(ByVal value As Integer)
            ' Stored as given; no range is enforced here.
            MyBase.SetValue(Engine_ChangeSpeedAndDir.SpeedValueProperty, value)
        End Set
    End Property
    Public Shared SpeedValueProperty As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("SpeedValue", GetType(Integer), GetType(Engine_ChangeSpeedAndDir))

    ''' <summary>
    ''' Lower argument passed to Losuj, read only when SpeedMax is above 0.
    ''' </summary>
    <PROPCategory("Engine_Change_GROUP_SpeedRandom")> _
    <PROPDescription("Engine_Change_SpeedMin_Desc")> _
    <PROPName("Engine_Change_SpeedMin_Name")> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property SpeedMin() As Integer
        Get
            Return CInt(MyBase.GetValue(Engine_ChangeSpeedAndDir.SpeedMinProperty))
        End Get
        Set(ByVal value As Integer)
            MyBase.SetValue(Engine_ChangeSpeedAndDir.SpeedMinProperty, value)
        End Set
    End Property
    Public Shared SpeedMinProperty As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("SpeedMin", GetType(Integer), GetType(Engine_ChangeSpeedAndDir))

    ''' <summary>
    ''' Also acts as the switch: any value above 0 makes Execute call Losuj(SpeedMin, SpeedMax) and
    ''' ignore SpeedValue.
    ''' </summary>
    <PROPCategory("Engine_Change_GROUP_SpeedRandom")> _
    <PROPDescription("Engine_Change_SpeedMax_Desc")> _
    <PROPName("Engine_Change_SpeedMax_Name")> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property SpeedMax() As Integer
        Get
            Return CInt(MyBase.GetValue(Engine_ChangeSpeedAndDir.SpeedMaxProperty))
        End Get
        Set(ByVal value As Integer)
            MyBase.SetValue(Engine_ChangeSpeedAndDir.SpeedMaxProperty, value)
        End Set
    End Property
    Public Shared SpeedMaxProperty As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("SpeedMax", GetType(Integer), GetType(Engine_ChangeSpeedAndDir))

    ''' <summary>
    ''' Copied to ch.EmergencyStop in the same ChangeSpeedAndDirInfo as speed and direction; this
    ''' class gives it no priority over them.
    ''' </summary>
    <PROPCategory("Engine_Change_GROUP_Stop")> _
    <PROPDescription("Engine_Change_EmergencyStop_Desc")> _
    <PROPName("Engine_Change_EmergencyStop_Name")> _
    <Description("Emergency engine stop. ")> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property EmergencyStop() As EmergencyStopTypes
        Get
            ' CType returns the -1 seed unchanged when nothing else was set.
            Return CType(MyBase.GetValue(Engine_ChangeSpeedAndDir.EmergencyStopProperty), EmergencyStopTypes)
        End Get
        Set(ByVal value As EmergencyStopTypes)
            MyBase.SetValue(Engine_ChangeSpeedAndDir.EmergencyStopProperty, value)
        End Set
    End Property
    Public Shared EmergencyStopProperty As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("EmergencyStop", GetType(EmergencyStopTypes), GetType(Engine_ChangeSpeedAndDir))

    ''' <summary>
    ''' Sent in ch.Functions(0), the slot just before F01.
    ''' </summary>
    <PROPCategory("Engine_Change_GROUP_Funtions")> _
    <PROPDescription("Engine_Change_Lights_Desc")> _
    <PROPName("Engine_Change_Lights_Name")> _
    <Description("Engine light")> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property Lights() As FunctionState
        Get
            ' Like the function getters below, a plain CType over the stored value.
            Return CType(MyBase.GetValue(Engine_ChangeSpeedAndDir.LightsProperty), FunctionState)
        End Get
        Set(ByVal value As FunctionState)
            MyBase.SetValue(Engine_ChangeSpeedAndDir.LightsProperty, value)
        End Set
    End Property
    Public Shared LightsProperty As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("Lights", GetType(FunctionState), GetType(Engine_ChangeSpeedAndDir))

    ''' <summary>
    ''' Each Fnn property differs only in its name and key, and Execute copies Fnn into
    ''' ch.Functions(nn), so the number in the name is the array index.
    ''' </summary>
    <PROPCategory("Engine_Change_GROUP_Funtions")> _
    <PROPDescription("Engine_Change_Fx_Desc")> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property F01() As FunctionState
        Get
            Return CType(MyBase.GetValue(Engine_ChangeSpeedAndDir.F01Property), FunctionState)
        End Get
        Set(ByVal value As FunctionState)
            MyBase.SetValue(Engine_ChangeSpeedAndDir.F01Property, value)
        End Set
    End Property
    ''' <summary>
    ''' The F properties all share the Engine_Change_Fx_Desc description key and carry no PROPName
    ''' attribute, unlike Lights.
    ''' </summary>
    Public Shared F01Property As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("F01", GetType(FunctionState), GetType(Engine_ChangeSpeedAndDir))

    ''' <summary>
    ''' Goes to ch.Functions(2).
    ''' </summary>
    <PROPCategory("Engine_Change_GROUP_Funtions")> _
    <PROPDescription("Engine_Change_Fx_Desc")> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property F02() As FunctionState
        Get
            Return CType(MyBase.GetValue(Engine_ChangeSpeedAndDir.F02Property), FunctionState)
        End Get
        Set(ByVal value As FunctionState)
            MyBase.SetValue(Engine_ChangeSpeedAndDir.F02Property, value)
        End Set
    End Property
    Public Shared F02Property As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("F02", GetType(FunctionState), GetType(Engine_ChangeSpeedAndDir))

    <PROPCategory("Engine_Change_GROUP_Funtions")> _
    <PROPDescription("Engine_Change_Fx_Desc")> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property F03() As FunctionState
        Get
            Return CType(MyBase.GetValue(Engine_ChangeSpeedAndDir.F03Property), FunctionState)
        End Get
        Set(ByVal value As FunctionState)
            MyBase.SetValue(Engine_ChangeSpeedAndDir.F03Property, value)
        End Set
    End Property
    ''' <summary>
    ''' Goes to ch.Functions(3); the index keeps matching the name for every F property.
    ''' </summary>
    Public Shared F03Property As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("F03", GetType(FunctionState), GetType(Engine_ChangeSpeedAndDir))

    <PROPCategory("Engine_Change_GROUP_Funtions")> _
    <PROPDescription("Engine_Change_Fx_Desc")> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property F04() As FunctionState
        Get
            Return CType(MyBase.GetValue(Engine_ChangeSpeedAndDir.F04Property), FunctionState)
        End Get
        Set(ByVal value As FunctionState)
            MyBase.SetValue(Engine_ChangeSpeedAndDir.F04Property, value)
        End Set
    End Property
    Public Shared F04Property As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("F04", GetType(FunctionState), GetType(Engine_ChangeSpeedAndDir))

    <PROPCategory("Engine_Change_GROUP_Funtions")> _
    <PROPDescription("Engine_Change_Fx_Desc")> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property F05() As FunctionState
        Get
            Return CType(MyBase.GetValue(Engine_ChangeSpeedAndDir.F05Property), FunctionState)
        End Get
        Set(ByVal value As FunctionState)
            MyBase.SetValue(Engine_ChangeSpeedAndDir.F05Property, value)
        End Set
    End Property
    Public Shared F05Property As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("F05", GetType(FunctionState), GetType(Engine_ChangeSpeedAndDir))

    <PROPCategory("Engine_Change_GROUP_Funtions")> _
    <PROPDescription("Engine_Change_Fx_Desc")> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property F06() As FunctionState
        Get
            Return CType(MyBase.GetValue(Engine_ChangeSpeedAndDir.F06Property), FunctionState)
        End Get
        Set(ByVal value As FunctionState)
            MyBase.SetValue(Engine_ChangeSpeedAndDir.F06Property, value)
        End Set
    End Property
    Public Shared F06Property As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("F06", GetType(FunctionState), GetType(Engine_ChangeSpeedAndDir))

    <PROPCategory("Engine_Change_GROUP_Funtions")> _
    <PROPDescription("Engine_Change_Fx_Desc")> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property F07() As FunctionState
        Get
            Return CType(MyBase.GetValue(Engine_ChangeSpeedAndDir.F07Property), FunctionState)
        End Get
        Set(ByVal value As FunctionState)
            MyBase.SetValue(Engine_ChangeSpeedAndDir.F07Property, value)
        End Set
    End Property
    Public Shared F07Property As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("F07", GetType(FunctionState), GetType(Engine_ChangeSpeedAndDir))

    ''' <summary>
    ''' Goes to ch.Functions(8).
    ''' </summary>
    <PROPCategory("Engine_Change_GROUP_Funtions")> _
    <PROPDescription("Engine_Change_Fx_Desc")> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property F08() As FunctionState
        Get
            Return CType(MyBase.GetValue(Engine_ChangeSpeedAndDir.F08Property), FunctionState)
        End Get
        Set(ByVal value As FunctionState)
            MyBase.SetValue(Engine_ChangeSpeedAndDir.F08Property, value)
        End Set
    End Property
    Public Shared F08Property As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("F08", GetType(FunctionState), GetType(Engine_ChangeSpeedAndDir))

    <PROPCategory("Engine_Change_GROUP_Funtions")> _
    <PROPDescription("Engine_Change_Fx_Desc")> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property F09() As FunctionState
        Get
            Return CType(MyBase.GetValue(Engine_ChangeSpeedAndDir.F09Property), FunctionState)
        End Get
        Set(ByVal value As FunctionState)
            MyBase.SetValue(Engine_ChangeSpeedAndDir.F09Property, value)
        End Set
    End Property
    Public Shared F09Property As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("F09", GetType(FunctionState), GetType(Engine_ChangeSpeedAndDir))

    <PROPCategory("Engine_Change_GROUP_Funtions")> _
    <PROPDescription("Engine_Change_Fx_Desc")> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property F10() As FunctionState
        Get
            Return CType(MyBase.GetValue(Engine_ChangeSpeedAndDir.F10Property), FunctionState)
        End Get
        Set(ByVal value As FunctionState)
            MyBase.SetValue(Engine_ChangeSpeedAndDir.F10Property, value)
        End Set
    End Property
    Public Shared F10Property As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("F10", GetType(FunctionState), GetType(Engine_ChangeSpeedAndDir))

    <PROPCategory("Engine_Change_GROUP_Funtions")> _
    <PROPDescription("Engine_Change_Fx_Desc")> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property F11() As FunctionState
        Get
            Return CType(MyBase.GetValue(Engine_ChangeSpeedAndDir.F11Property), FunctionState)
        End Get
        Set(ByVal value As FunctionState)
            MyBase.SetValue(Engine_ChangeSpeedAndDir.F11Property, value)
        End Set
    End Property
    Public Shared F11Property As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("F11", GetType(FunctionState), GetType(Engine_ChangeSpeedAndDir))

    <PROPCategory("Engine_Change_GROUP_Funtions")> _
    <PROPDescription("Engine_Change_Fx_Desc")> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property F12() As FunctionState
        Get
            Return CType(MyBase.GetValue(Engine_ChangeSpeedAndDir.F12Property), FunctionState)
        End Get
        Set(ByVal value As FunctionState)
            MyBase.SetValue(Engine_ChangeSpeedAndDir.F12Property, value)
        End Set
    End Property
    Public Shared F12Property As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("F12", GetType(FunctionState), GetType(Engine_ChangeSpeedAndDir))

    ''' <summary>
    ''' Goes to ch.Functions(13).
    ''' </summary>
    <PROPCategory("Engine_Change_GROUP_Funtions")> _
    <PROPDescription("Engine_Change_Fx_Desc")> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property F13() As FunctionState
        Get
            Return CType(MyBase.GetValue(Engine_ChangeSpeedAndDir.F13Property), FunctionState)
        End Get
        Set(ByVal value As FunctionState)
            MyBase.SetValue(Engine_ChangeSpeedAndDir.F13Property, value)
        End Set
    End Property
    Public Shared F13Property As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("F13", GetType(FunctionState), GetType(Engine_ChangeSpeedAndDir))

    <PROPCategory("Engine_Change_GROUP_Funtions")> _
    <PROPDescription("Engine_Change_Fx_Desc")> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property F14() As FunctionState
        Get
            Return CType(MyBase.GetValue(Engine_ChangeSpeedAndDir.F14Property), FunctionState)
        End Get
        Set(ByVal value As FunctionState)
            MyBase.SetValue(Engine_ChangeSpeedAndDir.F14Property, value)
        End Set
    End Property
    Public Shared F14Property As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("F14", GetType(FunctionState), GetType(Engine_ChangeSpeedAndDir))

    <PROPCategory("Engine_Change_GROUP_Funtions")> _
    <PROPDescription("Engine_Change_Fx_Desc")> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property F15() As FunctionState
        Get
            Return CType(MyBase.GetValue(Engine_ChangeSpeedAndDir.F15Property), FunctionState)
        End Get
        Set(ByVal value As FunctionState)
            MyBase.SetValue(Engine_ChangeSpeedAndDir.F15Property, value)
        End Set
    End Property
    Public Shared F15Property As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("F15", GetType(FunctionState), GetType(Engine_ChangeSpeedAndDir))

    <PROPCategory("Engine_Change_GROUP_Funtions")> _
    <PROPDescription("Engine_Change_Fx_Desc")> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property F16() As FunctionState
        Get
            Return CType(MyBase.GetValue(Engine_ChangeSpeedAndDir.F16Property), FunctionState)
        End Get
        Set(ByVal value As FunctionState)
            MyBase.SetValue(Engine_ChangeSpeedAndDir.F16Property, value)
        End Set
    End Property
    Public Shared F16Property As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("F16", GetType(FunctionState), GetType(Engine_ChangeSpeedAndDir))

    <PROPCategory("Engine_Change_GROUP_Funtions")> _
    <PROPDescription("Engine_Change_Fx_Desc")> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property F17() As FunctionState
        Get
            Return CType(MyBase.GetValue(Engine_ChangeSpeedAndDir.F17Property), FunctionState)
        End Get
        Set(ByVal value As FunctionState)
            MyBase.SetValue(Engine_ChangeSpeedAndDir.F17Property, value)
        End Set
    End Property
    Public Shared F17Property As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("F17", GetType(FunctionState), GetType(Engine_ChangeSpeedAndDir))

    <PROPCategory("Engine_Change_GROUP_Funtions")> _
    <PROPDescription("Engine_Change_Fx_Desc")> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property F18() As FunctionState
        Get
            Return CType(MyBase.GetValue(Engine_ChangeSpeedAndDir.F18Property), FunctionState)
        End Get
        Set(ByVal value As FunctionState)
            MyBase.SetValue(Engine_ChangeSpeedAndDir.F18Property, value)
        End Set
    End Property
    Public Shared F18Property As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("F18", GetType(FunctionState), GetType(Engine_ChangeSpeedAndDir))

    <PROPCategory("Engine_Change_GROUP_Funtions")> _
    <PROPDescription("Engine_Change_Fx_Desc")> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property F19() As FunctionState
        Get
            Return CType(MyBase.GetValue(Engine_ChangeSpeedAndDir.F19Property), FunctionState)
        End Get
        Set(ByVal value As FunctionState)
            MyBase.SetValue(Engine_ChangeSpeedAndDir.F19Property, value)
        End Set
    End Property
    Public Shared F19Property As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("F19", GetType(FunctionState), GetType(Engine_ChangeSpeedAndDir))

    ''' <summary>
    ''' Goes to ch.Functions(20).
    ''' </summary>
    <PROPCategory("Engine_Change_GROUP_Funtions")> _
    <PROPDescription("Engine_Change_Fx_Desc")> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property F20() As FunctionState
        Get
            Return CType(MyBase.GetValue(Engine_ChangeSpeedAndDir.F20Property), FunctionState)
        End Get
        Set(ByVal value As FunctionState)
            MyBase.SetValue(Engine_ChangeSpeedAndDir.F20Property, value)
        End Set
    End Property
    Public Shared F20Property As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("F20", GetType(FunctionState), GetType(Engine_ChangeSpeedAndDir))

    <PROPCategory("Engine_Change_GROUP_Funtions")> _
    <PROPDescription("Engine_Change_Fx_Desc")> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property F21() As FunctionState
        Get
            Return CType(MyBase.GetValue(Engine_ChangeSpeedAndDir.F21Property), FunctionState)
        End Get
        Set(ByVal value As FunctionState)
            MyBase.SetValue(Engine_ChangeSpeedAndDir.F21Property, value)
        End Set
    End Property
    Public Shared F21Property As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("F21", GetType(FunctionState), GetType(Engine_ChangeSpeedAndDir))

    <PROPCategory("Engine_Change_GROUP_Funtions")> _
    <PROPDescription("Engine_Change_Fx_Desc")> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property F22() As FunctionState
        Get
            Return CType(MyBase.GetValue(Engine_ChangeSpeedAndDir.F22Property), FunctionState)
        End Get
        Set(ByVal value As FunctionState)
            MyBase.SetValue(Engine_ChangeSpeedAndDir.F22Property, value)
        End Set
    End Property
    Public Shared F22Property As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("F22", GetType(FunctionState), GetType(Engine_ChangeSpeedAndDir))

    <PROPCategory("Engine_Change_GROUP_Funtions")> _
    <PROPDescription("Engine_Change_Fx_Desc")> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property F23() As FunctionState
        Get
            Return CType(MyBase.GetValue(Engine_ChangeSpeedAndDir.F23Property), FunctionState)
        End Get
        Set(ByVal value As FunctionState)
            MyBase.SetValue(Engine_ChangeSpeedAndDir.F23Property, value)
        End Set
    End Property
    Public Shared F23Property As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("F23", GetType(FunctionState), GetType(Engine_ChangeSpeedAndDir))

    <PROPCategory("Engine_Change_GROUP_Funtions")> _
    <PROPDescription("Engine_Change_Fx_Desc")> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property F24() As FunctionState
        Get
            Return CType(MyBase.GetValue(Engine_ChangeSpeedAndDir.F24Property), FunctionState)
        End Get
        Set(ByVal value As FunctionState)
            MyBase.SetValue(Engine_ChangeSpeedAndDir.F24Property, value)
        End Set
    End Property
    Public Shared F24Property As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("F24", GetType(FunctionState), GetType(Engine_ChangeSpeedAndDir))

    ''' <summary>
    ''' Goes to ch.Functions(25).
    ''' </summary>
    <PROPCategory("Engine_Change_GROUP_Funtions")> _
    <PROPDescription("Engine_Change_Fx_Desc")> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property F25() As FunctionState
        Get
            Return CType(MyBase.GetValue(Engine_ChangeSpeedAndDir.F25Property), FunctionState)
        End Get
        Set(ByVal value As FunctionState)
            MyBase.SetValue(Engine_ChangeSpeedAndDir.F25Property, value)
        End Set
    End Property
    Public Shared F25Property As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("F25", GetType(FunctionState), GetType(Engine_ChangeSpeedAndDir))

    <PROPCategory("Engine_Change_GROUP_Funtions")> _
    <PROPDescription("Engine_Change_Fx_Desc")> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property F26() As FunctionState
        Get
            Return CType(MyBase.GetValue(Engine_ChangeSpeedAndDir.F26Property), FunctionState)
        End Get
        Set(ByVal value As FunctionState)
            MyBase.SetValue(Engine_ChangeSpeedAndDir.F26Property, value)
        End Set
    End Property
    Public Shared F26Property As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("F26", GetType(FunctionState), GetType(Engine_ChangeSpeedAndDir))

    <PROPCategory("Engine_Change_GROUP_Funtions")> _
    <PROPDescription("Engine_Change_Fx_Desc")> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property F27() As FunctionState
        Get
            Return CType(MyBase.GetValue(Engine_ChangeSpeedAndDir.F27Property), FunctionState)
        End Get
        Set(ByVal value As FunctionState)
            MyBase.SetValue(Engine_ChangeSpeedAndDir.F27Property, value)
        End Set
    End Property
    Public Shared F27Property As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("F27", GetType(FunctionState), GetType(Engine_ChangeSpeedAndDir))

    ''' <summary>
    ''' Goes to ch.Functions(28), the highest index Execute writes, so ch.Functions must have room
    ''' for 29 entries.
    ''' </summary>
    <PROPCategory("Engine_Change_GROUP_Funtions")> _
    <PROPDescription("Engine_Change_Fx_Desc")> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property F28() As FunctionState
        Get
            Return CType(MyBase.GetValue(Engine_ChangeSpeedAndDir.F28Property), FunctionState)
        End Get
        Set(ByVal value As FunctionState)
            MyBase.SetValue(Engine_ChangeSpeedAndDir.F28Property, value)
        End Set
    End Property
    ''' <summary>
    ''' Last registration; like the others it is a shared field, so all instances share the key
    ''' while each keeps its own value.
    ''' </summary>
    Public Shared F28Property As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("F28", GetType(FunctionState), GetType(Engine_ChangeSpeedAndDir))

    ''' <summary>
    ''' Runs the whole change on the calling workflow thread. It resolves the train and builds one
    ''' ChangeSpeedAndDirInfo, then posts the train call and waits for the callback. The activity
    ''' therefore closes only after WaitForEndOfJob has returned without an exception.
    ''' </summary>
    Protected Overrides Function Execute(ByVal ctx As System.Workflow.ComponentModel.ActivityExecutionContext) As ActivityExecutionStatus
        ' WFb supplies the active train as well as the engine whose Trains list and SynchContx are
        ' used below.
        Dim WFb = WFEngine.GetWorkflowBase(Me)
        'Pobieram engina
        Dim Train As WelraTix.Train = Nothing
        ' Selection order is active train, then EngineName, then a positive EngineOrdinalNo, then
        ' EngineAddress; only the first applicable rule is tried, and if it finds nothing Execute
        ' throws instead of trying the next.
        If Me.UseActiveEngine Then
            ' With no active train the activity fails, even if EngineName or EngineAddress hold
            ' values.
            If WFb.ActiveTrain Is Nothing Then
                Throw New ApplicationException(My.Resources.Engine_ChangeSpDir_Err)
            End If
            Train = WFb.ActiveTrain
        Else
            If Me.EngineName IsNot Nothing AndAlso Me.EngineName.Length > 0 Then
                ' Linear scan where the first train whose Name equals EngineName wins, so
                ' duplicate names resolve to the earliest one in Trains.
                For Each tr In WFb.Engine.Trains
                    If tr.Name = Me.EngineName Then
                        Train = tr
                        Exit For
                    End If
                Next
                ' No name matched; the message is formatted with the name that was sought.
                If Train Is Nothing Then
                    Throw New ApplicationException(String.Format(My.Resources.Engine_ChangeSpDir_CantFind, Me.EngineName))
                End If
            ElseIf Me.EngineOrdinalNo > 0 Then
                ' The ordinal is 1-based, so the largest valid value is Trains.Count; e.g. with 3
                ' trains, 3 is accepted and 4 throws.
                If Me.EngineOrdinalNo > WFb.Engine.Trains.Count Then
                    Throw New ApplicationException(My.Resources.Engine_ChangeSpDir_CantFind2)
                End If
                ' Converts to the 0-based index, so EngineOrdinalNo 1 reads Trains(0) and 3 reads
                ' Trains(2).
                Train = WFb.Engine.Trains(Me.EngineOrdinalNo - 1)
            Else
                ' Reached for an EngineOrdinalNo of 0 or below; first match wins, and with
                ' EngineAddress still 0 this looks for a train whose Address is 0.
                For Each tr In WFb.Engine.Trains
                    If tr.Address = Me.EngineAddress Then
                        Train = tr
                        Exit For
                    End If
                Next
                If Train Is Nothing Then
                    ' The message carries the address that was sought.
                    Throw New ApplicationException(String.Format(My.Resources.Engine_ChangeSpDir_CantFind3, Me.EngineAddress))
                End If
            End If
        End If
        'Tworzę ChangeSpeedAndDirInfo
        Dim ch As New WelraTix.Train.ChangeSpeedAndDirInfo
        ' Direction, Speed and EmergencyStop pass straight through, including any -1 seeds left
        ' from the constructor.
        ch.Direction = Me.Direction
        ch.SpeedChangeType = Me.Speed
        ' e.g. SpeedMax 0 with SpeedValue 40 sends 40, while SpeedMin 10 with SpeedMax 50 sends
        ' whatever Losuj(10, 50) returns and SpeedValue is ignored.
        If Me.SpeedMax > 0 Then
            ch.SpeedValue = CydaRio.Util_LiczbyPresudolosowe.Losuj(Me.SpeedMin, Me.SpeedMax)
        Else
            ch.SpeedValue = Me.SpeedValue
        End If
        ch.EmergencyStop = Me.EmergencyStop
        ' Slot 0 takes Lights and slots 1 to 28 take F01 to F28 in order; every slot is written on
        ' each run, so none keeps a value from an earlier object.
        ch.Functions(0) = Me.Lights
        ch.Functions(1) = Me.F01
        ch.Functions(2) = Me.F02
        ch.Functions(3) = Me.F03
        ch.Functions(4) = Me.F04
        ch.Functions(5) = Me.F05
        ch.Functions(6) = Me.F06
        ch.Functions(7) = Me.F07
        ch.Functions(8) = Me.F08
        ch.Functions(9) = Me.F09
        ch.Functions(10) = Me.F10
        ch.Functions(11) = Me.F11
        ch.Functions(12) = Me.F12
        ch.Functions(13) = Me.F13
        ch.Functions(14) = Me.F14
        ch.Functions(15) = Me.F15
        ch.Functions(16) = Me.F16
        ch.Functions(17) = Me.F17
        ch.Functions(18) = Me.F18
        ch.Functions(19) = Me.F19
        ch.Functions(20) = Me.F20
        ch.Functions(21) = Me.F21
        ch.Functions(22) = Me.F22
        ch.Functions(23) = Me.F23
        ch.Functions(24) = Me.F24
        ch.Functions(25) = Me.F25
        ch.Functions(26) = Me.F26
        ch.Functions(27) = Me.F27
        ch.Functions(28) = Me.F28
        ' A fresh callback per run, so one execution's wait never receives another's result.
        Dim cb As New WelraTix.EndOfJobCallback
        ' Attached before the post, because the posted call may start as soon as it is handed over
        ' and would otherwise run without a callback.
        ch.callback = cb
        'Zlecam wykonanie
        WFb.Engine.SynchContx.Post(AddressOf Train.ChangeSpeedAndDir, ch)
        ' Blocks this thread on cb, passing 20000 and Nothing; an exception handed back by the
        ' posted job comes out here, so a failure inside the train call faults the activity
        ' instead of staying inside the posted call.
        Dim exProblem As Exception = cb.WaitForEndOfJob(20000, Nothing)
        ' Throw exProblem restarts the exception's stack trace at this line, so the trace points
        ' to Execute rather than to where the job failed.
        If exProblem IsNot Nothing Then Throw exProblem
        'Wszystko OK
        Return ActivityExecutionStatus.Closed
    End Function

End Class
