' Builds page-layout presets and HTML fragments for printed school forms. The nested 지면규격 holds
' four margins, measured in units where 25mm is 7087, and a set of point sizes. 고르기 takes the
' margins from one preset and the font sizes from another, 여백적용 copies the margins onto a Hwpx문서,
' and 열폭맞춤 rescales column widths to the body width. The shared functions build an HTML page: 문서머리
' opens it with the standard CSS, 제목줄 adds the heading, and 문서끝 closes it, so callers emit them in
' that order with content in between.
Imports System.Text

Namespace Modules.Output
    ''' <summary>
    ''' 교사대장·수업계획서·학교생활기록부 등 양식(문서) 출력을 위한 표준 스타일.
    ''' 좌측 쏠림을 없애기 위해 (1) 제목/부제 중앙정렬 (2) 본문 표는 중앙정렬
    ''' (3) 가로폭이 늘어나는 목록형은 세로쓰기 누적을 막기 위해 열폭을 본문폭에
    ''' 비례해 재조정. 또한 '지면(여백·글자크기) 규격'을 제공한다.
    ''' </summary>
    Public NotInheritable Class EduDocStyle

        ''' <summary>
        ''' The private constructor stops the outer class from being instantiated, so its members
        ''' are used only through the class name.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>지면 1벌의 여백·글자크기 규격.</summary>
        Public Class 지면규격
            Public 여백왼 As Integer
            Public 여백오른 As Integer
            Public 여백위 As Integer
            Public 여백아래 As Integer
            Public 제목pt As Single
            Public 부제pt As Single
            Public 머리pt As Single
            Public 본문pt As Single
            Public 목록pt As Single
            Public 각주pt As Single
            ''' <summary>
            ''' No preset sets this, so every instance, including those from 고르기, keeps this border
            ''' colour.
            ''' </summary>
            Public 바깥테두리 As String = "#33415C"

            ' 기본 여백 — 좌우·위 25mm=7087, 아래 20mm=5669.
            Private Const 기본좌우 As Integer = 7087
            Private Const 기본위 As Integer = 7087
            Private Const 기본아래 As Integer = 5669
            ' 좁은 여백('여백좁게' 옵션) — 사방 15mm=4252.
            Private Const 좁은여백 As Integer = 4252

            Public ReadOnly Property 본문폭 As Integer
                Get
                    ' Subtracts both side margins from a fixed page width; with default margins
                    ' this is 59528 - 7087 - 7087 = 45354, and with narrow margins it is 59528 -
                    ' 8504 = 51024.
                    Return 59528 - 여백왼 - 여백오른
                End Get
            End Property

            ' 콤팩트 규격(여백 기본, 글자 작게) — '한장에 맞춤' 옵션용
            Public Shared Function 콤팩트() As 지면규격
                Return New 지면규격 With {.여백왼 = 기본좌우, .여백오른 = 기본좌우, .여백위 = 기본위, .여백아래 = 기본아래,
                        .제목pt = 14.5F, .부제pt = 9.0F, .머리pt = 8.5F, .본문pt = 8.5F, .목록pt = 8.0F, .각주pt = 7.5F}
            End Function

            ' 보통 규격(여백 기본, 글자 약간 크게)
            Public Shared Function 보통() As 지면규격
                Return New 지면규격 With {.여백왼 = 기본좌우, .여백오른 = 기본좌우, .여백위 = 기본위, .여백아래 = 기본아래,
                        .제목pt = 16.0F, .부제pt = 10.0F, .머리pt = 9.5F, .본문pt = 9.5F, .목록pt = 9.0F, .각주pt = 8.0F}
            End Function

            ' 옵션 고르기: 여백은 '좁게'에 따라, 글자크기는 '한장맞춤'에 따라 정한다.
            Public Shared Function 고르기(여백좁게 As Boolean, 한장맞춤 As Boolean) As 지면규격
                ' The narrow-margin instance leaves every point size at 0, but only its margins
                ' are read below; the fonts come from 글자근거.
                Dim 여백근거 As 지면규격 = If(여백좁게, New 지면규격 With {.여백왼 = 좁은여백, .여백오른 = 좁은여백, .여백위 = 좁은여백, .여백아래 = 좁은여백}, 보통())
                ' Margins and fonts are chosen independently, so all four combinations of the two
                ' options are possible.
                Dim 글자근거 As 지면규격 = If(한장맞춤, 콤팩트(), 보통())
                Return New 지면규격 With {.여백왼 = 여백근거.여백왼, .여백오른 = 여백근거.여백오른,
                        .여백위 = 여백근거.여백위, .여백아래 = 여백근거.여백아래,
                        .제목pt = 글자근거.제목pt, .부제pt = 글자근거.부제pt, .머리pt = 글자근거.머리pt,
                        .본문pt = 글자근거.본문pt, .목록pt = 글자근거.목록pt, .각주pt = 글자근거.각주pt}
            End Function

            Public Sub 여백적용(문서 As Hwpx문서)
                문서.여백왼 = 여백왼 : 문서.여백오른 = 여백오른 : 문서.여백위 = 여백위 : 문서.여백아래 = 여백아래
            End Sub

            ' 열폭을 본문폭에 비례해 늘리거나 줄인다(A4 본문폭 기준안 → 실제 본문폭).
            ' 비율로 조정하므로 합이 본문폭을 넘지 않는다(표가 늘어나 겹치거나 세로쓰기 안 됨).
            Public Function 열폭맞춤(기준열폭() As Integer) As Integer()
                ' A null or empty array is returned as the same reference, not as a new array.
                If 기준열폭 Is Nothing OrElse 기준열폭.Length = 0 Then Return 기준열폭
                Dim 기준합 As Integer = 기준열폭.Sum()
                ' A zero or negative total would make the proportional division meaningless or
                ' divide by zero, so the input is returned unscaled.
                If 기준합 <= 0 Then Return 기준열폭
                Dim 결과(기준열폭.Length - 1) As Integer
                Dim 누적 As Integer = 0
                ' Every column except the last gets the floored proportional share, computed in
                ' Long so that width × 본문폭 cannot overflow Integer; for example, [3000, 7000] with
                ' 본문폭 45354 gives 3000 × 45354 \ 10000 = 13606.
                For i As Integer = 0 To 기준열폭.Length - 2
                    결과(i) = CInt(CLng(기준열폭(i)) * 본문폭 \ 기준합)
                    누적 += 결과(i)
                Next
                결과(기준열폭.Length - 1) = 본문폭 - 누적
                ' The last column takes the remainder (45354 - 13606 = 31748 in the example), so
                ' the widths sum to exactly 본문폭 despite flooring.
                Return 결과
            End Function
        End Class

        ''' <summary>공통 머리 CSS — 제목 중앙, 표 중앙정렬, 주말 빨강, 꼬리노트.</summary>
        Public Shared Function 표준CSS() As String
            Dim sb As New System.Text.StringBuilder
            sb.AppendLine("*{box-sizing:border-box;margin:0;padding:0}")
            sb.AppendLine("body{font-family:'Malgun Gothic',sans-serif;background:#f4f6fa;color:#212a35;padding:24px}")
            ' Auto side margins centre each sheet, and max-width caps it at 1080px on screen.
            sb.AppendLine(".sheet{max-width:1080px;margin:0 auto 18px;background:#fff;border:1px solid #cdd5e2;padding:60px 60px 48px}")
            sb.AppendLine("h1{font-size:26px;color:#1f3864;text-align:center;margin:0 0 26px;letter-spacing:6px}")
            sb.AppendLine(".sub{display:flex;justify-content:space-between;color:#5c6b7c;font-size:12.5px;margin:0 0 10px}")
            sb.AppendLine("h2{font-size:14.5px;background:#3d5c9e;color:#fff;padding:6px 11px;margin:20px 0 9px}")
            sb.AppendLine("table{border-collapse:collapse;width:100%;font-size:12.5px;border:2.5px solid #33415c}")
            sb.AppendLine("th,td{border:1px solid #9fb0c6;padding:4px 5px;text-align:center}")
            sb.AppendLine("th{background:#d9e2f3;color:#1f3864}")
            sb.AppendLine(".grp{background:#eef2f9;font-weight:bold} .sum{background:#eef2f9;font-weight:bold}")
            sb.AppendLine(".cur{background:#fff2cc} .jayul{background:#fce8e6}")
            sb.AppendLine(".warn{background:#f8d0cd;color:#c0392b}")
            sb.AppendLine(".sun{color:#c0392b} .sat{color:#c0392b} .wknd{background:#f1f1f1}")
            sb.AppendLine(".evt{text-align:left;font-size:11.5px;line-height:1.5}")
            sb.AppendLine(".note{font-size:11.5px;color:#6a7a8b;margin-top:6px;line-height:1.55}")
            ' When printing, each sheet starts a new page, the last one does not add a trailing
            ' blank page, and the screen background and borders are dropped.
            sb.AppendLine("@media print{body{background:#fff;padding:0}.sheet{border:none;page-break-after:always}.sheet:last-child{page-break-after:auto}}")
            Return sb.ToString()
        End Function

        Public Shared Function 문서머리(ByVal title As String) As String
            ' The CSS is embedded inline, so the page needs no external stylesheet; body is left
            ' open for the caller's content.
            Return "<!DOCTYPE html><html lang=""ko""><head><meta charset=""utf-8"">" & vbCrLf &
                "<title>" & title & "</title>" & vbCrLf &
                "<style>" & vbCrLf & 표준CSS() & "</style></head><body>" & vbCrLf
        End Function

        Public Shared Function 문서끝() As String
            ' Closes the body and html elements opened by 문서머리.
            Return "</body></html>"
        End Function

        ''' <summary>제목(중앙 큰 글자) + 좌우 부제(학년도·반).</summary>
        Public Shared Function 제목줄(ByVal 제목 As String, ByVal 왼쪽 As String, ByVal 오른쪽 As String) As String
            ' The .sub rule uses flex with space-between, so 왼쪽 sits at the left edge and 오른쪽 at
            ' the right edge beneath the centred h1.
            Return "<h1>" & 제목 & "</h1>" & vbCrLf &
                "<div class=""sub""><span>" & 왼쪽 & "</span><span>" & 오른쪽 & "</span></div>" & vbCrLf
        End Function

    End Class
End Namespace
