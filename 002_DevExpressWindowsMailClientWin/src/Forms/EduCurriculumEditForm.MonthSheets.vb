' Splits a curriculum sheet into per-month sheets, builds a per-subject progress table from the
' active sheet of fpSpread, and derives a month number from a YearGridEntry. 월별조각 walks the source
' rows once and starts a new sheet whenever the month prefix in column 1 changes. Build과목표시트 reads
' rows from 자료시작행 onward and replaces some of them with entries from the non-curricular map or the
' 전담 map, matched on a key built from the row header. Exceptions are swallowed: the splitter
' returns the sections gathered so far, and the table builder returns Nothing.
Imports System.IO
Imports System.Web
Imports DevExpress.Utils.MVVM.Services
Imports DevExpress.XtraGrid.Views.BandedGrid.ViewInfo
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam
Imports DevExpress.WindowsMailClient.Win.Modules.YearTime
Imports FarPoint.Win.Spread

Namespace Forms
    Partial Public Class EduCurriculumEditForm
        Inherits EduXtraForm

        ' 시트를 월 단위 조각으로 나누기 (첫 열의 "월." 접두로 구분)
        Private Function 월별조각(src As SheetView, 접두 As String) As List(Of Tuple(Of String, String))
            ' The copier carries the source sheet, the title prefix and the Sections list that is
            ' returned at the end.
            Dim 헤더 As New SheetHeaderCopier()
            헤더.SourceSheet = src
            헤더.TitlePrefix = 접두
            헤더.Sections = New List(Of Tuple(Of String, String))()
            Try
                Dim 조각 As New MonthSection()
                조각.Header = 헤더
                조각.MonthText = ""
                조각.Sheet = Nothing
                ' Both delegates are created once and reused for every month change and for the
                ' final flush after the loop.
                Dim 헤더복사 As Action(Of SheetView) = AddressOf 조각.Header.CopyHeaderRow
                Dim 조각추가 As Action = AddressOf 조각.AddMonthSection
                ' Row 0 is skipped; scanning starts at row 1.
                For 행 As Integer = 1 To 조각.Header.SourceSheet.RowCount - 1
                    Dim 값 As String = If(조각.Header.SourceSheet.Cells(행, 1).Value?.ToString(), "").Trim()
                    Dim 월 As String = ""
                    ' Example: "3. 입학식" has its dot at index 1, so the month is "3". A missing dot
                    ' or a leading dot gives an empty month.
                    Dim 점 As Integer = 값.IndexOf("."c)
                    If 점 > 0 Then 월 = 값.Substring(0, 점).Trim()
                    ' A row with no month prefix stays in the current month, so continuation rows
                    ' are not split off.
                    If 월 = "" Then 월 = 조각.MonthText
                    ' The previous section is flushed before switching. On the first row with a
                    ' prefix this also runs while Sheet is still Nothing and MonthText is "".
                    If 월 <> 조각.MonthText Then
                        조각추가()
                        조각.MonthText = 월
                        조각.Sheet = New SheetView()
                        헤더복사(조각.Sheet)
                    End If
                    ' Covers leading rows that have no month prefix, which would otherwise be
                    ' written to a Nothing sheet.
                    If 조각.Sheet Is Nothing Then
                        조각.Sheet = New SheetView()
                        헤더복사(조각.Sheet)
                    End If
                    조각.Sheet.RowCount += 1
                    Dim 새행 As Integer = 조각.Sheet.RowCount - 1
                    ' Each cell copies its value, back and fore colors and horizontal alignment,
                    ' but not its font.
                    For 열 As Integer = 0 To 조각.Header.SourceSheet.ColumnCount - 1
                        조각.Sheet.Cells(새행, 열).Value = 조각.Header.SourceSheet.Cells(행, 열).Value
                        조각.Sheet.Cells(새행, 열).BackColor = 조각.Header.SourceSheet.Cells(행, 열).BackColor
                        조각.Sheet.Cells(새행, 열).ForeColor = 조각.Header.SourceSheet.Cells(행, 열).ForeColor
                        조각.Sheet.Cells(새행, 열).HorizontalAlignment = 조각.Header.SourceSheet.Cells(행, 열).HorizontalAlignment
                    Next
                Next
                조각추가()
            Catch ex As Exception
            End Try
            Return 헤더.Sections
        End Function

        ' 과목별 진도표 시트 만들기 (f2: 관련지도영역, ts: 시수, tp: 평가계획, th: 성취기준)
        Private Function Build과목표시트(fmt As String) As SheetView
            Try
                ' With no sheet to read, the result is Nothing, which is the same result as when
                ' there are no data rows.
                If fpSpread.Sheets.Count = 0 OrElse fpSpread.ActiveSheet Is Nothing Then
                    Return Nothing
                End If
                Dim 원본 As SheetView = fpSpread.ActiveSheet
                Dim 창체 As Boolean = Is창체양식()
                Dim 열 = 고정열()
                Dim 영역모드 As Boolean = fmt = "f2"
                ' The order-number column is 0 on the 창체 layout and 20 otherwise. The subject
                ' column likewise comes from a different item of the 고정열 tuple.
                Dim 순열 As Integer = If(창체, 0, 20)
                Dim 과목열 As Integer = If(창체, 열.Item1, 열.Item2)
                Dim 영역열 As Integer = 5
                Dim 비교과맵 = YearTimetableForm.비교과시각맵(thak, tban)
                Dim 전담맵 = 전담상세맵()
                Dim 시수모드 As Boolean = fmt = "ts"

                ' The header list and the per-row 칸 list must add columns under the same
                ' conditions and in the same order, or values land under the wrong headers.
                Dim 열목록 As New List(Of Tuple(Of String, Integer))()
                열목록.Add(Tuple.Create("순", 42))
                열목록.Add(Tuple.Create("적용날짜", 92))
                If 창체 AndAlso Not 시수모드 Then 열목록.Add(Tuple.Create("영역", 110))
                열목록.Add(Tuple.Create("단원명", 180))
                If Not 시수모드 Then 열목록.Add(Tuple.Create("학습주제", 340))
                열목록.Add(Tuple.Create("차시", 56))
                ' The ts format drops the 학습주제 column and adds a running count column.
                If 시수모드 Then 열목록.Add(Tuple.Create("누계", 56))
                If fmt = "tp" Then 열목록.Add(Tuple.Create("평가계획", 240))
                If fmt = "th" Then 열목록.Add(Tuple.Create("성취기준", 320))
                If 영역모드 Then
                    열목록.Add(Tuple.Create("관련지도영역1", 130))
                    열목록.Add(Tuple.Create("관련지도영역2", 130))
                    열목록.Add(Tuple.Create("관련지도영역3", 130))
                    열목록.Add(Tuple.Create("비고", 150))
                End If

                Dim 결과 As New SheetView()
                결과.ColumnCount = 열목록.Count
                결과.RowCount = 1
                Dim 출력행 As Integer, 누계 As Integer
                ' Row 0 becomes a styled header row. Data rows start at 출력행 = 1.
                For x As Integer = 0 To 열목록.Count - 1
                    결과.Columns(x).Width = 열목록(x).Item2
                    결과.Cells(0, x).Value = 열목록(x).Item1
                    결과.Cells(0, x).BackColor = Color.FromArgb(52, 96, 148)
                    결과.Cells(0, x).ForeColor = Color.White
                    결과.Cells(0, x).Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
                    결과.Cells(0, x).HorizontalAlignment = CellHorizontalAlignment.Center
                Next
                출력행 = 1
                누계 = 0

                For 행 As Integer = 자료시작행() To 원본.RowCount - 1
                    Dim 과목 As String = SafeGet(원본, 행, 과목열).Trim()
                    Dim 주제 As String = SafeGet(원본, 행, 열.Item4).Trim()
                    Dim 차시 As String = SafeGet(원본, 행, 열.Item3).Trim()
                    Dim 날짜 As String = ""
                    Try
                        날짜 = If(원본.RowHeader.Cells(행, 0).Value?.ToString(), "").Trim()
                    Catch ex As Exception
                    End Try
                    ' "미적용" in the row header is treated as no date, so that row gets no lookup
                    ' key.
                    If 날짜 = "미적용" Then 날짜 = ""
                    Dim 시각키 As String = ""
                    Dim 배경 As Color, 글자 As Color
                    Dim 대체행 As Boolean
                    Dim 칸 As List(Of String)
                    If 날짜 <> "" Then
                        Dim 날짜키 As String = RowHeaderToDateKey(원본, 행)
                        If 날짜키 <> "" Then
                            Dim 키조각 As String() = 날짜키.Split("|"c)
                            Dim 일자 As DateTime
                            ' The first key part is reparsed into month.day without leading zeros,
                            ' then the second part is appended. Month 3, day 5 with part "2" gives
                            ' "3.5|2".
                            If DateTime.TryParse(키조각(0), 일자) Then 시각키 = 일자.Month & "." & 일자.Day & "|" & 키조각(1)
                        End If
                    End If
                    배경 = Color.Empty
                    글자 = Color.Empty
                    대체행 = False
                    ' The non-curricular map takes precedence over the 전담 map when both contain
                    ' the key.
                    If 시각키 <> "" AndAlso 비교과맵.ContainsKey(시각키) Then
                        과목 = 비교과맵(시각키).Item1
                        주제 = 비교과맵(시각키).Item2 & If(비교과맵(시각키).Item3 <> "", "  (담당: " & 비교과맵(시각키).Item3 & ")", "")
                        배경 = AppSettings.ClrBigyoRowBg
                        글자 = AppSettings.ClrBigyoRowFg
                        대체행 = True
                    ElseIf 시각키 <> "" AndAlso 전담맵.ContainsKey(시각키) Then
                        Dim 전담과목 As String = ""
                        Dim 전담기타 As String = ""
                        JeondamCell.Split(전담맵(시각키).Item2, 전담과목, 전담기타)
                        과목 = "전담 수업" & If(전담과목 <> "", " (" & 전담과목 & ")", "")
                        주제 = "전담 " & 전담맵(시각키).Item1 & " 선생님 수업"
                        배경 = AppSettings.ClrJeondamRowBg
                        글자 = AppSettings.ClrJeondamRowFg
                        대체행 = True
                    Else
                        Try
                            Dim 헤더색 As Color = 원본.RowHeader.Cells(행, 0).BackColor
                            ' Only a row-header color that is set, not white and not the disabled
                            ' background is carried over to the output row.
                            If Not 헤더색.IsEmpty AndAlso 헤더색.ToArgb() <> Color.White.ToArgb() AndAlso 헤더색.ToArgb() <> AppSettings.ClrDisabledBg.ToArgb() Then
                                배경 = 헤더색
                                글자 = 원본.RowHeader.Cells(행, 0).ForeColor
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                    ' Rows with no subject, topic or 차시 are dropped, and they do not advance 누계 or
                    ' 출력행.
                    If 과목 = "" AndAlso 주제 = "" AndAlso 차시 = "" Then
                        Continue For
                    End If
                    결과.RowCount += 1
                    누계 += 1
                    칸 = New List(Of String)()
                    칸.Add(SafeGet(원본, 행, 순열).Trim())
                    칸.Add(날짜)
                    ' The area column is read from fixed column 5 of the source.
                    If 창체 AndAlso Not 시수모드 Then 칸.Add(SafeGet(원본, 행, 영역열).Trim())
                    칸.Add(과목)
                    If Not 시수모드 Then 칸.Add(주제)
                    칸.Add(If(대체행, "", 차시))
                    ' 누계 counts the emitted rows, so in ts mode it numbers the output rows 1, 2, 3
                    ' and so on.
                    If 시수모드 Then 칸.Add(누계.ToString())
                    If fmt = "tp" Then 칸.Add(If(대체행, "", SafeGet(원본, 행, 열.Item7).Trim()))
                    If fmt = "th" Then 칸.Add(If(대체행, "", SafeGet(원본, 행, HaekColumn()).Trim()))
                    If 영역모드 Then
                        칸.Add(If(대체행, "", SafeGet(원본, 행, 열.Item8).Trim()))
                        칸.Add(If(대체행, "", SafeGet(원본, 행, 열.Item9).Trim()))
                        칸.Add(If(대체행, "", SafeGet(원본, 행, 열.Item10).Trim()))
                        칸.Add(If(대체행, "", SafeGet(원본, 행, 열.Item11).Trim()))
                    End If
                    For 열번호 As Integer = 0 To 칸.Count - 1
                        결과.Cells(출력행, 열번호).Value = 칸(열번호)
                        If Not 배경.IsEmpty Then
                            결과.Cells(출력행, 열번호).BackColor = 배경
                            결과.Cells(출력행, 열번호).ForeColor = 글자
                        End If
                        Dim 가운데 As Boolean
                        Select Case 열번호
                            ' The order and date columns are always centered. Any other column is
                            ' centered only if its header is "차시".
                            Case 0, 1
                                가운데 = True
                            Case Else
                                가운데 = 열목록(열번호).Item1 = "차시"
                        End Select
                        If 가운데 Then 결과.Cells(출력행, 열번호).HorizontalAlignment = CellHorizontalAlignment.Center
                    Next
                    출력행 += 1
                Next
                ' Only the header row was written, so there is no table to return.
                If Not 출력행 > 1 Then
                    Return Nothing
                End If
                Return 결과
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ' 항목의 월 얻기 (날짜가 없으면 "월." 문자열에서)
        Private Function 월뽑기(en As YearGridEntry) As Integer
            ' DateTime.MinValue marks an entry that has no parsed date.
            If en.EntryDate <> DateTime.MinValue Then
                Return en.EntryDate.Month
            Else
                Dim 날짜문자 As String = If(en.DateStr, "")
                Dim 점 As Integer = 날짜문자.IndexOf("."c)
                Dim 월 As Integer = 0
                ' Example: "11.3" gives 11. Text without a dot before its first character, or with
                ' a non-numeric prefix, leaves 0.
                If 점 > 0 Then Integer.TryParse(날짜문자.Substring(0, 점), 월)
                Return 월
            End If
        End Function

    End Class
End Namespace
