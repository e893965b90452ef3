' Writes school-calendar values into named fields of a document object passed in as `hwp`, always
' through `TryPutField`. `FillHaksa2Fields` and `FillHaksa4Fields` both start from the event dates
' returned by `현재학사입력()` and from the holiday rows of `fpGonghyu`. They write formatted dates,
' vacation ranges with day counts, remarks and per-month class-day counts. `FillHaksa4Fields` also
' walks every day from March 1 to the end of the next February and sorts each one into a weekend,
' holiday, vacation or class-day bucket. `DateTime.MinValue` stands for an unset date throughout,
' and the small helpers at the end produce the date and range text. `일자별표시사전` merges holidays,
' grade events and the schedule grid into one map from each date to its labels.
Option Strict Off

Imports FarPoint.Win.Spread

Imports System.Runtime.InteropServices
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules


Namespace Forms
Partial Public Class HaksaForm
    Inherits EduXtraForm

    ' ─────────────────────────────────────────────
    '  학사2 필드 채우기
    ' ─────────────────────────────────────────────

    Private Sub FillHaksa2Fields(ByVal hwp As Object)
        ' The title is `tyear` followed by a fixed suffix, so a blank `tyear` leaves only the
        ' suffix.
        TryPutField(hwp, "제목", tyear & "학년도 주요 학사일정")

        Dim year As Integer
        ' A non-numeric `tyear` falls back to the current calendar year; `year` is used only to
        ' find the February end of the year-end vacation.
        If Not Integer.TryParse(tyear, year) Then year = DateTime.Now.Year

        ' Each date read here may be `DateTime.MinValue` when unset; `FormatHaksaDate` turns that
        ' into an empty string, so unset events produce blank fields.
        Dim input = 현재학사입력()

        ' 날짜값 설정
        Dim d1 As DateTime = input.시업식
        Dim d2 As DateTime = input.입학식
        Dim d3 As DateTime = input.여름방학식
        Dim d4 As DateTime = input.여름개학식
        Dim d5 As DateTime = input.겨울방학식
        Dim d6 As DateTime = input.겨울개학식
        Dim d7 As DateTime = input.졸업식
        Dim d8 As DateTime = input.종업식

        ' 날짜
        TryPutField(hwp, "시업식", FormatHaksaDate(d1))
        TryPutField(hwp, "입학식", FormatHaksaDate(d2))
        TryPutField(hwp, "여름방학식", FormatHaksaDate(d3))
        TryPutField(hwp, "여름개학식", FormatHaksaDate(d4))
        TryPutField(hwp, "겨울방학식", FormatHaksaDate(d5))
        TryPutField(hwp, "겨울개학식", FormatHaksaDate(d6))
        TryPutField(hwp, "졸업식", FormatHaksaDate(d7))
        TryPutField(hwp, "종업식", FormatHaksaDate(d8))

        ' 비고
        TryPutField(hwp, "시업식비고", "1학기 시작")
        ' The admission remark is written only for grade 1 and the graduation remark only for
        ' grade 6; for other grades those two fields are not touched here.
        If thak = 1 Then
            TryPutField(hwp, "입학식비고", "1학년 입학")
        End If
        TryPutField(hwp, "여름방학식비고", "1학기 종료")
        TryPutField(hwp, "여름개학식비고", "2학기 시작")
        TryPutField(hwp, "겨울방학식비고", "겨울방학 시작")
        TryPutField(hwp, "겨울개학식비고", "학년말 정리")
        If thak = 6 Then
            TryPutField(hwp, "졸업식비고", "6학년 졸업")
        End If
        TryPutField(hwp, "종업식비고", "학년 종료")


        ' 2) 여름방학기간: 여름방학식+1일 ~ 여름개학식-1일
        Dim 여름방학식 As DateTime = input.여름방학식
        Dim 여름개학식 As DateTime = input.여름개학식

        ' The range leaves out both ceremony days; for example, closing on 7.24 and reopening on
        ' 8.19 gives "7.25 ~ 8.18", and (end - start).Days + 1 = 24 + 1 = 25, written as "25일간".
        If 여름방학식 <> DateTime.MinValue AndAlso 여름개학식 <> DateTime.MinValue Then
            Dim start As DateTime = 여름방학식.AddDays(1)
            Dim [end] As DateTime = 여름개학식.AddDays(-1)
            Dim text As String = 기간텍스트(start, [end])
            Dim 방학일수 As Integer = ([end] - start).Days + 1

            TryPutField(hwp, "여름방학기간", text)
            TryPutField(hwp, "여름방학기간비고", 방학일수.ToString() & "일간")
        End If

        ' 4) 겨울방학기간
        Dim 겨울방학식 As DateTime = input.겨울방학식
        Dim 겨울개학식 As DateTime = input.겨울개학식

        If 겨울방학식 <> DateTime.MinValue AndAlso 겨울개학식 <> DateTime.MinValue Then
            Dim start = 겨울방학식.AddDays(1)
            Dim [end] = 겨울개학식.AddDays(-1)
            Dim 방학일수 As Integer = ([end] - start).Days + 1

            ' The count is 0 or less when reopening falls within one day of closing, for example
            ' on consecutive days; both fields are then blanked instead of showing an inverted
            ' range.
            If 방학일수 > 0 Then
                Dim text As String = 기간텍스트(start, [end])
                TryPutField(hwp, "겨울방학기간", text)
                TryPutField(hwp, "겨울방학기간비고", 방학일수.ToString() & "일간")
            Else
                TryPutField(hwp, "겨울방학기간", "")
                TryPutField(hwp, "겨울방학기간비고", "")
            End If
        End If


        ' 5) 학년말방학: 다음해 2월 28/29일 (윤년 체크 포함)
        Dim 종업식 As DateTime = input.종업식
        ' The year-end vacation runs from the day after 종업식 to the last day of February of year +
        ' 1; for example, 종업식 on 2.14 in a non-leap year gives 2.15 ~ 2.28, which is 14 days.
        If 종업식 <> DateTime.MinValue Then
            Dim start As DateTime = 종업식.AddDays(1)
            Dim [end] As DateTime

            ' 다음 해 2월 28일 또는 29일
            Try
                ' IsLeapYear picks 29 or 28 so the constructor gets a valid day; the Catch retries
                ' with the 28th.
                [end] = New DateTime(year + 1, 2, If(DateTime.IsLeapYear(year + 1), 29, 28))
            Catch
                [end] = New DateTime(year + 1, 2, 28)
            End Try

            Dim text As String = 기간텍스트(start, [end])
            Dim 방학일수 As Integer = ([end] - start).Days + 1

            TryPutField(hwp, "학년말방학", text)
            TryPutField(hwp, "학년말방학제목", "학년말방학")
            TryPutField(hwp, "학년말방학비고", 방학일수.ToString() & "일간")
        End If

        ' 6) 자율휴업일 1, 2
        Dim sheet = fpGonghyu.ActiveSheet
        Dim 자율휴업1 As List(Of String) = New List(Of String)()
        Dim 자율휴업2 As List(Of String) = New List(Of String)()
        Dim 개교기념일날짜 As DateTime = DateTime.MinValue

        For j As Integer = 0 To sheet.RowCount - 1
            Dim dateText, holidayName As String
            dateText = SafeGet(sheet, j, 1)
            holidayName = SafeGet(sheet, j, 3)

            If dateText = "" OrElse holidayName = "" Then Continue For

            Dim holidayDate As DateTime
            If Not TryParseKoreanDate(dateText, holidayDate) Then Continue For

            ' When several rows mention "개교", the last matching row in sheet order wins.
            If holidayName.Contains("개교") Then
                개교기념일날짜 = holidayDate
            End If

            ' A name containing "재량" or "학교장" counts as an autonomous closure day, formatted as
            ' unpadded month.day (e.g. "5.6"); March through August goes to the first-semester
            ' list and every other month to the second.
            If holidayName.Contains("재량") OrElse holidayName.Contains("학교장") Then
                Dim formatted = $"{holidayDate.Month}.{holidayDate.Day}"

                If holidayDate.Month >= 3 AndAlso holidayDate.Month <= 8 Then
                    자율휴업1.Add(formatted)
                Else
                    자율휴업2.Add(formatted)
                End If
            End If
        Next

        ' 자율휴업일 1
        If 자율휴업1.Count > 0 Then
            TryPutField(hwp, "자율휴업일1", "1학기 - " & String.Join(", ", 자율휴업1))
            TryPutField(hwp, "자율휴업일1비고", 자율휴업1.Count.ToString() & "일")
            TryPutField(hwp, "1학기자율휴업일", String.Join(", ", 자율휴업1))
        Else
            TryPutField(hwp, "자율휴업일1", "")
            TryPutField(hwp, "자율휴업일1비고", "")
        End If

        ' 자율휴업일 2
        If 자율휴업2.Count > 0 Then
            TryPutField(hwp, "자율휴업일2", "2학기 - " & String.Join(", ", 자율휴업2))
            TryPutField(hwp, "자율휴업일2비고", 자율휴업2.Count.ToString() & "일")
            TryPutField(hwp, "2학기자율휴업일", String.Join(", ", 자율휴업2))
        Else
            TryPutField(hwp, "자율휴업일2", "")
            TryPutField(hwp, "자율휴업일2비고", "")
        End If

        ' 7) 개교기념일 및 1,2학기 적용
        If 개교기념일날짜 <> DateTime.MinValue Then
            TryPutField(hwp, "개교기념일", FormatHaksaDate(개교기념일날짜))
            TryPutField(hwp, "개교기념일비고", "1일")

            ' 개교기념일이 여름방학 시작일 전이면 1학기, 이후면 2학기
            Dim is1st As Boolean = (여름방학식 = DateTime.MinValue OrElse 개교기념일날짜 < 여름방학식)
            TryPutField(hwp, "개교기념일1", If(is1st, "1", ""))
            TryPutField(hwp, "개교기념일2", If(is1st, "", "1"))
        End If

        ' 8) 월별 수업일수 및 총계
        Dim daysPerMonth = 월수업일수배열()
        Dim months As Integer() = New Integer(11) {3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 1, 2}

        Dim totalDays As Integer = 0
        For i As Integer = 0 To 11
            TryPutField(hwp, months(i).ToString() & "월수업일수", daysPerMonth(i).ToString())
            totalDays += daysPerMonth(i)
        Next

        ' The semester totals come from `days1Arr`/`days2Arr` at `dayIdx`, not from the monthly
        ' values summed just above; only `연간수업일수` uses that sum.
        TryPutField(hwp, "1학기수업일수", days1Arr(dayIdx).ToString())
        TryPutField(hwp, "2학기수업일수", days2Arr(dayIdx).ToString())
        TryPutField(hwp, "연간수업일수", totalDays.ToString())
    End Sub


    ' ─────────────────────────────────────────────
    '  학사3 필드 채우기
    ' ─────────────────────────────────────────────

    Private Sub FillHaksa3Fields(ByVal hwp As Object)
        ' The 1_1 filler runs first, so the title written on the next line is the last value put
        ' into that field.
        FillHaksa1_1Fields(hwp)

        TryPutField(hwp, "제목", "월별 학사일정 및 학교 행사")
    End Sub

    ''' <summary>
    ''' Builds the full yearly table: it collects holidays and vacation days, classifies every day
    ''' of the school year by month, writes counts and totals, then writes ceremony dates, ranges,
    ''' closure days and a holiday memo.
    ''' </summary>
    Private Sub FillHaksa4Fields(ByVal hwp As Object)

        TryPutField(hwp, "제목", tyear & "학년도 주요 학사일정")

        Dim year As Integer
        If Not Integer.TryParse(tyear, year) Then year = DateTime.Now.Year

        '-------------------------------------------------------------------------
        ' 1. 학사정보 및 공휴일 정보 수집
        '-------------------------------------------------------------------------
        Dim 공휴일사전 = New Dictionary(Of DateTime, Tuple(Of String, Boolean)) ' (내용, 재량여부)

        ' 1-1. 공휴일 시트에서 날짜와 내용 수집
        Dim sheet = fpGonghyu.ActiveSheet
        For i As Integer = 0 To sheet.RowCount - 1
            Dim dateText, holidayName As String
            dateText = SafeGet(sheet, i, 1)
            holidayName = SafeGet(sheet, i, 3)

            If dateText = "" OrElse holidayName = "" Then Continue For

            Dim holidayDate As DateTime
            If Not TryParseKoreanDate(dateText, holidayDate) Then Continue For

            Dim isJaeryang As Boolean = holidayName.Contains("재량") OrElse holidayName.Contains("학교장")
            If Not 공휴일사전.ContainsKey(holidayDate) Then
                공휴일사전(holidayDate) = Tuple.Create(holidayName, isJaeryang)
            End If
        Next

        ' 1-2. 학사정보 입력
        Dim 입력 = 현재학사입력()
        Dim 시업식 As DateTime = 입력.시업식
        Dim 입학식 As DateTime = 입력.입학식
        Dim 여름방학식 As DateTime = 입력.여름방학식
        Dim 여름개학식 As DateTime = 입력.여름개학식
        Dim 겨울방학식 As DateTime = 입력.겨울방학식
        Dim 겨울개학식 As DateTime = 입력.겨울개학식
        Dim 졸업식 As DateTime = 입력.졸업식
        Dim 종업식 As DateTime = 입력.종업식

        ' 1-3. 학사 관련 기타 기준일 설정
        Dim 학사시작 = If(thak = 1 AndAlso 입학식 <> DateTime.MinValue, 입학식, 시업식)
        If 학사시작 = DateTime.MinValue Then 학사시작 = New DateTime(year, 3, 1)

        ' Without 종업식 the term end falls back to February 28 of the next year, with no leap-year
        ' adjustment here.
        Dim 학사종료 = If(종업식 <> DateTime.MinValue, 종업식, New DateTime(year + 1, 2, 28))
        Dim 방학기간 As New HashSet(Of DateTime)() ' 방학 기간 날짜 세트

        ' 1-4. 방학기간 날짜 세트 생성 (휴업일 분류에 사용)
        ' 여름방학
        If 여름방학식 <> DateTime.MinValue AndAlso 여름개학식 <> DateTime.MinValue Then
            Dim d = 여름방학식.AddDays(1)
            While d < 여름개학식
                방학기간.Add(d)
                d = d.AddDays(1)
            End While
        End If
        ' 겨울방학
        If 겨울방학식 <> DateTime.MinValue AndAlso 겨울개학식 <> DateTime.MinValue Then
            Dim d = 겨울방학식.AddDays(1)
            While d < 겨울개학식
                방학기간.Add(d)
                d = d.AddDays(1)
            End While
        End If
        ' 학년말방학
        Dim 학년말끝 = If(thak = 6 AndAlso 졸업식 <> DateTime.MinValue, 졸업식, 종업식)
        If 학년말끝 <> DateTime.MinValue Then
            Dim 끝 As DateTime = If(DateTime.IsLeapYear(year + 1), New DateTime(year + 1, 2, 29), New DateTime(year + 1, 2, 28))
            Dim d = 학년말끝.AddDays(1)
            While d <= 끝
                방학기간.Add(d)
                d = d.AddDays(1)
            End While
        End If
        ' 봄방학 (학사 시작 전)
        Dim 봄방학시작 As New DateTime(year, 3, 1)
        Dim d2 = 봄방학시작
        ' This adds nothing when the term starts on March 1; a start on 3.4, for example, adds 3.1
        ' through 3.3.
        While d2 < 학사시작
            방학기간.Add(d2)
            d2 = d2.AddDays(1)
        End While

        ' 월 순서 배열
        Dim 월순 As Integer() = New Integer(11) {3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 1, 2}

        '-------------------------------------------------------------------------
        ' 2. 표 데이터 계산 및 필드 채우기
        '-------------------------------------------------------------------------

        ' 월 한글 매핑
        Dim 월명 As New Dictionary(Of Integer, String) From {
            {3, "삼"}, {4, "사"}, {5, "오"}, {6, "육"}, {7, "칠"}, {8, "팔"}, {9, "구"}, {10, "십"},
            {11, "십일"}, {12, "십이"}, {1, "일"}, {2, "이"}
        }

        ' 계산 변수 초기화
        Dim 월순_총 As Integer() = New Integer(11) {3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 1, 2}
        Dim 토요일수 As New Dictionary(Of Integer, Integer)
        Dim 일요일수 As New Dictionary(Of Integer, Integer)
        Dim 순수공휴일수 As New Dictionary(Of Integer, Integer)
        Dim 재량휴업일수 As New Dictionary(Of Integer, Integer)
        Dim 방학일수 As New Dictionary(Of Integer, Integer)
        Dim 수업일수 As New Dictionary(Of Integer, Integer)

        ' All twelve keys are created up front so the later `+= 1` updates never look up a missing
        ' key.
        For Each m In 월순_총
            토요일수(m) = 0
            일요일수(m) = 0
            순수공휴일수(m) = 0
            재량휴업일수(m) = 0
            방학일수(m) = 0
            수업일수(m) = 0
        Next

        ' 분석 기간 (3월 1일 ~ 다음해 2월 말일)
        Dim 분석시작 = New DateTime(year, 3, 1)
        Dim 분석종료 = New DateTime(year + 1, 2, 28)
        If DateTime.IsLeapYear(year + 1) Then 분석종료 = New DateTime(year + 1, 2, 29) ' 윤년 28/29

        Dim 일자 As DateTime = 분석시작
        ' Each day lands in at most one bucket, checked in this order: Saturday, Sunday, holiday
        ' (discretionary or plain), vacation, then class day if it falls between 학사시작 and 학사종료. A
        ' holiday on a weekend is therefore counted only as a weekend day.
        While 일자 <= 분석종료
            Dim month = CInt(일자.Month)
            Dim isSchoolDay = (일자 >= 학사시작 AndAlso 일자 <= 학사종료)

            ' 1. 토/일 수
            If 일자.DayOfWeek = DayOfWeek.Saturday Then
                토요일수(month) += 1
            ElseIf 일자.DayOfWeek = DayOfWeek.Sunday Then
                일요일수(month) += 1

                ' 2. 공휴/재량 휴업일, 방학
            Else
                If 공휴일사전.ContainsKey(일자) Then
                    If 공휴일사전(일자).Item2 Then ' 재량/학교장 휴업일
                        재량휴업일수(month) += 1
                    Else ' 순수공휴일
                        순수공휴일수(month) += 1
                    End If
                ElseIf 방학기간.Contains(일자) Then ' 방학 기간
                    방학일수(month) += 1
                ElseIf isSchoolDay Then ' 3. 수업일 (토/일/공휴/방학이 아닌 날)
                    수업일수(month) += 1
                End If
            End If
            일자 = 일자.AddDays(1)
        End While

        ' 수업일수는 월별 수업일수 배열 값으로 대체
        Dim 수업일수배열 = 월수업일수배열()
        For i = 0 To 11
            Dim month As Integer = 월순(i)
            수업일수(month) = 수업일수배열(i)
        Next

        ' ----- 3. 총계 계산 및 필드 입력 -----
        Dim 총토요일수 = 0
        Dim 총일요일수 = 0
        Dim 총순수공휴일수 = 0
        Dim 총재량수 = 0
        Dim 총방학일수 = 0
        Dim 총휴합계 = 0
        Dim 총수업일수 = 0

        Dim 수업일수_1학기 = 0
        Dim 수업일수_2학기 = 0

        For Each month As Integer In 월순_총
            Dim 월명_한글 = 월명(month)

            ' 1. 월별 세부 항목 입력
            TryPutField(hwp, 월명_한글 & "토요일", If(토요일수(month) = 0, ".", 토요일수(month).ToString()))
            TryPutField(hwp, 월명_한글 & "일요일", If(일요일수(month) = 0, ".", 일요일수(month).ToString()))
            TryPutField(hwp, 월명_한글 & "순수공휴일", If(순수공휴일수(month) = 0, ".", 순수공휴일수(month).ToString()))

            ' 12월은 십이공휴일 필드에도 입력
            If month = 12 Then TryPutField(hwp, "십이공휴일", If(순수공휴일수(month) = 0, ".", 순수공휴일수(month).ToString()))

            ' The discretionary field name uses "재" plus the Arabic month number, unlike the
            ' Korean-word prefixes used by the other fields.
            TryPutField(hwp, "재" & month.ToString(), If(재량휴업일수(month) = 0, ".", 재량휴업일수(month).ToString()))

            ' 방: '삼', '칠', '팔', '구', '십', '십이', '일', '이' 월에만 입력
            If 월명_한글 = "삼" OrElse 월명_한글 = "칠" OrElse 월명_한글 = "팔" OrElse 월명_한글 = "구" OrElse 월명_한글 = "십" OrElse 월명_한글 = "십이" OrElse 월명_한글 = "일" OrElse 월명_한글 = "이" Then
                TryPutField(hwp, 월명_한글 & "방", If(방학일수(month) = 0, ".", 방학일수(month).ToString()))
            End If

            ' The monthly non-class total is the sum of all five buckets, so it is never written
            ' as "." when any bucket is non-zero.
            Dim 월비휴합계 = 토요일수(month) + 일요일수(month) + 순수공휴일수(month) + 재량휴업일수(month) + 방학일수(month)
            TryPutField(hwp, month.ToString() & "계", If(월비휴합계 = 0, ".", 월비휴합계.ToString()))
            TryPutField(hwp, month.ToString() & "월수업일수", 수업일수(month).ToString())

            ' 2. 총계 누산
            총토요일수 += 토요일수(month)
            총일요일수 += 일요일수(month)
            총순수공휴일수 += 순수공휴일수(month)
            총재량수 += 재량휴업일수(month)
            총방학일수 += 방학일수(month)
            총휴합계 += 월비휴합계
            총수업일수 += 수업일수(month)

            ' 학기 구분 수업일수 누산
            If month >= 3 AndAlso month <= 8 Then
                수업일수_1학기 += 수업일수(month)
            Else
                수업일수_2학기 += 수업일수(month)
            End If
        Next

        ' 3. 최종 총계 및 요약 부분 입력
        TryPutField(hwp, "총토요일", 총토요일수.ToString())
        TryPutField(hwp, "총일요일", 총일요일수.ToString())
        TryPutField(hwp, "총순수공휴일", 총순수공휴일수.ToString())
        TryPutField(hwp, "총재량수", 총재량수.ToString())
        TryPutField(hwp, "총방학일수", 총방학일수.ToString())
        TryPutField(hwp, "휴합계", 총휴합계.ToString())

        TryPutField(hwp, "연간수업일수", 총수업일수.ToString())
        TryPutField(hwp, "1학기수업일수", 수업일수_1학기.ToString())
        TryPutField(hwp, "2학기수업일수", 수업일수_2학기.ToString())


        '-------------------------------------------------------------------------
        ' 5. 학사 날짜 및 기간 텍스트
        '-------------------------------------------------------------------------
        TryPutField(hwp, "시업식", FormatHaksaDate(시업식))
        TryPutField(hwp, "입학식", FormatHaksaDate(입학식))
        TryPutField(hwp, "여름방학식", FormatHaksaDate(여름방학식))
        TryPutField(hwp, "여름개학식", FormatHaksaDate(여름개학식))
        TryPutField(hwp, "겨울방학식", FormatHaksaDate(겨울방학식))
        TryPutField(hwp, "겨울개학식", FormatHaksaDate(겨울개학식))
        TryPutField(hwp, "졸업식", FormatHaksaDate(졸업식))
        TryPutField(hwp, "종업식", FormatHaksaDate(종업식))

        ' 여름방학 기간
        If 여름방학식 <> DateTime.MinValue AndAlso 여름개학식 <> DateTime.MinValue Then
            TryPutField(hwp, "여름방학기간", 기간텍스트(여름방학식.AddDays(1), 여름개학식.AddDays(-1)))
        End If

        ' 겨울방학 기간
        If 겨울방학식 <> DateTime.MinValue AndAlso 겨울개학식 <> DateTime.MinValue Then
            Dim start = 겨울방학식.AddDays(1)
            Dim [end] = 겨울개학식.AddDays(-1)
            ' A value of 0 or more here means the range holds at least one day, the same condition
            ' as the count > 0 test in `FillHaksa2Fields`.
            Dim days As Integer = ([end] - start).Days
            If days >= 0 Then
                TryPutField(hwp, "겨울방학기간", 기간텍스트(start, [end]))
            Else
                TryPutField(hwp, "겨울방학기간", "")
            End If
        End If

        ' 학년말방학 기간 (다음해 2월 28/29일)
        If 종업식 <> DateTime.MinValue Then
            Dim start = 종업식.AddDays(1)
            Dim [end] As DateTime
            Try
                [end] = New DateTime(year + 1, 2, If(DateTime.IsLeapYear(year + 1), 29, 28))
            Catch
                [end] = New DateTime(year + 1, 2, 28)
            End Try
            TryPutField(hwp, "학년말방학", 기간텍스트(start, [end]))
        End If

        '-------------------------------------------------------------------------
        ' 6. 기타 요약 항목 (개교기념일/자율휴업일 전체 나열)
        '-------------------------------------------------------------------------
        ' 개교기념일
        Dim 개교기념일 = 공휴일사전.Where(Function(pair) pair.Value.Item1.Contains("개교")).Select(Function(pair) pair.Key).LastOrDefault()

        ' 자율휴업일 (재량휴업일)
        Dim 재량휴업일list = 공휴일사전.Where(Function(pair) pair.Value.Item2) _
                                            .Select(Function(pair) $"{pair.Key.Month}.{pair.Key.Day}") _
                                            .ToList()

        If 개교기념일 <> DateTime.MinValue Then
            TryPutField(hwp, "개교기념일", FormatHaksaDate(개교기념일))
        End If

        If 재량휴업일list.Count > 0 Then
            TryPutField(hwp, "자율휴업일", String.Join(", ", 재량휴업일list))
        End If

        ' 공휴메모 - 날짜순 정렬
        Dim sb As New System.Text.StringBuilder()
        ' Each memo entry has the form "{name}{M}/{D}.{weekday char}", and entries are joined with
        ' ", " in ascending date order.
        For Each 날짜 In 공휴일사전.Keys.OrderBy(Function(k) k).ToList() ' 날짜순 정렬
            If sb.Length > 0 Then sb.Append(", ")
            Dim 요일 = 요일한글(날짜)
            sb.AppendFormat("{0}{1}/{2}.{3}", 공휴일사전(날짜).Item1, 날짜.Month, 날짜.Day, 요일)
        Next

        TryPutField(hwp, "공휴메모", sb.ToString())

        If 개교기념일 <> DateTime.MinValue Then
            TryPutField(hwp, "개교합", "1")
        End If

    End Sub

    Private Function 요일한글(ByVal d As DateTime) As String
        ' DayOfWeek runs from Sunday = 0 to Saturday = 6, which matches the order of the seven
        ' characters starting with "일".
        Return "일월화수목금토".Substring(CInt(d.DayOfWeek), 1)
    End Function

    Private Function 기간텍스트(ByVal 시작 As DateTime, ByVal 끝 As DateTime) As String
        ' Months and days are not padded; for example, 7.25 and 8.18 give "7.25 ~ 8.18".
        Return String.Format("{0}.{1} ~ {2}.{3}", 시작.Month, 시작.Day, 끝.Month, 끝.Day)
    End Function

    ' 날짜별 표시 항목 (공휴일, 학년 행사, 학사일정)
    Private Function 일자별표시사전() As Dictionary(Of DateTime, List(Of String))
        Dim 사전 As New Dictionary(Of DateTime, List(Of String))()

        ' 공휴일 시트
        Dim sheet = fpGonghyu.ActiveSheet
        For r As Integer = 0 To sheet.RowCount - 1
            Dim 날짜문자 As String = SafeGet(sheet, r, 1)
            Dim 내용 As String = SafeGet(sheet, r, 3)

            If 날짜문자 = "" OrElse 내용 = "" Then Continue For

            Dim 날짜 As DateTime
            If Not TryParseKoreanDate(날짜문자, 날짜) Then Continue For

            If Not 사전.ContainsKey(날짜) Then 사전(날짜) = New List(Of String)()
            사전(날짜).Add(내용)
        Next

        ' 학년 행사
        Try
            Dim 행사표 As DataTable = EasyEduDb.Get학년행사(thak)
            If 행사표 IsNot Nothing Then
                For Each row As DataRow In 행사표.Rows
                    Dim 행사일 As DateTime
                    ' Event dates are parsed with DateTime.TryParse under the current culture, not
                    ' with `TryParseKoreanDate`; rows that fail to parse or have a blank name are
                    ' skipped.
                    If Not DateTime.TryParse(row("날짜").ToString(), 행사일) Then Continue For

                    Dim 행사명 As String = row("행사명").ToString()
                    If String.IsNullOrWhiteSpace(행사명) Then Continue For

                    If Not 사전.ContainsKey(행사일) Then 사전(행사일) = New List(Of String)()
                    사전(행사일).Add(행사명)
                Next
            End If
        Catch ex As Exception
        End Try

        ' 학사일정 시트
        Dim haksaSheet = fpHaksa.ActiveSheet
        ' Reads column 2 of rows 1–10 of the schedule sheet, and row k + 1 is paired with
        ' `haksaItems(k)`. If `haksaItems` is shorter, the date key is still created but gets no
        ' label.
        For k As Integer = 0 To 9
            Dim 값 As String = SafeGet(haksaSheet, k + 1, 2)
            If 값 = "" Then Continue For

            Dim 학사일 As DateTime
            If Not TryParseKoreanDate(값, 학사일) Then Continue For

            If Not 사전.ContainsKey(학사일) Then 사전(학사일) = New List(Of String)()
            If k < haksaItems.Length Then 사전(학사일).Add(haksaItems(k))
        Next

        Return 사전
    End Function

    Private Function FormatHaksaDate(ByVal d As DateTime) As String
        ' An unset date gives an empty string; otherwise the result is the year, zero-padded month
        ' and zero-padded day joined by dots, followed by the weekday in parentheses, e.g. month
        ' 7, day 5 → "…07.05(…)".
        If d = DateTime.MinValue Then
            Return ""
        Else
            Return String.Format("{0}.{1}.{2}({3})", d.Year, d.Month.ToString("D2"), d.Day.ToString("D2"), 요일한글(d))
        End If
    End Function


End Class
End Namespace
