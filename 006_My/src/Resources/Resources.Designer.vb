Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    Partial Friend Module Resources
        
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property _1L() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_1L", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property _1LP() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_1LP", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property _1R() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_1R", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property _1RP() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_1RP", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property _2L() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_2L", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property _2LP() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_2LP", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property _2R() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_2R", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property _2RP() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_2RP", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property _3L() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_3L", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property _3LP() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_3LP", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property _3R() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_3R", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property _3RP() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_3RP", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property A_01() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A_01", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property A_02() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A_02", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property A_03() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A_03", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property A_04() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A_04", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property A_05() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A_05", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property A_06() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A_06", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property AbwTyp1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("AbwTyp1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property AbwTyp2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("AbwTyp2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property AbwTyp3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("AbwTyp3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property B_01() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("B_01", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property B_02() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("B_02", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property B_03() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("B_03", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property B_04() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("B_04", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property B_05() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("B_05", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property B_06() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("B_06", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property C_01() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("C_01", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property C_02() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("C_02", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property C_03() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("C_03", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property C_04() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("C_04", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property C_05() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("C_05", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property C_06() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("C_06", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property D_01() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("D_01", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property D_02() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("D_02", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property D_03() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("D_03", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property D_04() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("D_04", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property D_05() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("D_05", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property D_06() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("D_06", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property GA_01() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GA_01", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property GA_02() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GA_02", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property GA_03() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GA_03", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property GA_04() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GA_04", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property GA_05() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GA_05", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property GA_06() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GA_06", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property GB_01() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GB_01", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property GB_02() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GB_02", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property GB_03() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GB_03", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property GB_04() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GB_04", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property GB_05() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GB_05", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property GB_06() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GB_06", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property GC_01() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GC_01", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property GC_02() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GC_02", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property GC_03() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GC_03", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property GC_04() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GC_04", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property GC_05() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GC_05", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property GC_06() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GC_06", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property GD_01() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GD_01", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property GD_02() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GD_02", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property GD_03() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GD_03", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property GD_04() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GD_04", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property GD_05() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GD_05", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property GD_06() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GD_06", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property SA_01() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SA_01", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property SA_03() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SA_03", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property SB_01() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SB_01", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property SB_03() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SB_03", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property SC_01() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SC_01", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property SC_03() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SC_03", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property SD_01() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SD_01", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property SD_03() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SD_03", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
