' Builds an all-subject progress table for one grade, class and semester, and writes it out as a
' document. The table builder reads the week list and each subject's progress rows and groups the
' rows by week. It lays them out under a single header row, giving every subject a content column
' and an hours column. 전과목한글만들기 stacks one table per semester, or two for "연간", into a document
' and writes it as hwpx or docx. 매트릭스맛보기 paints a preview of the same layout using fixed sample
' text. The two helpers count a week's filled grid cells and compress repeated topics into
' "topic(count)" lines joined by ¶, which the builder splits back into separate cell lines.
Imports DevExpress.WindowsMailClient.Win.Modules.Output
Imports DevExpress.WindowsMailClient.Win.Modules.Tallall
Imports DevExpress.WindowsMailClient.Win.Modules.YearTime

Namespace Forms
Partial Public Class OutputHubForm
    Inherits EduXtraForm

#Region "한글 과목별 - ★ 전과목 진도표 v1.1 (매트릭스 · 2줄 칸)"

    ''' <summary>
    ''' v1.1 매트릭스 한컷표(머리행은 한 번, 모든 과목 칸이 세로로 정렬) → Hwpx표
    ''' 과목열 하나 = [내용] + [시수] 두 칸 (학습주제 뒤에 ★영역)
    ''' </summary>
    Private Shared Function 전과목매트릭스문서(hak As Integer, ban As Integer, hakki As String, yr As String,
                                   과목들 As System.Collections.Generic.List(Of String()),
                                   opt As OutputHubForm.출력옵션) As Hwpx표
        ' Any exception during the build returns Nothing, exactly as empty input does, so callers
        ' only need to test for Nothing.
        Try
            If 과목들 Is Nothing OrElse 과목들.Count = 0 Then Return Nothing
            Dim 주목록 = YearGridDbReader.ReadWeeks(hak, ban, hakki, yr, "")
            If 주목록 Is Nothing OrElse 주목록.Count = 0 Then Return Nothing

            ' 과목별 주→행들
            Dim 과목행 As New System.Collections.Generic.Dictionary(Of String, System.Collections.Generic.Dictionary(Of Integer, System.Collections.Generic.List(Of 진도행)))()
            ' Each entry is a string array: index 0 is the key used to fetch rows and to index
            ' every dictionary here, and index 1 is the header text. A repeated key overwrites the
            ' earlier entry in 과목행.
            For Each 과목 In 과목들
                Dim byWeek As New System.Collections.Generic.Dictionary(Of Integer, System.Collections.Generic.List(Of 진도행))()
                ' A failing Build for one subject is swallowed and leaves that subject's week map
                ' empty, so its columns render blank instead of losing the whole table.
                Try
                    Dim rows = JindoRowProvider.Build(hak, ban, hakki, yr, 과목(0))
                    If rows IsNot Nothing Then
                        For Each r In rows
                            ' Rows are bucketed by week number, and each bucket keeps the order in
                            ' which Build returned the rows.
                            If Not byWeek.ContainsKey(r.주) Then byWeek(r.주) = New System.Collections.Generic.List(Of 진도행)()
                            byWeek(r.주).Add(r)
                        Next
                    End If
                Catch
                End Try
                과목행(과목(0)) = byWeek
            Next

            ' 열폭 (VB6 인쇄 · 상단 약도:34/92/40/40+내용들/110 의 비율, 과목열마다 [내용]+[시수] 두 칸 — 머리행은 한 번만)
            Dim tw = If(과목들.Count <= 8, 84188, 119052) - 7936
            ' 비 holds relative column weights: four fixed leading columns, a 190/38 pair for each
            ' subject, and one trailing column. With two subjects the weights sum to
            ' 34+92+40+40+190+38+190+38+110 = 772.
            Dim 비 As New System.Collections.Generic.List(Of Integer) From {34, 92, 40, 40}
            For Each _과목 In 과목들
                비.Add(190) : 비.Add(38)
            Next
            비.Add(110)
            ' Every column but the last gets CInt(tw*weight/sum), and the last column takes the
            ' remainder so the widths add up exactly to tw. For example, with eight or fewer
            ' subjects tw is 76252, and the first column gets CInt(76252*34/772) = 3358.
            Dim 합 = 비.Sum()
            Dim 열폭(비.Count - 1) As Integer
            Dim 누적0 = 0
            For i = 0 To 비.Count - 2
                열폭(i) = CInt(tw * 비(i) / 합)
                누적0 += 열폭(i)
            Next
            열폭(비.Count - 1) = tw - 누적0

            Dim 표 As New Hwpx표 With {.열폭 = 열폭}
            ' 머리행
            Dim 머리줄 As New Hwpx표줄 With {.머리행 = True, .높이 = 760}
            Dim 배경 = "#346094"
            ' h is a shorthand for an 8pt header cell on the shared background. The header cells
            ' must be added in the same order that each body row adds its cells.
            Dim h As New TextFunc(Of String, Hwpx표칸)(Function(도움) New Hwpx표칸(도움, 8, True, 배경))
            머리줄.칸들.Add(h("주"))
            머리줄.칸들.Add(h("기 간"))
            머리줄.칸들.Add(머리칸2줄("수업", "일수", 배경))
            머리줄.칸들.Add(머리칸2줄("수업", "시수", 배경))
            For Each 과목 In 과목들
                머리줄.칸들.Add(h(과목(1)))
                머리줄.칸들.Add(h("시수"))
            Next
            머리줄.칸들.Add(h("비 고"))
            표.줄들.Add(머리줄)

            ' 과목별 누계(시수) — VB6: 소계에 증가
            Dim 과목누계 As New System.Collections.Generic.Dictionary(Of String, Integer)()
            ' Totals start at zero for every subject key. The body loop then adds each shown
            ' week's row count, so the totals run across the weeks in display order.
            For Each 과목 In 과목들
                과목누계(과목(0)) = 0
            Next

            ' 빈줄감춤 — 모든 과목이 비어 있는 주는 제외

            Dim 본문주 As New System.Collections.Generic.List(Of YearGridWeek)()
            For Each wk In 주목록
                ' Empty rows are hidden only when opt is set and 빈줄감춤 is on. A week is kept if any
                ' subject has at least one row for it. With opt Nothing, every week is kept.
                If opt IsNot Nothing AndAlso opt.빈줄감춤 Then
                    Dim 어느과목에든있음 = False
                    For Each 과목 In 과목들
                        If 과목행(과목(0)).ContainsKey(wk.WeekNo) AndAlso 과목행(과목(0))(wk.WeekNo).Count > 0 Then
                            어느과목에든있음 = True : Exit For
                        End If
                    Next
                    If Not 어느과목에든있음 Then Continue For
                End If
                본문주.Add(wk)
            Next

            ' 기간 병합 행 인덱스
            Dim 병합 As New System.Collections.Generic.Dictionary(Of Integer, Integer)()
            ' Period merging is on by default when opt is Nothing. 병합 maps the index of the first
            ' week in a run of equal periods to the run's length. For example, periods A,A,A,B
            ' give 병합(0)=3 and no entry for B. Runs of one week and blank periods are never
            ' recorded.
            If opt Is Nothing OrElse opt.병합 Then
                Dim i = 0
                While i < 본문주.Count
                    ' A Nothing period is compared as "" so that it cannot break the equality
                    ' test.
                    Dim 기간 As String = If(본문주(i).Period, "")
                    Dim j = i
                    While j + 1 < 본문주.Count AndAlso (If(본문주(j + 1).Period, "")) = 기간
                        j += 1
                    End While
                    If 기간 <> "" AndAlso j > i Then 병합(i) = (j - i + 1)
                    i = j + 1
                End While
            End If

            ' 본문행 — 주마다 한 줄. 칸들 = [주][기간][일수][시수] + 과목별 [내용+시수] + [비고]
            For i = 0 To 본문주.Count - 1
                Dim wk As YearGridWeek = 본문주(i)
                Dim 줄 As New Hwpx표줄 With {.높이 = 640}
                줄.칸들.Add(New Hwpx표칸(wk.WeekNo.ToString(), 8, False, "#000000"))
                Dim 시작 As Boolean = True
                ' A week that falls inside a run but is not its first week omits the period cell,
                ' because the first week's RowSpan covers it. Such rows therefore have one cell
                ' fewer than the others.
                For Each kv In 병합
                    If i > kv.Key AndAlso i < kv.Key + kv.Value Then 시작 = False : Exit For
                Next
                If 시작 Then
                    Dim 기간칸 As New Hwpx표칸(wk.Period, 8, False, "#000000")
                    If 병합.ContainsKey(i) Then 기간칸.RowSpan = 병합(i)
                    줄.칸들.Add(기간칸)
                End If
                줄.칸들.Add(New Hwpx표칸(If(wk.Days >= 0, wk.Days.ToString(), ""), 8, False, "#000000"))
                줄.칸들.Add(New Hwpx표칸(주수업시수(wk).ToString(), 8, False, "#000000"))
                For Each 과목 In 과목들
                    Dim lst As System.Collections.Generic.List(Of 진도행) = Nothing
                    과목행(과목(0)).TryGetValue(wk.WeekNo, lst)
                    Dim 내용칸 As New Hwpx표칸 With {.가로정렬 = "LEFT"}
                    Dim nc = 0
                    ' The number of progress rows for the week is the figure shown as that
                    ' subject's hours. The content text comes back joined by ¶ and is split so
                    ' that each piece becomes its own 8pt line.
                    If lst IsNot Nothing AndAlso lst.Count > 0 Then
                        nc = lst.Count
                        Dim 내용글 = 매트릭스칸글(lst)
                        For Each t In 내용글.Split("¶"c)
                            내용칸.줄들.Add(New Hwpx칸줄() With {.Text = t, .SizePt = 8})
                        Next
                    End If
                    줄.칸들.Add(내용칸)
                    과목누계(과목(0)) += nc
                    Dim nd = If(nc > 0, nc.ToString(), "")
                    ' With 누계 on, the hours cell shows the week's count above the running total. A
                    ' week with no rows shows only the total. For example, weeks with 3, 0 and 2
                    ' rows show "3/3", "3" and "2/5".
                    If opt IsNot Nothing AndAlso opt.누계 AndAlso 과목누계(과목(0)) > 0 Then nd = If(nd = "", 과목누계(과목(0)).ToString(), nd & vbLf & 과목누계(과목(0)).ToString())
                    Dim 시수칸 As New Hwpx표칸()
                    ' Empty pieces are skipped, so a week with nothing to show gets an hours cell
                    ' with no lines at all.
                    For Each t In nd.Split(ControlChars.Lf)
                        If t <> "" Then 시수칸.줄들.Add(New Hwpx칸줄() With {.Text = t, .SizePt = 8})
                    Next
                    줄.칸들.Add(시수칸)
                Next
                줄.칸들.Add(New Hwpx표칸(If(wk.Bigo, ""), 8, False, "#000000"))
                표.줄들.Add(줄)
            Next

            ' If only the header row exists, no week survived the filtering, and Nothing is
            ' returned.
            Return If(표.줄들.Count > 1, 표, Nothing)
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' 머리칸 2줄 (예: "수업"/"일수"), 9pt 흰 굵은 글씨
    ''' </summary>
    Private Shared Function 머리칸2줄(글1 As String, 글2 As String, 배경 As String) As Hwpx표칸
        ' Builds a header cell holding two stacked 9pt lines, used for the two-word headings of
        ' the fixed columns.
        Dim 칸 As New Hwpx표칸() With {.배경 = 배경}
        칸.줄들.Add(New Hwpx칸줄() With {.Text = 글1, .SizePt = 9, .Bold = True, .Color = "#FFFFFF"})
        칸.줄들.Add(New Hwpx칸줄() With {.Text = 글2, .SizePt = 9, .Bold = True, .Color = "#FFFFFF"})
        Return 칸
    End Function


    ' 전과목 진도표 문서 파일 만들기 (hwpx 또는 docx), 실패하면 빈 문자열
    Friend Shared Function 전과목한글만들기(hak As Integer, ban As Integer, hakki As String, 형식 As String, Optional 옵션 As 출력옵션 = Nothing) As String
        Try
            Dim yr = AppSettings.gYear
            ' The number of subject columns picks the paper setup. More than 8 columns sets an
            ' explicit size, and otherwise the page is only switched to landscape. This matches
            ' the 8-column threshold the table builder uses to choose its total width.
            Dim 과목열 = 전과목열목록(hak, 옵션)
            Dim doc As New Hwpx문서()
            If 과목열.Count > 8 Then
                doc.용지폭 = 119052 : doc.용지높이 = 84188 ' A3 가로
            Else
                doc.용지가로 = True
            End If
            doc.여백왼 = 3968 : doc.여백오른 = 3968 : doc.여백위 = 4252 : doc.여백아래 = 4252
            doc.블록들.Add(New Hwpx문단 With {.Text = $"{hak}학년 {ban}반 전과목 진도표", .SizePt = 15, .Bold = True, .Align = "CENTER"})
            doc.블록들.Add(New Hwpx문단 With {.Text = $"{AppSettings.gSchool} · {yr}학년도 · {hakki}", .SizePt = 9, .Align = "CENTER"})
            ' "연간" expands into both semesters, and each one is built as its own table. Any other
            ' value is used as the single semester.
            Dim 학기들 As String() = If(hakki = "연간", New String() {"1학기", "2학기"}, New String() {hakki})
            Dim 번 = 0
            For Each hk In 학기들
                Dim 표 = 전과목매트릭스문서(hak, ban, hk, yr, 과목열, 옵션)
                If 표 Is Nothing Then Continue For
                ' A semester heading is added only when there are two semesters. It breaks to a
                ' new page only if an earlier table was already added, so the second heading gets
                ' no break when the first semester produced nothing.
                If 학기들.Length > 1 Then doc.블록들.Add(New Hwpx문단 With {.Text = hk, .SizePt = 12, .Bold = True, .PageBreak = 번 > 0})
                doc.블록들.Add(표) : 번 += 1
            Next
            ' If no semester produced a table, no file is written and "" is returned.
            If 번 = 0 Then Return ""
            ' The file name carries a timestamp down to the second, so repeated exports do not
            ' overwrite each other.
            Dim fp = IO.Path.Combine(AppSettings.GetBasePath(), "한글출력자료", $"{hak}학년 {ban}반 전과목진도표({Date.Now:yyyy-MM-dd-HHmmss}).{형식}")
            ' Any format other than "hwpx" is written with DocxWriter.
            If 형식 = "hwpx" Then Return HwpxWriter.Write(doc, fp)
            Return DocxWriter.Write(doc, fp)
        Catch
            Return ""
        End Try
    End Function

#End Region

#Region "화면 맛보기"

    ''' <summary>
    ''' In 열들, Item1 is the header text, Item2 the relative width and Item3 a kind code. A code of 1
    ''' or 3 tints the header, and a code of 3 also tints the body cells.
    ''' </summary>
    Private Sub 매트릭스맛보기(g As System.Drawing.Graphics, card As System.Drawing.Rectangle, 열들 As System.Collections.Generic.List(Of System.Tuple(Of String, Integer, Integer)))
        Try
            Dim wAll = 열들.Sum(Function(t) t.Item2)
            Dim tw = card.Width - 44
            ' The scale k stretches the weights to fill the card width minus 44. For example, a
            ' card 644 wide with weights summing to 300 gives k = 2. If the weights sum to zero, k
            ' falls back to 1.
            Dim k As Single = If(wAll > 0, CSng(tw / wAll), 1.0F)
            Dim x As Single = card.X + 22
            Dim y = card.Y + 72
            ' 머리행
            Dim hh = 34
            For Each t In 열들
                Dim w = t.Item2 * k
                Dim rc As New System.Drawing.RectangleF(x, y, w, hh)
                Dim bg = System.Drawing.Color.FromArgb(238, 243, 249)
                If t.Item3 = 1 Then bg = System.Drawing.Color.FromArgb(214, 238, 219)
                If t.Item3 = 3 Then bg = System.Drawing.Color.FromArgb(255, 240, 214)
                Using br As New System.Drawing.SolidBrush(bg)
                    g.FillRectangle(br, rc)
                End Using
                Using pen As New System.Drawing.Pen(System.Drawing.Color.FromArgb(206, 216, 226))
                    g.DrawRectangle(pen, rc.X, rc.Y, rc.Width, rc.Height)
                End Using
                Using f As New System.Drawing.Font("맑은 고딕", 8.5!, System.Drawing.FontStyle.Bold)
                    Using wbr As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(42, 62, 88))
                        Using sf As New System.Drawing.StringFormat() With {.Alignment = System.Drawing.StringAlignment.Center, .LineAlignment = System.Drawing.StringAlignment.Center}
                            g.DrawString(t.Item1, f, wbr, rc, sf)
                        End Using
                    End Using
                End Using
                x += w
            Next
            ' 몇 줄
            Dim y2 = y + hh
            Dim 일들(2) As String
            일들(0) = "3. 3- 3. 6" : 일들(1) = "3. 9- 3.13" : 일들(2) = "3.16- 3.20"
            ' The three sample rows use fixed strings. Columns 0 to 2 are filled by position, then
            ' columns are matched by the header text "시수" or "비고". Every other column takes the
            ' next 내용글 entry, starting again from the first for each row because si is reset
            ' inside the row loop.
            Dim 내용글 As String() = {"한글 놀이(8)" & vbLf & "-과학실 안전(1)", "함께 배워요(2)", "학교 사용법(3)", "우리의 약속(1)", "시업식_★자율(1)" & vbLf & "독서교육_★자율(1)", "LOI 2. 학교(2)"}
            For r = 0 To 2
                Dim hr = 52
                x = card.X + 22
                Dim si = 0
                For c = 0 To 열들.Count - 1
                    Dim hd = 열들(c)
                    Dim w = hd.Item2 * k
                    Dim rc As New System.Drawing.RectangleF(x, y2, w, hr)
                    Dim bg = If(hd.Item3 = 3, System.Drawing.Color.FromArgb(255, 250, 242), System.Drawing.Color.White)
                    Using br As New System.Drawing.SolidBrush(bg)
                        g.FillRectangle(br, rc)
                    End Using
                    Using pen As New System.Drawing.Pen(System.Drawing.Color.FromArgb(219, 227, 235))
                        g.DrawRectangle(pen, rc.X, rc.Y, rc.Width, rc.Height)
                    End Using
                    Dim txt = ""
                    If c = 0 Then
                        txt = (r + 1).ToString()
                    ElseIf c = 1 Then
                        txt = 일들(r)
                    ElseIf c = 2 Then
                        txt = If(r = 0, "4", "5")
                    ElseIf hd.Item1 = "시수" Then
                        ' The hours columns show 3, 4 and 5 on rows one to three.
                        txt = (3 + r).ToString()
                    ElseIf hd.Item1 = "비고" Then
                        txt = If(r = 0, "3.3(화) 입학식", "")
                    Else
                        txt = 내용글(si Mod 내용글.Length) : si += 1
                    End If
                    Using f As New System.Drawing.Font("맑은 고딕", 7.5!)
                        Using wbr As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(48, 62, 78))
                            ' Columns with a weight over 74 are left-aligned and the rest are
                            ' centred. Text is inset by 3 on each side and cut with an ellipsis
                            ' when it does not fit.
                            Using sf As New System.Drawing.StringFormat() With {.Alignment = If(hd.Item2 > 74, System.Drawing.StringAlignment.Near, System.Drawing.StringAlignment.Center), .LineAlignment = System.Drawing.StringAlignment.Center, .Trimming = System.Drawing.StringTrimming.EllipsisCharacter}
                                g.DrawString(txt, f, wbr, New System.Drawing.RectangleF(rc.X + 3, rc.Y, rc.Width - 6, rc.Height), sf)
                            End Using
                        End Using
                    End Using
                    x += w
                Next
                y2 += hr
            Next
            ' 하단 안내
            Using f As New System.Drawing.Font("맑은 고딕", 8.5!)
                Using wbr As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(120, 132, 145))
                    g.DrawString("한 줄 = 한 주 · 과목마다 [내용]+[시수] 두 칸 (VB6 전과목진도표와 같은 모양)", f, wbr, card.X + 22, y2 + 6)
                End Using
            End Using
        Catch
        End Try
    End Sub

#Region "헬퍼"
    ''' <summary>한 주의 수업 시수 = 글이 있는 칸 수 (휴일·방학 칸 제외)</summary>
    Private Shared Function 주수업시수(wk As YearGridWeek) As Integer
        Dim n As Integer = 0
        Try
            ' Scans the 6×10 grid and counts cells with non-blank text whose tag is neither
            ' holiday nor vacation. For example, 25 filled cells with 3 tagged holiday count as
            ' 22. An exception stops the scan, and the count reached so far is returned.
            For d = 0 To 5
                For p = 0 To 9
                    Dim t = If(wk.Cells(d, p), "").Trim()
                    If t = "" Then Continue For
                    Dim tg = If(wk.Tags(d, p), "")
                    If tg = "holiday" OrElse tg = "vacation" Then Continue For
                    n += 1
                Next
            Next
        Catch
        End Try
        Return n
    End Function

    ''' <summary>같은 학습주제 연속 구간을 "주제(수)" 줄로, 구간들을 ¶ 로 이어 반환 (★영역 꼬리로)</summary>
    Private Shared Function 매트릭스칸글(lst As System.Collections.Generic.List(Of 진도행)) As String
        Dim 줄들 As New System.Collections.Generic.List(Of String)()
        ' The label is the first non-blank of 학습주제, 학습내용, 소주제, 단원 and 대주제. A non-blank 영역 is
        ' appended as "_★영역", and the leading underscore is trimmed when every topic field is
        ' blank.
        Dim 글 As RowFunc(Of 진도행, String) = Function(r As 진도행) As String
                     Dim t = If(r.학습주제, "").Trim()
                     If t = "" Then t = If(r.학습내용, "").Trim()
                     If t = "" Then t = If(r.소주제, "").Trim()
                     If t = "" Then t = If(r.단원, "").Trim()
                     If t = "" Then t = If(r.대주제, "").Trim()
                     Dim q = If(r.영역, "").Trim()
                     If q <> "" Then t = (t & "_★" & q).TrimStart("_"c)
                     Return t
                 End Function
        Dim i = 0
        While i < lst.Count
            Dim 주제 = 글(lst(i))
            Dim c = 1
            ' Adjacent rows with the same label are merged, and the merged count goes in the
            ' parentheses. For example, labels A,A,B,A give "A(2)¶B(1)¶A(1)". An empty label adds
            ' no line but still consumes its rows.
            While i + c < lst.Count AndAlso 글(lst(i + c)) = 주제 : c += 1 : End While
            If 주제 <> "" Then 줄들.Add(주제 & "(" & c & ")")
            i += c
        End While
        Return String.Join("¶", 줄들)
    End Function

#End Region

#End Region

End Class
End Namespace
