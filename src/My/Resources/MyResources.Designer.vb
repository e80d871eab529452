Namespace My.Resources
    
    '''<summary>
    '''  指定された型指定のリソースなどを検索するためのリソース クラスです。
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Public Class MyResources
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  このクラスで使用されているキャッシュされた ResourceManager インスタンスを返します。
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("C4000_Utility.MyResources", GetType(MyResources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  現在のスレッドの CurrentUICulture プロパティをすべてについてオーバーライドします
        '''  現在のスレッドの CurrentUICulture プロパティをオーバーライドします。
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Public Shared ReadOnly Property ReString_C4000Manual() As String
            Get
                Return ResourceManager.GetString("ReString_C4000Manual", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReString_C4000Title() As String
            Get
                Return ResourceManager.GetString("ReString_C4000Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReString_Comm_ACKNAK() As String
            Get
                Return ResourceManager.GetString("ReString_Comm_ACKNAK", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReString_Comm_CreateEvent() As String
            Get
                Return ResourceManager.GetString("ReString_Comm_CreateEvent", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReString_Comm_Else() As String
            Get
                Return ResourceManager.GetString("ReString_Comm_Else", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReString_Comm_Execute() As String
            Get
                Return ResourceManager.GetString("ReString_Comm_Execute", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReString_Comm_Handle() As String
            Get
                Return ResourceManager.GetString("ReString_Comm_Handle", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReString_Comm_MemAlloc() As String
            Get
                Return ResourceManager.GetString("ReString_Comm_MemAlloc", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReString_Comm_NoneDevice() As String
            Get
                Return ResourceManager.GetString("ReString_Comm_NoneDevice", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReString_Comm_Paramr() As String
            Get
                Return ResourceManager.GetString("ReString_Comm_Paramr", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReString_Comm_Timeout() As String
            Get
                Return ResourceManager.GetString("ReString_Comm_Timeout", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReString_Comm_Title() As String
            Get
                Return ResourceManager.GetString("ReString_Comm_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReString_ConnectBusy() As String
            Get
                Return ResourceManager.GetString("ReString_ConnectBusy", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReString_ConnectError() As String
            Get
                Return ResourceManager.GetString("ReString_ConnectError", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReString_ConnectIdle() As String
            Get
                Return ResourceManager.GetString("ReString_ConnectIdle", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReString_NoneConnect() As String
            Get
                Return ResourceManager.GetString("ReString_NoneConnect", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReString_UpdateComp() As String
            Get
                Return ResourceManager.GetString("ReString_UpdateComp", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReString_UpdateLabel1() As String
            Get
                Return ResourceManager.GetString("ReString_UpdateLabel1", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReString_UpdateLabel2() As String
            Get
                Return ResourceManager.GetString("ReString_UpdateLabel2", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReString_UpdateMsg1() As String
            Get
                Return ResourceManager.GetString("ReString_UpdateMsg1", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReString_UpdateMsg10() As String
            Get
                Return ResourceManager.GetString("ReString_UpdateMsg10", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReString_UpdateMsg12() As String
            Get
                Return ResourceManager.GetString("ReString_UpdateMsg12", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReString_UpdateMsg13() As String
            Get
                Return ResourceManager.GetString("ReString_UpdateMsg13", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReString_UpdateMsg14() As String
            Get
                Return ResourceManager.GetString("ReString_UpdateMsg14", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReString_UpdateMsg15() As String
            Get
                Return ResourceManager.GetString("ReString_UpdateMsg15", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReString_UpdateMsg16() As String
            Get
                Return ResourceManager.GetString("ReString_UpdateMsg16", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReString_UpdateMsg18() As String
            Get
                Return ResourceManager.GetString("ReString_UpdateMsg18", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReString_UpdateMsg19() As String
            Get
                Return ResourceManager.GetString("ReString_UpdateMsg19", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReString_UpdateMsg2() As String
            Get
                Return ResourceManager.GetString("ReString_UpdateMsg2", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReString_UpdateMsg3() As String
            Get
                Return ResourceManager.GetString("ReString_UpdateMsg3", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReString_UpdateMsg4() As String
            Get
                Return ResourceManager.GetString("ReString_UpdateMsg4", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReString_UpdateMsg5() As String
            Get
                Return ResourceManager.GetString("ReString_UpdateMsg5", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReString_UpdateMsg6() As String
            Get
                Return ResourceManager.GetString("ReString_UpdateMsg6", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReString_UpdateMsg8() As String
            Get
                Return ResourceManager.GetString("ReString_UpdateMsg8", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReString_UpdateMsg9() As String
            Get
                Return ResourceManager.GetString("ReString_UpdateMsg9", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
