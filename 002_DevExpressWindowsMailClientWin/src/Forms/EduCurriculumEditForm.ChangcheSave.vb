' Saves the combined 창체 summary sheet. Rows of the active spreadsheet are grouped by the subject
' token in each row-header tag. Each group is merged row by row into what the DB already holds for
' that subject, written out as a hand-built JSON string with a "rows" array of "cells", and saved
' both as JSON and as a table form. Curr행읽기 parses that same "rows"/"cells" shape back out, and
' Run종합저장검증 uses both to push a marker through a real save and restore. The shared flag _종합저장조용 is
' set by the verification so SaveChangcheSummary skips its message boxes, and it is reset in
' Finally.
Imports System.Text
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class EduCurriculumEditForm
    Inherits EduXtraForm


#Region "창체 종합 저장"

    ''' <summary>고정시간 버튼 상태(활성·보임·부모)와 앞쪽 행들의 값을 진단용 문자열로 만든다.</summary>
    Friend Function DumpFixProbe() As String
        ' The whole dump sits inside one Try, so an exception is appended to the text instead of
        ' escaping, and the partial report gathered so far is still returned.
        Dim sb As New System.Text.StringBuilder()
        Try
            sb.AppendLine("=== fixprobe === " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & "  과목=" & currentSubject & "(" & currentSubjectName & ") 학기=" & hakki & " 학년=" & CStr(thak) & " 반=" & CStr(tban))
            sb.AppendLine("btn고정시간: Enabled=" & CStr(btn고정시간.Enabled) & " Visible=" & CStr(btn고정시간.Visible) & " 부모=" & If(btn고정시간.Parent Is Nothing, "없음", btn고정시간.Parent.Name))
            If fpSpread.Sheets.Count = 0 Then
                sb.AppendLine("Sheets=0 — 조용히 Return 하는 분기!")
                Return sb.ToString()
            End If
            Dim sheet = fpSpread.ActiveSheet
            sb.AppendLine("ActiveRowIndex=" & CStr(sheet.ActiveRowIndex) & " 선택범위=" & CStr(sheet.GetSelections().Length))
            ' 고정열 returns a tuple, and only Item1, Item3 and Item4 are reported, labelled unit,
            ' chasi and topic.
            Dim 열들 = 고정열()
            sb.AppendLine("고정열: unit=" & CStr(열들.Item1) & " chasi=" & CStr(열들.Item3) & " topic=" & CStr(열들.Item4) & " (창체양식=" & CStr(Is창체양식()) & ")")
            ' 1~14행(행번호 0은 표머리)의 값을 덤프
            Dim lastRow As Integer = Math.Min(14, sheet.RowCount - 1)
            ' The dump is capped at row 14. A sheet of 6 rows gives Math.Min(14, 5) = 5, so rows 1
            ' to 5 are printed, and a one-row sheet prints none.
            For r As Integer = 1 To lastRow
                Dim ds As String = ""
                Try
                    ' The row-header value is read in its own Try, so a missing header cell leaves
                    ' ds empty instead of aborting the loop.
                    If sheet.RowHeader.Columns.Count > 0 Then ds = Convert.ToString(sheet.RowHeader.Cells(r, 0).Value)
                Catch
                End Try
                Dim colU As String = SafeGet(sheet, r, 열들.Item1)
                Dim colC As String = SafeGet(sheet, r, 열들.Item3)
                Dim colP As String = SafeGet(sheet, r, 열들.Item4)
                ' Column 29 is read only when the sheet has more than 29 columns; otherwise an
                ' empty string is shown.
                Dim col교과 As String = If(sheet.ColumnCount > 29, SafeGet(sheet, r, 29), "")
                ' The fixed state is judged from the fore color of the row's first cell.
                Dim 이미고정 As Boolean = IsFixedColor(sheet.Cells(r, 0).ForeColor)
                ' If(Tag, "") substitutes an empty string for a Nothing tag, so ToString is never
                ' called on Nothing.
                Dim rowTag As String = If(sheet.Rows(r).Tag, "").ToString()
                ' 시간표과목 is fed the row-header value ds, not the row tag.
                Dim 과목태그토큰 As String = 시간표과목(ds)
                sb.AppendLine("r" & CStr(r) & " 적용날짜=[" & ds & "] unit=[" & colU & "] chasi=[" & colC & "] topic=[" & colP & "] 교과=[" & col교과 & "] 이미고정=" & CStr(이미고정) & " 행Tag=[" & rowTag & "] 시간표과목=[" & 과목태그토큰 & "]")
            Next
        Catch ex As Exception
            sb.AppendLine(ex.ToString())
        End Try
        Return sb.ToString()
    End Function

    ''' <summary>창체 종합 저장 검증 — 한 줄에 표식을 붙여 실제 DB에 저장하고 되돌린 뒤 결과를 jongsave.log 에 남기고 창을 닫는다.</summary>
    Private Sub Run종합저장검증()
        Dim 표식 As String = "◆검증◆"
        Dim sb As New System.Text.StringBuilder()
        ' Only these four subject tokens are counted before and after the saves, even if the sheet
        ' holds rows with other tags.
        Dim 네과목 = New String() {"자", "동", "진", "기"}

        Try
            ' Baseline row count per subject, read from the DB before any save, to compare against
            ' after each of the two saves.
            Dim 기저장줄수 As New Dictionary(Of String, Integer)
            ' Uses the same term rule as SaveChangcheSummary, so both read and write the same DB
            ' key: any "1" in hakki selects the first term.
            Dim 전후구분자 As String = If(hakki.Contains("1"), "1학기", "2학기")
            sb.AppendLine(String.Format("=== 창체(종합) 합쳐 저장 검증 {0:yyyy-MM-dd HH:mm:ss} · {1}학년 {2}반 {3} ===", DateTime.Now, thak, tban, 전후구분자))

            ' ① 저장 전 DB 줄 수 기억
            For Each 과목 In 네과목
                기저장줄수(과목) = Curr행읽기(EasyEduDb.Get교육과정2(thak, 전후구분자, 과목, tyear)).Count
            Next
            sb.AppendLine("저장 전 줄 수: " & String.Join(" · ", 네과목.Select(Function(t) t & " " & 기저장줄수(t) & "줄")))

            ' 종합 화면 띄우기
            If allTabButtons.ContainsKey("종") Then
                ' Showing the tab and calling its click handler directly switches the grid to the
                ' combined view before the target row is searched. If the key is absent, the
                ' current sheet is used as it is.
                allTabButtons("종").Visible = True
                OnSubjectTabClick(allTabButtons("종"), EventArgs.Empty)
            End If

            Dim fp = fpSpread.ActiveSheet
            If fp Is Nothing Then
                sb.AppendLine("시트 없음 — 중단")
                ' Exit Try skips the remaining checks, but Finally, the log write and Close below
                ' still run.
                Exit Try
            End If

            ' 3열이 빈 칸이 아닌 첫 줄 찾기
            Dim 대상행 As Integer = -1
            ' Row 0 is skipped, and the first row with non-blank column 3 becomes the target.
            For r As Integer = 1 To fp.RowCount - 1
                If SafeGet(fp, r, 3).Trim() <> "" Then
                    대상행 = r
                    Exit For
                End If
            Next
            If 대상행 < 0 Then
                sb.AppendLine("고칠 줄이 없음 — 중단")
                Exit Try
            End If
            Dim 원문 As String = SafeGet(fp, 대상행, 3)
            Dim 과목토큰 As String = ""
            Try
                ' The row-header tag is the token SaveChangcheSummary groups by. Here it is only
                ' logged.
                If fp.RowHeader.Cells(대상행, 0).Tag IsNot Nothing Then 과목토큰 = fp.RowHeader.Cells(대상행, 0).Tag.ToString()
            Catch
            End Try
            sb.AppendLine(String.Format("고칠 줄 r{0} (과목 {1}): '{2}'", 대상행, 과목토큰, 원문))

            ' 저장 완료 알림 끄기
            _종합저장조용 = True
            ' 표식을 붙여 저장하고 DB에 반영되었는지 확인
            fp.Cells(대상행, 3).Value = 원문 & 표식
            ' The first save writes the marked text, and each subject is then re-read from the DB.
            SaveChangcheSummary()
            Dim 줄수그대로 As Boolean = True
            Dim 표식들어갔나 As Boolean = False
            For Each 과목 In 네과목
                Dim 다시 = Curr행읽기(EasyEduDb.Get교육과정2(thak, 전후구분자, 과목, tyear))
                ' Counts rows in which any cell contains the marker, treating a Nothing cell as
                ' empty.
                Dim 표식수 = 다시.Where(Function(t) t.Any(Function(각칸) (If(각칸, "")).Contains(표식))).Count()
                ' A changed row count means the merge dropped or added rows, which the second
                ' check reports.
                If 다시.Count <> 기저장줄수(과목) Then 줄수그대로 = False
                If 표식수 > 0 Then 표식들어갔나 = True
                sb.AppendLine(String.Format("  {0}: {1}줄 → {2}줄  (고친 표시 {3}개)", 과목, 기저장줄수(과목), 다시.Count, 표식수))
            Next
            sb.AppendLine("① 고친 내용이 들어갔나 : " & If(표식들어갔나, "OK", "실패"))
            sb.AppendLine("② 줄 수가 그대로인가 : " & If(줄수그대로, "OK", "실패 — 안 보이던 줄이 사라졌다"))

            ' 원문으로 되돌려 다시 저장
            fp.Cells(대상행, 3).Value = 원문
            ' The second save writes the original text back. Restoration passes only if every
            ' subject's count equals the baseline and no cell still holds the marker.
            SaveChangcheSummary()
            Dim 되돌렸나 As Boolean = True
            For Each 과목 In 네과목
                Dim 복원 = Curr행읽기(EasyEduDb.Get교육과정2(thak, 전후구분자, 과목, tyear))
                If 복원.Count <> 기저장줄수(과목) Then 되돌렸나 = False
                If 복원.Any(Function(t) t.Any(Function(각칸) (If(각칸, "")).Contains(표식))) Then 되돌렸나 = False
            Next
            sb.AppendLine("③ 원래대로 되돌렸나 : " & If(되돌렸나, "OK", "실패 — 손으로 확인 필요"))
            sb.AppendLine(If(표식들어갔나 AndAlso 줄수그대로 AndAlso 되돌렸나, "=== 성공 ===", "=== 실패 ==="))
        Catch ex As Exception
            sb.AppendLine("예외: " & ex.ToString())
        Finally
            ' Reset in Finally so later interactive saves show their messages again, even after an
            ' exception.
            _종합저장조용 = False
        End Try

        Try
            ' The log is written beside the executable in UTF-8 with a byte order mark, and a
            ' write failure is swallowed.
            System.IO.File.WriteAllText(System.IO.Path.Combine(Application.StartupPath, "jongsave.log"), sb.ToString(), New System.Text.UTF8Encoding(True))
        Catch
        End Try
        Try
            ' The form closes after every run, whether the checks passed or not.
            MyBase.Close()
        Catch
        End Try
    End Sub

    ''' <summary>교육과정 JSON의 "rows" 배열에서 각 행의 cells 배열을 읽어 온다.</summary>
    Private Function Curr행읽기(json As String) As List(Of String())
        Dim result As New List(Of String())
        ' Nothing, or a string of ten characters or fewer, gives an empty list.
        If json Is Nothing OrElse json.Length <= 10 Then Return result
        Try
            ' The key is matched literally with no space after the colon, so only the compact form
            ' that SaveChangcheSummary writes is found.
            Dim key As String = """rows"":["
            Dim pos As Integer = json.IndexOf(key)
            If pos < 0 Then Return result
            pos += key.Length
            Dim p As Integer = pos
            While p < json.Length
                ' Skips whitespace and commas between row objects.
                While p < json.Length AndAlso (json(p) = " "c OrElse json(p) = ","c OrElse json(p) = vbCr(0) OrElse json(p) = vbLf(0) OrElse json(p) = vbTab(0))
                    p += 1
                End While
                If p >= json.Length Then Exit While
                ' A closing bracket ends the array normally. Any other character that is not an
                ' opening brace stops the scan and keeps the rows read so far.
                If json(p) = "]"c Then Exit While
                If json(p) <> "{"c Then Exit While
                ' CurrFindMatchingBrace gives the index of the brace closing this object, and a
                ' negative result stops the scan.
                Dim closePos As Integer = CurrFindMatchingBrace(json, p)
                If closePos < 0 Then Exit While
                Dim rowJson As String = json.Substring(p, closePos - p + 1)
                p = closePos + 1
                ' Only each object's cells array is kept and seq is ignored. A row without cells
                ' is skipped, so the list can be shorter than the number of objects.
                Dim cells As String() = CurrExtractJsonArray(rowJson, "cells")
                If cells IsNot Nothing Then result.Add(cells)
            End While
        Catch
        End Try
        ' After any exception, the rows parsed before it are still returned.
        Return result
    End Function

    ''' <summary>
    ''' Saves every subject group of the active sheet. Rows tagged "창", or with no tag, are never
    ''' saved.
    ''' </summary>
    Private Sub SaveChangcheSummary()
        Me.Cursor = Cursors.WaitCursor
        Try
            ' This Return sits inside Try, so Finally still resets the cursor.
            If fpSpread.Sheets.Count = 0 Then Return
            Dim sheet As SheetView = fpSpread.ActiveSheet
            Dim 전후구분자 As String = If(hakki.Contains("1"), "1학기", "2학기")

            ' 1) 시트 행을 tag(과목토큰)별 그룹핑 수집
            Dim 과목묶음 As New Dictionary(Of String, List(Of Integer))
            For r As Integer = 1 To sheet.RowCount - 1
                Dim tagStr As String = ""
                Try
                    Dim tagObj = sheet.RowHeader.Cells(r, 0).Tag
                    If tagObj IsNot Nothing Then tagStr = tagObj.ToString().Trim()
                Catch
                End Try
                If tagStr = "창" OrElse String.IsNullOrEmpty(tagStr) Then Continue For

                If Not 과목묶음.ContainsKey(tagStr) Then 과목묶음(tagStr) = New List(Of Integer)
                과목묶음(tagStr).Add(r)
            Next

            Dim savedCount = 0
            Dim failedCount = 0
            For Each kv In 과목묶음
                Dim 과목 = kv.Key
                Dim 행들 = kv.Value
                Dim 과목풀명 = CurriculumSampleMigrator.GetSubjectFullName(과목)

                ' (a) 스프레드에서 값이 있는 행 데이터 모으기
                Dim 이번행들 As New List(Of String())
                For Each r In 행들
                    Dim hasData = False
                    ' The data test looks only at columns 1 onward, but column 0 is still copied
                    ' into the saved row.
                    For c As Integer = 1 To sheet.ColumnCount - 1
                        If Not String.IsNullOrWhiteSpace(SafeGet(sheet, r, c)) Then
                            hasData = True : Exit For
                        End If
                    Next
                    If Not hasData Then Continue For

                    Dim row(sheet.ColumnCount - 1) As String
                    For c As Integer = 0 To sheet.ColumnCount - 1
                        row(c) = SafeGet(sheet, r, c)
                    Next
                    이번행들.Add(row)
                Next
                ' A subject with no data rows is skipped entirely, leaving its DB contents
                ' untouched.
                If 이번행들.Count = 0 Then Continue For

                ' (b) DB의 기존 데이터 읽기
                Dim 기존행들 = Curr행읽기(EasyEduDb.Get교육과정2(thak, 전후구분자, 과목, tyear))

                ' (c) 행 단위 병합: 내용 있는 기존 행 자리에 편집 행을 차례로 넣고, 남은 편집 행은 뒤에 붙임
                Dim 병합행들 As New List(Of String())
                Dim 편집idx As Integer = 0
                For Each 기존 In 기존행들
                    Dim 행내용있음 = False
                    ' Only the first six cells of an existing row decide whether it has content.
                    Dim 검색끝열 = Math.Min(기존.Length - 1, 5)
                    For c As Integer = 0 To 검색끝열
                        If 기존(c) IsNot Nothing AndAlso 기존(c).Trim() <> "" Then
                            행내용있음 = True : Exit For
                        End If
                    Next
                    ' Edited rows replace existing content rows in order. Existing [A, empty, B]
                    ' with edits [X, Y, Z] gives [X, empty, Y] with Z appended. Existing [A, B, C]
                    ' with edits [X] gives [X, B, C].
                    If 행내용있음 AndAlso 편집idx < 이번행들.Count Then
                        병합행들.Add(이번행들(편집idx))
                        편집idx += 1
                    Else
                        병합행들.Add(기존)
                    End If
                Next
                While 편집idx < 이번행들.Count
                    병합행들.Add(이번행들(편집idx))
                    편집idx += 1
                End While

                ' (d) JSON 문자열 만들기
                Dim 병합JSON As New StringBuilder()
                병합JSON.Append("{""colCount"":")
                병합JSON.Append(sheet.ColumnCount)
                병합JSON.Append(",""rowCount"":")
                병합JSON.Append(병합행들.Count)
                병합JSON.Append(",""rows"":[")
                ' seq numbers rows from 1 in merged order.
                Dim seq = 1
                Dim firstRow = True
                For Each row In 병합행들
                    If Not firstRow Then 병합JSON.Append(",")
                    firstRow = False
                    병합JSON.Append("{""seq"":")
                    병합JSON.Append(seq)
                    병합JSON.Append(",""cells"":[")
                    ' Each row writes its own length, so an existing DB row may carry a different
                    ' cell count than colCount.
                    For c As Integer = 0 To row.Length - 1
                        If c > 0 Then 병합JSON.Append(",")
                        ' Backslash is escaped first so the backslashes added by the later escapes
                        ' are not doubled.
                        Dim val = row(c) : If val Is Nothing Then val = ""
                        병합JSON.Append("""")
                        병합JSON.Append(val.Replace("\", "\\").Replace("""", "\""").Replace(vbCr, "\r").Replace(vbLf, "\n").Replace(vbTab, "\t"))
                        병합JSON.Append("""")
                    Next
                    병합JSON.Append("]}")
                    seq += 1
                Next
                병합JSON.Append("]}")
                Dim 저장할json = 병합JSON.ToString()

                If 저장할json <> "{}" Then
                    ' (e) DB에 JSON으로 저장
                    Try
                        ' A failure here is logged to 130save.log and counted in failedCount; the
                        ' table-form save below still runs.
                        EasyEduDb.Save교육과정2(thak, 전후구분자, 과목, 과목풀명, tyear, 저장할json)
                        ' savedCount counts only the JSON saves.
                        savedCount += 1
                    Catch ex As Exception
                        failedCount += 1
                        Try
                            System.IO.File.AppendAllText(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "130save.log"), DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & "  [실패·종합] " & thak & "학년 " & 전후구분자 & " " & 과목 & " : " & ex.ToString() & vbCrLf, System.Text.Encoding.UTF8)
                        Catch
                        End Try
                    End Try

                    ' (f) 표 형식으로도 저장
                    Try
                        ' A failure of this table-form save is logged but not counted, so it
                        ' affects neither isDirty nor the message shown.
                        EasyEduDb.Save교육과정(thak, 전후구분자, 과목, 과목풀명, tyear, 창체줄들을표로(병합행들))
                    Catch ex As Exception
                        ' 실패 시 로그 기록
                        Try
                            System.IO.File.AppendAllText(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "130save.log"), DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & "  [실패·종합] " & thak & "학년 " & 전후구분자 & " " & 과목 & " : " & ex.ToString() & vbCrLf, System.Text.Encoding.UTF8)
                        Catch
                        End Try
                    End Try
                End If
            Next

            ' isDirty is cleared only when every JSON save succeeded. The footer update and change
            ' event run either way.
            If failedCount = 0 Then isDirty = False
            UpdateFooter()
            RaiseCurriChangedSelf()

            ' Messages are suppressed while the verification runs.
            If Not _종합저장조용 Then
                If failedCount > 0 Then
                    EduMsg.Show(String.Format("창체종합 저장 실패: {0}개 과목", failedCount), "오류",
                                System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                Else
                    EduMsg.Show(String.Format("창체종합 저장 완료! ({0}개 과목)", savedCount), "저장 완료",
                                System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            ' This outer message does not check _종합저장조용, so it appears even during verification.
            EduMsg.Show("창체종합 저장 실패: " & ex.Message, "오류", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub LoadSchoolAutonomySummary()
        ' The returned state is handed to ResumeGridPaint so painting goes back to what it was
        ' before this call.
        Dim wasSuspended = SuspendGridPaint()
        Try
            LoadSchoolAutonomySummaryCore()
        Finally
            ' Runs in Finally so the resize width reset and filter refresh happen even if the core
            ' load throws. A filter failure is swallowed so painting still resumes.
            _lastResizeW = -1
            Try
                UpdateJohoeFilter()
            Catch
            End Try
            ResumeGridPaint(wasSuspended)
        End Try
    End Sub

#End Region

End Class
End Namespace
