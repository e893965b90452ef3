' Maps single-character subject codes from synchronized data to full subject names. It finds the
' header row and the event-name, date and weekday columns near the top of a schedule sheet. It
' also builds text-report diagnostics for FarPoint Spread files. Each report method fills its own
' StringBuilder and returns it as a string: DumpSpread and ScanSpreadColors open the file in a
' hidden FpSpread control that Using disposes, while ScanSpread loads through LoadSpreadFile.
' DumpSpread shows raw cell text for a chosen window, ScanSpreadColors tallies colors per sheet,
' and ScanSpread measures where non-empty cells lie, all reading cell text through SafeGet.
Imports System.Data.SQLite
Imports FarPoint.Win.Spread

Namespace Services
    Partial Public Class ImportVb6DataService

#Region "동기화 과목 코드 전체 매핑"
        ''' <summary>
        ''' 동기화 단일 글자 과목 코드 → 전체 과목명
        ''' </summary>
        Public Shared Function SubjectFullFromCode(code As String) As String
            ' Matching compares the whole string exactly; any code not listed, including
            ' multi-character text or an empty string, falls through to Case Else and comes back
            ' unchanged, so a name that is already full passes through as is.
            Select Case code
                Case "국" : Return "국어"
                Case "수" : Return "수학"
                Case "바" : Return "바른생활"
                Case "슬" : Return "슬기로운생활"
                Case "즐" : Return "즐거운생활"
                Case "사" : Return "사회"
                Case "과" : Return "과학"
                Case "도" : Return "도덕"
                Case "실" : Return "실과"
                Case "체" : Return "체육"
                Case "음" : Return "음악"
                Case "미" : Return "미술"
                Case "영" : Return "영어"
                Case "통" : Return "통합"
                Case "창" : Return "창체"
                Case "자" : Return "창체(자율)"
                Case "동" : Return "창체(동아리)"
                Case "봉" : Return "창체(봉사)"
                Case "진" : Return "창체(진로)"
                Case "입" : Return "입학초기"
                ' Two different codes produce the same name here, so the mapping cannot be
                ' reversed from name back to code.
                Case "융", "학" : Return "학자시간"
                Case Else : Return code
            End Select
        End Function
#End Region

        ''' <summary>
        ''' 상단 4행에서 행사명/날짜/요일 열 자동 감지
        ''' </summary>
        Private Sub DetectHaksaColumns(s As FarPoint.Win.Spread.SheetView,
                                        ByRef headerRow As Integer,
                                        ByRef colName As Integer,
                                        ByRef colDate As Integer,
                                        ByRef colDay As Integer)
            ' Only rows 0-3 and columns 0-6 are searched; Math.Min keeps the bounds inside small
            ' sheets, and a sheet with no rows gives an upper bound of -1 so the loop body never
            ' runs.
            For r = 0 To Math.Min(3, s.RowCount - 1)
                For c = 0 To Math.Min(6, s.ColumnCount - 1)
                    ' Spaces are stripped first so a header typed with spacing between its letters
                    ' still matches.
                    Dim v = SafeGet(s, r, c).Replace(" ", "")
                    ' Later matches overwrite earlier ones in row-major order, so the last
                    ' matching cell wins; any output never matched keeps the value the caller
                    ' passed in, which acts as its default.
                    If v = "행사명" Then
                        colName = c
                        headerRow = r
                    End If
                    If v = "날짜" Then
                        colDate = c
                        headerRow = r
                    End If
                    ' The weekday header sets only its column and never moves headerRow, which
                    ' comes from the name or date header alone.
                    If v = "요일" Then colDay = c
                Next
            Next
        End Sub



