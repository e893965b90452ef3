' Declares a private delegate type for the form's partial class.
Namespace Forms
Partial Public Class EduCurriculumEditForm
    Inherits EduXtraForm

    ''' <summary>
    ''' Matches the Win32 child-window enumeration callback shape: a window handle, a caller value,
    ''' and a Boolean continue flag.
    ''' </summary>
    Private Delegate Function EnumChildProc(hWnd As IntPtr, lParam As IntPtr) As Boolean

End Class

End Namespace
