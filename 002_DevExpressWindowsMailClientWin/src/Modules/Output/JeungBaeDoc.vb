' Builds the HWPX block tree for a course-restructuring (increase/reduction) operation plan: a
' title, a borderless two-cell annotation row, and a ten-column main table. Build gets unit names
' and hour counts from 단원목록, which groups consecutive rows from JindoRowProvider by unit name. It
' can overlay a draft dictionary keyed by trimmed unit name, which is the shape 초안해석 returns from
' a JSON "units" array. Column widths come from 비율폭, and header cells come from 머리칸 and 머리칸2 with
' the shared header colour.
Imports System.Text.Json
Imports DevExpress.WindowsMailClient.Win.Modules.Tallall   ' JindoRowProvider / 진도행 재사용

Namespace Modules.Output

    ' 교육과정 재구성(증배/감축) 운영계획서 — .hwpx 문서 블록트리 생성.

    Public NotInheritable Class JeungBaeDoc

        ''' <summary>
        ''' The private constructor blocks instantiation, so the class is used only through its
        ''' Shared members.
        ''' </summary>
        Private Sub New()
        End Sub

        ' 제목 + 상단 주석행(학년도·학기 / 학교·학년) + 단원교육과정재구성안 본문표.
        Public Shared Function Build(hak As Integer, ban As Integer, hakki As String, year As String,
                                     과목이름 As String, 과목코드 As String,
                                     Optional 지면 As EduDocStyle.지면규격 = Nothing,
                                     Optional 초안 As Dictionary(Of String, 초안단원) = Nothing,
                                     Optional 초안색 As Boolean = False) As Hwpx문서
            If 지면 Is Nothing Then 지면 = EduDocStyle.지면규격.보통()
            Dim 문서 As New Hwpx문서()
            지면.여백적용(문서)

            ' (1) 제목
            문서.블록들.Add(New Hwpx문단() With {.Text = 과목이름 & "과 교육과정재구성(증배/감축) 운영계획",
                                              .SizePt = 16, .Bold = True, .Align = "CENTER"})
            문서.블록들.Add(New Hwpx문단() With {.Text = "", .SizePt = 4})

            ' The body width drives both tables; the annotation split gives the remainder to the
            ' right cell so the halves sum exactly, e.g. 10001 becomes 5000 and 5001.
            Dim 본문폭 As Integer = 지면.본문폭

            ' (2) 상단 주석행 — 좌측 학년도·학기, 우측 학교명·학년.
            Dim 주석표 As New Hwpx표() With {
                .열폭 = {본문폭 \ 2, 본문폭 - 본문폭 \ 2},
                .바깥테두리색 = "#FFFFFF"}
            Dim 주석줄 As New Hwpx표줄() With {.높이 = 600}
            주석줄.칸들.Add(New Hwpx표칸(year & "년 " & hakki, 11,
                                     False, "#000000") With {.테두리없음 = True, .가로정렬 = "LEFT"})
            주석줄.칸들.Add(New Hwpx표칸(AppSettings.gSchool & " " & CStr(hak) & "학년", 11,
                                     False, "#000000") With {.테두리없음 = True, .가로정렬 = "RIGHT"})
            주석표.줄들.Add(주석줄)
            문서.블록들.Add(주석표)

            ' (3) 본문표 — 머리행 2줄 + 단원별 행 + 빈 행(운영 후 입력).
            Dim 열폭 As Integer() = 비율폭(본문폭, {6, 5, 15, 4, 4, 4, 40, 6, 7, 9})
            ' The ten ratios match the ten cells that each body and padding row adds.
            Dim 본문표 As New Hwpx표() With {.열폭 = 열폭}
            ' The cells here span 1,1,1,3,1,1,1,1 columns, totalling ten; cells with rowSpan 2
            ' cover both header rows, while the three-column cell leaves its second row for h2b.
            Dim h2 As New Hwpx표줄() With {.머리행 = True, .높이 = 620}
            h2.칸들.Add(머리칸("", 2, 1))
            h2.칸들.Add(머리칸("", 2, 1))
            h2.칸들.Add(머리칸2("단원명", "(소주제)", 2, 1, 9))
            h2.칸들.Add(머리칸("", 1, 3))
            h2.칸들.Add(머리칸2("교육과정 내용", "(증배/감축 내용)", 2, 1, 9))
            h2.칸들.Add(머리칸2("증감", "시수", 2, 1, 9))
            h2.칸들.Add(머리칸2("재구성", "방법", 2, 1, 9))
            h2.칸들.Add(머리칸("", 2, 1))
            본문표.줄들.Add(h2)
            ' Only three cells are added, filling the slots under the three-column cell, because
            ' the other seven columns are already covered by rowSpan 2 from h2.
            Dim h2b As New Hwpx표줄() With {.머리행 = True, .높이 = 560}
            h2b.칸들.Add(머리칸2("단원", "시수", 1, 1, 7))
            h2b.칸들.Add(머리칸2("증감", "시수", 1, 1, 7))
            h2b.칸들.Add(머리칸2("운영", "시수", 1, 1, 7))
            본문표.줄들.Add(h2b)

            ' 본문 각 행: 단원 하나당 한 행(과목/학기/단원명/단원시수/증감/운영시수/내용/증감/방법/빈칸).
            Dim 단원들 = 단원목록(hak, ban, hakki, year, 과목코드)
            For Each 항목 In 단원들
                Dim 단원명 As String = 항목.Item1
                Dim 시수 As Integer = 항목.Item2
                Dim 단원초안 As JeungBaeDoc.초안단원 = Nothing
                ' The trimmed name matches the trimmed keys 초안해석 produces; on a miss 단원초안 stays
                ' Nothing.
                If 초안 IsNot Nothing Then 초안.TryGetValue(단원명.Trim(), 단원초안)
                ' Cells are highlighted only when a draft entry exists and 초안색 is set; otherwise
                ' the background is an empty string.
                Dim 칸배경 As String = If(단원초안 IsNot Nothing AndAlso 초안색, JeungBaeDoc.초안배경, "")
                ' A missing draft or zero delta gives a blank cell; positive values get an
                ' explicit sign, e.g. 3 gives "+3" and -2 gives "-2".
                Dim 증감이 As String = If(단원초안 Is Nothing OrElse 단원초안.증감 = 0, "",
                                        If(단원초안.증감 > 0, "+" & 단원초안.증감, 단원초안.증감.ToString()))
                ' Operating hours equal unit hours plus the delta, e.g. 12 + (-2) = 10.
                Dim 운영시수 As Integer = 시수 + If(단원초안 Is Nothing, 0, 단원초안.증감)
                Dim r = New Hwpx표줄() With {.높이 = 560}
                r.칸들.Add(New Hwpx표칸(과목이름, 9, False, "#000000"))
                ' The semester column drops the word 학기, so "1학기" becomes "1".
                r.칸들.Add(New Hwpx표칸(hakki.Replace("학기", ""), 9, False, "#000000"))
                r.칸들.Add(New Hwpx표칸(단원명, 9, False, "#000000") With {.가로정렬 = "LEFT"})
                r.칸들.Add(New Hwpx표칸(시수.ToString(), 9, False, "#000000"))
                '  증감/내용/방법은 초안이 있으면 채우고, 초안색이면 배경을 칠한다.
                r.칸들.Add(New Hwpx표칸(증감이, 9, False, "#000000") With {.배경 = 칸배경})
                r.칸들.Add(New Hwpx표칸(운영시수.ToString(), 9, False, "#000000") With {.배경 = 칸배경})
                r.칸들.Add(New Hwpx표칸(If(단원초안 Is Nothing, "", 단원초안.내용), 9, False, "#000000") With {.가로정렬 = "LEFT", .배경 = 칸배경})
                ' The same delta text is repeated in the later 증감 시수 column.
                r.칸들.Add(New Hwpx표칸(증감이, 9, False, "#000000") With {.배경 = 칸배경})
                r.칸들.Add(New Hwpx표칸(If(단원초안 Is Nothing, "", 단원초안.방법), 9, False, "#000000") With {.가로정렬 = "LEFT", .배경 = 칸배경})
                r.칸들.Add(New Hwpx표칸("", 9, False, "#000000"))
                본문표.줄들.Add(r)
            Next
            ' 빈 행(운영 후 입력) 채움
            Dim 총행수 As Integer = Math.Max(40, 단원들.Count + 10)
            ' The table holds at least 40 body rows and at least 10 blank rows, e.g. 12 units give
            ' 28 blanks and 35 units give 10.
            For i As Integer = 단원들.Count To 총행수 - 1
                Dim br As New Hwpx표줄() With {.높이 = 560}
                For c As Integer = 0 To 9
                    br.칸들.Add(New Hwpx표칸("", 9, False, "#000000"))
                Next
                본문표.줄들.Add(br)
            Next
            문서.블록들.Add(본문표)
            Return 문서
        End Function

        ' 진도행을 단원명 단위로 묶어 (단원명, 시수) 목록을 만든다. 실패하면 빈 목록.
        Public Shared Function 단원목록(hak As Integer, ban As Integer,
                                        hakki As String, year As String,
                                        과목코드 As String) As List(Of Tuple(Of String, Integer))
            ' 단원명은 대주제, 없으면 단원. 비어 있으면 앞 단원에 이어 센다.
            Dim 목록 As New List(Of Tuple(Of String, Integer))()
            ' On any exception the list is returned as filled so far, which is empty if the
            ' provider itself fails.
            Try
                Dim 행들 = Tallall.JindoRowProvider.Build(hak, ban, hakki, year, 과목코드)
                Dim 현재단원 As String = ""
                Dim 현재시수 As Integer = 0
                For Each 진도 As Tallall.진도행 In 행들
                    ' 대주제 takes priority, and 단원 is used only when 대주제 is empty.
                    Dim 단원명 = If(진도.대주제 <> "", 진도.대주제, 진도.단원).Trim()
                    ' A blank name continues the current unit; blank rows before the first named
                    ' row stay under "" and are never emitted.
                    If 단원명 = "" Then 단원명 = 현재단원
                    ' Only consecutive rows are grouped, with each row counted as one hour, so
                    ' rows A, blank, A, B give (A,3) and (B,1), and a name recurring later becomes
                    ' a separate entry.
                    If 단원명 <> 현재단원 Then
                        If 현재단원 <> "" AndAlso 현재시수 > 0 Then 목록.Add(Tuple.Create(현재단원, 현재시수))
                        현재단원 = 단원명
                        현재시수 = 0
                    End If
                    현재시수 += 1
                Next
                ' This flushes the last open unit, which the loop never closes.
                If 현재단원 <> "" AndAlso 현재시수 > 0 Then 목록.Add(Tuple.Create(현재단원, 현재시수))
            Catch
            End Try
            Return 목록
        End Function

        Private Shared Function 머리칸(글 As String, rowSpan As Integer, colSpan As Integer) As Hwpx표칸
            Return New Hwpx표칸(글, 9, True, "#000000") With {
                .배경 = 머리색, .RowSpan = rowSpan, .ColSpan = colSpan}
        End Function

        ''' <summary>
        ''' Produces one header cell holding two stacked bold lines of the given size.
        ''' </summary>
        Private Shared Function 머리칸2(글1 As String, 글2 As String, rowSpan As Integer,
                                         colSpan As Integer, Optional sizePt As Single = 9) As Hwpx표칸
            Dim rs = New Hwpx표칸() With {.배경 = 머리색, .RowSpan = rowSpan, .ColSpan = colSpan}
            rs.줄들.Add(New Hwpx칸줄() With {.Text = 글1, .SizePt = sizePt, .Bold = True})
            rs.줄들.Add(New Hwpx칸줄() With {.Text = 글2, .SizePt = sizePt, .Bold = True})
            Return rs
        End Function

        ''' <summary>
        ''' Each width except the last is scaled by ratio over sum and rounded by CInt; the last
        ''' takes the remainder so the widths sum exactly to 전체, e.g. 10000 with ratio 6 of 100
        ''' gives 600.
        ''' </summary>
        Private Shared Function 비율폭(전체 As Integer, 비율 As Integer()) As Integer()
            Dim 폭(비율.Length - 1) As Integer
            Dim 비율합 As Integer = 비율.Sum()
            Dim 누계 As Integer = 0
            For i As Integer = 0 To 비율.Length - 2
                폭(i) = CInt(CDbl(전체 * 비율(i)) / 비율합)
                누계 += 폭(i)
            Next
            폭(비율.Length - 1) = 전체 - 누계
            Return 폭
        End Function

        Private Const 머리색 As String = "#D9E2F3"
        ''' <summary>
        ''' This is the highlight colour for draft-filled cells when 초안색 is on.
        ''' </summary>
        Private Const 초안배경 As String = "#FFF7CC"

        ' 단원교육과정재구성안 초안 — 단원명 키.
        Public Class 초안단원
            ''' <summary>
            ''' These defaults leave cells blank when the JSON omits delta, content or method.
            ''' </summary>
            Public 증감 As Integer = 0
            Public 내용 As String = ""
            Public 방법 As String = ""
        End Class

        ' units JSON 배열 → 단원명 키 딕셔너리. 항목이 없거나 해석에 실패하면 Nothing.
        Public Shared Function 초안해석(json As String) As Dictionary(Of String, JeungBaeDoc.초안단원)
            ' A parse error, a missing "units" property, or a non-string value read with GetString
            ' lands in the Catch and returns Nothing.
            Try
                Dim 결과 As New Dictionary(Of String, JeungBaeDoc.초안단원)()
                Using doc = JsonDocument.Parse(json)
                    For Each el As JsonElement In doc.RootElement.GetProperty("units").EnumerateArray()
                        Dim p As JsonElement = Nothing
                        Dim 단원명 As String = ""
                        If el.TryGetProperty("name", p) Then 단원명 = If(p.GetString(), "").Trim()
                        ' Entries without a name are skipped, and for duplicate names the first
                        ' occurrence wins.
                        If 단원명 = "" OrElse 결과.ContainsKey(단원명) Then Continue For
                        Dim u As New JeungBaeDoc.초안단원()
                        ' Only numeric deltas are read; a non-integer such as 1.5 makes GetInt32
                        ' throw, so the whole result becomes Nothing.
                        If el.TryGetProperty("delta", p) AndAlso p.ValueKind = JsonValueKind.Number Then u.증감 = p.GetInt32()
                        If el.TryGetProperty("content", p) Then u.내용 = If(p.GetString(), "")
                        If el.TryGetProperty("method", p) Then u.방법 = If(p.GetString(), "")
                        결과(단원명) = u
                    Next
                End Using
                ' An empty result is returned as Nothing, so Build treats it the same as having no
                ' draft.
                Return If(결과.Count > 0, 결과, Nothing)
            Catch
                Return Nothing
            End Try
        End Function
    End Class

End Namespace
