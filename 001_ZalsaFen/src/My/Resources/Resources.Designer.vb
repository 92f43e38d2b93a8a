Option Strict On
Option Explicit On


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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("ZalsaFen.Resources", GetType(Resources).Assembly)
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
        Friend ReadOnly Property A705_Fig6_10() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A705_Fig6_10", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A705_Fig6_10_Torsion() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A705_Fig6_10_Torsion", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property A705_Fig6_101() As String
            Get
                Return ResourceManager.GetString("A705_Fig6_101", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A705_Fig6_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A705_Fig6_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property A705_Fig6_21() As String
            Get
                Return ResourceManager.GetString("A705_Fig6_21", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property A705_Fig6_3() As String
            Get
                Return ResourceManager.GetString("A705_Fig6_3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A705_Fig6_8_7to45Deg() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A705_Fig6_8_7to45Deg", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A705_Fig6_8_LessThan7Deg() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A705_Fig6_8_LessThan7Deg", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A705_USA_Eastern() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A705_USA_Eastern", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A705_USA_Gulf() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A705_USA_Gulf", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A705_USA_NorthEast() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A705_USA_NorthEast", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A705_USA_SouthEast() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A705_USA_SouthEast", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A705_USA_Western() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A705_USA_Western", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Fig26_5_1Aa() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Fig26_5_1Aa", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Fig26_5_1Ab() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Fig26_5_1Ab", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Fig26_5_1Ba() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Fig26_5_1Ba", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Fig26_5_1Bb() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Fig26_5_1Bb", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Fig26_5_1Ca() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Fig26_5_1Ca", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Fig26_5_1Cb() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Fig26_5_1Cb", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Fig27_3_3_7to45Deg() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Fig27_3_3_7to45Deg", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Fig27_4_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Fig27_4_3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Fig27_4_4_0Deg() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Fig27_4_4_0Deg", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Fig27_4_4_180Deg() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Fig27_4_4_180Deg", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Fig27_4_5() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Fig27_4_5", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Fig27_4_6() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Fig27_4_6", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Fig27_4_7_Monoslope() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Fig27_4_7_Monoslope", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Fig27_4_7_Pitched() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Fig27_4_7_Pitched", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Fig27_4_7_Troughed() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Fig27_4_7_Troughed", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property A710_Fig28_4_1() As String
            Get
                Return ResourceManager.GetString("A710_Fig28_4_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Fig28_4_1_LCA() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Fig28_4_1_LCA", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Fig28_4_1_LCA_Torsion() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Fig28_4_1_LCA_Torsion", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Fig28_4_1_LCB() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Fig28_4_1_LCB", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Fig28_4_1_LCB_Torsion() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Fig28_4_1_LCB_Torsion", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Fig28_6_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Fig28_6_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property A710_Fig28_6_11() As String
            Get
                Return ResourceManager.GetString("A710_Fig28_6_11", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Fig29_4_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Fig29_4_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Fig30_4_2A() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Fig30_4_2A", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Fig30_4_2B_Gabled() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Fig30_4_2B_Gabled", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Fig30_4_2B_Hip() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Fig30_4_2B_Hip", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Fig30_4_2C() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Fig30_4_2C", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Fig30_4_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Fig30_4_3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Fig30_4_4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Fig30_4_4", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Fig30_4_5A() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Fig30_4_5A", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Fig30_4_5B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Fig30_4_5B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Fig30_4_6() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Fig30_4_6", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Fig30_4_7() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Fig30_4_7", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property A710_Fig30_5_1() As String
            Get
                Return ResourceManager.GetString("A710_Fig30_5_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Fig30_5_1_Flat() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Fig30_5_1_Flat", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Fig30_5_1_Gabled_Great7() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Fig30_5_1_Gabled_Great7", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Fig30_5_1_Gabled_Less7() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Fig30_5_1_Gabled_Less7", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Fig30_5_1_Hipped() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Fig30_5_1_Hipped", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Fig30_6_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Fig30_6_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Fig30_7_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Fig30_7_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Fig30_8_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Fig30_8_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Fig30_8_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Fig30_8_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Fig30_8_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Fig30_8_3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Fig30_9_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Fig30_9_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_OpenSign() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_OpenSign", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_SolidSign() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_SolidSign", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property A710_Table_27_6_1B() As String
            Get
                Return ResourceManager.GetString("A710_Table_27_6_1B", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property A710_Table_27_6_1C() As String
            Get
                Return ResourceManager.GetString("A710_Table_27_6_1C", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property A710_Table_27_6_1D() As String
            Get
                Return ResourceManager.GetString("A710_Table_27_6_1D", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property A710_Table_27_6_2() As String
            Get
                Return ResourceManager.GetString("A710_Table_27_6_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Table27_6_2_Flat() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Table27_6_2_Flat", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Table27_6_2_Gabled() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Table27_6_2_Gabled", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Table27_6_2_Hipped() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Table27_6_2_Hipped", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Table27_6_2_Mansard() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Table27_6_2_Mansard", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Table27_6_2_Monoslope() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Table27_6_2_Monoslope", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Table30_7_2_Flat() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Table30_7_2_Flat", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Table30_7_2_Gabled() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Table30_7_2_Gabled", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Table30_7_2_Hipped() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Table30_7_2_Hipped", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Table30_7_2_Mansard() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Table30_7_2_Mansard", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A710_Table30_7_2_Monoslope() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A710_Table30_7_2_Monoslope", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property A710_Table30_7_2LoadCase1() As String
            Get
                Return ResourceManager.GetString("A710_Table30_7_2LoadCase1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property A710_Table30_7_2LoadCase2() As String
            Get
                Return ResourceManager.GetString("A710_Table30_7_2LoadCase2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Ch27Pt2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Ch27Pt2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig26_5_1A1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig26_5_1A1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig26_5_1A2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig26_5_1A2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig26_5_1B1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig26_5_1B1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig26_5_1B2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig26_5_1B2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig26_5_1C1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig26_5_1C1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig26_5_1C2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig26_5_1C2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig26_5_1D1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig26_5_1D1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig26_5_1D2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig26_5_1D2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig26_5_2A1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig26_5_2A1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig26_5_2A2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig26_5_2A2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig26_5_2B1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig26_5_2B1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig26_5_2C1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig26_5_2C1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig26_5_2C2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig26_5_2C2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig26_5_2D1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig26_5_2D1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig26_5_2D2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig26_5_2D2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig27_3_3_7to45Deg() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig27_3_3_7to45Deg", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property A716_Fig28_5_1() As String
            Get
                Return ResourceManager.GetString("A716_Fig28_5_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig29_4_4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig29_4_4", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig29_4_5() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig29_4_5", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig29_4_6() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig29_4_6", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig29_4_7() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig29_4_7", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig29_4_7_Partial() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig29_4_7_Partial", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig30_11_1_CC() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig30_11_1_CC", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig30_12_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig30_12_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property A716_Fig30_12_11() As String
            Get
                Return ResourceManager.GetString("A716_Fig30_12_11", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig30_12_1A() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig30_12_1A", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig30_12_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig30_12_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig30_12_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig30_12_3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig30_12_4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig30_12_4", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Bin_Group() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Bin_Group", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Bin_Isolated() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Bin_Isolated", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig30_3_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig30_3_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig30_3_2A() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig30_3_2A", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig30_3_2B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig30_3_2B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig30_3_2C() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig30_3_2C", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig30_3_2D() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig30_3_2D", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig30_3_2E() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig30_3_2E", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig30_3_2F() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig30_3_2F", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig30_3_2G() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig30_3_2G", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig30_3_2H() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig30_3_2H", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig30_3_2I() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig30_3_2I", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig30_3_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig30_3_3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig30_3_4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig30_3_4", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig30_3_5A() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig30_3_5A", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig30_3_5B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig30_3_5B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig30_3_6() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig30_3_6", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig30_3_7() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig30_3_7", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig30_4_1_Gabled_Great7() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig30_4_1_Gabled_Great7", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig30_4_1_Gabled_Less7() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig30_4_1_Gabled_Less7", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig30_4_1_Hipped() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig30_4_1_Hipped", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property A716_Fig30_4_1_LC1() As String
            Get
                Return ResourceManager.GetString("A716_Fig30_4_1_LC1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property A716_Fig30_4_1_LC2() As String
            Get
                Return ResourceManager.GetString("A716_Fig30_4_1_LC2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property A716_Fig30_4_1_OH() As String
            Get
                Return ResourceManager.GetString("A716_Fig30_4_1_OH", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig30_5_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig30_5_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig30_6_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig30_6_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig30_7_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig30_7_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig30_7_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig30_7_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig30_7_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig30_7_3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Fig30_8_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Fig30_8_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property A716_Table_27_5_2() As String
            Get
                Return ResourceManager.GetString("A716_Table_27_5_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Table30_6_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Table30_6_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Table30_6_2_Flat_Great60() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Table30_6_2_Flat_Great60", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Table30_6_2_Flat_Less60() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Table30_6_2_Flat_Less60", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Table30_6_2_Gabled() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Table30_6_2_Gabled", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Table30_6_2_Hipped() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Table30_6_2_Hipped", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property A716_Table30_6_2_Lambda() As String
            Get
                Return ResourceManager.GetString("A716_Table30_6_2_Lambda", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Table30_6_2_Mansard() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Table30_6_2_Mansard", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A716_Table30_6_2_Monoslope() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A716_Table30_6_2_Monoslope", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property A716_Table30_6_2LoadCase1() As String
            Get
                Return ResourceManager.GetString("A716_Table30_6_2LoadCase1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property A716_Table30_6_2LoadCase2() As String
            Get
                Return ResourceManager.GetString("A716_Table30_6_2LoadCase2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A722_Fig28_3_1_LC1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A722_Fig28_3_1_LC1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A722_Fig28_3_1_LC1and3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A722_Fig28_3_1_LC1and3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A722_Fig28_3_1_LC2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A722_Fig28_3_1_LC2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A722_Fig28_3_1_LC2and4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A722_Fig28_3_1_LC2and4", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A722_Fig28_3_1_LC3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A722_Fig28_3_1_LC3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A722_Fig28_3_1_LC4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A722_Fig28_3_1_LC4", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A722_Fig29_4_9() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A722_Fig29_4_9", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A722_Fig30_10_4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A722_Fig30_10_4", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A722_Fig30_3_1A() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A722_Fig30_3_1A", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A722_Fig30_3_2B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A722_Fig30_3_2B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A722_Fig30_3_2C() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A722_Fig30_3_2C", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A722_Fig30_3_2D() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A722_Fig30_3_2D", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A722_Fig30_3_2E() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A722_Fig30_3_2E", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A722_Fig30_3_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A722_Fig30_3_3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A722_Fig30_3_8() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A722_Fig30_3_8", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A722_Fig30_3_8_27to45deg() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A722_Fig30_3_8_27to45deg", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A722_Fig30_3_8_7to27Deg() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A722_Fig30_3_8_7to27Deg", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A722_Fig30_3_8_LessThan7Deg() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A722_Fig30_3_8_LessThan7Deg", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A722_Fig30_4_10() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A722_Fig30_4_10", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A722_Fig30_4_1A() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A722_Fig30_4_1A", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A722_Fig30_9_2B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A722_Fig30_9_2B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Arch_Depth() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Arch_Depth", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property ASCE722() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ASCE722", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Bldg() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Bldg", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Bldg_Encl() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Bldg_Encl", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Bldg_Open() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Bldg_Open", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Bldg_PartEncl() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Bldg_PartEncl", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Bldg_PartOpen() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Bldg_PartOpen", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Button_Round_Arrow_Left() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Button_Round_Arrow_Left", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Button_Round_Arrow_Right() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Button_Round_Arrow_Right", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property button_round_dark_arrow_down_icon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("button_round_dark_arrow_down_icon", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property button_round_dark_arrow_up_icon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("button_round_dark_arrow_up_icon", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property CC() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CC", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property CCCrossRef() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CCCrossRef", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Custom_Overhang() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Custom_Overhang", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property ElevatedBuilding() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ElevatedBuilding", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Fig6_11Gable7_Theta_45Small() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Fig6_11Gable7_Theta_45Small", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Fig6_11MultiGableTheta_10Small() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Fig6_11MultiGableTheta_10Small", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Garage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Garage", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property GreenCircle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GreenCircle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property icon3D() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("icon3D", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property info() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("info", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property LShapedBuilding() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("LShapedBuilding", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Map_FBC_2017_CatI() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Map_FBC_2017_CatI", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Map_FBC_2017_CatII() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Map_FBC_2017_CatII", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Map_FBC_2017_CatIII() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Map_FBC_2017_CatIII", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Map_FBC_2020_CatI() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Map_FBC_2020_CatI", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Map_FBC_2020_CatII() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Map_FBC_2020_CatII", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Map_FBC_2020_CatIII() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Map_FBC_2020_CatIII", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Map_FBC_2020_CatIV() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Map_FBC_2020_CatIV", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property ZalsaFen() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ZalsaFen", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property shortcut_key_blue_49990() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("shortcut_key_blue_49990", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property MWFRS() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("MWFRS", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property MWFRSConversion() As String
            Get
                Return ResourceManager.GetString("MWFRSConversion", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property MWFRSCrossRef() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("MWFRSCrossRef", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OldVsNew() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OldVsNew", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Other() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Other", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Overhang_Building() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Overhang_Building", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Overhang_None() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Overhang_None", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Overhang_OH() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Overhang_OH", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Overhang_Soffit() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Overhang_Soffit", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Pavers() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Pavers", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property pbEscarpDown() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("pbEscarpDown", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property pbEscarpUp() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("pbEscarpUp", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property pbHillDownwind() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("pbHillDownwind", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property pbHillUpwind() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("pbHillUpwind", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property RedCircle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RedCircle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property RigidTile() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RigidTile", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property RoofMap_Arched() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RoofMap_Arched", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property RoofMap_Flat() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RoofMap_Flat", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Roofmap_Flat1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Roofmap_Flat1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property RoofMap_Gabled() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RoofMap_Gabled", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property RoofMap_Gabled_Custom() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RoofMap_Gabled_Custom", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property RoofMap_Flat_Custom() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RoofMap_Flat_Custom", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property RoofMap_Monoslope_Custom() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RoofMap_Monoslope_Custom", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property RoofMap_Gabled1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RoofMap_Gabled1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property RoofMap_Hipped() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RoofMap_Hipped", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property RoofMap_Hipped1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RoofMap_Hipped1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property RoofMap_LShaped() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RoofMap_LShaped", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property RoofMap_Mansard() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RoofMap_Mansard", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property RoofMap_Monoslope() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RoofMap_Monoslope", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property RoofMap_Monoslope1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RoofMap_Monoslope1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property StructureType() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StructureType", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property zFig6Picture1_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("zFig6Picture1_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
