' Builds yearly progress-plan documents for one grade and class, each both as an HTML string and
' as an Hwpx문서 block list: per-subject sheets, an all-subject week-by-subject matrix, a 관련영역 table
' across subjects, and one table per 관련 area. Rows come from 진도줄, which turns any failure into an
' empty list, and the 관련 outputs first regroup those rows through 관련줄모으기. Per-subject layouts are
' driven by the 열 list from 열들, whose relative 몫 widths become HTML percentages or Hwpx widths
' that sum exactly to 지면.본문폭. Each builder loops over the semesters from 학기들 and returns "" or
' Nothing when no sheet was produced, so callers must check for that.
Imports DevExpress.WindowsMailClient.Win.Modules.Tallall
Imports DevExpress.WindowsMailClient.Win.Forms

Namespace Modules.Output
''' <summary>
''' 교과별 교육과정 연간지도계획(진도표) 문서 — HTML 미리보기와 Hwpx 문서.
''' 창체는 전체 장에 이어 영역(자율자치/동아리/진로)별로 장을 나눈다.
''' 전과목 진도표, 관련지도 영역 연간계획, 영역별 연간계획도 만든다.
''' </summary>
Public Class JindoDoc

    ''' <summary>
    ''' Number of subjects placed on one all-subject sheet, and the cap on subject headers in 얼개열들;
    ''' with 9 selected subjects the sheets hold 4, 4 and 1.
    ''' </summary>
    Private Const 한장과목 As Integer = 4
    ''' <summary>
    ''' A code counts as 창체 when its first character appears anywhere in this string; see 창체인가.
    ''' </summary>
    Private Shared ReadOnly 창체코드 As String = "창자동봉진안환독인학종특"
    ''' <summary>
    ''' Area names for the extra 창체 sheets, in output order; a row joins one of those sheets only
    ''' when its trimmed 영역 equals a name here exactly, so rows with any other area appear only on
    ''' the whole-subject sheet.
    ''' </summary>
    Private Shared ReadOnly 창체영역들 As String() = {"자율자치활동", "동아리활동", "진로활동"}
    ''' <summary>
    ''' Relative widths of the 11 columns in BuildDoc영역별, in header order; they sum to 444, so 학습주제
    ''' gets 110/444, about a quarter of 본문폭.
    ''' </summary>
    Private Shared ReadOnly 영역별몫 As Integer() = {20, 34, 30, 20, 34, 52, 60, 26, 110, 34, 24}


    ''' <param name="관련">“관련영역” 칸을 둔다.</param>
    ''' <param name="비고">비고 칸을 둔다(끄면 칸이 없어진다).</param>
    Private Shared Function 열들(hak As Integer, 창체 As Boolean,
                               rows As List(Of 진도행), 성취 As Boolean, 평가 As Boolean,
                               Optional 날짜형 As Boolean = False,
                               Optional 관련 As Boolean = False,
                               Optional 비고 As Boolean = True,
                               Optional 쪽수 As Boolean = True,
                               Optional 차시 As Boolean = True,
                               Optional 학습활동 As Boolean = False,
                               Optional 기간병합 As Boolean = True) As List(Of 열)
        ' Returns the column set for one per-subject sheet; list order is the left-to-right order
        ' in both the HTML and Hwpx tables, and 몫 values are only relative, scaled later against
        ' their sum. The layout branches three ways: 창체, 성취, or ordinary with an optional 대주제/소주제
        ' split. 낱장 and 표붙이기 pass 영역나눔 positionally into 날짜형, so 창체 area sheets get a 날짜 column
        ' while the whole sheet gets 기간.
        Dim list As New List(Of 열)
        ' Week number is blank for 0 or negative values; 병합 lets consecutive rows of the same week
        ' merge vertically in the Hwpx table.
        list.Add(New 열 With {.머리 = "주", .몫 = 17, .값 = Function(r) If(r.주 > 0, r.주.ToString(), ""), .병합 = True})
        ' 날짜형: 단일 실제 날짜. 기간형: 여러날 묶음 기간.
        If 날짜형 Then
            list.Add(New 열 With {.머리 = "날 짜", .몫 = 46, .값 = Function(r) If(r.날짜, "")})
        Else
            ' With 기간병합 on, equal consecutive 기간 texts merge into one Hwpx cell; the 날짜 column
            ' never merges.
            list.Add(New 열 With {.머리 = "기 간", .몫 = 46, .값 = Function(r) If(r.기간, ""), .병합 = 기간병합})
        End If
        list.Add(New 열 With {.머리 = "요일", .몫 = 18, .값 = Function(r) If(r.요일, "")})
        If 창체 Then
            ' For 창체 the 단원 field fills 학습주제 and 학습내용 fills 활동내용, and an 영역 column ends the core
            ' set.
            list.Add(New 열 With {.머리 = "학습주제", .몫 = 118, .값 = Function(r) If(r.단원, ""), .가운데 = False})
            list.Add(New 열 With {.머리 = "활동내용", .몫 = 133, .값 = Function(r) If(r.학습내용, ""), .가운데 = False})
            If 차시 Then list.Add(New 열 With {.머리 = "차시", .몫 = 26, .값 = Function(r) If(r.차시, "")})
            list.Add(New 열 With {.머리 = "영역", .몫 = 71, .값 = Function(r) If(r.영역, "")})
        Else
            If 성취 Then
                ' With 성취, the 소주제 field is shown under the "단원명" header and 대주제 is not shown;
                ' both text columns merge on equal values.
                list.Add(New 열 With {.머리 = "성취기준", .몫 = 127, .값 = Function(r) If(r.성취기준, ""), .가운데 = False, .병합 = True})
                list.Add(New 열 With {.머리 = "단원명", .몫 = 76, .값 = Function(r) If(r.소주제, ""), .가운데 = False, .병합 = True})
                If 차시 Then list.Add(New 열 With {.머리 = "차시", .몫 = 30, .값 = Function(r) If(r.차시, "")})
                list.Add(New 열 With {.머리 = "학습주제", .몫 = 90, .값 = Function(r) If(r.학습주제, ""), .가운데 = False})
                If 쪽수 Then list.Add(New 열 With {.머리 = "쪽수", .몫 = 37, .값 = Function(r) If(r.쪽수, "")})
            Else
                ' The split into 대단원/소단원 happens only when some row has a nonblank 대주제; an empty
                ' rows list, as 얼개열들 passes, always yields the single "단원명" column.
                If rows.Any(Function(r) (If(r.대주제, "")).Trim <> "") Then
                    list.Add(New 열 With {.머리 = "대단원(대주제)", .몫 = 64, .값 = Function(r) If(r.대주제, ""), .가운데 = False, .병합 = True})
                    list.Add(New 열 With {.머리 = "소단원(소주제)", .몫 = 88, .값 = Function(r) If(r.소주제, ""), .가운데 = False, .병합 = True})
                Else
                    list.Add(New 열 With {.머리 = "단원명", .몫 = 96, .값 = Function(r) If(r.소주제, ""), .가운데 = False, .병합 = True})
                End If
                If 차시 Then list.Add(New 열 With {.머리 = "차시", .몫 = 36, .값 = Function(r) If(r.차시, "")})
                list.Add(New 열 With {.머리 = "학습주제", .몫 = 156, .값 = Function(r) If(r.학습주제, ""), .가운데 = False})
                If 쪽수 Then list.Add(New 열 With {.머리 = "쪽수", .몫 = 40, .값 = Function(r) If(r.쪽수, "")})
            End If
        End If
        ' Optional trailing columns are appended in this fixed order: 평가계획, 학습활동, 관련영역, then 비고.
        If 평가 Then list.Add(New 열 With {.머리 = "평가계획", .몫 = 100, .값 = Function(r) If(r.평가계획, ""), .가운데 = False})
        If 학습활동 Then list.Add(New 열 With {.머리 = "학습활동", .몫 = 110, .값 = Function(r) If(r.학습내용, ""), .가운데 = False})
        ' The 관련영역 value joins the nonblank 관련1..3 with " · "; for "A", Nothing, "B" it yields "A
        ' · B".
        If 관련 Then list.Add(New 열 With {.머리 = "관련영역", .몫 = 90, .가운데 = False,
                                .값 = Function(r) String.Join(" · ", (New String() {r.관련1, r.관련2, r.관련3}).Where(Function(x) (If(x, "")).Trim <> ""))})
        If 비고 Then list.Add(New 열 With {.머리 = "비고", .몫 = 48, .값 = Function(r) If(r.비고, ""), .가운데 = False})
        Return list
    End Function

    ''' <summary>
    ''' Column descriptor: 머리 is the header text, 몫 a relative width, 값 pulls the cell string from a
    ''' 진도행, 가운데 false makes the cell left-aligned, and 병합 marks columns whose equal neighbouring
    ''' values merge in Hwpx and count as at most two lines when sizing rows. The HTML 낱장 ignores
    ''' 병합.
    ''' </summary>
    Private Class 열
        Public 머리 As String = ""
        Public 몫 As Double
        Public 값 As Func(Of 진도행, String)
        Public 가운데 As Boolean = True
        Public 병합 As Boolean = False
    End Class

    ''' <summary>
    ''' 창체인지 — 과목 코드 첫 글자가 창체 코드에 있는지로 판정.
    ''' </summary>
    Public Shared Function 창체인가(과목코드 As String) As Boolean
        ' Nothing or blank codes are not 창체; otherwise only the first character is tested, so any
        ' code starting with a listed character matches regardless of what follows it.
        Dim c = (If(과목코드, "")).Trim()
        If c = "" Then Return False
        Return 창체코드.Contains(c.Substring(0, 1))
    End Function

    Public Shared Function 과목이름(hak As Integer, 과목코드 As String) As String
        ' Looks the code up in TallallForm.SubjectListFor, where s(0) is the code and s(1) the
        ' display name; when nothing matches or the lookup throws, the code itself is returned,
        ' and Nothing becomes "".
        Try
            For Each s In TallallForm.SubjectListFor(hak)
                If s(0) = 과목코드 Then Return s(1)
            Next
        Catch
        End Try
        Return If(과목코드, "")
    End Function

    ''' <summary>얼개(조견표) 문서 제목 — 갈래(전과목/관련영역/영역별)에 따라 다르다.</summary>
    Public Shared Function 얼개제목(hak As Integer, 갈래 As String, 과목코드 As String) As String
        ' 갈래 values other than the three fixed ones fall through to the per-subject title built by
        ' 제목.
        Select Case 갈래
            Case "전과목" : Return "연간 교육과정 운영계획(진도표)"
            Case "관련영역" : Return "관련지도 영역 연간계획"
            Case "영역별" : Return "○○교육 — 연간계획"
            Case Else : Return 제목(hak, 과목코드)
        End Select
    End Function

    ''' <summary>얼개(조견표) 첫 줄(=열 이름) — 갈래(전과목/관련영역/영역별)에 따라 다르다.</summary>
    Public Shared Function 얼개열들(hak As Integer, 갈래 As String, 과목코드 As String,
                                  성취 As Boolean, 평가 As Boolean,
                                  Optional 관련 As Boolean = False,
                                  Optional 비고 As Boolean = True,
                                  Optional 쪽수 As Boolean = True,
                                  Optional 차시 As Boolean = True,
                                  Optional 학습활동 As Boolean = False,
                                  Optional 기간병합 As Boolean = True) As String()
        Select Case 갈래
            Case "전과목"
                ' Header strip for the all-subject matrix: four fixed columns, then for each
                ' subject its name with line feeds flattened to spaces followed by "시수", so two
                ' subjects give 8 headers.
                Dim cs As New List(Of String) From {"주", "기 간", "수업일수", "수업시간"}
                ' Headers are taken from at most the first 한장과목 subjects, each followed by a 시수
                ' column.
                For Each s In 전과목목록(hak).Take(한장과목)
                    cs.Add(정식과목이름(hak, s(0)).Replace(vbLf, " "))
                    cs.Add("시수")
                Next
                Return cs.ToArray()
            ' The Hwpx and HTML 관련영역 tables make the "관련영역 (차시)" header span two columns, while
            ' this list holds it once, so it has 11 names for 12 physical columns.
            Case "관련영역" : Return {"순", "관련영역 (차시)", "날짜", "요일", "해당교과", "대단원(대주제)", "소단원(소주제)", "차시", "학습주제", "쪽수", "비고"}
            Case "영역별" : Return {"순", "영역 차시", "날짜", "요일", "해당교과", "대단원(대주제)", "소단원(소주제)", "차시", "학습주제", "쪽수", "비고"}
            Case Else
                ' Per-subject headers come from 열들 with an empty row list, so they never include
                ' the 대단원/소단원 split and always use "기 간" rather than "날 짜".
                Dim 창 = 창체인가(과목코드)
                Dim dummy As New List(Of 진도행)
                Return 열들(hak, 창, dummy, 성취, 평가, 관련:=관련, 비고:=비고, 쪽수:=쪽수, 차시:=차시, 학습활동:=학습활동, 기간병합:=기간병합) _
                    .Select(Function(c) c.머리).ToArray()
        End Select
    End Function

    Private Shared Function 제목(hak As Integer, 과목코드 As String) As String
        Dim n = 과목이름(hak, 과목코드)
        ' A 창체 code whose looked-up name is blank or starts with "창" is titled with the fixed
        ' 창의적체험활동 name; other names are kept as found.
        If 창체인가(과목코드) AndAlso (n = "" OrElse n.StartsWith("창")) Then n = "창의적체험활동"
        Return n & " 교육과정 연간지도계획"
    End Function

    Private Shared Function 부제(hak As Integer, ban As Integer) As String
        ' Subtitle is school, grade and class label; the teacher part, with teacher type and
        ' "(인)", is appended only when gTeacher is not blank after trimming.
        Dim s = AppSettings.gSchool & " " & hak & "학년 " & AppSettings.반라벨(ban)
        Dim t = (If(AppSettings.gTeacher, "")).Trim
        If t <> "" Then s &= "  " & AppSettings.gTeacherType & " " & t & " (인)"
        Return s
    End Function

    Private Shared Function 학기들(hakki As String) As String()
        ' Exactly "1학기" or "2학기" selects one semester; anything else, including Nothing, expands
        ' to both.
        If hakki = "1학기" OrElse hakki = "2학기" Then Return New String() {hakki}
        Return New String() {"1학기", "2학기"}    '연간/사용자정의는 1학기·2학기 각각
    End Function

    Private Shared Function 줄배경(태그 As String) As String
        ' Unknown or Nothing tags return "", and callers then omit the background style entirely.
        Select Case If(태그, "")
            Case "jeondam" : Return "#EAF7EA"     '전담
            Case "bigyo" : Return "#EDF7F0"       '비교과 — 초록 톤
            Case "event" : Return "#EAF3FB"       '행사 — 하늘 톤
            Case "fixed" : Return "#F3EFFA"       '고정수업 — 보라 톤
            Case Else : Return ""                 '기본 수업(색 없음)
        End Select
    End Function

    '============================================================
    '  낱장 — 교과별 연간 진도표
    '============================================================

    Public Shared Function Build(hak As Integer, ban As Integer, hakki As String,
                                 과목코드 As String, Optional 성취 As Boolean = False,
                                 Optional 평가 As Boolean = False,
                                 Optional 관련 As Boolean = False,
                                 Optional 비고 As Boolean = True,
                                 Optional 쪽수 As Boolean = True,
                                 Optional 차시 As Boolean = True,
                                 Optional 학습활동 As Boolean = False,
                                 Optional 기간병합 As Boolean = True,
                                 Optional 전담교사 As String = "") As String

        ' HTML version of the per-subject plan. For each semester with rows it writes a
        ' whole-subject sheet and, for 창체 codes, one sheet per area present. 장 counts only
        ' whole-subject sheets, which is enough because area sheets exist only beside one.
        Dim sb As New System.Text.StringBuilder
        Dim 장 As Integer = 0
        sb.Append(EduDocStyle.문서머리(제목(hak, 과목코드)))

        For Each hk In 학기들(hakki)
            Dim rows = 진도줄(hak, ban, hk, 과목코드, 전담교사)
            ' A semester with no rows, including when row loading failed, adds no sheet.
            If rows.Count = 0 Then Continue For
            낱장(sb, hak, ban, hk, 과목코드, rows, 성취, 평가, "", 관련, 비고, 쪽수, 차시, 학습활동, 기간병합)
            장 += 1
            '창체는 전체 장에 이어 영역별로 한 장씩.
            If 창체인가(과목코드) Then
                For Each 영역임 In 창체영역들
                    ' Area sheets reuse the same row objects filtered by trimmed 영역, so a row
                    ' appears both on the whole sheet and on its area sheet.
                    Dim 줄들 = rows.Where(Function(r) (If(r.영역, "")).Trim = 영역임).ToList()
                    If 줄들.Count = 0 Then Continue For
                    낱장(sb, hak, ban, hk, 과목코드, 줄들, 성취, 평가, 영역임, 관련, 비고, 쪽수, 차시, 학습활동, 기간병합)
                Next
            End If
        Next

        ' The document end is appended before the empty check; with no sheets the partly built
        ' HTML is discarded and "" is returned.
        sb.Append(EduDocStyle.문서끝())
        If 장 = 0 Then Return ""
        Return sb.ToString()
    End Function

    Private Shared Sub 낱장(sb As System.Text.StringBuilder, hak As Integer, ban As Integer, hk As String,
                            과목코드 As String, rows As List(Of 진도행), 성취 As Boolean,
                            평가 As Boolean, 영역 As String,
                            Optional 관련 As Boolean = False, Optional 비고 As Boolean = True,
                            Optional 쪽수 As Boolean = True, Optional 차시 As Boolean = True,
                            Optional 학습활동 As Boolean = False, Optional 기간병합 As Boolean = True)
        ' A nonblank 영역 switches the title to the area title and, through 열들's 날짜형 slot, the
        ' period column to single dates.
        Dim 영역나눔 = (영역 <> "")
        Dim 열목록 = 열들(hak, 창체인가(과목코드), rows, 성취, 평가, 영역나눔, 관련, 비고, 쪽수, 차시, 학습활동, 기간병합)
        Dim 전체 = 열목록.Sum(Function(c) c.몫)
        Dim 제목줄 As String = If(영역 = "", 제목(hak, 과목코드), 영역 & " 교육과정 연간지도계획")
        sb.AppendLine("<div class=""sheet"">")
        sb.Append(EduDocStyle.제목줄(제목줄, AppSettings.gYear & "학년도 " & hk, 부제(hak, ban)))
        sb.AppendLine("<table style=""font-size:10px"">")
        sb.Append("<tr>")
        For Each c In 열목록
            ' Each header width is the column's share of 전체 as a percentage with one decimal; 몫 46
            ' out of a 400 total gives 11.5%.
            sb.Append(String.Format("<th style=""width:{0}%"">{1}</th>", Math.Round(c.몫 / 전체 * 100, 1), c.머리))
        Next
        sb.AppendLine("</tr>")
        For Each r In rows
            Dim bg = 줄배경(r.태그)
            ' Row background comes from the row's 태그 via 줄배경; untagged rows get a bare <tr>.
            sb.Append(String.Format("<tr{0}>", If(bg = "", "", String.Format(" style=""background:{0}""", bg))))
            For Each c In 열목록
                ' Cell text is HTML-escaped through 글; a left-align style is written only for
                ' columns with 가운데 off.
                sb.Append(String.Format("<td{0}>{1}</td>", If(c.가운데, "", " style=""text-align:left"""), 글(c.값(r))))
            Next
            sb.AppendLine("</tr>")
        Next
        sb.AppendLine("</table>")
        sb.AppendLine("</div>")
    End Sub

    ''' <summary>
    ''' Nothing becomes "" before escaping.
    ''' </summary>
    Private Shared Function 글(s As String) As String
        ' & must be replaced first. Otherwise the & inside the &lt; and &gt; added afterwards
        ' would be escaped a second time.
        Return (If(s, "")).Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
    End Function

    Private Shared Function 진도줄(hak As Integer, ban As Integer, hakki As String,
                                  과목코드 As String, Optional 전담교사 As String = "") As List(Of 진도행)
        ' With a 전담교사 name the rows come from that teacher's per-class data, otherwise from
        ' JindoRowProvider for the school year in AppSettings; a Nothing result or any exception
        ' yields an empty list, so callers only need to test Count.
        Try
            If 전담교사 <> "" Then
                '전담 교사 본인의 학급별
                Dim c = JeondamTallallForm.진도행만들기(전담교사, hak, ban, hakki, AppSettings.gYear, 과목코드)
                If c Is Nothing Then Return New List(Of 진도행)
                Return c
            End If
            Dim rows = JindoRowProvider.Build(hak, ban, hakki, AppSettings.gYear, 과목코드)
            If rows Is Nothing Then Return New List(Of 진도행)
            Return rows
        Catch
            Return New List(Of 진도행)
        End Try
    End Function

    Public Shared Function BuildDoc(hak As Integer, ban As Integer, hakki As String,
                                    과목코드 As String,
                                    Optional 지면 As EduDocStyle.지면규격 = Nothing,
                                    Optional 성취 As Boolean = False,
                                    Optional 평가 As Boolean = False,
                                    Optional 관련 As Boolean = False,
                                    Optional 비고 As Boolean = True,
                                    Optional 쪽수 As Boolean = True,
                                    Optional 차시 As Boolean = True,
                                    Optional 학습활동 As Boolean = False,
                                    Optional 기간병합 As Boolean = True,
                                    Optional 전담교사 As String = "") As Hwpx문서

        ' Hwpx version of Build with the same sheet order; without a 지면 the compact layout is
        ' used. Only the first table skips the page break, and every later whole-subject table
        ' starts a new page. Returns Nothing when no semester had rows.
        If 지면 Is Nothing Then 지면 = EduDocStyle.지면규격.콤팩트()
        Dim doc As New Hwpx문서 With {.용지가로 = False}
        지면.여백적용(doc)
        Dim 첫장 = True
        Dim 장 As Integer = 0

        For Each hk In 학기들(hakki)
            Dim rows = 진도줄(hak, ban, hk, 과목코드, 전담교사)
            If rows.Count = 0 Then Continue For
            표붙이기(doc, 지면, hak, ban, hk, 과목코드, rows, 성취, 평가, 장나눔:=(Not 첫장), 관련:=관련, 비고:=비고, 쪽수:=쪽수, 차시:=차시, 학습활동:=학습활동, 기간병합:=기간병합)
            첫장 = False
            장 += 1
            ' 창체 area tables always break the page, and their rows are a filtered copy of the
            ' whole-subject table just added.
            If 창체인가(과목코드) Then
                For Each 영역임 In 창체영역들
                    Dim 줄들 = rows.Where(Function(r) (If(r.영역, "")).Trim = 영역임).ToList()
                    If 줄들.Count = 0 Then Continue For
                    표붙이기(doc, 지면, hak, ban, hk, 과목코드, 줄들, 성취, 평가, 장나눔:=True, 영역:=영역임, 관련:=관련, 비고:=비고, 쪽수:=쪽수, 차시:=차시, 학습활동:=학습활동, 기간병합:=기간병합)
                Next
            End If
        Next
        If 장 = 0 Then Return Nothing
        Return doc
    End Function

    Private Shared Sub 표붙이기(문서 As Hwpx문서, 지면 As EduDocStyle.지면규격,
                                hak As Integer, ban As Integer, hk As String,
                                과목코드 As String, rows As List(Of 진도행),
                                성취 As Boolean, 평가 As Boolean, 장나눔 As Boolean,
                                Optional 영역 As String = "",
                                Optional 관련 As Boolean = False, Optional 비고 As Boolean = True,
                                Optional 쪽수 As Boolean = True, Optional 차시 As Boolean = True,
                                Optional 학습활동 As Boolean = False, Optional 기간병합 As Boolean = True)
        ' Appends one titled table to 문서, splitting its rows over several pages when the estimated
        ' height is too great; the heading paragraph carries the page break requested by 장나눔.
        Dim 창 = 창체인가(과목코드)
        Dim 영역나눔 = (영역 <> "")     '창체는 영역마다 새 장
        Dim 열목록 = 열들(hak, 창, rows, 성취, 평가, 영역나눔, 관련, 비고, 쪽수, 차시, 학습활동, 기간병합)
        Dim 전체 = 열목록.Sum(Function(c) c.몫)
        문서.블록들.Add(New Hwpx문단 With {
            .Text = If(영역 = "", 제목(hak, 과목코드), 영역 & " 교육과정 연간지도계획"),
            .SizePt = 지면.제목pt, .Bold = True, .Underline = True,
            .Color = "#1F3864", .Align = "CENTER", .PageBreak = 장나눔})
        문서.블록들.Add(New Hwpx문단 With {.Text = "", .SizePt = 5})
        문서.블록들.Add(New Hwpx문단 With {
            .Text = AppSettings.gYear & "학년도 " & hk & " · " & 부제(hak, ban),
            .SizePt = 지면.부제pt, .Align = "RIGHT", .Color = "#5C6B7C"})

        ' Every column but the last gets CInt(본문폭 × 몫 / 전체) and the last takes the remainder, so
        ' widths always sum to 본문폭; with 본문폭 10000 and 몫 17, 46, 18 (sum 81) the widths are 2099,
        ' 5679 and 2222.
        Dim 열폭(열목록.Count - 1) As Integer
        Dim 합 = 0
        For i = 0 To 열목록.Count - 2
            열폭(i) = CInt(지면.본문폭 * 열목록(i).몫 / 전체)
            합 += 열폭(i)
        Next
        열폭(열목록.Count - 1) = 지면.본문폭 - 합

        '줄높이: 칸마다 글자 줄 수를 잡고, 누적 높이가 한계를 넘으면 다음 장으로 자른다.
        Dim 각줄높이(rows.Count - 1) As Integer
        ' A row's height follows its tallest cell: each cell's line count comes from
        ' HaksaDocCommon.칸줄수 for that column width and body size, and the row gets 줄수 × 1250 +
        ' 300, e.g. 4050 for three lines.
        For i = 0 To rows.Count - 1
            Dim 줄수 = 1
            For c = 0 To 열목록.Count - 1
                Dim 칸줄 = HaksaDocCommon.칸줄수(칸줄들(열목록(c).값(rows(i))), 열폭(c), 지면.본문pt)
                If 열목록(c).병합 Then 칸줄 = Math.Min(칸줄, 2)     '병합 칸은 최대 2줄로 센다.
                줄수 = Math.Max(줄수, 칸줄)
            Next
            각줄높이(i) = 줄수 * 1250 + 300
        Next
        ' Greedy pagination: the first chunk may hold up to 58000, leaving room for the title
        ' lines, and later chunks up to 62000. A row that would pass the limit starts a new chunk
        ' unless the current one is empty, so a single oversize row still gets a chunk. With every
        ' row at 4050, the first chunk takes 14 rows (56700) and the 15th starts the next.
        Dim 본문시작 = 58000
        Dim 몸통 As New List(Of List(Of Integer))
        Dim cur As New List(Of Integer)
        Dim 본문 = 0
        For i = 0 To rows.Count - 1
            Dim 한계 = If(몸통.Count = 0, 본문시작, 62000)
            If cur.Count > 0 AndAlso 본문 + 각줄높이(i) > 한계 Then
                몸통.Add(cur) : cur = New List(Of Integer) : 본문 = 0
            End If
            cur.Add(i) : 본문 += 각줄높이(i)
        Next
        ' The last open chunk is kept; with no rows 몸통 stays empty and no table is added.
        If cur.Count > 0 Then 몸통.Add(cur)

        For 조각 = 0 To 몸통.Count - 1
            Dim idx = 몸통(조각)
            ' Chunks after the first start on a new page via a tiny page-breaking paragraph and
            ' repeat the header row.
            If 조각 > 0 Then 문서.블록들.Add(New Hwpx문단 With {.Text = "", .SizePt = 1, .PageBreak = True})
            Dim tbl As New Hwpx표 With {.열폭 = 열폭, .바깥테두리색 = 지면.바깥테두리}
            Dim hr As New Hwpx표줄 With {.머리행 = True, .높이 = 1100}
            For Each c In 열목록
                Dim h As New Hwpx표칸 With {.배경 = "#D9E2F3", .테두리색 = "#9FB0C6"}
                h.줄들.Add(New Hwpx칸줄 With {.Text = c.머리, .SizePt = 지면.머리pt, .Bold = True, .Color = "#1F3864"})
                hr.칸들.Add(h)
            Next
            tbl.줄들.Add(hr)

            ' 병합 열: 같은 값이 이어지는 칸을 세로로 합친다(RowSpan).
            Dim n = idx.Count
            ' 앵커(c, m) holds the RowSpan for column c at chunk row m: 1 for ordinary cells, the
            ' run length at the start of a run of equal trimmed values, and 0 for covered cells
            ' that must not be emitted.
            Dim 앵커 As Integer(,) = New Integer(열목록.Count - 1, n - 1) {}
            For c = 0 To 열목록.Count - 1
                If Not 열목록(c).병합 Then
                    For m = 0 To n - 1 : 앵커(c, m) = 1 : Next
                Else
                    Dim i2 = 0
                    While i2 < n
                        ' Blank values never start a run, so empty cells stay separate; values
                        ' "x", "x", "", "" give 2, 0, 1, 1. Runs are computed per chunk, so a run
                        ' cut by a page break restarts on the next page.
                        Dim v = (If(열목록(c).값(rows(idx(i2))), "")).Trim()
                        Dim run = 1
                        If v <> "" Then
                            While i2 + run < n AndAlso (If(열목록(c).값(rows(idx(i2 + run))), "")).Trim() = v
                                run += 1
                            End While
                        End If
                        앵커(c, i2) = run
                        For k = 1 To run - 1 : 앵커(c, i2 + k) = 0 : Next
                        i2 += run
                    End While
                End If
            Next
            For m = 0 To n - 1
                Dim r = rows(idx(m))
                Dim dr As New Hwpx표줄 With {.높이 = 1050}
                Dim bg = 줄배경(r.태그)
                For c = 0 To 열목록.Count - 1
                    ' Covered positions are skipped so the anchor cell's RowSpan fills them.
                    If 앵커(c, m) = 0 Then Continue For
                    Dim col = 열목록(c)
                    ' Alignment comes from 가운데, and the row's tag colour shades each emitted cell.
                    Dim save = New Hwpx표칸 With {.테두리색 = "#9FB0C6", .가로정렬 = If(col.가운데, "CENTER", "LEFT"), .RowSpan = 앵커(c, m)}
                    If bg <> "" Then save.배경 = bg
                    For Each 줄 In 칸줄들(col.값(r))
                        save.줄들.Add(New Hwpx칸줄 With {.Text = 줄, .SizePt = 지면.본문pt})
                    Next
                    ' A cell with no nonblank lines still gets one empty line, so every emitted
                    ' cell has content.
                    If save.줄들.Count = 0 Then save.줄들.Add(New Hwpx칸줄 With {.Text = "", .SizePt = 지면.본문pt})
                    dr.칸들.Add(save)
                Next
                tbl.줄들.Add(dr)
            Next
            문서.블록들.Add(tbl)
        Next
    End Sub

    ''' <summary>
    ''' Normalises CRLF and lone CR to LF, then splits, trims and drops blank lines; " a\r\n\r\nb "
    ''' gives "a" and "b". Used both to size rows and to fill cells, so the counted lines match what
    ''' is drawn.
    ''' </summary>
    Private Shared Function 칸줄들(s As String) As List(Of String)
        Dim list As New List(Of String)
        For Each 줄 In (If(s, "")).Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Split(New Char() {ControlChars.Lf})
            Dim t = 줄.Trim()
            If t <> "" Then list.Add(t)
        Next
        Return list
    End Function

    '============================================================
    '  전과목 진도표 — 한 장에 과목 4개씩
    '============================================================

    Private Shared Function 정식과목이름(hak As Integer, code As String) As String
        ' Display names for the all-subject headers. The 국 name for grades 1 and 2 contains a line
        ' feed, which the HTML turns into <br>, 얼개열들 into a space and 머리칸 into separate lines.
        ' Codes not listed fall back to 과목이름.
        Select Case code
            Case "국" : Return If(hak <= 2, "국어" & vbLf & "(듣,말,쓰,읽)", "국 어")
            Case "수" : Return "수 학"
            Case "바" : Return "바른생활"
            Case "슬" : Return "슬기로운 생활"
            Case "즐" : Return "즐거운생활"
            Case "통" : Return "통 합(바슬즐기타)"
            Case "창", "종" : Return "창의적체험활동"
            Case "학" : Return "학교자율"
            Case "사" : Return "사 회"
            Case "도" : Return "도 덕"
            Case "과" : Return "과 학"
            Case "실" : Return "실 과"
            Case "체" : Return "체 육"
            Case "음" : Return "음 악"
            Case "미" : Return "미 술"
            Case "영" : Return "영 어"
            Case Else : Return 과목이름(hak, code)
        End Select
    End Function

    ''' <summary>한 주의 진도 행을 소주제(없으면 단원·학습주제)별로 모아 "이름(시간수)" 줄들로 만든다.
    ''' 창체는 뒤에 영역을, 통합은 앞에 교과·뒤에 쪽수를 붙인다.
    ''' </summary>
    Private Shared Function 매트릭스칸(rows As List(Of 진도행), code As String) As List(Of String)
        ' Rows are keyed by the first nonblank of 소주제, 단원, 학습주제; rows with all three blank are
        ' dropped from the lines, though the callers' 시간수 still counts them. For 창체, "_★" plus the
        ' area is appended; for 통, the 교과 goes in front in parentheses and the 쪽수 after in angle
        ' brackets.
        Dim keys As New List(Of String)
        Dim 횟수 As New Dictionary(Of String, Integer)
        For Each r In rows
            Dim k = (If(r.소주제, "")).Trim
            If k = "" Then k = (If(r.단원, "")).Trim
            If k = "" Then k = (If(r.학습주제, "")).Trim
            If k = "" Then Continue For
            If 창체인가(code) Then
                Dim 영역 = (If(r.영역, "")).Trim
                If 영역 <> "" Then k &= "_★" & 영역
            ElseIf code = "통" Then       '통합: 앞에 교과, 뒤에 쪽수.
                Dim 교과 = (If(r.교과, "")).Trim
                If 교과 <> "" Then k = "(" & 교과 & ") " & k
                Dim 쪽수 = (If(r.쪽수, "")).Trim
                If 쪽수 <> "" Then k &= "<" & 쪽수 & ">"
            End If
            ' Keys keep first-seen order and each occurrence adds one, so rows "A", "A", "B"
            ' become "A(2)" and "B(1)".
            If Not 횟수.ContainsKey(k) Then 횟수(k) = 0 : keys.Add(k)
            횟수(k) += 1
        Next
        Dim out As New List(Of String)
        For Each k In keys : out.Add(k & "(" & 횟수(k) & ")") : Next
        Return out
    End Function

    ''' <summary>
    ''' Subject list from TallallForm.SubjectListFor without the "종" code; if the lookup throws,
    ''' whatever was gathered so far is returned, possibly an empty list.
    ''' </summary>
    Private Shared Function 전과목목록(hak As Integer) As List(Of String())
        Dim list As New List(Of String())
        Try
            For Each s In TallallForm.SubjectListFor(hak)
                If s(0) = "종" Then Continue For
                list.Add(s)
            Next
        Catch
        End Try
        Return list
    End Function

    ''' <summary>한 주의 실제 수업시간 수 — 수업(방학/공휴일/행사 아닌) 칸 중 내용이 있는 칸만 센다.
    ''' 학교마다 바뀌는 주간시간표를 따르므로 손으로 적지 않고 데이터에서 세어 낸다.</summary>
    Private Shared Function 주시수(w As YearTime.YearGridWeek) As Integer
        ' Counts nonblank cells over the 5 × 10 range of Cells, skipping positions tagged holiday,
        ' vacation or eventday; a week with 22 filled cells of which 4 are tagged holiday yields
        ' 18.
        Dim n = 0
        For rr = 0 To 4
            For cc = 0 To 9
                Dim tt = (If(w.Tags(rr, cc), ""))
                If tt = "holiday" OrElse tt = "vacation" OrElse tt = "eventday" Then Continue For
                If (If(w.Cells(rr, cc), "")).Trim <> "" Then n += 1
            Next
        Next
        Return n
    End Function

    Public Shared Function BuildDoc전과목(hak As Integer, ban As Integer, hakki As String,
                                        Optional 지면 As EduDocStyle.지면규격 = Nothing, Optional 고른과목 As List(Of String) = Nothing) As Hwpx문서

        ' Hwpx all-subject matrix. The optional 고른과목 filter keeps subjects whose code it contains,
        ' in 전과목목록 order; if nothing remains, Nothing is returned before any semester is read.
        If 지면 Is Nothing Then 지면 = EduDocStyle.지면규격.콤팩트()
        Dim doc As New Hwpx문서 With {.용지가로 = False}
        지면.여백적용(doc)
        Dim 첫장 = True
        Dim 장 As Integer = 0

        '과목 선택(고른 과목만).
        Dim 과목들 = 전과목목록(hak)
        If 고른과목 IsNot Nothing AndAlso 고른과목.Count > 0 Then 과목들 = 과목들.Where(Function(s) 고른과목.Contains(s(0))).ToList()
        If 과목들.Count = 0 Then Return Nothing

        For Each hk In 학기들(hakki)
            ' Week rows come from the year grid for the semester; a semester without weeks adds no
            ' sheet.
            Dim weeks = YearTime.YearGridDbReader.ReadWeeks(hak, ban, hk, AppSettings.gYear, "")
            If weeks Is Nothing OrElse weeks.Count = 0 Then Continue For

            ' 과목별 주차 → 진도 행
            Dim 주차자료 As New Dictionary(Of String, Dictionary(Of Integer, List(Of 진도행)))
            ' Each subject's rows are bucketed by week number; rows whose 주 matches no week in
            ' weeks are never shown or counted.
            For Each s In 과목들
                Dim 주차 As New Dictionary(Of Integer, List(Of 진도행))
                For Each r In 진도줄(hak, ban, hk, s(0))
                    If Not 주차.ContainsKey(r.주) Then 주차(r.주) = New List(Of 진도행)
                    주차(r.주).Add(r)
                Next
                주차자료(s(0)) = 주차
            Next

            ' 한 장에 4과목씩.
            For i = 0 To 과목들.Count - 1 Step 한장과목
                ' Subjects are cut into groups of 한장과목, each group becoming one table with the
                ' page break on all but the first.
                Dim 이장과목 = 과목들.Skip(i).Take(한장과목).ToList()
                전과목표붙이기(doc, 지면, hak, ban, hk, weeks, 이장과목, 주차자료, 장나눔:=(Not 첫장))
                첫장 = False
                장 += 1
            Next
        Next

        If 장 = 0 Then Return Nothing
        Return doc
    End Function

    ''' <summary>
    ''' Builds one all-subject table: a header row, one row per week, then a 계 row. Each subject
    ''' takes two columns, a text column of 매트릭스칸 lines and a 시수 column with that week's count over
    ''' a running total.
    ''' </summary>
    Private Shared Sub 전과목표붙이기(문서 As Hwpx문서, 지면 As EduDocStyle.지면규격,
                                      hak As Integer, ban As Integer, hk As String,
                                      weeks As List(Of YearTime.YearGridWeek),
                                      이장과목 As List(Of String()),
                                      주차자료 As Dictionary(Of String, Dictionary(Of Integer, List(Of 진도행))),
                                      장나눔 As Boolean)

        문서.블록들.Add(New Hwpx문단 With {
            .Text = "연간 교육과정 운영계획(진도표)", .SizePt = 지면.제목pt, .Bold = True, .Underline = True,
            .Color = "#1F3864", .Align = "CENTER", .PageBreak = 장나눔})
        문서.블록들.Add(New Hwpx문단 With {.Text = "", .SizePt = 4})
        문서.블록들.Add(New Hwpx문단 With {
            .Text = AppSettings.gYear & "학년도 " & hk, .SizePt = 지면.부제pt, .Align = "LEFT", .Color = "#5C6B7C"})
        문서.블록들.Add(New Hwpx문단 With {
            .Text = AppSettings.gSchool & " " & hak & "학년 " & AppSettings.반라벨(ban),
            .SizePt = 지면.부제pt, .Align = "RIGHT", .Color = "#5C6B7C"})

        ' 열폭 — 앞 4칸은 고정, 나머지를 과목(과목칸+시수칸)에 고루.
        Const 주폭 As Integer = 1100, 기간폭 As Integer = 3900, 수업일폭 As Integer = 1150, 수업시간폭 As Integer = 1150, 시수폭 As Integer = 1250
        ' Fixed front columns total 7300; subject columns share the rest equally by integer
        ' division after reserving 1250 per 시수 column, and the last 시수 column absorbs the
        ' remainder so widths sum to 본문폭. For 본문폭 48001 and 4 subjects, 과목폭 is 8925 and the last
        ' column 1251.
        Dim 앞고정 = 주폭 + 기간폭 + 수업일폭 + 수업시간폭
        Dim 과목폭 = (지면.본문폭 - 앞고정 - 시수폭 * 이장과목.Count) \ 이장과목.Count
        ' Array length is 4 + 2 × subject count, written as the upper bound 3 + 2n.
        Dim 열폭(3 + 이장과목.Count * 2) As Integer
        열폭(0) = 주폭 : 열폭(1) = 기간폭 : 열폭(2) = 수업일폭 : 열폭(3) = 수업시간폭
        For i = 0 To 이장과목.Count - 1
            열폭(4 + i * 2) = 과목폭 : 열폭(5 + i * 2) = 시수폭
        Next
        열폭(열폭.Length - 1) = 지면.본문폭 - 앞고정 - (과목폭 + 시수폭) * (이장과목.Count - 1) - 과목폭

        Dim tbl As New Hwpx표 With {.열폭 = 열폭, .바깥테두리색 = 지면.바깥테두리}

        ' 머리 줄: 고정 4칸 + 과목명(과목칸·시수칸 두 칸 묶음)
        Dim hr1 As New Hwpx표줄 With {.머리행 = True, .높이 = 1900}
        ' Subject headers span two columns with thick left and right edges; data cells repeat this
        ' with "L" on the text cell and "R" on the 시수 cell.
        hr1.칸들.Add(머리칸("주", 지면, 1, 6.5F))
        hr1.칸들.Add(머리칸("기 간", 지면, 1, 6.5F))
        hr1.칸들.Add(머리칸("수업" & vbLf & "일수", 지면, 1, 6.0F))
        hr1.칸들.Add(머리칸("수업" & vbLf & "시간", 지면, 1, 6.0F))
        For Each s In 이장과목
            Dim h = 머리칸(정식과목이름(hak, s(0)), 지면, 2, 6.5F)
            h.굵은변 = "LR"
            hr1.칸들.Add(h)
        Next
        tbl.줄들.Add(hr1)

        ' Running total per subject code, reset for every table.
        Dim 누적 As New Dictionary(Of String, Integer)
        For Each s In 이장과목 : 누적(s(0)) = 0 : Next

        '본문(주행) 높이 예산을 주 수로 나눠 한 장에 들게 한다.
        Dim 본문예산 = HaksaDocCommon.몸통예산(지면, 1900, 1400, 900, 4050)
        ' Row height splits the body budget evenly by week count, bounded to 1400..3200; a 60000
        ' budget over 20 weeks gives 3000, over 50 weeks 1200 raised to 1400. Max(1, …) keeps an
        ' empty week list from dividing by zero.
        Dim 주행높이 = HaksaDocCommon.Clamp(본문예산 \ Math.Max(1, weeks.Count), 1400, 3200)

        For Each w In weeks
            Dim dr As New Hwpx표줄 With {.높이 = 주행높이}
            '앞 4칸(주/기간/수업일수/수업시간)
            dr.칸들.Add(값칸(If(w.WeekNo > 0, w.WeekNo.ToString(), ""), 지면, "#1F3864", "#EEF2F9", True))
            dr.칸들.Add(값칸(w.Period, 지면, "#000000", "", False))
            ' Negative day counts show blank; zero shows "0".
            dr.칸들.Add(값칸(If(w.Days >= 0, w.Days.ToString(), ""), 지면, "#000000", "", False))
            dr.칸들.Add(값칸(주시수(w).ToString(), 지면, "#000000", "", False))  '수업시간 = 그 주 실제 수업 칸 수(학교마다 다른 시간표)
            For Each s In 이장과목
                Dim rows As List(Of 진도행) = Nothing
                주차자료(s(0)).TryGetValue(w.WeekNo, rows)
                ' A subject with no rows that week gets an empty text cell and adds 0 to its
                ' total.
                Dim 줄목록 = If(rows Is Nothing, New List(Of String), 매트릭스칸(rows, s(0)))
                Dim 시간수 = If(rows Is Nothing, 0, rows.Count)
                누적(s(0)) += 시간수
                '과목 칸 — 소주제 줄들
                Dim sc As New Hwpx표칸 With {.테두리색 = "#9FB0C6", .가로정렬 = "CENTER", .굵은변 = "L"}
                For Each ln In 줄목록
                    sc.줄들.Add(New Hwpx칸줄 With {.Text = ln, .SizePt = 지면.본문pt - 1.5F})
                Next
                If sc.줄들.Count = 0 Then sc.줄들.Add(New Hwpx칸줄 With {.Text = "", .SizePt = 지면.본문pt - 1.5F})
                dr.칸들.Add(sc)
                '시수 칸(과목 오른쪽) — 그 주 이 과목 시간수와 누적
                Dim nc As New Hwpx표칸 With {.테두리색 = "#9FB0C6", .가로정렬 = "CENTER", .굵은변 = "R"}
                ' The 시수 cell shows the week count over the red running total only for weeks with
                ' lessons; after weeks of 3, 0 and 4 it reads 3/3, blank, then 4/7.
                If 시간수 > 0 Then
                    nc.줄들.Add(New Hwpx칸줄 With {.Text = CStr(시간수), .SizePt = 지면.본문pt - 1})
                    nc.줄들.Add(New Hwpx칸줄 With {.Text = CStr(누적(s(0))), .SizePt = 지면.본문pt - 1, .Color = "#C0392B"})
                Else
                    nc.줄들.Add(New Hwpx칸줄 With {.Text = "", .SizePt = 지면.본문pt - 1})
                End If
                dr.칸들.Add(nc)
            Next
            tbl.줄들.Add(dr)
        Next

        ' 계(누적) 줄
        Dim tr As New Hwpx표줄 With {.높이 = 1400}
        ' Sum row: a 계 cell spanning the four front columns, then per subject a blank shaded cell
        ' and the subject's total.
        Dim t3 = 값칸("계", 지면, "#1F3864", "#D9E2F3", True) : t3.ColSpan = 4 : t3.굵은변 = "T"
        tr.칸들.Add(t3)
        For Each s In 이장과목
            Dim bl As New Hwpx표칸 With {.테두리색 = "#9FB0C6", .배경 = "#D9E2F3", .굵은변 = "LT"}     '계 행 과목칸은 비우고 값은 옆 시수칸에 둔다.
            bl.줄들.Add(New Hwpx칸줄 With {.Text = "", .SizePt = 지면.본문pt - 1.5F})
            tr.칸들.Add(bl)
            Dim nt = 값칸(CStr(누적(s(0))), 지면, "#1F3864", "#D9E2F3", True)     '계(시간) = 그 과목 시수 합
            nt.굵은변 = "RT" : tr.칸들.Add(nt)
        Next
        tbl.줄들.Add(tr)
        문서.블록들.Add(tbl)
    End Sub

    '============================================================
    '  관련지도 영역 연간계획 — 관련영역 기준, 전과목 모아서
    '============================================================

    Private Class 관련줄
        ''' <summary>
        ''' One entry per pairing of a row with one of its 관련 areas: a 진도행 naming two areas yields
        ''' two entries sharing the same row object. 차례 and 모두 are filled after grouping.
        ''' </summary>
        Public 영역 As String = ""      '이 줄이 속한 영역
        Public 차례 As Integer          '그 영역의 몇 번째 차시
        Public 모두 As Integer          '그 영역 전체 차시 수
        Public 과목 As String = ""
        Public 행 As 진도행
    End Class

    ''' <summary>
    ''' Gathers rows of every subject except 통 for a semester and expands them by their nonblank
    ''' 관련1..3 values. Entries are grouped by area in first-appearance order, sorted by 날짜값 then 교시
    ''' within each area, and numbered, so an area seen on three dates yields 1/3, 2/3, 3/3. Each
    ''' area's entries end up contiguous, which the run detection in the 관련영역 builders relies on.
    ''' </summary>
    Private Shared Function 관련줄모으기(hak As Integer, ban As Integer, hk As String) As List(Of 관련줄)
        Dim 모인 As New List(Of 관련줄)
        For Each s In 전과목목록(hak)
            If s(0) = "통" Then Continue For
            For Each r In 진도줄(hak, ban, hk, s(0))
                ' 학습주제·대주제가 비면 학습내용·단원으로 채운다
                If r.학습주제 = "" AndAlso (If(r.학습내용, "")) <> "" Then r.학습주제 = r.학습내용
                If r.대주제 = "" AndAlso (If(r.단원, "")) <> "" Then r.대주제 = r.단원
                Dim 영역들 = {r.관련1, r.관련2, r.관련3}
                For Each v In 영역들
                    Dim 이름 = (If(v, "")).Trim
                    If 이름 = "" Then Continue For
                    Dim 과목 = s(1)
                    ' Subject names starting with "창체" collapse to "창체" in the 해당교과 column.
                    If 과목.StartsWith("창체") Then 과목 = "창체"
                    모인.Add(New 관련줄 With {.영역 = 이름, .과목 = 과목, .행 = r})
                Next
            Next
        Next
        ' 영역끼리 묶어 차례·총수
        Dim 묶음 = 모인.GroupBy(Function(x) x.영역).ToList()
        Dim 결과 As New List(Of 관련줄)
        For Each g In 묶음
            Dim 줄들 = g.OrderBy(Function(x) x.행.날짜값).ThenBy(Function(x) x.행.교시).ToList()
            For i = 0 To 줄들.Count - 1
                줄들(i).차례 = i + 1 : 줄들(i).모두 = 줄들.Count
            Next
            결과.AddRange(줄들)
        Next
        Return 결과
    End Function

    Private Shared Function 날짜글(r As 진도행) As String
        Try
            ' Dates after 1900 print as month and two-digit day, e.g. March 5 gives "3.05";
            ' otherwise the stored 날짜 text is used, or "".
            If r.날짜값.Year > 1900 Then Return r.날짜값.ToString("M.dd")
        Catch
        End Try
        Return If(r.날짜, "")
    End Function

    Public Shared Function BuildDoc관련영역(hak As Integer, ban As Integer, hakki As String,
                                        Optional 지면 As EduDocStyle.지면규격 = Nothing) As Hwpx문서
        ' Hwpx 관련영역 plan: per semester one titled table listing every area entry with sequence
        ' number, grouped area cell, area-lesson counter and lesson details, then a total row. The
        ' semester appears in the subtitle only when hakki is "연간"; other values that 학기들 expands
        ' also produce both semesters but without naming them.
        If 지면 Is Nothing Then 지면 = EduDocStyle.지면규격.콤팩트()
        Dim doc As New Hwpx문서 With {.용지가로 = False}
        지면.여백적용(doc)
        Dim 첫장 = True, 장 As Integer = 0

        For Each hk In 학기들(hakki)
            Dim rows = 관련줄모으기(hak, ban, hk)
            If rows.Count = 0 Then Continue For

            doc.블록들.Add(New Hwpx문단 With {.Text = "관련지도 영역 연간계획", .SizePt = 지면.제목pt, .Bold = True, .Underline = True,
                        .Color = "#1F3864", .Align = "CENTER", .PageBreak = Not 첫장})
            doc.블록들.Add(New Hwpx문단 With {.Text = "", .SizePt = 4})
            doc.블록들.Add(New Hwpx문단 With {.Text = AppSettings.gYear & "학년도" & If(hakki = "연간", " " & hk, ""),
                        .SizePt = 지면.부제pt, .Align = "LEFT", .Color = "#5C6B7C"})
            doc.블록들.Add(New Hwpx문단 With {.Text = AppSettings.gSchool & " " & hak & "학년 " & AppSettings.반라벨(ban),
                        .SizePt = 지면.부제pt, .Align = "RIGHT", .Color = "#5C6B7C"})
            첫장 = False : 장 += 1

            ' Twelve relative widths summing to 524: the second and third belong to the two-column
            ' 관련영역 header, the rest to one header each.
            Dim 열몫 = {20, 60, 68, 30, 20, 34, 52, 60, 26, 96, 34, 24}
            Dim 전체몫 = 열몫.Sum()
            Dim 열폭(열몫.Length - 1) As Integer
            Dim 합 = 0
            For i = 0 To 열몫.Length - 2
                열폭(i) = CInt(지면.본문폭 * 열몫(i) / 전체몫)
                합 += 열폭(i)
            Next
            열폭(열몫.Length - 1) = 지면.본문폭 - 합

            Dim tbl As New Hwpx표 With {.열폭 = 열폭, .바깥테두리색 = 지면.바깥테두리}
            Dim hr As New Hwpx표줄 With {.머리행 = True, .높이 = 1500}
            hr.칸들.Add(머리칸("순", 지면, 1, 6.5F))
            ' This header spans the merged area column and the per-row "(차례/모두)" column.
            Dim 영역열 = 머리칸("관련영역 (차시)", 지면, 2, 6.5F)
            영역열.굵은변 = "LR"
            hr.칸들.Add(영역열)
            hr.칸들.Add(머리칸("날짜", 지면, 1, 6.0F))
            hr.칸들.Add(머리칸("요일", 지면, 1, 6.0F))
            hr.칸들.Add(머리칸("해당" & vbLf & "교과", 지면, 1, 5.5F))
            hr.칸들.Add(머리칸("대단원" & vbLf & "(대주제)", 지면, 1, 5.5F))
            hr.칸들.Add(머리칸("소단원(소주제)", 지면, 1, 6.0F))
            hr.칸들.Add(머리칸("차시", 지면, 1, 6.0F))
            hr.칸들.Add(머리칸("학습주제", 지면, 1, 6.5F))
            hr.칸들.Add(머리칸("쪽수", 지면, 1, 6.0F))
            hr.칸들.Add(머리칸("비고", 지면, 1, 6.0F))
            tbl.줄들.Add(hr)

            '같은 영역이 이어지는 행 묶음: 시작 행마다 영역 칸을 그 차시 수만큼 묶는다
            Dim 영역묶음 As New Dictionary(Of Integer, Integer)     '시작행번호 → 묶음 크기
            ' 영역묶음 maps each run's first row index to its length; since 관련줄모으기 keeps areas
            ' contiguous there is one run per area, e.g. areas X, X, Y give {0: 2, 2: 1}.
            Dim i2 = 0
            While i2 < rows.Count
                Dim run = 1
                While i2 + run < rows.Count AndAlso rows(i2 + run).영역 = rows(i2).영역
                    run += 1
                End While
                영역묶음(i2) = run
                i2 += run
            End While

            '본문 높이 예산을 행 수에 고르게 나눈다.
            Dim 예산 = HaksaDocCommon.몸통예산(지면, 1500, 1400, 900, 4050)
            ' Row height divides the body budget by the entry count, bounded to 1100..2600.
            Dim 행높이 = HaksaDocCommon.Clamp(예산 \ Math.Max(1, rows.Count), 1100, 2600)

            For i = 0 To rows.Count - 1
                Dim k = rows(i)
                Dim r = k.행
                Dim dr As New Hwpx표줄 With {.높이 = 행높이}
                dr.칸들.Add(값칸(CStr(i + 1), 지면, "#000000", "", False))
                ' Only a run's first row emits the merged area cell with RowSpan equal to the run
                ' length; later rows of the run omit it, keeping 12 physical columns per row.
                If 영역묶음.ContainsKey(i) Then
                    Dim 묶 = 값칸(k.영역, 지면, "#1F3864", "#EEF2F9", True) : 묶.RowSpan = 영역묶음(i) : 묶.굵은변 = "LT" : dr.칸들.Add(묶)
                End If
                ' Every row shows the area with its position in that area, e.g. "X(2/3)".
                Dim 영역차시칸 = 값칸(k.영역 & "(" & k.차례 & "/" & k.모두 & ")", 지면, "#000000", "", False) : 영역차시칸.굵은변 = "R" : dr.칸들.Add(영역차시칸)
                dr.칸들.Add(값칸(날짜글(r), 지면, "#000000", "", False))
                dr.칸들.Add(값칸(r.요일, 지면, "#000000", "", False))
                dr.칸들.Add(값칸(k.과목, 지면, "#000000", "", False))
                dr.칸들.Add(값칸(r.대주제, 지면, "#000000", "", False))
                dr.칸들.Add(값칸(r.소주제, 지면, "#000000", "", False))
                dr.칸들.Add(값칸(r.차시, 지면, "#000000", "", False))
                Dim lc = 값칸(r.학습주제, 지면, "#000000", "", False) : lc.가로정렬 = "LEFT" : dr.칸들.Add(lc)
                dr.칸들.Add(값칸(r.쪽수, 지면, "#000000", "", False))
                dr.칸들.Add(값칸(r.비고, 지면, "#000000", "", False))
                '새 영역 묶음이 시작되는 행은 모든 칸 위에 굵은 선을 둔다.
                If 영역묶음.ContainsKey(i) AndAlso i > 0 Then
                    ' Rows that begin a new area, other than the first, get a thick top edge on
                    ' each cell, added only when "T" is not already present, as it is on the
                    ' merged cell's "LT".
                    For Each 안c In dr.칸들
                        If Not (If(안c.굵은변, "")).Contains("T") Then 안c.굵은변 = 안c.굵은변 & "T"
                    Next
                End If
                tbl.줄들.Add(dr)
            Next

            '합계 칸
            Dim tr As New Hwpx표줄 With {.높이 = 1400}
            ' Total row: empty 순 cell, the "총n시간" cell spanning both area columns, and blanks for
            ' columns 3..11 to complete 12. n counts entries, so a row tied to two areas counts
            ' twice.
            Dim t0 = 값칸("", 지면, "#000000", "#D9E2F3", False) : t0.굵은변 = "T" : tr.칸들.Add(t0)
            Dim t1 = 값칸("총" & rows.Count & "시간", 지면, "#1F3864", "#D9E2F3", True)
            t1.ColSpan = 2 : t1.굵은변 = "LRT"
            tr.칸들.Add(t1)
            For x = 3 To 열몫.Length - 1
                Dim tx = 값칸("", 지면, "#000000", "#D9E2F3", False) : tx.굵은변 = "T" : tr.칸들.Add(tx)
            Next
            tbl.줄들.Add(tr)
            doc.블록들.Add(tbl)
        Next

        If 장 = 0 Then Return Nothing
        Return doc
    End Function

    '============================================================
    '  영역별 연간계획 — 한 영역의 관련 과목 차시를 한 표로 묶어
    '============================================================

    ''' <summary>영역별 연간계획 문서 — 영역마다 표 하나, 장이 넘치면 새 장에서 시작.</summary>
    Public Shared Function BuildDoc영역별(hak As Integer, ban As Integer, hakki As String,
                                     Optional 지면 As EduDocStyle.지면규격 = Nothing) As Hwpx문서
        ' Hwpx per-area plan: one table per distinct area in each semester, rows numbered from 1
        ' within the table. Page breaks use an estimated height of 9800 + 1400 per row against a
        ' 62000 sheet, and the first table never breaks.
        If 지면 Is Nothing Then 지면 = EduDocStyle.지면규격.콤팩트()
        Dim doc As New Hwpx문서 With {.용지가로 = False}
        지면.여백적용(doc)
        Dim 첫장 = True, 장 As Integer = 0, 페이지높이 = 0

        For Each hk In 학기들(hakki)
            Dim rows = 관련줄모으기(hak, ban, hk)
            If rows.Count = 0 Then Continue For

            ' Distinct keeps first-appearance order, which is the grouping order from 관련줄모으기.
            For Each 영역임 In rows.Select(Function(x) x.영역).Distinct().ToList()
                Dim 줄들 = rows.Where(Function(x) x.영역 = 영역임).ToList()
                If 줄들.Count = 0 Then Continue For

                '이 영역 표의 예상 높이 — 장의 누적 높이가 한계를 넘으면 새 장에서 시작.
                Dim 영역연수 = 9800 + 줄들.Count * 1400
                ' A 20-row area uses 37800; a following 15-row area adds 30800, reaching 68600 >
                ' 62000, so it starts a new page and the page height restarts at 30800.
                Dim 새시트 = Not 첫장 AndAlso 페이지높이 + 영역연수 > 62000
                If 새시트 Then 페이지높이 = 0
                페이지높이 += 영역연수
                doc.블록들.Add(New Hwpx문단 With {.Text = 영역임 & " — 연간계획", .SizePt = 지면.제목pt, .Bold = True, .Underline = True,
                            .Color = "#1F3864", .Align = "CENTER", .PageBreak = 새시트})
                doc.블록들.Add(New Hwpx문단 With {.Text = "", .SizePt = 4})
                doc.블록들.Add(New Hwpx문단 With {.Text = AppSettings.gYear & "학년도" & If(hakki = "연간", " " & hk, ""),
                            .SizePt = 지면.부제pt, .Align = "LEFT", .Color = "#5C6B7C"})
                doc.블록들.Add(New Hwpx문단 With {.Text = AppSettings.gSchool & " " & hak & "학년 " & AppSettings.반라벨(ban),
                           .SizePt = 지면.부제pt, .Align = "RIGHT", .Color = "#5C6B7C"})
                첫장 = False : 장 += 1

                ' Widths from 영역별몫 as in 표붙이기, the last column taking the remainder.
                Dim 전체 = 영역별몫.Sum()
                Dim 열폭(영역별몫.Length - 1) As Integer
                Dim 합 = 0
                For i = 0 To 영역별몫.Length - 2
                    열폭(i) = CInt(지면.본문폭 * 영역별몫(i) / 전체)
                    합 += 열폭(i)
                Next
                열폭(영역별몫.Length - 1) = 지면.본문폭 - 합

                Dim tbl As New Hwpx표 With {.열폭 = 열폭, .바깥테두리색 = 지면.바깥테두리}
                Dim hr As New Hwpx표줄 With {.머리행 = True, .높이 = 1500}
                hr.칸들.Add(머리칸("순", 지면, 1, 6.5F))
                hr.칸들.Add(머리칸("영역" & vbLf & "차시", 지면, 1, 5.5F))
                hr.칸들.Add(머리칸("날짜", 지면, 1, 6.0F))
                hr.칸들.Add(머리칸("요일", 지면, 1, 6.0F))
                hr.칸들.Add(머리칸("해당" & vbLf & "교과", 지면, 1, 5.5F))
                hr.칸들.Add(머리칸("대단원" & vbLf & "(대주제)", 지면, 1, 5.5F))
                hr.칸들.Add(머리칸("소단원(소주제)", 지면, 1, 6.0F))
                hr.칸들.Add(머리칸("차시", 지면, 1, 6.0F))
                hr.칸들.Add(머리칸("학습주제", 지면, 1, 6.5F))
                hr.칸들.Add(머리칸("쪽수", 지면, 1, 6.0F))
                hr.칸들.Add(머리칸("비고", 지면, 1, 6.0F))
                tbl.줄들.Add(hr)

                For i = 0 To 줄들.Count - 1
                    Dim k = 줄들(i)
                    Dim r = k.행
                    Dim dr As New Hwpx표줄 With {.높이 = 1400}
                    dr.칸들.Add(값칸(CStr(i + 1), 지면, "#000000", "", False))
                    ' The 영역 차시 cell shows 차례/모두; since the rows keep the sorted area order, 차례
                    ' equals the table's row number here.
                    dr.칸들.Add(값칸(k.차례 & "/" & k.모두, 지면, "#1F3864", "#EEF2F9", True))
                    dr.칸들.Add(값칸(날짜글(r), 지면, "#000000", "", False))
                    dr.칸들.Add(값칸(r.요일, 지면, "#000000", "", False))
                    dr.칸들.Add(값칸(k.과목, 지면, "#000000", "", False))
                    dr.칸들.Add(값칸(r.대주제, 지면, "#000000", "", False))
                    dr.칸들.Add(값칸(r.소주제, 지면, "#000000", "", False))
                    dr.칸들.Add(값칸(r.차시, 지면, "#000000", "", False))
                    Dim lc = 값칸(r.학습주제, 지면, "#000000", "", False)
                    lc.가로정렬 = "LEFT"
                    dr.칸들.Add(lc)
                    dr.칸들.Add(값칸(r.쪽수, 지면, "#000000", "", False))
                    dr.칸들.Add(값칸(r.비고, 지면, "#000000", "", False))
                    tbl.줄들.Add(dr)
                Next

                Dim tr As New Hwpx표줄 With {.높이 = 1400}
                ' Total row: the count spans the first two columns, then 9 blank cells fill the
                ' remaining positions of the 11 columns.
                Dim t1 = 값칸("총" & 줄들.Count & "시간", 지면, "#1F3864", "#D9E2F3", True)
                t1.ColSpan = 2 : t1.굵은변 = "T"
                tr.칸들.Add(t1)
                For i = 2 To 영역별몫.Length - 1
                    Dim tx = 값칸("", 지면, "#000000", "#D9E2F3", False) : tx.굵은변 = "T" : tr.칸들.Add(tx)
                Next
                tbl.줄들.Add(tr)
                doc.블록들.Add(tbl)
                ' A 13pt empty paragraph separates consecutive area tables on the same page.
                doc.블록들.Add(New Hwpx문단 With {.Text = "", .SizePt = 13})
            Next
        Next

        If 장 = 0 Then Return Nothing
        Return doc
    End Function


    ''' <summary>
    ''' HTML twin of BuildDoc영역별 using the same height estimate: the sheet div is closed and a new
    ''' one opened when the next area would push the total past 62000, so several area tables can
    ''' share one sheet.
    ''' </summary>
    Public Shared Function Build영역별(hak As Integer, ban As Integer, hakki As String) As String
        Dim sb As New System.Text.StringBuilder
        Dim 장 As Integer = 0
        sb.Append(EduDocStyle.문서머리("영역별 연간계획"))
        Dim 높이 = 0, 시작됨 = False
        For Each hk In 학기들(hakki)
            Dim rows = 관련줄모으기(hak, ban, hk)
            If rows.Count = 0 Then Continue For
            For Each 영역임 In rows.Select(Function(x) x.영역).Distinct().ToList()
                Dim 줄들 = rows.Where(Function(x) x.영역 = 영역임).ToList()
                If 줄들.Count = 0 Then Continue For
                Dim 연수 = 9800 + 줄들.Count * 1400
                If 시작됨 AndAlso 높이 + 연수 > 62000 Then sb.AppendLine("</div>") : 시작됨 = False : 높이 = 0
                ' A sheet is opened only when an area is about to be written, so no empty sheet
                ' div appears.
                If Not 시작됨 Then sb.AppendLine("<div class=""sheet"">") : 시작됨 = True
                높이 += 연수
                sb.Append(EduDocStyle.제목줄(영역임 & " — 연간계획", AppSettings.gYear & "학년도" & If(hakki = "연간", " " & hk, ""), AppSettings.gSchool & " " & hak & "학년 " & AppSettings.반라벨(ban)))
                sb.AppendLine("<table style=""font-size:9.5px"">")
                sb.AppendLine("<tr><th style=""width:4%"">순</th><th style=""width:6%"">영역<br>차시</th><th style=""width:5%"">날짜</th><th style=""width:4%"">요일</th><th style=""width:6%"">해당<br>교과</th><th style=""width:9%"">대단원<br>(대주제)</th><th style=""width:11%"">소단원(소주제)</th><th style=""width:5%"">차시</th><th style=""width:20%"">학습주제</th><th style=""width:6%"">쪽수</th><th style=""width:4%"">비고</th></tr>")
                For i = 0 To 줄들.Count - 1
                    Dim k = 줄들(i), r = k.행
                    sb.Append(String.Format("<tr><td>{0}</td><td class=""grp"">{1}/{2}</td>", i + 1, k.차례, k.모두))
                    sb.Append(String.Format("<td>{0}</td><td>{1}</td><td>{2}</td>", 글(날짜글(r)), 글(r.요일), 글(k.과목)))
                    sb.Append(String.Format("<td>{0}</td><td>{1}</td><td>{2}</td>", 글(r.대주제), 글(r.소주제), 글(r.차시)))
                    sb.Append(String.Format("<td style=""text-align:left"">{0}</td>", 글(r.학습주제)))
                    sb.AppendLine(String.Format("<td>{0}</td><td>{1}</td></tr>", 글(r.쪽수), 글(r.비고)))
                Next
                sb.AppendLine(String.Format("<tr class=""sum""><td colspan=""2"">총{0}시간</td>", 줄들.Count) &
                              "<td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td></tr>")
                sb.AppendLine("</table>")
                sb.AppendLine("<div style=""height:22px""></div>")
                장 += 1
            Next
        Next
        ' Closes the last sheet still open.
        If 시작됨 Then sb.AppendLine("</div>")
        sb.Append(EduDocStyle.문서끝())
        If 장 = 0 Then Return ""
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' HTML twin of BuildDoc관련영역: one sheet per semester with rows, the area name cell spanning its
    ''' run via rowspan, and the same 12-column layout.
    ''' </summary>
    Public Shared Function Build관련영역(hak As Integer, ban As Integer, hakki As String) As String
        Dim sb As New System.Text.StringBuilder
        Dim 장 As Integer = 0
        sb.Append(EduDocStyle.문서머리("관련지도 영역 연간계획"))
        For Each hk In 학기들(hakki)
            Dim rows = 관련줄모으기(hak, ban, hk)
            If rows.Count = 0 Then Continue For
            sb.AppendLine("<div class=""sheet"">")
            sb.Append(EduDocStyle.제목줄("관련지도 영역 연간계획", AppSettings.gYear & "학년도" & If(hakki = "연간", " " & hk, ""), AppSettings.gSchool & " " & hak & "학년 " & AppSettings.반라벨(ban)))
            sb.AppendLine("<table style=""font-size:9px"">")
            sb.AppendLine("<tr><th style=""width:3%"">순</th><th colspan=""2"">관련영역 (차시)</th><th style=""width:5%"">날짜</th><th style=""width:3%"">요일</th><th style=""width:5%"">해당<br>교과</th><th style=""width:8%"">대단원<br>(대주제)</th><th style=""width:10%"">소단원(소주제)</th><th style=""width:4%"">차시</th><th style=""width:16%"">학습주제</th><th style=""width:5%"">쪽수</th><th style=""width:4%"">비고</th></tr>")
            Dim 묶음 As New Dictionary(Of Integer, Integer)          '시작행번호 → 묶음 크기
            Dim i2 = 0
            ' Same run detection as in BuildDoc관련영역.
            While i2 < rows.Count
                Dim run = 1
                While i2 + run < rows.Count AndAlso rows(i2 + run).영역 = rows(i2).영역
                    run += 1
                End While
                묶음(i2) = run
                i2 += run
            End While
            For i = 0 To rows.Count - 1
                Dim k = rows(i)
                sb.Append(String.Format("<tr><td>{0}</td>", i + 1))
                If 묶음.ContainsKey(i) Then
                    '같은 영역 묶음의 시작 행에만 영역 칸 — 차시 수만큼 묶음(rowspan)
                    sb.Append(String.Format("<td class=""grp"" rowspan=""{0}"">{1}</td>", 묶음(i), 글(k.영역)))
                End If
                sb.Append(String.Format("<td>{0}({1}/{2})</td>", 글(k.영역), k.차례, k.모두))
                sb.Append(String.Format("<td>{0}</td><td>{1}</td><td>{2}</td>", 글(날짜글(k.행)), 글(k.행.요일), 글(k.과목)))
                sb.Append(String.Format("<td>{0}</td><td>{1}</td><td>{2}</td>", 글(k.행.대주제), 글(k.행.소주제), 글(k.행.차시)))
                sb.Append(String.Format("<td style=""text-align:left"">{0}</td>", 글(k.행.학습주제)))
                sb.AppendLine(String.Format("<td>{0}</td><td>{1}</td></tr>", 글(k.행.쪽수), 글(k.행.비고)))
            Next
            ' Sum row: empty 순 cell, the total spanning both area columns, and nine blanks.
            sb.AppendLine(String.Format("<tr class=""sum""><td></td><td colspan=""2"">총{0}시간</td>", rows.Count) &
                          "<td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td></tr>")
            sb.AppendLine("</table></div>")
            장 += 1
        Next
        sb.Append(EduDocStyle.문서끝())
        If 장 = 0 Then Return ""
        Return sb.ToString()
    End Function

    '============================================================
    '  공용 셀 (머리칸·값칸)
    '============================================================

    Private Shared Function 머리칸(t As String, 지면 As EduDocStyle.지면규격, cs As Integer, pt As Single) As Hwpx표칸
        ' Header cell: each LF-separated part of t becomes its own bold line; cs is the column
        ' span.
        Dim c As New Hwpx표칸 With {.배경 = "#D9E2F3", .ColSpan = cs, .테두리색 = "#9FB0C6"}
        For Each 줄 In t.Split(New Char() {ControlChars.Lf})
            c.줄들.Add(New Hwpx칸줄 With {.Text = 줄, .SizePt = pt, .Bold = True, .Color = "#1F3864"})
        Next
        Return c
    End Function

    Private Shared Function 값칸(t As String, 지면 As EduDocStyle.지면규격,
                               color As String, bg As String, bold As Boolean) As Hwpx표칸
        ' Value cell at body size minus 1pt, centred, with the given text colour and background;
        ' Nothing text becomes "".
        Dim c As New Hwpx표칸(If(t, ""), 지면.본문pt - 1, bold, color)
        c.배경 = bg : c.가로정렬 = "CENTER" : c.테두리색 = "#9FB0C6"
        Return c
    End Function

    ''' <summary>
    ''' HTML all-subject matrix with the same selection, week bucketing and four-subject grouping as
    ''' BuildDoc전과목; returns "" when no subject is selected or no semester has weeks.
    ''' </summary>
    Public Shared Function Build전과목(hak As Integer, ban As Integer, hakki As String, Optional 고른과목 As List(Of String) = Nothing) As String
        Dim 과목들 = 전과목목록(hak)
        If 고른과목 IsNot Nothing AndAlso 고른과목.Count > 0 Then 과목들 = 과목들.Where(Function(s) 고른과목.Contains(s(0))).ToList()
        If 과목들.Count = 0 Then Return ""

        Dim sb As New System.Text.StringBuilder
        Dim 장 As Integer = 0
        sb.Append(EduDocStyle.문서머리("연간 교육과정 운영계획(진도표)"))

        For Each hk In 학기들(hakki)
            Dim weeks = YearTime.YearGridDbReader.ReadWeeks(hak, ban, hk, AppSettings.gYear, "")
            If weeks Is Nothing OrElse weeks.Count = 0 Then Continue For

            ' 과목별 주차 → 진도 행
            Dim 주차자료 As New Dictionary(Of String, Dictionary(Of Integer, List(Of 진도행)))
            For Each s In 과목들
                Dim 주차 As New Dictionary(Of Integer, List(Of 진도행))
                For Each r In 진도줄(hak, ban, hk, s(0))
                    If Not 주차.ContainsKey(r.주) Then 주차(r.주) = New List(Of 진도행)
                    주차(r.주).Add(r)
                Next
                주차자료(s(0)) = 주차
            Next

            ' 한 장에 4과목씩.
            For i = 0 To 과목들.Count - 1 Step 한장과목
                Dim 이장과목 = 과목들.Skip(i).Take(한장과목).ToList()
                Dim 누적 As New Dictionary(Of String, Integer)
                For Each s In 이장과목 : 누적(s(0)) = 0 : Next

                sb.AppendLine("<div class=""sheet"">")
                sb.Append(EduDocStyle.제목줄("연간 교육과정 운영계획(진도표)", AppSettings.gYear & "학년도 " & hk, AppSettings.gSchool & " " & hak & "학년 " & AppSettings.반라벨(ban)))
                sb.AppendLine("<table style=""font-size:9px"">")
                ' Two header rows: the front four columns span both, each subject name spans its
                ' two columns on the first row, and the second row holds an empty cell and "시수"
                ' per subject.
                sb.Append("<tr><th rowspan=""2"" style=""width:3%"">주</th><th rowspan=""2"" style=""width:9%"">기 간</th><th rowspan=""2"" style=""width:4%"">수업<br>일수</th><th rowspan=""2"" style=""width:4%"">수업<br>시간</th>")
                For Each s In 이장과목
                    sb.Append(String.Format("<th colspan=""2"">{0}</th>", 정식과목이름(hak, s(0)).Replace(vbLf, "<br>")))
                Next
                sb.AppendLine("</tr><tr>")
                For Each s In 이장과목
                    sb.Append("<th></th><th style=""width:4%"">시수</th>")
                Next
                sb.AppendLine("</tr>")

                For Each w In weeks
                    ' The 수업시간 column is 주시수 of the week, counted from the grid rather than from
                    ' the progress rows.
                    sb.Append(String.Format("<tr><td class=""grp"">{0}</td><td>{1}</td>", If(w.WeekNo > 0, w.WeekNo.ToString(), ""), 글(w.Period)) &
                              String.Format("<td>{0}</td><td>{1}</td>", If(w.Days >= 0, w.Days.ToString(), ""), 주시수(w)))
                    For Each s In 이장과목
                        Dim rows As List(Of 진도행) = Nothing
                        주차자료(s(0)).TryGetValue(w.WeekNo, rows)
                        Dim 줄목록 = If(rows Is Nothing, New List(Of String), 매트릭스칸(rows, s(0)))
                        Dim 시간수 = If(rows Is Nothing, 0, rows.Count)
                        누적(s(0)) += 시간수
                        ' Matrix lines are escaped one by one and joined with <br>.
                        sb.Append(String.Format("<td>{0}</td>", String.Join("<br>", 줄목록.Select(Function(x) 글(x)))))
                        If 시간수 > 0 Then
                            sb.Append(String.Format("<td>{0}<br><span style=""color:#C00000"">{1}</span></td>", 시간수, 누적(s(0))))
                        Else
                            sb.Append("<td></td>")
                        End If
                    Next
                    sb.AppendLine("</tr>")
                Next

                ' Sum row mirrors the Hwpx layout: 계 over four columns, then a blank and the total
                ' per subject.
                sb.Append("<tr class=""sum""><td colspan=""4"">계</td>")
                For Each s In 이장과목
                    sb.Append(String.Format("<td></td><td>{0}</td>", 누적(s(0))))
                Next
                sb.AppendLine("</tr></table>")
                sb.AppendLine("</div>")
                장 += 1
            Next
        Next

        sb.Append(EduDocStyle.문서끝())
        If 장 = 0 Then Return ""
        Return sb.ToString()
    End Function


End Class
End Namespace
