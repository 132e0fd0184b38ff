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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("BICore.Resources", GetType(Resources).Assembly)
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
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property COPY_LOCK() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("COPY_LOCK", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Help_Security_Manager_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Help_Security_Manager_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico1000() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico1000", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico3006() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico3006", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico3007() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico3007", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico3008() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico3008", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico3009() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico3009", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico3010() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico3010", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico3011() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico3011", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico3012() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico3012", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico3013() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico3013", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico3014() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico3014", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico3015() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico3015", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico3016() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico3016", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico3017() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico3017", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico3018() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico3018", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico3019() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico3019", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico3020() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico3020", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico3021() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico3021", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico3022() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico3022", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico3023() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico3023", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico3024() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico3024", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico3025() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico3025", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico3026() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico3026", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico3027() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico3027", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico3028() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico3028", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico3029() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico3029", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico3030() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico3030", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico3031() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico3031", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico3032() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico3032", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico3033() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico3033", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico3034() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico3034", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico3035() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico3035", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico3036() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico3036", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico3037() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico3037", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico3038() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico3038", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico3039() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico3039", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico4011() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico4011", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico4015() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico4015", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico4016() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico4016", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico4020() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico4020", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico4021() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico4021", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico4022() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico4022", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico4023() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico4023", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico4024() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico4024", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico4025() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico4025", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico4026() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico4026", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico4027() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico4027", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico4034() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico4034", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico4035() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico4035", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico4038() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico4038", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico4039() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico4039", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property ico57665() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ico57665", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoAAA() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoAAA", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoAAA_APP_ICON() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoAAA_APP_ICON", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoAAA_ROUNDED() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoAAA_ROUNDED", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoAAA1_APP_ICON() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoAAA1_APP_ICON", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoAAA2_ADMINTOOL() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoAAA2_ADMINTOOL", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoAAA3_SECMNGRTOOL() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoAAA3_SECMNGRTOOL", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoAAA4_COMMUNITY() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoAAA4_COMMUNITY", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoAAA4_PVSDBTOOL() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoAAA4_PVSDBTOOL", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoAAA5_DEALERTOOL() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoAAA5_DEALERTOOL", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoAAA6_LICMNGR() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoAAA6_LICMNGR", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoAAA7_UPDATETOOL() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoAAA7_UPDATETOOL", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoAAA8_CONTROLCENTRE() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoAAA8_CONTROLCENTRE", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoAAA9_SECMNGRTOOL() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoAAA9_SECMNGRTOOL", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoAAA91_CALLCENTRE() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoAAA91_CALLCENTRE", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoAAA92_REQUESTMNGR() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoAAA92_REQUESTMNGR", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoAAA93_BRANDMNGR() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoAAA93_BRANDMNGR", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoAAA93_SQLQUERY() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoAAA93_SQLQUERY", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoAAA94_OLAPMANAGER() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoAAA94_OLAPMANAGER", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoAAA95_BLUELINE() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoAAA95_BLUELINE", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoADMINICON() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoADMINICON", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoBLUEPRINTREPORT() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoBLUEPRINTREPORT", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoBROKEN() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoBROKEN", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoCOMMUNITYDOWNLOADCENTRE() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoCOMMUNITYDOWNLOADCENTRE", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoCON() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoCON", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoCONSOLDATIONREPORT() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoCONSOLDATIONREPORT", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoCONSOLDATIONREPORT_OLD() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoCONSOLDATIONREPORT_OLD", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoCONSOLDATIONREPORTLOCKED() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoCONSOLDATIONREPORTLOCKED", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoCONSOLDATIONREPORTLOCKED_OLD() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoCONSOLDATIONREPORTLOCKED_OLD", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoCONTAINER() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoCONTAINER", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoCONTAINERLOCKED() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoCONTAINERLOCKED", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoCONTYP() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoCONTYP", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoCONTYPINSTALLED() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoCONTYPINSTALLED", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoCONTYPOLAP() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoCONTYPOLAP", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoCONTYPREMOTE() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoCONTYPREMOTE", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoCUBEDEFINITION() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoCUBEDEFINITION", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoCUBEDEFINITIONLOCKED() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoCUBEDEFINITIONLOCKED", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoCUBEREPORT() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoCUBEREPORT", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoCUBEREPORT_OLD() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoCUBEREPORT_OLD", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoCUBEREPORTLOCKED() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoCUBEREPORTLOCKED", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoCUBEREPORTLOCKED_OLD() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoCUBEREPORTLOCKED_OLD", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoCUBEREPORTLOCKED32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoCUBEREPORTLOCKED32", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoDIMENSIONCOL() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoDIMENSIONCOL", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoDIMENSIONDEF() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoDIMENSIONDEF", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoDIMENSIONPAGE() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoDIMENSIONPAGE", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoDIMENSIONROW() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoDIMENSIONROW", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoETLPACKAGE() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoETLPACKAGE", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoETLPUMP() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoETLPUMP", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoETLSCRIPT() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoETLSCRIPT", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoEXCELFILE() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoEXCELFILE", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoEXPORT() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoEXPORT", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoEXPR() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoEXPR", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoEXPREXCEL() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoEXPREXCEL", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoEXPRLOCKED() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoEXPRLOCKED", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoEXPRNOTBASE() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoEXPRNOTBASE", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoFOLDER() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoFOLDER", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoFUSIONHTMLREPORT() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoFUSIONHTMLREPORT", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoFUSIONXMLREPORT() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoFUSIONXMLREPORT", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoGENSCHEDULECMD() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoGENSCHEDULECMD", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoGROUP() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoGROUP", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoGROUP_OLD() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoGROUP_OLD", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoGROUPCLOSED() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoGROUPCLOSED", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoGROUPOLAP() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoGROUPOLAP", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoGROUPOPEN() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoGROUPOPEN", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoHOME_NODE() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoHOME_NODE", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoHOME_NODE_OLD() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoHOME_NODE_OLD", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoIMPORT() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoIMPORT", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoINSTANCE() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoINSTANCE", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoJOINTOOL() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoJOINTOOL", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoLOCKEDREPORT() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoLOCKEDREPORT", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoLOCKEDREPORT_OLD() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoLOCKEDREPORT_OLD", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoMEASURE() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoMEASURE", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoMEASUREDEF() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoMEASUREDEF", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoMISSING() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoMISSING", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoPASSTHROUGHPARAM() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoPASSTHROUGHPARAM", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoPVSCONNMGR() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoPVSCONNMGR", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoREPORT() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoREPORT", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoREPORT_OLD() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoREPORT_OLD", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoREPORTENT() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoREPORTENT", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoREPORTENTAGG() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoREPORTENTAGG", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoREPORTENTPARALLELSUB() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoREPORTENTPARALLELSUB", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoREPORTENTPASSTHROUGHPARAM() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoREPORTENTPASSTHROUGHPARAM", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoREPORTENTTYP() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoREPORTENTTYP", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoREPSORTASC() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoREPSORTASC", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoREPSORTDESC() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoREPSORTDESC", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoROOT() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoROOT", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoRUNBATCH() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoRUNBATCH", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoSage() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoSage", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoSAI_ADMINTOOL() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoSAI_ADMINTOOL", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoSAI_APPICON() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoSAI_APPICON", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoSAI_LICMNG() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoSAI_LICMNG", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoSAI_OLAPMANAGER() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoSAI_OLAPMANAGER", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoSAI_RMNG() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoSAI_RMNG", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoSAMPLE() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoSAMPLE", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoSERIALISE() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoSERIALISE", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoSUBQUERYREPORT() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoSUBQUERYREPORT", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoSUBQUERYREPORT_OLD() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoSUBQUERYREPORT_OLD", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoSUBQUERYREPORTLOCKED() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoSUBQUERYREPORTLOCKED", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoSUBQUERYREPORTLOCKED_OLD() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoSUBQUERYREPORTLOCKED_OLD", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoUNIONCHILDREPORT() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoUNIONCHILDREPORT", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoUNIONREPORT() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoUNIONREPORT", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoUNIONREPORT_OLD() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoUNIONREPORT_OLD", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoUNIONREPORTLOCKED() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoUNIONREPORTLOCKED", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoUNIONREPORTLOCKED_OLD() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoUNIONREPORTLOCKED_OLD", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoUNLOCKEXCEL() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoUNLOCKEXCEL", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoUPDATELIBS() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoUPDATELIBS", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property icoUPDATEMETABASE() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icoUPDATEMETABASE", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property loading() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("loading", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property MB8_0_0() As String
            Get
                Return ResourceManager.GetString("MB8.0.0", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property NEW_png4011() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("NEW_png4011", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property NEW_png57665() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("NEW_png57665", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png3006() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png3006", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png3007() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png3007", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png3008() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png3008", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png3009() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png3009", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png3010() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png3010", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png3011() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png3011", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png3012() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png3012", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png3013() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png3013", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png3014() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png3014", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png3015() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png3015", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png3016() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png3016", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png3018() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png3018", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png3019() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png3019", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png3020() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png3020", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png3021() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png3021", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png3022() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png3022", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png3023() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png3023", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png3024() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png3024", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png3025() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png3025", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png3026() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png3026", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png3027() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png3027", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png3028() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png3028", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png3029() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png3029", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png3030() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png3030", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png3031() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png3031", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png3032() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png3032", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png3033() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png3033", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png3034() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png3034", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png3035() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png3035", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png3036() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png3036", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png3037() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png3037", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png3038() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png3038", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png3039() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png3039", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png4015() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png4015", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png4016() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png4016", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png4020() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png4020", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png4021() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png4021", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png4022() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png4022", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png4023() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png4023", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png4024() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png4024", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png4025() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png4025", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png4026() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png4026", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png4027() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png4027", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png4034() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png4034", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png4035() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png4035", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png4038() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png4038", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OLD_png4039() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OLD_png4039", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png3006() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png3006", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png3007() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png3007", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png3008() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png3008", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png3009() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png3009", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png3010() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png3010", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png3011() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png3011", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png3012() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png3012", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png3013() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png3013", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png3014() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png3014", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png3015() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png3015", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png3016() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png3016", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png3017() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png3017", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png3018() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png3018", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png3019() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png3019", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png3020() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png3020", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png3021() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png3021", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png3022() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png3022", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png3023() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png3023", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png3024() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png3024", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png3025() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png3025", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png3026() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png3026", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png3027() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png3027", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png3028() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png3028", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png3029() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png3029", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png3030() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png3030", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png3031() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png3031", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png3032() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png3032", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png3033() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png3033", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png3034() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png3034", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png3035() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png3035", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png3036() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png3036", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png3037() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png3037", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png3038() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png3038", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png3039() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png3039", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png4011() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png4011", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png4015() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png4015", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png4016() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png4016", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png4020() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png4020", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png4021() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png4021", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png4022() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png4022", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png4023() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png4023", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png4024() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png4024", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png4025() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png4025", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png4026() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png4026", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png4027() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png4027", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png4034() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png4034", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png4035() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png4035", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png4038() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png4038", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png4039() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png4039", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property png57665() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("png57665", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str101() As String
            Get
                Return ResourceManager.GetString("str101", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str102() As String
            Get
                Return ResourceManager.GetString("str102", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str103() As String
            Get
                Return ResourceManager.GetString("str103", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str104() As String
            Get
                Return ResourceManager.GetString("str104", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str105() As String
            Get
                Return ResourceManager.GetString("str105", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10501() As String
            Get
                Return ResourceManager.GetString("str10501", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10600() As String
            Get
                Return ResourceManager.GetString("str10600", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10602() As String
            Get
                Return ResourceManager.GetString("str10602", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10640() As String
            Get
                Return ResourceManager.GetString("str10640", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10645() As String
            Get
                Return ResourceManager.GetString("str10645", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10650() As String
            Get
                Return ResourceManager.GetString("str10650", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10655() As String
            Get
                Return ResourceManager.GetString("str10655", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10656() As String
            Get
                Return ResourceManager.GetString("str10656", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10657() As String
            Get
                Return ResourceManager.GetString("str10657", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10658() As String
            Get
                Return ResourceManager.GetString("str10658", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10659() As String
            Get
                Return ResourceManager.GetString("str10659", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10660() As String
            Get
                Return ResourceManager.GetString("str10660", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10661() As String
            Get
                Return ResourceManager.GetString("str10661", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10662() As String
            Get
                Return ResourceManager.GetString("str10662", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10663() As String
            Get
                Return ResourceManager.GetString("str10663", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10664() As String
            Get
                Return ResourceManager.GetString("str10664", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10665() As String
            Get
                Return ResourceManager.GetString("str10665", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10666() As String
            Get
                Return ResourceManager.GetString("str10666", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10667() As String
            Get
                Return ResourceManager.GetString("str10667", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10668() As String
            Get
                Return ResourceManager.GetString("str10668", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10669() As String
            Get
                Return ResourceManager.GetString("str10669", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10670() As String
            Get
                Return ResourceManager.GetString("str10670", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10671() As String
            Get
                Return ResourceManager.GetString("str10671", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10672() As String
            Get
                Return ResourceManager.GetString("str10672", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10673() As String
            Get
                Return ResourceManager.GetString("str10673", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10674() As String
            Get
                Return ResourceManager.GetString("str10674", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10675() As String
            Get
                Return ResourceManager.GetString("str10675", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10676() As String
            Get
                Return ResourceManager.GetString("str10676", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10677() As String
            Get
                Return ResourceManager.GetString("str10677", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10678() As String
            Get
                Return ResourceManager.GetString("str10678", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10679() As String
            Get
                Return ResourceManager.GetString("str10679", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10680() As String
            Get
                Return ResourceManager.GetString("str10680", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10681() As String
            Get
                Return ResourceManager.GetString("str10681", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10682() As String
            Get
                Return ResourceManager.GetString("str10682", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10683() As String
            Get
                Return ResourceManager.GetString("str10683", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10684() As String
            Get
                Return ResourceManager.GetString("str10684", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10685() As String
            Get
                Return ResourceManager.GetString("str10685", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10686() As String
            Get
                Return ResourceManager.GetString("str10686", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10687() As String
            Get
                Return ResourceManager.GetString("str10687", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10688() As String
            Get
                Return ResourceManager.GetString("str10688", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10689() As String
            Get
                Return ResourceManager.GetString("str10689", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10690() As String
            Get
                Return ResourceManager.GetString("str10690", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10691() As String
            Get
                Return ResourceManager.GetString("str10691", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10692() As String
            Get
                Return ResourceManager.GetString("str10692", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10693() As String
            Get
                Return ResourceManager.GetString("str10693", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str10694() As String
            Get
                Return ResourceManager.GetString("str10694", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str16595() As String
            Get
                Return ResourceManager.GetString("str16595", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str16596() As String
            Get
                Return ResourceManager.GetString("str16596", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str50013() As String
            Get
                Return ResourceManager.GetString("str50013", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str50014() As String
            Get
                Return ResourceManager.GetString("str50014", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property str999() As String
            Get
                Return ResourceManager.GetString("str999", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
