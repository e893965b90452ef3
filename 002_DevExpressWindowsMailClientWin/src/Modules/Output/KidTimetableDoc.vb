Imports DevExpress.WindowsMailClient.Win.Modules.Output

Namespace Modules.Output
    ''' <summary>반 시간표 문서화 — 학부모용 시간표(KidTimetable) 일러스트를 인쇄용 문서로
    ''' 옮긴다. 색 블록을 표 칸(배경색)으로, 이모지·과목명·선생님을 칸 줄로 배치한다.
    ''' 문서는 HWPX·DOCX 내보냄 파이프라인(Hwpx문서/Hwpx문단/Hwpx표)으로 넘긴다.</summary>
    Public NotInheritable Class KidTimetableDoc
        ''' <summary>
        ''' Body width in HWPUNIT (100 per pt), so 42520 is 425.2pt, or 8504 DXA once the writer
        ''' divides by 5.
        ''' </summary>
        Private Const 본문폭 As Integer = 42520

        Private Sub New()
        End Sub

        ''' <summary>학부모용 시간표(KidTimetable) 일러스트를 문서에 덧붙인다.
        ''' 표제·부제, 시간표 표, 이름 칸과 끝 한마디를 차례로 넣는다.</summary>
        Public Shared Sub Append(문서 As Hwpx문서, 표 As KidTimetableHtml.시간표, 디자인 As String,
                                 학교 As String, 학년도 As String, 학기 As String, 학년 As Integer,
                                 반라벨 As String, 담임 As String, 이름칸 As Boolean, 담임이름 As Boolean,
                                 Optional 제목덮기 As String = "")
            ' Adds nothing to the document when the document, the timetable or its cell grid is
            ' missing.
            If 문서 Is Nothing OrElse 표 Is Nothing OrElse 표.칸 Is Nothing Then Return
            ' A null or unknown style name falls back to pastel. The match ignores case and
            ' surrounding spaces.
            Dim 결 As String = (If(디자인, "pastel")).Trim.ToLowerInvariant()
            If 결 <> "animal" AndAlso 결 <> "grid" AndAlso 결 <> "board" Then 결 = "pastel"
            ' Kept between 1 and 6 because the colour, weekday and emoji arrays below have six
            ' entries, and a seventh day would index past them.
            Dim 요일수 As Integer = Math.Max(1, Math.Min(6, 표.요일수))
            ' At least one period row is drawn even when the timetable reports no periods.
            Dim 교시수 As Integer = Math.Max(1, 표.최대교시)

            ' 문서에 앞선 블록이 있으면 새 페이지에서 시작
            Dim 첫머리 As Boolean = 문서.블록들.Count = 0

            ' 화면의 '제목' 입력란(제목덮기)이 있으면 그대로 표제로, 없으면 '학년 반 시간표'
            Dim 표제 As String = If((제목덮기 Is Nothing), "", 제목덮기).Trim
            Dim 표제텍스트 As String = If(표제 <> "", 표제, 학년 & "학년 " & 반라벨 & " 시간표")
            ' 부제 — 학교 · 학년도 학기 (담임은 체크할 때만)
            Dim 부제 As String = 학교 & " · " & 학년도 & "학년도 " & 학기
            If 담임이름 AndAlso (If(담임, "")).Trim <> "" Then
                부제 &= " · 담임 " & 담임 & " 선생님"
            End If

            Dim 표제색 As String = If(결 = "board", "#2F5C4B", "#1F2A3A")
            문서.블록들.Add(New Hwpx문단 With {.Text = 표제텍스트, .SizePt = 20, .Bold = True,
                                              .Color = 표제색, .Align = "CENTER", .PageBreak = Not 첫머리})
            문서.블록들.Add(New Hwpx문단 With {.Text = 부제, .SizePt = 10, .Color = "#7A8794",
                                              .Align = "CENTER"})
            문서.블록들.Add(New Hwpx문단 With {.Text = "", .SizePt = 6})

            ' — 시간표 표 : 화면의 색 블록을 칸 배경으로, 이모지·과목명을 칸 줄로.
            Dim 색들() As String
            Dim 과목글자 As String
            Dim 교시배경 As String, 교시글자 As String, 줄머리배경 As String, 줄머리글자 As String
            Dim 빈칸배경 As String, 바깥선 As String
            If 결 = "animal" Then
                ' 밤하늘 — 칸마다 파스텔 바탕에 짙은 남색 과목글자
                색들 = {"#FBDDE3", "#FCE6C8", "#D9EDDA", "#D5E7F7", "#E4DAF5", "#DCE6EC"}
                과목글자 = "#3E4A5B"
                교시배경 = "#F2B33D" : 교시글자 = "#FFFFFF"
                줄머리배경 = "#FCEBC8" : 줄머리글자 = "#8A6216"
                빈칸배경 = "#FCFCFA" : 바깥선 = "#E9B75C"
            ElseIf 결 = "grid" Then
                ' 분필 — 짙은 먹색 칸에 흰 글자
                색들 = {"#2B3A52", "#2B3A52", "#2B3A52", "#2B3A52", "#2B3A52", "#2B3A52"}
                과목글자 = "#FFFFFF"
                교시배경 = "#2B3A52" : 교시글자 = "#FFFFFF"
                줄머리배경 = "#EDF1F6" : 줄머리글자 = "#5A6B80"
                ' 수업이 없는 빈칸은 배경 없이 둔다
                빈칸배경 = "" : 바깥선 = "#8A97A8"
            ElseIf 결 = "board" Then
                ' 우드보드 — 짙은 녹색 칠판 바탕에 분필 글자
                색들 = {"#2F5C4B", "#2F5C4B", "#2F5C4B", "#2F5C4B", "#2F5C4B", "#2F5C4B"}
                과목글자 = "#FFFFFF"
                교시배경 = "#2F5C4B" : 교시글자 = "#DCE8E2"
                줄머리배경 = "#2F5C4B" : 줄머리글자 = "#DCE8E2"
                ' 빈칸도 칠판 바탕색 그대로
                빈칸배경 = "#2F5C4B" : 바깥선 = "#7FA595"
            Else
                ' 파스텔 — 요일마다 다른 파스텔 칸에 흰 글자
                색들 = {"#F0A9BC", "#F0B771", "#82C79A", "#7FB4DE", "#B69BD8", "#9AB6C9"}
                과목글자 = "#FFFFFF"
                교시배경 = "#93A2BE" : 교시글자 = "#FFFFFF"
                줄머리배경 = "#EDF1F8" : 줄머리글자 = "#5A6B80"
                빈칸배경 = "#FAFBFC" : 바깥선 = "#C9D4DE"
            End If

            Dim 시간표 As New Hwpx표 With {.바깥테두리색 = 바깥선}
            ' 열폭 — 첫 열(교시)을 좁게, 나머지 요일 칸을 균등하게
            Dim 열폭(요일수) As Integer
            ' The period column gets a 0.62 share against one share per weekday. For 5 days:
            ' 42520*0.62/5.62 → 4691, and 37829\5 = 7565 per day. Integer division can leave the
            ' total a few units under 본문폭.
            Dim 첫열 As Integer = CInt(본문폭 * 0.62 / (0.62 + 요일수))
            열폭(0) = 첫열
            Dim 나머지 As Integer = 본문폭 - 첫열
            For 열 = 1 To 요일수
                열폭(열) = 나머지 \ 요일수
            Next
            시간표.열폭 = 열폭

            ' 머리행(밤하늘=요일+그림, 나머지 결=요일 글자)
            Dim 요일명() As String = {"월", "화", "수", "목", "금", "토"}
            Dim 그림들() As String = {"🐰", "🐻", "🦊", "🐨", "🐥", "🐼"}
            ' The animal header is taller to hold the emoji line above the weekday.
            Dim 헤더 As New Hwpx표줄 With {.높이 = If(결 = "animal", 2400, 1700)}
            헤더.칸들.Add(New Hwpx표칸("교시", 11, True, 교시글자) With {.배경 = 교시배경, .테두리색 = 바깥선})
            ' Colours, weekday names and emoji are all indexed by the same weekday position.
            For 열 = 0 To 요일수 - 1
                Dim 칸 As New Hwpx표칸() With {.배경 = 색들(열), .테두리색 = 바깥선}
                If 결 = "animal" Then
                    ' 밤하늘 — 이모지 위, 요일 아래
                    칸.줄들.Add(New Hwpx칸줄() With {.Text = 그림들(열), .SizePt = 14})
                    칸.줄들.Add(New Hwpx칸줄() With {.Text = 요일명(열), .SizePt = 11, .Bold = True, .Color = 과목글자})
                Else
                    칸.줄들.Add(New Hwpx칸줄() With {.Text = 요일명(열), .SizePt = 12, .Bold = True, .Color = 과목글자})
                End If
                헤더.칸들.Add(칸)
            Next
            시간표.줄들.Add(헤더)
            ' 교시 줄 — 첫 칸 "n교시", 나머지 칸엔 과목색 블록으로 과목을 채움
            For 교시 = 1 To 교시수
                ' 4800 HWPUNIT becomes a minimum of 767 DXA in the DOCX row-height formula.
                Dim 줄 As New Hwpx표줄 With {.높이 = 4800}
                줄.칸들.Add(New Hwpx표칸(CStr(교시) & "교시", 10, True, 줄머리글자) With {.배경 = 줄머리배경, .테두리색 = 바깥선})
                For 열 = 0 To 요일수 - 1
                    Dim 칸값 As String = ""
                    ' A timetable grid smaller than 요일수 × 교시수 raises here. The exception is
                    ' swallowed, so the cell is treated as empty, and a null value also becomes
                    ' "".
                    Try : 칸값 = If(표.칸(열, 교시 - 1), "") : Catch : End Try
                    칸값 = 칸값.Trim
                    Dim 칸 As New Hwpx표칸() With {.테두리색 = 바깥선}
                    ' For grid the empty background is "", and the writer then emits no shading.
                    If 칸값 = "" Then
                        칸.배경 = 빈칸배경
                    ElseIf 결 = "board" Then
                        ' 우드보드 — 녹색 칠판 바탕에 분필처럼 그리는 과목명과 선생님 이름
                        칸.배경 = "#2F5C4B"
                        칸.줄들.Add(New Hwpx칸줄() With {.Text = KidTimetableHtml.윗말(칸값), .SizePt = 14, .Bold = True,
                                                      .Color = KidTimetableHtml.분필색(칸값)})
                        Dim 말 As String = KidTimetableHtml.아랫말(칸값)
                        If 말 <> "" Then
                            칸.줄들.Add(New Hwpx칸줄() With {.Text = 말, .SizePt = 8, .Color = "#CFE0D8"})
                        End If
                    Else
                        ' Element 0 is used as the background and element 1 as the text colour for
                        ' both lines.
                        Dim 색짝 As String() = KidTimetableHtml.과목색(칸값)
                        칸.배경 = 색짝(0)
                        칸.줄들.Add(New Hwpx칸줄() With {.Text = KidTimetableHtml.윗말(칸값), .SizePt = 14, .Bold = True, .Color = 색짝(1)})
                        Dim 말 As String = KidTimetableHtml.아랫말(칸값)
                        If 말 <> "" Then
                            칸.줄들.Add(New Hwpx칸줄() With {.Text = 말, .SizePt = 8, .Color = 색짝(1)})
                        End If
                    End If
                    줄.칸들.Add(칸)
                Next
                시간표.줄들.Add(줄)
            Next
            문서.블록들.Add(시간표)

            ' 끝에 따뜻한 한마디(꾸밈)
            Dim 문장 As String = ""
            ' grid gets no closing sentence, so nothing is added for it below.
            If 결 = "pastel" Then
                문장 = "오늘도 즐겁게 배워요!"
            ElseIf 결 = "animal" Then
                문장 = "내일도 만나요!"
            ElseIf 결 = "board" Then
                문장 = "우리 반 시간표 · 교실에 붙여요"
            End If

            ' 하단에 이름 한 줄, 마지막 한마디
            문서.블록들.Add(New Hwpx문단 With {.Text = "", .SizePt = 6})
            If 이름칸 Then
                문서.블록들.Add(New Hwpx문단 With {.Text = "이름 ______________________", .SizePt = 12,
                                                  .Bold = True, .Color = "#3B4A5A"})
            End If
            If 문장 <> "" Then
                ' 파스텔은 분홍 글씨, 나머지 결은 갈색 글씨로 오른쪽에
                Dim 문장색 As String = If(결 = "pastel", "#D4728C", "#8A6216")
                문서.블록들.Add(New Hwpx문단 With {.Text = 문장, .SizePt = 10,
                                                  .Bold = True, .Color = 문장색, .Align = "RIGHT"})
            End If
        End Sub
    End Class
End Namespace
