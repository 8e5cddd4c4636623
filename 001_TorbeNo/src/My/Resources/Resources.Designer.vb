Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("TorbeNo.Resources", GetType(Resources).Assembly)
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
        
        Friend ReadOnly Property _Nothing() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_Nothing", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property ContentCenter16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ContentCenter16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property ContentCenterEnabled16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ContentCenterEnabled16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property CopyToSource() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CopyToSource", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Delete() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Delete", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property HelpSmallImage() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("HelpSmallImage", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property History() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("History", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property iAssyFactory() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("iAssyFactory", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property iAssyFactoryEnabled() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("iAssyFactoryEnabled", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property InventorAssembly16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("InventorAssembly16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property InventorAssemblyEnabled16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("InventorAssemblyEnabled16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property InventorDwg() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("InventorDwg", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property InventorDwgenabled() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("InventorDwgenabled", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property InventorIDW() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("InventorIDW", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property InventorIDWenabled() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("InventorIDWenabled", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property InventorPart16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("InventorPart16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property InventorPartEnabled16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("InventorPartEnabled16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property InventorSheetMetal16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("InventorSheetMetal16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property InventorSheetMetalEnabled16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("InventorSheetMetalEnabled16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property InventorWeldment16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("InventorWeldment16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property InventorWeldmentEnabled16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("InventorWeldmentEnabled16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property iPartFactory() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("iPartFactory", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property iPartFactoryEnabled() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("iPartFactoryEnabled", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property LogoCDT() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("LogoCDT", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property NewRow() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("NewRow", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property SearchFolder16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("SearchFolder16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Settings16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Settings16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property strAppName() As String
            Get
                Return ResourceManager.GetString("strAppName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Toggle() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Toggle", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Undo() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Undo", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Warning24() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Warning24", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property WarningOrange24() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("WarningOrange24", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property WarningWhite24() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("WarningWhite24", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
    End Module
End Namespace
