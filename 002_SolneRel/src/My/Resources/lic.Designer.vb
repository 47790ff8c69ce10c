Namespace My.Resources
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class lic
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '<summary>
        '  Returns the cached ResourceManager instance used by this class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("SolneRel.lic", GetType(lic).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '<summary>
        '  Overrides the current thread's CurrentUICulture property for all
        '  resource lookups using this strongly typed resource class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Friend Shared ReadOnly Property lic0() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic0", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic1() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic1", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic10() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic10", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic100() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic100", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic101() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic101", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic102() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic102", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic103() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic103", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic104() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic104", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic105() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic105", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic106() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic106", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic107() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic107", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic108() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic108", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic109() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic109", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic11() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic11", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic110() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic110", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic111() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic111", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic112() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic112", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic113() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic113", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic114() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic114", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic115() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic115", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic116() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic116", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic117() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic117", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic118() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic118", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic119() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic119", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic12() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic12", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic120() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic120", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic121() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic121", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic122() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic122", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic123() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic123", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic124() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic124", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic125() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic125", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic126() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic126", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic127() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic127", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic128() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic128", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic129() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic129", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic13() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic13", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic130() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic130", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic131() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic131", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic132() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic132", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic133() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic133", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic134() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic134", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic135() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic135", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic136() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic136", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic137() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic137", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic138() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic138", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic139() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic139", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic14() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic14", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic140() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic140", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic141() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic141", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic142() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic142", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic143() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic143", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic144() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic144", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic145() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic145", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic146() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic146", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic147() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic147", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic148() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic148", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic149() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic149", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic15() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic15", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic150() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic150", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic151() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic151", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic152() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic152", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic153() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic153", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic154() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic154", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic155() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic155", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic156() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic156", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic157() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic157", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic158() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic158", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic159() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic159", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic16() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic16", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic160() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic160", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic161() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic161", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic162() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic162", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic163() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic163", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic164() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic164", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic165() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic165", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic166() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic166", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic167() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic167", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic168() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic168", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic169() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic169", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic17() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic17", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic170() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic170", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic171() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic171", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic172() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic172", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic173() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic173", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic174() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic174", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic175() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic175", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic176() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic176", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic177() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic177", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic178() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic178", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic179() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic179", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic18() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic18", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic180() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic180", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic181() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic181", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic182() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic182", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic183() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic183", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic184() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic184", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic185() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic185", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic186() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic186", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic187() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic187", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic188() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic188", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic189() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic189", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic19() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic19", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic2() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic2", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic20() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic20", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic21() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic21", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic22() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic22", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic23() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic23", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic24() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic24", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic25() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic25", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic26() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic26", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic27() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic27", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic28() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic28", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic29() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic29", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic3() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic3", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic30() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic30", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic31() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic31", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic32() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic32", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic33() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic33", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic34() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic34", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic35() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic35", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic36() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic36", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic37() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic37", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic38() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic38", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic39() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic39", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic4() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic4", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic40() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic40", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic41() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic41", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic42() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic42", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic43() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic43", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic44() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic44", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic45() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic45", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic46() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic46", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic47() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic47", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic48() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic48", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic49() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic49", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic5() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic5", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic50() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic50", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic51() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic51", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic52() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic52", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic53() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic53", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic54() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic54", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic55() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic55", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic56() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic56", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic57() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic57", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic58() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic58", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic59() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic59", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic6() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic6", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic60() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic60", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic61() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic61", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic62() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic62", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic63() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic63", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic64() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic64", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic65() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic65", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic66() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic66", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic67() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic67", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic68() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic68", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic69() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic69", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic7() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic7", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic70() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic70", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic71() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic71", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic72() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic72", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic73() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic73", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic74() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic74", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic75() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic75", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic76() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic76", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic77() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic77", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic78() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic78", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic79() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic79", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic8() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic8", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic80() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic80", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic81() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic81", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic82() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic82", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic83() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic83", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic84() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic84", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic85() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic85", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic86() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic86", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic87() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic87", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic88() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic88", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic89() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic89", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic9() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic9", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic90() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic90", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic91() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic91", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic92() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic92", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic93() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic93", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic94() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic94", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic95() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic95", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic96() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic96", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic97() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic97", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic98() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic98", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property lic99() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lic99", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend Shared ReadOnly Property licCount() As String
            Get
                Return ResourceManager.GetString("licCount", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
