Option Strict On
Option Explicit On

'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"), _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
Friend Class Resource_Messenger

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    Friend Sub New()
        MyBase.New()
    End Sub

    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Resource_Messenger", GetType(Resource_Messenger).Assembly)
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
    Friend Shared ReadOnly Property ___3_() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("___3_", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property ALicon() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("ALicon", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Arrow1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Arrow1", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Arrow1_click() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Arrow1_click", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Arrow1_hover() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Arrow1_hover", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Arrow1R() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Arrow1R", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Arrow1R_hover() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Arrow1R_hover", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property ArrowD() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("ArrowD", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property ArrowD_click() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("ArrowD_click", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property ArrowD_hover() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("ArrowD_hover", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property ArrowDR() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("ArrowDR", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property ArrowDR_click() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("ArrowDR_click", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property ArrowDR_hover() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("ArrowDR_hover", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property ArrowR_click() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("ArrowR_click", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Asset_1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Asset_1", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Asset_2() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Asset_2", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property background_sentence() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("background_sentence", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Big() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Big", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property BigClick() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("BigClick", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property DayBackground() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("DayBackground", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property explor() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("explor", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property han() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("han", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Leaf() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Leaf", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Menu() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Menu", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property MenuHover() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("MenuHover", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Middle() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Middle", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property MiddleClick() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("MiddleClick", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property png__2_() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("png__2_", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Sentenceicon() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Sentenceicon", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Sentenceicon_32() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Sentenceicon_32", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
    '''</summary>
    Friend Shared ReadOnly Property Sentenceicon1() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("Sentenceicon1", resourceCulture)
            Return CType(obj,System.Drawing.Icon)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property setting() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("setting", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property SettingHover() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("SettingHover", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Small() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Small", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property SmallClick() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("SmallClick", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Smallest() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Smallest", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Smallest_all() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Smallest_all", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Smallest_Click() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Smallest_Click", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Smallest_hover() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Smallest_hover", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Weekday() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Weekday", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Weekday_selected() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Weekday_selected", resourceCulture)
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
    Friend Shared ReadOnly Property 닫기1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("닫기1", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 닫기11() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("닫기11", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 닫기2() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("닫기2", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 닫기3() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("닫기3", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 메인화면_크기조절() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("메인화면_크기조절", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 메인화면_하단검색버튼() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("메인화면_하단검색버튼", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 메인화면_하단삭제버튼() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("메인화면_하단삭제버튼", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 메인화면_하단상태바() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("메인화면_하단상태바", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 메인화면_확인() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("메인화면_확인", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 메인화면_확인_흐림() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("메인화면_확인_흐림", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 받은쪽지_크기조절() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("받은쪽지_크기조절", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 받은쪽지_하단상태바() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("받은쪽지_하단상태바", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 상단배경() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("상단배경", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 알리미로고__1_() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("알리미로고__1_", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 알리미로고_229x54() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("알리미로고_229x54", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 알림창_배경() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("알림창_배경", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 이전크기1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("이전크기1", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 이전크기2() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("이전크기2", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 이전크기3() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("이전크기3", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 최대화1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("최대화1", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 최대화2() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("최대화2", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 최대화3() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("최대화3", resourceCulture)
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
    Friend Shared ReadOnly Property 최소화11() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("최소화11", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 최소화2() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("최소화2", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 최소화3() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("최소화3", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 취소() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("취소", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 취소_흐림() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("취소_흐림", resourceCulture)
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
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 타이틀아이콘() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("타이틀아이콘", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 투데이클라스_아이콘() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("투데이클라스 아이콘", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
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
    Friend Shared ReadOnly Property 확인() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("확인", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property 확인_흐림() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("확인_흐림", resourceCulture)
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

Namespace My.Resources
    Friend Class Resource_Messenger : Inherits Global.Resource_Messenger : End Class
End Namespace
