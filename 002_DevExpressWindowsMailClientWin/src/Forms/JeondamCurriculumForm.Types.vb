' Declares two private value types nested in the form: one pairs a code and name with Grade, Ban
' and a Caption, the other holds a dated item from StartP to EndP with text fields and an IsBigyo
' flag.
Namespace Forms
    Partial Public Class JeondamCurriculumForm
        Inherits EduXtraForm

        Private Structure Assign
            Public Code As String
            Public Name As String
            Public Grade As Integer
            Public Ban As Integer
            Public Caption As String   ' 표시용
        End Structure

        ''' <summary>
        ''' As a Structure, each copy is independent, so changing an item held in a list requires
        ''' writing it back.
        ''' </summary>
        Private Structure EventItem
            Public Day As Date
            Public StartP As Integer
            Public EndP As Integer
            Public Name As String
            Public Topic As String
            Public Activity As String
            Public Page As String
            Public Prep As String
            Public Eval As String
            Public Bigo As String
            Public Rel1 As String
            Public Rel2 As String
            Public Rel3 As String
            Public IsBigyo As Boolean
        End Structure

    End Class
End Namespace
