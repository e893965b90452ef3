Namespace Modules.Output
' 출력 문서 모델(중간 포맷).
' 블록 목록 = Hwpx문단 / Hwpx표 가 순서대로 쌓인 것.
Public Class Hwpx문서
    ''' <summary>
    ''' Only Hwpx문단 and Hwpx표 are expected. The builder adds the table through CObj.
    ''' </summary>
    Public 블록들 As New List(Of Object) ' Hwpx문단 | Hwpx표
    Public 용지가로 As Boolean = False
    ''' <summary>
    ''' 0 keeps the default paper. The builder sets A3 width and height when more than 18 columns
    ''' are visible.
    ''' </summary>
    Public 용지폭 As Integer = 0        ' HWPUNIT(=1/7200 인치). A4세로=59528×84188
    Public 용지높이 As Integer = 0     ' 0=기본. A3 가로=119052×84188
    Public 여백왼 As Integer = 0        ' HWPUNIT, 0=기본값
    Public 여백오른 As Integer = 0
    Public 여백위 As Integer = 0
    Public 여백아래 As Integer = 0
End Class
' 한 문단 — 텍스트 + 간단 서식/정렬.
Public Class Hwpx문단
    Public Text As String = ""
    Public SizePt As Single = 10.0F
    Public Bold As Boolean = False
    Public Underline As Boolean = False
    Public Color As String = "#000000"
    Public Align As String = "LEFT"     ' LEFT CENTER RIGHT
    Public PageBreak As Boolean = False ' 페이지 나누기
End Class
' 표 한 개. 열폭 = 열마다 HWPUNIT 폭.
Public Class Hwpx표
    ''' <summary>
    ''' Holds one width per grid column, matching the cell count of a row with no merges.
    ''' </summary>
    Public 열폭 As Integer()
    Public 줄들 As New List(Of Hwpx표줄)
    Public 바깥테두리색 As String = "#000000"
    Public 필드이름 As String = ""
End Class
' 표의 한 행.
Public Class Hwpx표줄
    Public 칸들 As New List(Of Hwpx표칸)
    Public 높이 As Integer = 0           ' 0=지정없음, 양수=HWPUNIT 높이
    Public 머리행 As Boolean = False
End Class
' 표의 한 칸. 줄들 의 줄마다 단락 한 개.
' ColSpan/RowSpan=병합 span. 가로정렬=CENTER|LEFT|RIGHT.
Public Class Hwpx표칸
    Public 줄들 As New List(Of Hwpx칸줄)
    ''' <summary>
    ''' Left empty for white or transparent sheet backgrounds.
    ''' </summary>
    Public 배경 As String = ""            ' "#RRGGBB" / 빈 문자열=지정없음
    Public 테두리색 As String = "#000000"
    Public 테두리없음 As Boolean = False
    ''' <summary>
    ''' Counts table rows and columns. A covered position has no cell in its row.
    ''' </summary>
    Public ColSpan As Integer = 1
    Public RowSpan As Integer = 1
    Public 가로정렬 As String = "CENTER"
    Public 굵은변 As String = ""          ' "TOP" / "BOTTOM" / "LEFT" / "RIGHT" / ""=없음
    Public Sub New()
    End Sub
    ' 한 줄짜리 칸.
    Public Sub New(text As String, sizePt As Single, bold As Boolean, color As String)
        줄들.Add(New Hwpx칸줄() With {.Text = text, .SizePt = sizePt, .Bold = bold, .Color = color})
    End Sub
End Class
' 칸 한 줄(단락 단위).
Public Class Hwpx칸줄
    Public Text As String = ""
    Public SizePt As Single = 10.0F
    Public Bold As Boolean = False
    Public Underline As Boolean = False
    Public Color As String = "#000000"
End Class
End Namespace
