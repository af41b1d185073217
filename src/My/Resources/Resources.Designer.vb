Option Compare Text
Option Strict On
Option Explicit On


Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("BackTrunk.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_aply() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_aply", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_b0() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_b0", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_b1() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_b1", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_b10() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_b10", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_b11() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_b11", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_b12() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_b12", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_b13() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_b13", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_b14() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_b14", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_b15() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_b15", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_b16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_b16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_b2() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_b2", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_b3() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_b3", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_b4() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_b4", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_b5() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_b5", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_b6() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_b6", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_b7() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_b7", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_b8() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_b8", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_b9() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_b9", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_s00() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_s00", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_s01() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_s01", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_s02() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_s02", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_s03() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_s03", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_s04() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_s04", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_s05() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_s05", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_s06() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_s06", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_s07() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_s07", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_s08() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_s08", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_s09() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_s09", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_s10() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_s10", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_s11() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_s11", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_s12() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_s12", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_s13() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_s13", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_s14() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_s14", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_s15() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_s15", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_t0() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_t0", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_t1() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_t1", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_t10() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_t10", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_t11() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_t11", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_t12() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_t12", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_t13() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_t13", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_t14() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_t14", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_t15() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_t15", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_t16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_t16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_t2() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_t2", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_t3() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_t3", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_t4() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_t4", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_t5() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_t5", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_t6() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_t6", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_t7() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_t7", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_t8() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_t8", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property _old_t9() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_old_t9", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property as00() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("as00", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property as01() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("as01", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property as02() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("as02", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property as03() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("as03", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property as04() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("as04", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property as05() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("as05", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property as06() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("as06", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property as07() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("as07", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property as08() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("as08", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property as09() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("as09", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property as10() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("as10", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property as11() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("as11", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property as12() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("as12", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property as13() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("as13", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property as14() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("as14", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property as15() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("as15", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property BT() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BT", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property BTO() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BTO", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property CanBtn() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CanBtn", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property CanBtn_p() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CanBtn_p", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Ci_A00() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Ci_A00", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Ci_A01() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Ci_A01", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Ci_A02() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Ci_A02", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Ci_A03() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Ci_A03", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Ci_A04() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Ci_A04", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Ci_A05() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Ci_A05", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Ci_A06() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Ci_A06", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Ci_A07() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Ci_A07", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Ci_A08() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Ci_A08", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Ci_A09() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Ci_A09", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Ci_A10() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Ci_A10", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Ci_A11() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Ci_A11", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Ci_A12() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Ci_A12", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Ci_A13() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Ci_A13", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Ci_A14() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Ci_A14", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Ci_A15() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Ci_A15", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Ci_A16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Ci_A16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Ci_A17() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Ci_A17", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Ci00() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Ci00", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Ci01() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Ci01", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Ci02() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Ci02", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Ci03() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Ci03", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Ci04() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Ci04", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Ci05() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Ci05", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Ci06() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Ci06", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Ci07() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Ci07", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Ci08() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Ci08", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Ci09() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Ci09", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Ci10() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Ci10", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Ci11() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Ci11", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Ci12() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Ci12", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Ci13() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Ci13", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Ci14() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Ci14", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Ci15() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Ci15", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Ci16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Ci16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Ci17() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Ci17", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property cls() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cls", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property cnf1() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("cnf1", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property CnfTitle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CnfTitle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property CnfTitle_sh() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CnfTitle_sh", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Cst0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Cst0", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Cst1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Cst1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Cst2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Cst2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Cst3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Cst3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Cst4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Cst4", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Cst5() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Cst5", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Cst6() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Cst6", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Cst7() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Cst7", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Cst8() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Cst8", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Cst9() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Cst9", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property de() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("de", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Di_A00() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Di_A00", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Di_A01() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Di_A01", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Di_A02() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Di_A02", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Di_A03() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Di_A03", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Di_A04() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Di_A04", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Di_A05() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Di_A05", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Di_A06() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Di_A06", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Di_A07() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Di_A07", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Di_A08() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Di_A08", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Di_A09() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Di_A09", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Di_A10() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Di_A10", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Di_A11() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Di_A11", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Di_A12() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Di_A12", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Di_A13() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Di_A13", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Di_A14() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Di_A14", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Di_A15() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Di_A15", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Di_A16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Di_A16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Di_A17() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Di_A17", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Di00() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Di00", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Di01() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Di01", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Di02() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Di02", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Di03() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Di03", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Di04() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Di04", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Di05() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Di05", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Di06() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Di06", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Di07() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Di07", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Di08() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Di08", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Di09() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Di09", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Di10() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Di10", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Di11() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Di11", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Di12() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Di12", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Di13() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Di13", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Di14() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Di14", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Di15() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Di15", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Di16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Di16", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Di17() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Di17", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Favicon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Favicon", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property FileHide() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("FileHide", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property FilePrg() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("FilePrg", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Hlp() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Hlp", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property hlpi() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("hlpi", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property icn() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("icn", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property lg() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("lg", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Lg_Bak() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Lg_Bak", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property lg_c() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("lg_c", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Lg_can() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Lg_can", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property lg_e() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("lg_e", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Lg_err() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Lg_err", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property lg_i() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("lg_i", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Lg_info() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Lg_info", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Lg_nxt() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Lg_nxt", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property lg_s() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("lg_s", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Lg_suc() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Lg_suc", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property lg_w() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("lg_w", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Lg_wrr() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Lg_wrr", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property logo() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("logo", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property LS_logo() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("LS_logo", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Mi1() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Mi1", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Noicn() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Noicn", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property opn() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("opn", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property PrgBar() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PrgBar", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property PrgBase() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PrgBase", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Prgboll() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Prgboll", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property shKy() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("shKy", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property shrThnks() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("shrThnks", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property sk() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("sk", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Ti() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Ti", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Ti_A() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Ti_A", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TM_Astp() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TM_Astp", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TM_Astrt() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TM_Astrt", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TM_Blof() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TM_Blof", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TM_Blof_A() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TM_Blof_A", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TM_BMof() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TM_BMof", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TM_Brbt() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TM_Brbt", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TM_Brbt_A() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TM_Brbt_A", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TM_Bsht() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TM_Bsht", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TM_Bsht_A() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TM_Bsht_A", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TM_Bslp() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TM_Bslp", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TM_Bslp_A() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TM_Bslp_A", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TM_Bstart() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TM_Bstart", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TM_Bstart_A() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TM_Bstart_A", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TM_bstp() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TM_bstp", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TM_close() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TM_close", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TM_cnf() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TM_cnf", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TM_de() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TM_de", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TM_fo() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TM_fo", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TM_hlp() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TM_hlp", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TM_info() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TM_info", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TM_Lg() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TM_Lg", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TM_Mi() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TM_Mi", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TM_Mof_A() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TM_Mof_A", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TM_pbr() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TM_pbr", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TM_sk() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TM_sk", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TM_tool() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TM_tool", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Vr() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Vr", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property zmi() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("zmi", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property zmo() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("zmo", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