#Region "진단 유틸리티"

        ''' <summary>
        ''' 스프레드 파일의 셀 내용을 텍스트로 덤프 (구조 파악용)
        ''' </summary>
        Public Function DumpSpread(filePath As String, maxRows As Integer, maxCols As Integer,
                                   Optional sheetIndex As Integer = -1,
                                   Optional startRow As Integer = 0,
                                   Optional startCol As Integer = 0) As String
            Dim sb As New System.Text.StringBuilder()
            sb.AppendLine("파일: " & filePath)

            Try
                Using sp As New FarPoint.Win.Spread.FpSpread()
                ' The control is kept tiny and invisible because it serves only to load the file
                ' so its cells can be read.
                sp.Size = New Size(10, 10) : sp.Visible = False
                sp.Open(filePath)

                ' 시트 개수와 이름 먼저 출력
                sb.AppendLine("시트 수: " & sp.Sheets.Count)
                ' Every sheet is listed with its size before the dump, whichever sheet is then
                ' chosen for dumping.
                For si As Integer = 0 To sp.Sheets.Count - 1
                    sb.AppendLine("  시트" & si & ": [" & sp.Sheets(si).SheetName & "] " &
                                  sp.Sheets(si).RowCount & "행 × " & sp.Sheets(si).ColumnCount & "열")
                Next

                Dim s As FarPoint.Win.Spread.SheetView
                ' An out-of-range sheetIndex, including the default -1, falls back to the active
                ' sheet.
                If sheetIndex >= 0 AndAlso sheetIndex < sp.Sheets.Count Then
                    s = sp.Sheets(sheetIndex)
                Else
                    s = sp.ActiveSheet
                End If
                sb.AppendLine("── 덤프 시트: [" & s.SheetName & "]" &
                              " r" & startRow & "~ c" & startCol & "~ ──")

                ' The window is clipped to the sheet: with startRow 10, maxRows 5 and 12 rows,
                ' only rows 10 and 11 print, and a maxRows of zero or less prints none; columns
                ' are clipped the same way.
                For r As Integer = startRow To Math.Min(startRow + maxRows - 1, s.RowCount - 1)
                    Dim rowParts As New List(Of String)
                    For c As Integer = startCol To Math.Min(startCol + maxCols - 1, s.ColumnCount - 1)
                        rowParts.Add("c" & c & "=[" & SafeGet(s, r, c) & "]")
                    Next
                    sb.AppendLine("r" & r & ": " & String.Join(" ", rowParts))
                Next
                End Using
            Catch ex As Exception
                ' A failure while opening or dumping becomes one line, and everything appended
                ' before it is still returned.
                sb.AppendLine("로드 실패: " & ex.Message)
            End Try

            Return sb.ToString()
        End Function

        ''' <summary>
        ''' 전체 시트를 돌며 캘린더 색 정보 수집 (모든 색 종류 조사)
        ''' </summary>
        Public Function ScanSpreadColors(filePath As String, sampleMax As Integer) As String
            Dim sb As New System.Text.StringBuilder()
            sb.AppendLine("파일: " & filePath)

            Try
                Using sp As New FarPoint.Win.Spread.FpSpread()
                sp.Size = New Size(10, 10) : sp.Visible = False
                sp.Open(filePath)

                ' Counters and sample lists are created inside this loop, so tallies and the
                ' sampleMax cap restart for each sheet.
                For si As Integer = 0 To sp.Sheets.Count - 1
                    Dim s = sp.Sheets(si)
                    sb.AppendLine("── 시트" & si & " [" & s.SheetName & "] " & s.RowCount & "×" & s.ColumnCount & " ──")

                    Dim bgCount As New Dictionary(Of String, Integer)
                    Dim fgCount As New Dictionary(Of String, Integer)
                    Dim btnBgCount As New Dictionary(Of String, Integer)
                    Dim bgSamples As New List(Of String)
                    Dim btnSamples As New List(Of String)
                    For r As Integer = 0 To s.RowCount - 1
                        For c As Integer = 0 To s.ColumnCount - 1
                            Dim cell = s.Cells(r, c)
                            Dim bg = cell.BackColor
                            Dim fg = cell.ForeColor

                            ' 버튼셀 타입 확인
                            Try
                                ' Only button cells pass this cast; the surrounding Try discards
                                ' any error from reading the cell type so one bad cell does not
                                ' stop the scan.
                                Dim btnType = TryCast(cell.CellType, FarPoint.Win.Spread.CellType.ButtonCellType)
                                If btnType IsNot Nothing Then
                                    Dim btnColor As Color = btnType.ButtonColor
                                    ' The key joins color name, RGB and the visual-style flag, so
                                    ' the same RGB with a different name or flag is counted
                                    ' separately.
                                    Dim key As String = btnColor.Name & "(" & btnColor.R & "," & btnColor.G & "," & btnColor.B & ") vsBack=" & btnType.UseVisualStyleBackColor
                                    If Not btnBgCount.ContainsKey(key) Then btnBgCount(key) = 0
                                    btnBgCount(key) += 1
                                    ' Button cells with an empty color are counted above but never
                                    ' added to the samples.
                                    If btnSamples.Count < sampleMax AndAlso Not btnColor.IsEmpty Then
                                        btnSamples.Add("BTN r" & r & " c" & c & " = [" & SafeGet(s, r, c) & "] " & key)
                                    End If
                                End If
                            Catch
                            End Try

                            ' BackColor (투명 아닌 것)
                            If Not bg.IsEmpty AndAlso bg.A > 0 Then
                                ' Reached only for non-empty backgrounds with alpha above zero;
                                ' the key uses name and RGB but not alpha, so colors differing
                                ' only in alpha share a count.
                                Dim key As String = bg.Name & "(" & bg.R & "," & bg.G & "," & bg.B & ")"
                                If Not bgCount.ContainsKey(key) Then bgCount(key) = 0
                                bgCount(key) += 1
                                If bgSamples.Count < sampleMax Then
                                    bgSamples.Add("BG r" & r & " c" & c & " = [" & SafeGet(s, r, c) & "] " & key)
                                End If
                            End If

                            ' ForeColor (검정 아닌 것만)
                            If Not fg.IsEmpty AndAlso fg.A > 0 AndAlso fg.ToArgb() <> Color.Black.ToArgb() Then
                                ' Black is excluded by ARGB comparison, so any opaque 0,0,0
                                ' foreground is skipped whatever its name; foreground colors are
                                ' tallied but never sampled.
                                Dim key As String = fg.Name & "(" & fg.R & "," & fg.G & "," & fg.B & ")"
                                If Not fgCount.ContainsKey(key) Then fgCount(key) = 0
                                fgCount(key) += 1
                            End If
                        Next
                    Next

                    sb.AppendLine("BackColor 분포 (" & bgCount.Count & "종):")
                    ' Each distribution prints most frequent first; because the sort is stable,
                    ' equal counts keep the dictionary's enumeration order.
                    For Each kv In bgCount.OrderByDescending(Function(x) x.Value)
                        sb.AppendLine("  " & kv.Key & " = " & kv.Value & "칸")
                    Next
                    sb.AppendLine("ForeColor(검정 제외) 분포 (" & fgCount.Count & "종):")
                    For Each kv In fgCount.OrderByDescending(Function(x) x.Value)
                        sb.AppendLine("  " & kv.Key & " = " & kv.Value & "칸")
                    Next
                    sb.AppendLine("버튼셀타입 BackColor 분포 (" & btnBgCount.Count & "종):")
                    For Each kv In btnBgCount.OrderByDescending(Function(x) x.Value)
                        sb.AppendLine("  " & kv.Key & " = " & kv.Value & "칸")
                    Next
                    sb.AppendLine("표본:")
                    For Each sample In bgSamples
                        sb.AppendLine("  " & sample)
                    Next
                    sb.AppendLine("버튼셀 표본:")
                    For Each sample In btnSamples
                        sb.AppendLine("  " & sample)
                    Next
                Next
                End Using
            Catch ex2 As Exception
                ' Unlike DumpSpread, the full exception text, stack trace included, is appended.
                sb.AppendLine("로드 실패: " & ex2.ToString())
            End Try

            Return sb.ToString()
        End Function


        ''' <summary>
        ''' 틀 스프레드의 데이터 분포를 스캔하여 실제 행/열 범위 파악
        ''' </summary>
        Public Function ScanSpread(filePath As String, sampleMax As Integer) As String
            Dim sb As New System.Text.StringBuilder()
            sb.AppendLine("파일: " & filePath)

            ' LoadSpreadFile supplies a single sheet; a Nothing result ends the report early with
            ' only the file line and the failure line.
            Dim sheet As FarPoint.Win.Spread.SheetView = LoadSpreadFile(filePath)
            If sheet Is Nothing Then
                sb.AppendLine("로드 실패")
                Return sb.ToString()
            End If

            sb.AppendLine("RowCount=" & sheet.RowCount & " ColCount=" & sheet.ColumnCount)

            Dim dataCells As Integer = 0
            ' When no cell has text these sentinels stay at Integer.MaxValue and -1 and are
            ' printed that way in the summary.
            Dim minRow As Integer = Integer.MaxValue, maxRow As Integer = -1
            Dim minCol As Integer = Integer.MaxValue, maxCol As Integer = -1
            Dim colHist As New Dictionary(Of Integer, Integer)
            Dim samples As New List(Of String)

            For r As Integer = 0 To sheet.RowCount - 1
                For c As Integer = 0 To sheet.ColumnCount - 1
                    Dim val = SafeGet(sheet, r, c)
                    ' Cells whose SafeGet text is empty are skipped entirely and count toward
                    ' neither bounds nor buckets.
                    If val = "" Then Continue For
                    dataCells += 1
                    If r < minRow Then minRow = r
                    If r > maxRow Then maxRow = r
                    If c < minCol Then minCol = c
                    If c > maxCol Then maxCol = c
                    ' Integer division groups columns into blocks of 40: column 85 gives 85 \ 40 =
                    ' 2, times 40 = 80, reported as 80~119.
                    Dim colBucket = (c \ 40) * 40
                    If Not colHist.ContainsKey(colBucket) Then colHist(colBucket) = 0
                    colHist(colBucket) += 1
                    ' Samples come only from column 8 onward, in row-major order, until sampleMax
                    ' is reached.
                    If samples.Count < sampleMax AndAlso c >= 8 Then
                        samples.Add("r" & r & " c" & c & " = [" & val & "]")
                    End If
                Next
            Next

            sb.AppendLine("비어있지 않은 셀: " & dataCells & "개, 행 " & minRow & "~" & maxRow & ", 열 " & minCol & "~" & maxCol)
            ' Bucket keys are copied and sorted so the histogram prints from the leftmost block to
            ' the rightmost.
            Dim sortedColKeys = New List(Of Integer)(colHist.Keys)
            sortedColKeys.Sort()
            For Each k In sortedColKeys
                sb.AppendLine("  열 " & k & "~" & (k + 39) & ": " & colHist(k) & "개")
            Next

            sb.AppendLine("── c8 이후 표본 " & samples.Count & "건 ──")
            For Each s In samples
                sb.AppendLine(s)
            Next

            Return sb.ToString()
        End Function

#End Region

    End Class
End Namespace
