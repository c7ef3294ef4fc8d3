Option Strict On
Option Explicit On

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0"),  _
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("CANOpener.Resources", GetType(Resources).Assembly)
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
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ACMS_II_Dictionary() As String
            Get
                Return ResourceManager.GetString("ACMS_II_Dictionary", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property CANOpener() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CANOpener", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property CompressorControllerFw_Dictionary() As String
            Get
                Return ResourceManager.GetString("CompressorControllerFw_Dictionary", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property DCM_Dictionary() As String
            Get
                Return ResourceManager.GetString("DCM_Dictionary", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property DR_TCM_Dictionary() As String
            Get
                Return ResourceManager.GetString("DR_TCM_Dictionary", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property Dynacool_Dictionary() As String
            Get
                Return ResourceManager.GetString("Dynacool_Dictionary", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ETO_Dictionary() As String
            Get
                Return ResourceManager.GetString("ETO_Dictionary", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property GasHandling_Dictionary() As String
            Get
                Return ResourceManager.GetString("GasHandling_Dictionary", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property GHM_Dictionary() As String
            Get
                Return ResourceManager.GetString("GHM_Dictionary", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property HeatCapacity_Dictionary() As String
            Get
                Return ResourceManager.GetString("HeatCapacity_Dictionary", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property Helium_Level_Meter_Dictionary() As String
            Get
                Return ResourceManager.GetString("Helium_Level_Meter_Dictionary", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property Helium3_Dictionary() As String
            Get
                Return ResourceManager.GetString("Helium3_Dictionary", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property Help() As String
            Get
                Return ResourceManager.GetString("Help", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property Hybrid_MPSU_Dictionary() As String
            Get
                Return ResourceManager.GetString("Hybrid_MPSU_Dictionary", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property Model6000_Dictionary() As String
            Get
                Return ResourceManager.GetString("Model6000_Dictionary", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property Oven_Dictionary() As String
            Get
                Return ResourceManager.GetString("Oven_Dictionary", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property RENRIRIA_Dictionary() As String
            Get
                Return ResourceManager.GetString("RENRIRIA_Dictionary", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ServoModule_Dictionary() As String
            Get
                Return ResourceManager.GetString("ServoModule_Dictionary", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property Split_Compressor_Controller_Fw_Dictionary() As String
            Get
                Return ResourceManager.GetString("Split_Compressor_Controller_Fw_Dictionary", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SquidAC_Dictionary() As String
            Get
                Return ResourceManager.GetString("SquidAC_Dictionary", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SquidControl_Dictionary() As String
            Get
                Return ResourceManager.GetString("SquidControl_Dictionary", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SVSM_Evercool_Dictionary() As String
            Get
                Return ResourceManager.GetString("SVSM_Evercool_Dictionary", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SVSM_TCM_Dictionary() As String
            Get
                Return ResourceManager.GetString("SVSM_TCM_Dictionary", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TorqueMagnetometer_Dictionary() As String
            Get
                Return ResourceManager.GetString("TorqueMagnetometer_Dictionary", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TTO_Dictionary() As String
            Get
                Return ResourceManager.GetString("TTO_Dictionary", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ULF_Dictionary() As String
            Get
                Return ResourceManager.GetString("ULF_Dictionary", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property VersaLab_Dictionary() As String
            Get
                Return ResourceManager.GetString("VersaLab_Dictionary", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property VSM_Module_Dictionary() As String
            Get
                Return ResourceManager.GetString("VSM_Module_Dictionary", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property Water_Cooled_Fw_Dictionary() As String
            Get
                Return ResourceManager.GetString("Water_Cooled_Fw_Dictionary", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
