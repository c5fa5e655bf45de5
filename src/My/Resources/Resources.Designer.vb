Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  一个强类型的资源类，用于查找本地化的字符串等。
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  返回此类使用的缓存 ResourceManager 实例。
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("PLCAP.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  使用此强类型资源类，为所有资源查找
        '''  重写当前线程的 CurrentUICulture 属性。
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
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property _002F000C0002() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("/000C0002", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property _002F000C0003() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("/000C0003", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property _42() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("42", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property _5000hmi() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("5000hmi", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property _c_eGz3OyvRIxmR33na9_2khSc4UgiMCYgwvI8QnB8EKQhaZlPN2_8lk1DV6n2qtn2rxlu3B0nr7Eyd07GusG0EZTsJ0LKlhS4j() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_c_eGz3OyvRIxmR33na9_2khSc4UgiMCYgwvI8QnB8EKQhaZlPN2_8lk1DV6n2qtn2rxlu"& _ 
                        "3B0nr7Eyd07GusG0EZTsJ0LKlhS4j", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property _c_SBwsGO_cw8QioYgp1npqTmSVcXlrkIaJLHtwiRzYS8kTn5YXOUf4gMVg_mz97EjtnHvk5GrtpAcTFDC4Yo8VcnO2Rp6IWHFx() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_c_SBwsGO_cw8QioYgp1npqTmSVcXlrkIaJLHtwiRzYS8kTn5YXOUf4gMVg_mz97EjtnHv"& _ 
                        "k5GrtpAcTFDC4Yo8VcnO2Rp6IWHFx", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property A1928D8C3DC82A9FFFA07CBCF7CDE4F0649EFB30() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("A1928D8C3DC82A9FFFA07CBCF7CDE4F0649EFB30", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 A Home 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property A_Home() As String
            Get
                Return ResourceManager.GetString("A_Home", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Actuator() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Actuator", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property AddTableHS() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("AddTableHS", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property AddToFavoritesHS() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("AddToFavoritesHS", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property aero_arrow_l() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("aero_arrow_l", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property alarm_disp() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("alarm_disp", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 All Home 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property All_Home() As String
            Get
                Return ResourceManager.GetString("All_Home", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property AT_V500() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("AT_V500", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 A回原 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property A回原() As String
            Get
                Return ResourceManager.GetString("A回原", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property B719F0381467EF01A4D16514FCA4B929791560FC() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("B719F0381467EF01A4D16514FCA4B929791560FC", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property bar() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("bar", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Barcode() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Barcode", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property BL_210() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("BL_210", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property BL_600() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("BL_600", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property BL_700() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("BL_700", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property BL_V35() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("BL_V35", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property BreakpointHS() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BreakpointHS", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property BrightnessDownA_32x32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("BrightnessDownA_32x32", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property BrightnessDownB_32x32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("BrightnessDownB_32x32", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property BrightnessUp_32x32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("BrightnessUp_32x32", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property BuilderDialog_movedown() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BuilderDialog_movedown", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property BuilderDialog_moveup() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BuilderDialog_moveup", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 C1 Home 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property C1_Home() As String
            Get
                Return ResourceManager.GetString("C1_Home", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 C1回原 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property C1回原() As String
            Get
                Return ResourceManager.GetString("C1回原", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 C2 Home 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property C2_Home() As String
            Get
                Return ResourceManager.GetString("C2_Home", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 C2回原 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property C2回原() As String
            Get
                Return ResourceManager.GetString("C2回原", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 C3 Home 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property C3_Home() As String
            Get
                Return ResourceManager.GetString("C3_Home", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 C3回原 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property C3回原() As String
            Get
                Return ResourceManager.GetString("C3回原", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 C Home 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property C_Home() As String
            Get
                Return ResourceManager.GetString("C_Home", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property cad() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cad", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property cad1() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("cad1", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Camera() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Camera", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property CascadeWindows() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CascadeWindows", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property CECamera() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CECamera", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property CenterAcross() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CenterAcross", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似  的本地化字符串。
        '''</summary>
        Friend ReadOnly Property ChanPFrq() As String
            Get
                Return ResourceManager.GetString("ChanPFrq", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Converter() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Converter", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property CopyHS() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CopyHS", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property CPS_CJ1G_CPU45H_Ver4_0() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CPS_CJ1G_CPU45H_Ver4_0", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property CPS_CS1H_CPU67H_Ver4_0() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CPS_CS1H_CPU67H_Ver4_0", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property CPS_E5AN_Ver0_0() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CPS_E5AN_Ver0_0", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property CPS_E5AR_Ver0_0() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CPS_E5AR_Ver0_0", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property CPS_E5CN_Ver0_0() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CPS_E5CN_Ver0_0", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property CPS_E5EN_Ver0_0() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CPS_E5EN_Ver0_0", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property CPS_E5ER_Ver0_0() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CPS_E5ER_Ver0_0", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property CPS_E5ZN_Ver0_0() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CPS_E5ZN_Ver0_0", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property CPS_EJ1G_HFU_Ver0_0() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CPS_EJ1G_HFU_Ver0_0", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property CPS_EJ1G_TC2_Ver0_0() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CPS_EJ1G_TC2_Ver0_0", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property CPS_EJ1G_TC4_Ver0_0() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CPS_EJ1G_TC4_Ver0_0", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property CPS_EJ1N_HFU_Ver0_0() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CPS_EJ1N_HFU_Ver0_0", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property CPS_EJ1N_TC2_Ver0_0() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CPS_EJ1N_TC2_Ver0_0", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property CPS_EJ1N_TC4_Ver0_0() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CPS_EJ1N_TC4_Ver0_0", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property CPS_NSH5_SQ00_V2() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CPS_NSH5_SQ00_V2", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property CPS_TJ1_MC04_Ver0_0() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CPS_TJ1_MC04_Ver0_0", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property CPS_TJ1_MC16_Ver0_0() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CPS_TJ1_MC16_Ver0_0", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property CPS_ZX_SENSOR_Ver0_0() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CPS_ZX_SENSOR_Ver0_0", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property CutHS() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CutHS", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property CV_2000() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CV_2000", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property CV_500() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CV_500", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property CV_5000_3000() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CV_5000_3000", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property CV_700() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CV_700", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 C回原 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property C回原() As String
            Get
                Return ResourceManager.GetString("C回原", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property DataContainer_MoveLastHS() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DataContainer_MoveLastHS", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property DeleteHS() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DeleteHS", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Dexplore() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Dexplore", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property DL_RS1() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("DL_RS1", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似  的本地化字符串。
        '''</summary>
        Friend ReadOnly Property DrJPisJLjQF() As String
            Get
                Return ResourceManager.GetString("DrJPisJLjQF", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property DV_90() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("DV_90", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property DVPEN01_SL() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("DVPEN01_SL", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Edit_RedoHS() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Edit_RedoHS", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Edit_UndoHS() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Edit_UndoHS", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property EditTableHS() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("EditTableHS", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property EFD() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("EFD", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property EFD1() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("EFD1", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property EN() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("EN", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property ethernet() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ethernet", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property favicon() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("favicon", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property FillDownHS() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("FillDownHS", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property FillUpHS() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("FillUpHS", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property FindHS() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("FindHS", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property FindNextHS() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("FindNextHS", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property genericdevice_n() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("genericdevice_n", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property GoToNextHS() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GoToNextHS", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property GoToPrevious() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GoToPrevious", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property graphhs() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("graphhs", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property graphhs1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("graphhs1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property hakomonoa1_n() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("hakomonoa1_n", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property hakomonoa2_n() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("hakomonoa2_n", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property hakomonoa3_n() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("hakomonoa3_n", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property hakomonob1_n() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("hakomonob1_n", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property hakomonob2_n() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("hakomonob2_n", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property hakomonoc_n() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("hakomonoc_n", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property ichiseigyosouchi_n() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ichiseigyosouchi_n", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property IconJT() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("IconJT", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property IFD9506() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("IFD9506", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property ImageProc() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ImageProc", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property IntDev() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("IntDev", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Inverter() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Inverter", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似  的本地化字符串。
        '''</summary>
        Friend ReadOnly Property ISJzjJyfReJP() As String
            Get
                Return ResourceManager.GetString("ISJzjJyfReJP", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似  的本地化字符串。
        '''</summary>
        Friend ReadOnly Property ISPxiSDEP() As String
            Get
                Return ResourceManager.GetString("ISPxiSDEP", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property JTlogo() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("JTlogo", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property JTlogo1() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("JTlogo1", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property keybdsip() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("keybdsip", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property keybdsp2() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("keybdsp2", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property KGhmi() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("KGhmi", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property kontakuta_n() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("kontakuta_n", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property kontorohrusutehsyon_n() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("kontorohrusutehsyon_n", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property kontorohrusutehsyon2_n() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("kontorohrusutehsyon2_n", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property koudensensa_n() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("koudensensa_n", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property KV() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("KV", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property LJ_G5000() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("LJ_G5000", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property LK_G3000() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("LK_G3000", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property LK_G5000() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("LK_G5000", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property LS_7500() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("LS_7500", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property LT_9500() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("LT_9500", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property MainLayoutPanel_BackgroundImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("MainLayoutPanel_BackgroundImage", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Manual() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Manual", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property MarkingDev() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("MarkingDev", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property MD_H9800() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("MD_H9800", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property MD_S9900() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("MD_S9900", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property MD_V9600() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("MD_V9600", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property MD_V9900() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("MD_V9900", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property MD_Y9700() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("MD_Y9700", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Measurer() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Measurer", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property MemoryCardInserted() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("MemoryCardInserted", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property MemoryCardNotInserted() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("MemoryCardNotInserted", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property messehjidisupurei_n() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("messehjidisupurei_n", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property MK_7500() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("MK_7500", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property MK_9000() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("MK_9000", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property ML_G9300() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ML_G9300", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property ML_Z9500() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ML_Z9500", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Modbus() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Modbus", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Motion() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Motion", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 提示 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property MsgTitle() As String
            Get
                Return ResourceManager.GetString("MsgTitle", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Mute() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Mute", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property N_400() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("N_400", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property N_410() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("N_410", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似  的本地化字符串。
        '''</summary>
        Friend ReadOnly Property NoAvlSJzhx() As String
            Get
                Return ResourceManager.GetString("NoAvlSJzhx", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似  的本地化字符串。
        '''</summary>
        Friend ReadOnly Property NoAvlSJzhx_Curve() As String
            Get
                Return ResourceManager.GetString("NoAvlSJzhx_Curve", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似  的本地化字符串。
        '''</summary>
        Friend ReadOnly Property NoAvlSJzhx_HelixCenter() As String
            Get
                Return ResourceManager.GetString("NoAvlSJzhx_HelixCenter", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似  的本地化字符串。
        '''</summary>
        Friend ReadOnly Property NoAvlSJzhx_HelixPass() As String
            Get
                Return ResourceManager.GetString("NoAvlSJzhx_HelixPass", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似  的本地化字符串。
        '''</summary>
        Friend ReadOnly Property NoHomeZJz() As String
            Get
                Return ResourceManager.GetString("NoHomeZJz", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似  的本地化字符串。
        '''</summary>
        Friend ReadOnly Property NoHomeZJz_Curve() As String
            Get
                Return ResourceManager.GetString("NoHomeZJz_Curve", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似  的本地化字符串。
        '''</summary>
        Friend ReadOnly Property NoHomeZJz_HelixCenter() As String
            Get
                Return ResourceManager.GetString("NoHomeZJz_HelixCenter", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似  的本地化字符串。
        '''</summary>
        Friend ReadOnly Property NoHomeZJz_HelixPass() As String
            Get
                Return ResourceManager.GetString("NoHomeZJz_HelixPass", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 PLC未运行或轴未就绪 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property NoRdy() As String
            Get
                Return ResourceManager.GetString("NoRdy", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 PLC未运行或轴未就绪(曲线) 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property NoRdy_Curve() As String
            Get
                Return ResourceManager.GetString("NoRdy_Curve", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 PLC未运行或轴未就绪(螺旋-圆心) 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property NoRdy_HelixCenter() As String
            Get
                Return ResourceManager.GetString("NoRdy_HelixCenter", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 PLC未运行或轴未就绪(螺旋-经过点) 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property NoRdy_HelixPass() As String
            Get
                Return ResourceManager.GetString("NoRdy_HelixPass", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property NSJW_PRM21_V1_DTM() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("NSJW_PRM21_V1_DTM", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Office3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Office3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property ooopic_1519974322() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ooopic_1519974322", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property ooopic_1519974356() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ooopic_1519974356", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property ooopic_1519974387() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ooopic_1519974387", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property ooopic_1519974392() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ooopic_1519974392", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property ooopic_1519974396() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ooopic_1519974396", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property ooopic_15199743961() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ooopic_15199743961", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property ooopic_151997439611() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ooopic_151997439611", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property ooopic_1519975694() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ooopic_1519975694", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property ooopic_1519980228() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ooopic_1519980228", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property PasteHS() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PasteHS", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property plcctrl() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("plcctrl", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似  的本地化字符串。
        '''</summary>
        Friend ReadOnly Property PMc() As String
            Get
                Return ResourceManager.GetString("PMc", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Pointer() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Pointer", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property PrimaryKeyHS() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PrimaryKeyHS", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property ProgSwitchState() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ProgSwitchState", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 R Home 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property R_Home() As String
            Get
                Return ResourceManager.GetString("R_Home", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property RadialChart() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RadialChart", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property RemoteDev() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("RemoteDev", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property RemoteIO() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("RemoteIO", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Byte[] 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property ResourceService() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("ResourceService", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property rezorubaenkohda_n() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("rezorubaenkohda_n", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property RF_500() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("RF_500", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property RTU_EN01() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("RTU_EN01", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 Run Home 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property Run_Home() As String
            Get
                Return ResourceManager.GetString("Run_Home", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property RunSwitchState() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("RunSwitchState", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 R回原 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property R回原() As String
            Get
                Return ResourceManager.GetString("R回原", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property saveHS() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("saveHS", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property SC_Reader() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("SC_Reader", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property scale() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("scale", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property search() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("search", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Sensor() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Sensor", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property serial() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("serial", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property SI_F1000() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("SI_F1000", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property SJ_G() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("SJ_G", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property SJ_W100() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("SJ_W100", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似  的本地化字符串。
        '''</summary>
        Friend ReadOnly Property SolbeTorAP() As String
            Get
                Return ResourceManager.GetString("SolbeTorAP", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property sonota_n() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("sonota_n", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property sound() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("sound", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property StaticElim() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("StaticElim", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property [switch]() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("switch", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 Z偏置 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property Str108() As String
            Get
                Return ResourceManager.GetString("Str108", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 0=Incremental, 1=Absolute 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property Str13() As String
            Get
                Return ResourceManager.GetString("Str13", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 0=增量补偿，1=绝对补偿 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property Str14() As String
            Get
                Return ResourceManager.GetString("Str14", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 Mode 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property Str291() As String
            Get
                Return ResourceManager.GetString("Str291", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 X偏置 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property Str37() As String
            Get
                Return ResourceManager.GetString("Str37", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 -偏置基准 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property Str372() As String
            Get
                Return ResourceManager.GetString("Str372", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 Y偏置 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property Str38() As String
            Get
                Return ResourceManager.GetString("Str38", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 mm 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property Str39() As String
            Get
                Return ResourceManager.GetString("Str39", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 补偿模式 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property Str61() As String
            Get
                Return ResourceManager.GetString("Str61", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似  (PLC地址) 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property STR_PLCAddr() As String
            Get
                Return ResourceManager.GetString("STR_PLCAddr", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 注释编辑 -  的本地化字符串。
        '''</summary>
        Friend ReadOnly Property STR_Remark() As String
            Get
                Return ResourceManager.GetString("STR_Remark", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property TempCtrl() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("TempCtrl", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property text() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("text", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property TIM图片20180209154756() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TIM图片20180209154756", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property TL_800() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("TL_800", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property TR_V() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("TR_V", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property trend() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("trend", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似  的本地化字符串。
        '''</summary>
        Friend ReadOnly Property UseS() As String
            Get
                Return ResourceManager.GetString("UseS", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property UV_400() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("UV_400", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 UVW Home 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property UVW_Home() As String
            Get
                Return ResourceManager.GetString("UVW_Home", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 UVW回原 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property UVW回原() As String
            Get
                Return ResourceManager.GetString("UVW回原", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property video() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("video", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property VolumeHigh() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("VolumeHigh", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property VolumeLow() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("VolumeLow", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property warning() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("warning", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Weighing() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Weighing", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property wmp() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("wmp", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 X1 Home 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property X1_Home() As String
            Get
                Return ResourceManager.GetString("X1_Home", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 X1回原 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property X1回原() As String
            Get
                Return ResourceManager.GetString("X1回原", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 X Home 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property X_Home() As String
            Get
                Return ResourceManager.GetString("X_Home", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Icon 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property XV_1000() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("XV_1000", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似  的本地化字符串。
        '''</summary>
        Friend ReadOnly Property XXXmlExtZ() As String
            Get
                Return ResourceManager.GetString("XXXmlExtZ", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 X回原 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property X回原() As String
            Get
                Return ResourceManager.GetString("X回原", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 Y1 Home 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property Y1_Home() As String
            Get
                Return ResourceManager.GetString("Y1_Home", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 Y1回原 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property Y1回原() As String
            Get
                Return ResourceManager.GetString("Y1回原", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 Y Home 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property Y_Home() As String
            Get
                Return ResourceManager.GetString("Y_Home", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 Y回原 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property Y回原() As String
            Get
                Return ResourceManager.GetString("Y回原", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 Z1 Home 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property Z1_Home() As String
            Get
                Return ResourceManager.GetString("Z1_Home", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 Z1回原 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property Z1回原() As String
            Get
                Return ResourceManager.GetString("Z1回原", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 Z2 Home 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property Z2_Home() As String
            Get
                Return ResourceManager.GetString("Z2_Home", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 Z2回原 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property Z2回原() As String
            Get
                Return ResourceManager.GetString("Z2回原", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 Z3 Home 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property Z3_Home() As String
            Get
                Return ResourceManager.GetString("Z3_Home", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 Z3回原 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property Z3回原() As String
            Get
                Return ResourceManager.GetString("Z3回原", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 Z Home 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property Z_Home() As String
            Get
                Return ResourceManager.GetString("Z_Home", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property ZoomHS() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZoomHS", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property ZoomHS1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZoomHS1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property ZoomInHS() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZoomInHS", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property ZoomOutHS() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZoomOutHS", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 Z回原 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property Z回原() As String
            Get
                Return ResourceManager.GetString("Z回原", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property 原图() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("原图", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 所有轴回原 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property 所有轴回原() As String
            Get
                Return ResourceManager.GetString("所有轴回原", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找类似 运行轴回原 的本地化字符串。
        '''</summary>
        Friend ReadOnly Property 运行轴回原() As String
            Get
                Return ResourceManager.GetString("运行轴回原", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property calritix() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("calritix", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property 景泰() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("景泰", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property 景泰1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("景泰1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property 自适应() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("自适应", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
