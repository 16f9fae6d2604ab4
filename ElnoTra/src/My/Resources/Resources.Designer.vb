Option Strict On
Option Explicit On

Imports System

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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("ElnoTra.Resources", GetType(Resources).Assembly)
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
        
        Friend ReadOnly Property MenuCommandSrv_Copy() As String
            Get
                Return ResourceManager.GetString("MenuCommandSrv_Copy", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MenuCommandSrv_Cut() As String
            Get
                Return ResourceManager.GetString("MenuCommandSrv_Cut", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MenuCommandSrv_Delete() As String
            Get
                Return ResourceManager.GetString("MenuCommandSrv_Delete", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MenuCommandSrv_Paste() As String
            Get
                Return ResourceManager.GetString("MenuCommandSrv_Paste", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TB_Add() As String
            Get
                Return ResourceManager.GetString("TB_Add", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TB_Add_Message() As String
            Get
                Return ResourceManager.GetString("TB_Add_Message", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TB_Add_PlaySound() As String
            Get
                Return ResourceManager.GetString("TB_Add_PlaySound", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TB_Adv() As String
            Get
                Return ResourceManager.GetString("TB_Adv", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TB_Adv_Sequence() As String
            Get
                Return ResourceManager.GetString("TB_Adv_Sequence", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TB_Adv_Terminate() As String
            Get
                Return ResourceManager.GetString("TB_Adv_Terminate", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TB_Exp() As String
            Get
                Return ResourceManager.GetString("TB_Exp", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TB_Exp_BooleanExpression() As String
            Get
                Return ResourceManager.GetString("TB_Exp_BooleanExpression", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TB_Exp_DoubleExpression() As String
            Get
                Return ResourceManager.GetString("TB_Exp_DoubleExpression", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TB_Exp_IntegerExpression() As String
            Get
                Return ResourceManager.GetString("TB_Exp_IntegerExpression", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TB_Exp_StringExpression() As String
            Get
                Return ResourceManager.GetString("TB_Exp_StringExpression", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TB_Oper() As String
            Get
                Return ResourceManager.GetString("TB_Oper", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TB_Oper_AutoRun_Change() As String
            Get
                Return ResourceManager.GetString("TB_Oper_AutoRun_Change", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TB_Oper_Block_SetPassage() As String
            Get
                Return ResourceManager.GetString("TB_Oper_Block_SetPassage", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TB_Oper_Block_StartTrain() As String
            Get
                Return ResourceManager.GetString("TB_Oper_Block_StartTrain", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TB_Oper_Device_Change() As String
            Get
                Return ResourceManager.GetString("TB_Oper_Device_Change", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TB_Oper_Engine_ChangeSpeedAndDir() As String
            Get
                Return ResourceManager.GetString("TB_Oper_Engine_ChangeSpeedAndDir", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TB_Oper_Semaphore_Change() As String
            Get
                Return ResourceManager.GetString("TB_Oper_Semaphore_Change", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TB_Oper_Switch_Change() As String
            Get
                Return ResourceManager.GetString("TB_Oper_Switch_Change", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TB_Oper_TimeTable_Change() As String
            Get
                Return ResourceManager.GetString("TB_Oper_TimeTable_Change", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TB_Wf() As String
            Get
                Return ResourceManager.GetString("TB_Wf", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TB_Wf_Delay() As String
            Get
                Return ResourceManager.GetString("TB_Wf_Delay", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TB_Wf_ForLoop() As String
            Get
                Return ResourceManager.GetString("TB_Wf_ForLoop", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TB_Wf_IfElse() As String
            Get
                Return ResourceManager.GetString("TB_Wf_IfElse", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TB_Wf_WhileActivity() As String
            Get
                Return ResourceManager.GetString("TB_Wf_WhileActivity", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ToolboxSrv_Tools() As String
            Get
                Return ResourceManager.GetString("ToolboxSrv_Tools", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
