Option Strict On
Option Explicit On

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"),  _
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("norroTec.Resources", GetType(Resources).Assembly)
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
        
        Friend ReadOnly Property IDS_ALIGN_A() As String
            Get
                Return ResourceManager.GetString("IDS_ALIGN_A", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ALIGN_BC() As String
            Get
                Return ResourceManager.GetString("IDS_ALIGN_BC", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ALIGN_BL() As String
            Get
                Return ResourceManager.GetString("IDS_ALIGN_BL", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ALIGN_BR() As String
            Get
                Return ResourceManager.GetString("IDS_ALIGN_BR", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ALIGN_C() As String
            Get
                Return ResourceManager.GetString("IDS_ALIGN_C", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ALIGN_F() As String
            Get
                Return ResourceManager.GetString("IDS_ALIGN_F", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ALIGN_M() As String
            Get
                Return ResourceManager.GetString("IDS_ALIGN_M", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ALIGN_MC() As String
            Get
                Return ResourceManager.GetString("IDS_ALIGN_MC", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ALIGN_ML() As String
            Get
                Return ResourceManager.GetString("IDS_ALIGN_ML", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ALIGN_MR() As String
            Get
                Return ResourceManager.GetString("IDS_ALIGN_MR", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ALIGN_R() As String
            Get
                Return ResourceManager.GetString("IDS_ALIGN_R", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ALIGN_TC() As String
            Get
                Return ResourceManager.GetString("IDS_ALIGN_TC", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ALIGN_TL() As String
            Get
                Return ResourceManager.GetString("IDS_ALIGN_TL", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ALIGN_TR() As String
            Get
                Return ResourceManager.GetString("IDS_ALIGN_TR", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_APPNAME_ACAD() As String
            Get
                Return ResourceManager.GetString("IDS_APPNAME_ACAD", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_COMMAND_PDS2A() As String
            Get
                Return ResourceManager.GetString("IDS_COMMAND_PDS2A", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_DEFAULT_LAYER_NAME() As String
            Get
                Return ResourceManager.GetString("IDS_DEFAULT_LAYER_NAME", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_DEFAULT_LTYPE_NAME() As String
            Get
                Return ResourceManager.GetString("IDS_DEFAULT_LTYPE_NAME", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ERR_ADD_OBJECT() As String
            Get
                Return ResourceManager.GetString("IDS_ERR_ADD_OBJECT", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ERR_CAPTION_ANALYZE_DATA() As String
            Get
                Return ResourceManager.GetString("IDS_ERR_CAPTION_ANALYZE_DATA", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ERR_CAPTION_ANALYZE_PARAM() As String
            Get
                Return ResourceManager.GetString("IDS_ERR_CAPTION_ANALYZE_PARAM", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ERR_CAPTION_CREATE_ACADOBJ() As String
            Get
                Return ResourceManager.GetString("IDS_ERR_CAPTION_CREATE_ACADOBJ", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ERR_CAPTION_CREATE_ENT() As String
            Get
                Return ResourceManager.GetString("IDS_ERR_CAPTION_CREATE_ENT", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ERR_CAPTION_DBFOPEN() As String
            Get
                Return ResourceManager.GetString("IDS_ERR_CAPTION_DBFOPEN", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ERR_CAPTION_HASP() As String
            Get
                Return ResourceManager.GetString("IDS_ERR_CAPTION_HASP", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ERR_CAPTION_RUNTIME() As String
            Get
                Return ResourceManager.GetString("IDS_ERR_CAPTION_RUNTIME", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ERR_CAPTION_SHPOPEN() As String
            Get
                Return ResourceManager.GetString("IDS_ERR_CAPTION_SHPOPEN", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ERR_CREATE_BLOCK() As String
            Get
                Return ResourceManager.GetString("IDS_ERR_CREATE_BLOCK", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ERR_CREATE_CIRCLE() As String
            Get
                Return ResourceManager.GetString("IDS_ERR_CREATE_CIRCLE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ERR_CREATE_HATCH() As String
            Get
                Return ResourceManager.GetString("IDS_ERR_CREATE_HATCH", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ERR_CREATE_LAYER() As String
            Get
                Return ResourceManager.GetString("IDS_ERR_CREATE_LAYER", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ERR_CREATE_LINE() As String
            Get
                Return ResourceManager.GetString("IDS_ERR_CREATE_LINE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ERR_CREATE_LTYPE() As String
            Get
                Return ResourceManager.GetString("IDS_ERR_CREATE_LTYPE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ERR_CREATE_NOD() As String
            Get
                Return ResourceManager.GetString("IDS_ERR_CREATE_NOD", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ERR_CREATE_PLINE() As String
            Get
                Return ResourceManager.GetString("IDS_ERR_CREATE_PLINE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ERR_CREATE_POINT() As String
            Get
                Return ResourceManager.GetString("IDS_ERR_CREATE_POINT", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ERR_CREATE_RB() As String
            Get
                Return ResourceManager.GetString("IDS_ERR_CREATE_RB", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ERR_CREATE_XRECORD() As String
            Get
                Return ResourceManager.GetString("IDS_ERR_CREATE_XRECORD", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ERR_DBFFILE_HANDLE() As String
            Get
                Return ResourceManager.GetString("IDS_ERR_DBFFILE_HANDLE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ERR_DISCORD_NUM() As String
            Get
                Return ResourceManager.GetString("IDS_ERR_DISCORD_NUM", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ERR_DOUBLE() As String
            Get
                Return ResourceManager.GetString("IDS_ERR_DOUBLE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ERR_EXP_NOT_SELECT() As String
            Get
                Return ResourceManager.GetString("IDS_ERR_EXP_NOT_SELECT", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ERR_FUNC_TAG() As String
            Get
                Return ResourceManager.GetString("IDS_ERR_FUNC_TAG", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ERR_HASP() As String
            Get
                Return ResourceManager.GetString("IDS_ERR_HASP", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ERR_HATCH_AMBIGUOUS_OUTPUT() As String
            Get
                Return ResourceManager.GetString("IDS_ERR_HATCH_AMBIGUOUS_OUTPUT", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ERR_HATCH_TOO_DENSE() As String
            Get
                Return ResourceManager.GetString("IDS_ERR_HATCH_TOO_DENSE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ERR_INSERT_BLOCK() As String
            Get
                Return ResourceManager.GetString("IDS_ERR_INSERT_BLOCK", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ERR_NOD_NOTHING_DWG() As String
            Get
                Return ResourceManager.GetString("IDS_ERR_NOD_NOTHING_DWG", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ERR_NOD_NOTHING_ENT() As String
            Get
                Return ResourceManager.GetString("IDS_ERR_NOD_NOTHING_ENT", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ERR_SHAPETYPE_MULTIPATCH() As String
            Get
                Return ResourceManager.GetString("IDS_ERR_SHAPETYPE_MULTIPATCH", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ERR_SHAPETYPE_NULL() As String
            Get
                Return ResourceManager.GetString("IDS_ERR_SHAPETYPE_NULL", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ERR_SHP_NOT_LOADED() As String
            Get
                Return ResourceManager.GetString("IDS_ERR_SHP_NOT_LOADED", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_ERR_SHPFILE_HANDLE() As String
            Get
                Return ResourceManager.GetString("IDS_ERR_SHPFILE_HANDLE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_HELPSTRING_PDS2A() As String
            Get
                Return ResourceManager.GetString("IDS_HELPSTRING_PDS2A", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_INFO_NOTHING_DBF() As String
            Get
                Return ResourceManager.GetString("IDS_INFO_NOTHING_DBF", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_INFO_NOTHING_SHX() As String
            Get
                Return ResourceManager.GetString("IDS_INFO_NOTHING_SHX", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_INFO_ZERO_FIELD() As String
            Get
                Return ResourceManager.GetString("IDS_INFO_ZERO_FIELD", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_MENU_PDS2A() As String
            Get
                Return ResourceManager.GetString("IDS_MENU_PDS2A", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_MENU_TITLE() As String
            Get
                Return ResourceManager.GetString("IDS_MENU_TITLE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_OPENDLG_CAPTION() As String
            Get
                Return ResourceManager.GetString("IDS_OPENDLG_CAPTION", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_OPENDLG_FILTER() As String
            Get
                Return ResourceManager.GetString("IDS_OPENDLG_FILTER", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_PRODUCT_NAME() As String
            Get
                Return ResourceManager.GetString("IDS_PRODUCT_NAME", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_PRODUCT_NAME_FREE() As String
            Get
                Return ResourceManager.GetString("IDS_PRODUCT_NAME_FREE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_PROMPT_CANCEL() As String
            Get
                Return ResourceManager.GetString("IDS_PROMPT_CANCEL", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_ATTDEF_COLOR_SAME_AS_SHAPE() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_ATTDEF_COLOR_SAME_AS_SHAPE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_ATTRIB() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_ATTRIB", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_ATTRIB_MODE() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_ATTRIB_MODE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_ATTRIB_TEXTPOS_BBLOCK() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_ATTRIB_TEXTPOS_BBLOCK", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_ATTRIB_TEXTPOS_STACK() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_ATTRIB_TEXTPOS_STACK", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_CURRENT_ATTRIB() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_CURRENT_ATTRIB", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_DOCKSTATUS() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_DOCKSTATUS", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_EXP_ACADCOLORINDEX() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_EXP_ACADCOLORINDEX", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_EXP_ACADCOLORMETHOD() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_EXP_ACADCOLORMETHOD", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_EXP_HIGH() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_EXP_HIGH", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_EXP_LOW() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_EXP_LOW", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_EXP1() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_EXP1", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_EXP2() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_EXP2", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_FLOATROWS() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_FLOATROWS", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_HATCH_PATTERN() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_HATCH_PATTERN", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_HATCH_SCALE() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_HATCH_SCALE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_HATCH_SCALE_AUTO() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_HATCH_SCALE_AUTO", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_HEIGHT() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_HEIGHT", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_LABEL_COLOR_SAME_AS_SHAPE() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_LABEL_COLOR_SAME_AS_SHAPE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_LABEL_LAYERMODE() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_LABEL_LAYERMODE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_LABEL_MODE() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_LABEL_MODE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_LABEL_POSITION() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_LABEL_POSITION", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_LABEL_STACK() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_LABEL_STACK", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_LAYER_COLOR() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_LAYER_COLOR", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_LAYER_COLORMETHOD() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_LAYER_COLORMETHOD", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_LAYER_FROZEN() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_LAYER_FROZEN", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_LAYER_LOCK() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_LAYER_LOCK", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_LAYER_LTYPE() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_LAYER_LTYPE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_LAYER_LWIDTH() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_LAYER_LWIDTH", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_LAYER_NAME() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_LAYER_NAME", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_LEFT() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_LEFT", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_LOAD_ATTRIB() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_LOAD_ATTRIB", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_LOAD_MVALUE() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_LOAD_MVALUE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_MRU() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_MRU", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_MVALUE_DEC() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_MVALUE_DEC", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_MVALUE_FIELDTYPE() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_MVALUE_FIELDTYPE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_SHAPE_ACADCOLORINDEX() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_SHAPE_ACADCOLORINDEX", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_SHAPE_ACADCOLORMETHOD() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_SHAPE_ACADCOLORMETHOD", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_SHAPE_ATTRIB_NAME() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_SHAPE_ATTRIB_NAME", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_SHAPE_COLOR_METHOD() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_SHAPE_COLOR_METHOD", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_SHAPE_COLOR_MODE() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_SHAPE_COLOR_MODE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_SHAPE_LAYER() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_SHAPE_LAYER", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_SHAPE_LAYER_EXP_NUM() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_SHAPE_LAYER_EXP_NUM", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_SHAPE_LAYER_METHOD() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_SHAPE_LAYER_METHOD", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_SHAPE_LAYER_MODE() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_SHAPE_LAYER_MODE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_SHAPE_METHOD() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_SHAPE_METHOD", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_SHAPE_METHOD_NUM() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_SHAPE_METHOD_NUM", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_TAB_INDEX() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_TAB_INDEX", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_TEXT_STYLE_COLOR() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_TEXT_STYLE_COLOR", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_TEXT_STYLE_COLORMETHOD() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_TEXT_STYLE_COLORMETHOD", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_TEXT_STYLE_HEIGHT() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_TEXT_STYLE_HEIGHT", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_TEXT_STYLE_HORIZONTAL_MODE() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_TEXT_STYLE_HORIZONTAL_MODE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_TEXT_STYLE_NAME() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_TEXT_STYLE_NAME", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_TEXT_STYLE_VERTICAL_MODE() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_TEXT_STYLE_VERTICAL_MODE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_TOP() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_TOP", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ENTRY_WIDTH() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ENTRY_WIDTH", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ID_ATTRIB_NAMES() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ID_ATTRIB_NAMES", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ID_LABEL_NAMES() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ID_LABEL_NAMES", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ID_SHAPE_COLOR_EXP() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ID_SHAPE_COLOR_EXP", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_ID_SHAPE_LAYER_EXP() As String
            Get
                Return ResourceManager.GetString("IDS_REG_ID_SHAPE_LAYER_EXP", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_KEY() As String
            Get
                Return ResourceManager.GetString("IDS_REG_KEY", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_REG_KEY2() As String
            Get
                Return ResourceManager.GetString("IDS_REG_KEY2", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_SAMPLE_TEXT_HORZ() As String
            Get
                Return ResourceManager.GetString("IDS_SAMPLE_TEXT_HORZ", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_SAMPLE_TEXT_VERT() As String
            Get
                Return ResourceManager.GetString("IDS_SAMPLE_TEXT_VERT", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_SAMPLE_TEXT2() As String
            Get
                Return ResourceManager.GetString("IDS_SAMPLE_TEXT2", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_SHPFILE_LOADOK() As String
            Get
                Return ResourceManager.GetString("IDS_SHPFILE_LOADOK", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_TOOLBAR_CAPTION() As String
            Get
                Return ResourceManager.GetString("IDS_TOOLBAR_CAPTION", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IDS_TOOLTIP_PDS2A() As String
            Get
                Return ResourceManager.GetString("IDS_TOOLTIP_PDS2A", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Image1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Image1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property LICENSE() As String
            Get
                Return ResourceManager.GetString("LICENSE", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property open16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("open16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property open32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("open32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property shapereader() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("shapereader", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
