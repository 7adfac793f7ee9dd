Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"),  _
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("garvidor.Resources", GetType(Resources).Assembly)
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
        
        Friend ReadOnly Property _00143() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("00143", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property _00156() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("00156", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property _001561() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("001561", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property _00295() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("00295", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property _00512() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("00512", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property _00621() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("00621", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property _00622() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("00622", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property _01090() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("01090", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property _07563() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("07563", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property _09115() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("09115", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a00003() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a00003", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a00018() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a00018", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a00019() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a00019", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a000191() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a000191", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a00021() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a00021", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a00022() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a00022", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a000221() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a000221", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a00023() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a00023", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a00046() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a00046", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a00047() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a00047", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a00062() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a00062", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a00063() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a00063", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a00109() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a00109", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a00113() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a00113", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a00114() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a00114", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a00115() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a00115", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a00120() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a00120", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a00121() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a00121", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a00122() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a00122", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a00128() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a00128", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a00129() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a00129", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a00142() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a00142", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a00149() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a00149", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a001491() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a001491", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a00151() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a00151", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a00226() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a00226", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a00263() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a00263", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a00294() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a00294", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a00297() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a00297", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a00316() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a00316", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a00317() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a00317", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a00371() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a00371", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a00402() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a00402", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a00519() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a00519", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a01087() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a01087", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a01088() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a01088", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a01631() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a01631", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a01632() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a01632", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a01665() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a01665", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a01701() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a01701", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a01704() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a01704", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a017041() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a017041", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a017042() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a017042", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a01705() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a01705", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a017051() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a017051", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a0170511() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a0170511", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a017052() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a017052", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a01790() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a01790", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a01840() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a01840", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a01841() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a01841", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a02132() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a02132", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a02161() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a02161", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a021611() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a021611", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a02165() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a02165", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a02310() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a02310", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a02311() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a02311", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a02649() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a02649", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a02651() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a02651", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a02867() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a02867", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a02868() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a02868", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a02869() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a02869", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a02870() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a02870", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a02946() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a02946", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a03161() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a03161", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a03162() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a03162", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a03274() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a03274", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a03275() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a03275", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a03276() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a03276", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a03277() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a03277", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a03841() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a03841", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a03914() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a03914", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a039141() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a039141", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a039142() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a039142", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a03915() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a03915", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a03916() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a03916", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a03917() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a03917", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a03918() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a03918", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a03919() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a03919", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a03920() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a03920", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a039201() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a039201", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a03921() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a03921", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a03922() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a03922", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a06075() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a06075", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a06134() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a06134", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a061341() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a061341", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a061342() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a061342", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a07433() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a07433", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a07582() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a07582", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a09336() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a09336", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property a09470() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("a09470", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property AdpDiagramRelationships() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("AdpDiagramRelationships", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property b() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("b", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Bold() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Bold", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property CalendarGoToDate() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CalendarGoToDate", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Clipboard_Copy() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Clipboard Copy", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Clipboard_Cut() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Clipboard Cut", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Clipboard_Paste() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Clipboard Paste", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Close() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Close", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Document_Graph() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Document Graph", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Document_Text() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Document Text", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Download() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Download", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Download1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Download1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property excl() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("excl", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Folder_Open() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Folder Open", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Gear() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Gear", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Gears() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Gears", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Hand() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Hand", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Health() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Health", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Italic() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Italic", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Light() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Light", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Link() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Link", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Lock() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Lock", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Lock_Open() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Lock Open", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property m() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("m", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Movie() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Movie", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property My_Documents() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("My Documents", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property PDFFile_8() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PDFFile_8", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property PDFFile_81() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PDFFile_81", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Pen() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Pen", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Preview() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Preview", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Print() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Print", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Printer() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Printer", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Refresh() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Refresh", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ReviewCombineRevisions() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReviewCombineRevisions", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ReviewCombineRevisions1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReviewCombineRevisions1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Rotate() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Rotate", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Save() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Save", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Search() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Search", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Search1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Search1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Search2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Search2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Search3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Search3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Security() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Security", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Star2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Star2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property SUM() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SUM", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property t() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("t", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TreeViewAdd() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TreeViewAdd", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TreeViewAdd1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TreeViewAdd1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TreeViewAdd2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TreeViewAdd2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TreeViewSearch() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TreeViewSearch", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Under_Construction() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Under Construction", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Underline() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Underline", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Upload() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Upload", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Weather_Snow() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Weather Snow", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Wizard() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Wizard", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Wizard1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Wizard1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property 费() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("费", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property 费1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("费1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
