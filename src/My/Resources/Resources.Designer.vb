Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  ローカライズされた文字列などを検索するための、厳密に型指定されたリソース クラスです。
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  このクラスで使用されているキャッシュされた ResourceManager インスタンスを返します。
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("wrap_printer.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  すべてについて、現在のスレッドの CurrentUICulture プロパティをオーバーライドします
        '''  現在のスレッドの CurrentUICulture プロパティをオーバーライドします。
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
        
        Friend ReadOnly Property AboutDialog_Title_Format() As String
            Get
                Return ResourceManager.GetString("AboutDialog_Title_Format", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AboutDialog_VersionLabel_Format() As String
            Get
                Return ResourceManager.GetString("AboutDialog_VersionLabel_Format", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Image_Select_Filter() As String
            Get
                Return ResourceManager.GetString("Image_Select_Filter", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Image_Select_Title() As String
            Get
                Return ResourceManager.GetString("Image_Select_Title", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Label_Bottom() As String
            Get
                Return ResourceManager.GetString("Label_Bottom", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Label_Join() As String
            Get
                Return ResourceManager.GetString("Label_Join", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Label_Left() As String
            Get
                Return ResourceManager.GetString("Label_Left", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Label_Right() As String
            Get
                Return ResourceManager.GetString("Label_Right", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Label_Top() As String
            Get
                Return ResourceManager.GetString("Label_Top", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Message_AlreadyRegistered() As String
            Get
                Return ResourceManager.GetString("Message_AlreadyRegistered", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Message_Confirm_Minimize_Margin() As String
            Get
                Return ResourceManager.GetString("Message_Confirm_Minimize_Margin", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Message_ConfirmCollate() As String
            Get
                Return ResourceManager.GetString("Message_ConfirmCollate", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Message_Exception_At_WrapPrintForm_Load() As String
            Get
                Return ResourceManager.GetString("Message_Exception_At_WrapPrintForm_Load", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Message_ImageCantOpen() As String
            Get
                Return ResourceManager.GetString("Message_ImageCantOpen", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Message_InvalidRegistrationCode() As String
            Get
                Return ResourceManager.GetString("Message_InvalidRegistrationCode", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Message_NoPrintablePage() As String
            Get
                Return ResourceManager.GetString("Message_NoPrintablePage", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Message_PaperSizeChanged() As String
            Get
                Return ResourceManager.GetString("Message_PaperSizeChanged", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Message_Title_Confirm_Minimize_Margin() As String
            Get
                Return ResourceManager.GetString("Message_Title_Confirm_Minimize_Margin", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Message_Title_ConfirmCollate() As String
            Get
                Return ResourceManager.GetString("Message_Title_ConfirmCollate", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Message_Title_PaperSizeChanged() As String
            Get
                Return ResourceManager.GetString("Message_Title_PaperSizeChanged", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Message_TooShortMargin_Format() As String
            Get
                Return ResourceManager.GetString("Message_TooShortMargin_Format", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Message_TooShortMargin_Min_Format() As String
            Get
                Return ResourceManager.GetString("Message_TooShortMargin_Min_Format", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Message_TrialExpired() As String
            Get
                Return ResourceManager.GetString("Message_TrialExpired", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Message_ValidRegstrationCode() As String
            Get
                Return ResourceManager.GetString("Message_ValidRegstrationCode", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property SettingMode_Free() As String
            Get
                Return ResourceManager.GetString("SettingMode_Free", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property SettingMode_Interlocking() As String
            Get
                Return ResourceManager.GetString("SettingMode_Interlocking", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property SettingMode_OptionSelect() As String
            Get
                Return ResourceManager.GetString("SettingMode_OptionSelect", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TEXT_EXPIRE_DATE_INFO() As String
            Get
                Return ResourceManager.GetString("TEXT_EXPIRE_DATE_INFO", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Unit_INCH() As String
            Get
                Return ResourceManager.GetString("Unit_INCH", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Unit_MM() As String
            Get
                Return ResourceManager.GetString("Unit_MM", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Unknown() As String
            Get
                Return ResourceManager.GetString("Unknown", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property WrapPrintContext_FrameCount_Format() As String
            Get
                Return ResourceManager.GetString("WrapPrintContext_FrameCount_Format", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property WrapPrintContext_NoSplit() As String
            Get
                Return ResourceManager.GetString("WrapPrintContext_NoSplit", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property WrapPrintContext_Overlap_i_Format() As String
            Get
                Return ResourceManager.GetString("WrapPrintContext_Overlap_i_Format", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property WrapPrintContext_Overlap_mm_Format() As String
            Get
                Return ResourceManager.GetString("WrapPrintContext_Overlap_mm_Format", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property WrapPrintContext_OverlapGoRound() As String
            Get
                Return ResourceManager.GetString("WrapPrintContext_OverlapGoRound", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property WrapPrintContext_PageCount_Format() As String
            Get
                Return ResourceManager.GetString("WrapPrintContext_PageCount_Format", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property WrapPrintContext_PageCountXSplitCount_Format() As String
            Get
                Return ResourceManager.GetString("WrapPrintContext_PageCountXSplitCount_Format", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
