Namespace Global
'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
Friend Class Resource_UI
    
    Private Shared resourceMan As Global.System.Resources.ResourceManager
    
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo
    
    Friend Sub New()
        MyBase.New()
    End Sub
    
    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Resource_UI", GetType(Resource_UI).Assembly)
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
    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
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
    Friend Shared ReadOnly Property _1교육과정() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("1교육과정", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property _2교육노트() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("2교육노트", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property _3주간학습() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("3주간학습", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property _4일정관리() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("4일정관리", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property _4평가_반편성() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("4평가 반편성", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property _5투를버튼() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("5투를버튼", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property _6파일관리() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("6파일관리", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property _7함께만드는문서() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("7함께만드는문서", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property _8메모() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("8메모", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property _9알리미() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("9알리미", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property DeepButton() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("DeepButton", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property gradient() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("gradient", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property GreenButton() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("GreenButton", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property LightButton() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("LightButton", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property MiddleGreen() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("MiddleGreen", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property MiddleLight() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("MiddleLight", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property SchoolGreen() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("SchoolGreen", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Schoollight() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Schoollight", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property SmallGreen() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("SmallGreen", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property SmallLight() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("SmallLight", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 경고_초록() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("경고_초록", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 경고_파랑() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("경고_파랑", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 그리드() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("그리드", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 닫기1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("닫기1", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 메신저() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("메신저", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 버튼1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("버튼1", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 버튼2() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("버튼2", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 버튼3() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("버튼3", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 사용자관리() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("사용자관리", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 오늘의수업배경() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("오늘의수업배경", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 원격() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("원격", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 입력바() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("입력바", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 최소화1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("최소화1", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 크기조절() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("크기조절", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 타이틀바() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("타이틀바", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
    '''</summary>
    Friend Shared ReadOnly Property alsania_아이콘() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("alsania_아이콘", resourceCulture)
            Return CType(obj,System.Drawing.Icon)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
    '''</summary>
    Friend Shared ReadOnly Property 투데이클라스_아이콘() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("투데이클라스_아이콘", resourceCulture)
            Return CType(obj,System.Drawing.Icon)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
    '''</summary>
    Friend Shared ReadOnly Property 투데이클라스_아이콘1() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("투데이클라스_아이콘1", resourceCulture)
            Return CType(obj,System.Drawing.Icon)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 투클() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("투클", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 투클1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("투클1", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 투클로고() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("투클로고", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 투클아이콘() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("투클아이콘", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 투클아이콘배경() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("투클아이콘배경", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 특별실() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("특별실", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 하단상태바() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("하단상태바", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 홈() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("홈", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.IO.UnmanagedMemoryStream similar to System.IO.MemoryStream.
    '''</summary>
    Friend Shared ReadOnly Property 효과음_알림() As System.IO.UnmanagedMemoryStream
        Get
            Return ResourceManager.GetStream("효과음_알림", resourceCulture)
        End Get
    End Property
End Class
End Namespace
