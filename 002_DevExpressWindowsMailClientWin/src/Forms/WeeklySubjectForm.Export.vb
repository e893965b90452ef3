' Turns the weekly subject sheet on screen into print output and manages the menu toggles that
' shape that output. The export click builds preview HTML from the active sheet; if that works, a
' preview dialog opens and gets delegates that build an HWP, build a DOCX or run the web page. If
' the HTML is empty, it exports directly instead. NewExporter is the single place where form state
' (the unit-name flag, the approval flag, subject groups, hour rows and header texts) is copied
' into a WeeklySubjectHwpExporter. Hidden parts and the approval flag are read from and written to
' HKCU, and per-week pledge text is stored under its own registry key.
Imports System.IO
Imports DevExpress.XtraEditors
Imports DevExpress.WindowsMailClient.Win.Modules.Output
Imports Microsoft.Win32
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils


Namespace Forms
    ' =====================================================================
    ' WeeklySubjectForm.vb  ―  한글변환 / 시수 / 메뉴단추 토글 / 나의 다짐
    ' =====================================================================

    Partial Public Class WeeklySubjectForm
        Inherits EduXtraForm

#Region "한글변환"

        ''' <summary>
        ''' An empty string from BuildPreviewHtml is the signal to skip the preview and export
        ''' directly.
        ''' </summary>
        Private Sub OnHwpExportClick(sender As Object, e As EventArgs)
            Try
                Dim previewHtml = BuildPreviewHtml()          ' 정적 구조 HTML

                If previewHtml <> "" Then
                    ' ── 미리보기 폼 표시 ─────────────────────────────────
                    Using frm = New WeeklyPrintPreviewForm(
                    thak & "학년 주간학습 과목형 (" & currentWeek & "주) — 출력 미리보기",
                    previewHtml)

                        ' HWP/DOCX 변환 delegate 주입
                        frm.MakeHwp = New Func(Of String)(
                        Function()
                            ' Each delegate call builds a fresh exporter, so toggles changed while
                            ' the preview is open are picked up on the next conversion click.
                            Dim ex = NewExporter()
                            ex.Export(True, False)
                            Return ex.LastHwpPath
                        End Function)
                        frm.MakeDocx = New Func(Of String)(
                        Function() NewExporter().ExportDocx())
                        frm.RunWeb = New [Action](
                        Sub() OnContextWebPage(Nothing, EventArgs.Empty))

                        ' The delegates only run when the preview form invokes them, and they must
                        ' do so before the Using block disposes the form.
                        frm.ShowDialog(Me)
                    End Using
                Else
                    ' HTML 구성 실패 → fallback
                    Dim ex = NewExporter()
                    ' Fallback path when no preview HTML could be built: the export runs straight
                    ' away, with different flags from the preview's HWP delegate.
                    ex.Export(False, False)
                End If

            Catch ex As Exception
                ' Any exception from building the preview, showing it or running the fallback
                ' export ends up here as one error box.
                EduMsg.Show("HWP 변환 오류: " & ex.Message, "한글변환",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ''' <summary>
        ''' 현재 Spread 화면 구조 + 전역변수 상태를 읽어와
        ''' SpreadHtmlBuilder 로 완성된 HTML 문자열을 반환합니다.
        ''' 데이터가 없거나 오류 시 "" 반환 → 호출부에서 fallback HWP 생성.
        ''' </summary>
        Private Function BuildPreviewHtml() As String
            ' Any failure here returns "", which the caller treats as "no preview" and answers
            ' with a direct export.
            Try
                ' With no sheets there is nothing to render, so the fallback is taken.
                If fpSpread1 Is Nothing OrElse fpSpread1.Sheets.Count = 0 Then Return ""

                Dim tempFile = Path.Combine(AppSettings.GetBasePath(),
                                            "프로그램자료", "Temp",
                                            "주간과목형미리보기.html")

                ' The title and subtitle are built from the current grade, class, week and year
                ' fields, so they follow whatever week is loaded at call time.
                Return SpreadHtmlBuilder.Build(
                fpSpread1.ActiveSheet,
                thak & "학년 " & tban & "반 주간학습 과목형 (" & currentWeek & "주)",
                AppSettings.gSchool & "   ·   " & tyear & "학년도",
                tempFile, "", "", True)
            Catch
                Return ""
            End Try
        End Function


        ''' <summary>[Board] 골든데이터 회귀테스트용 — 미리보기 HTML만 얻기</summary>
        Friend Function BuildPreviewForVerify() As String
            ' Returns exactly what the export click would preview, so a check against stored HTML
            ' exercises the same path.
            Return BuildPreviewHtml()
        End Function

#End Region

#Region "단원명 포함 토글"
        ' ────────────────────────────────────────────────────────────────────────────
        '  단원명 포함 출력 토글 — 한글변환 시 '단원명' 칸 출력 여부 (학년가로1 양식)
        ' ────────────────────────────────────────────────────────────────────────────
        Private Sub On단원명Toggle(sender As Object, e As EventArgs)
            ' The flag is only flipped in memory here; NewExporter reads it at export time to
            ' choose the output format.
            _단원명포함출력 = Not _단원명포함출력
            btnMenu단원명.BackColor = If(_단원명포함출력,
                                       Color.FromArgb(255, 240, 200),   ' 켜짐: 주황
                                       Color.White)                     ' 꺼짐: 흰색
            ' The footer text names the layout the next conversion will use, so the user sees the
            ' effect before exporting.
            footerLabel.Text = If(_단원명포함출력,
                "  ✓ 단원명 포함 출력 — 한글변환 시 단원명을 별도 칸에 출력합니다 (학년가로1 양식)",
                "  단원명 통합 출력 — 한글변환 시 단원명을 학습내용에 합쳐 출력합니다 (학년가로 양식)")
        End Sub
        ' ────────────────────────────────────────────────────────────────────────────
        '  WeeklySubjectHwpExporter 를 현재 화면 상태(= 미리보기)로 구성
        '  — _단원명포함출력 / _결재란출력 / MakeHwp delegate 가 공유 사용
        ' ────────────────────────────────────────────────────────────────────────────
        Private Function NewExporter() As WeeklySubjectHwpExporter
            ' Data rows start at sheet row 2 and span dataRowPool rows, the same range
            ' BuildHwpGroups scans and ApplyPartVisible uses as its footer base.
            Dim ex As New WeeklySubjectHwpExporter(
                basePath, thak, tban, hakki, tyear, currentWeek,
                fpSpread1, 2 + dataRowPool, footerSlots, BuildHwpGroups())
            ' The unit-name flag maps to format 1 when on and 0 when off.
            ex.OutputFormat = If(_단원명포함출력, 1, 0)
            ex.UseApproval = _결재란출력
            ex.SisuRows = BuildSisuExportRows()
            ex.SisuText = BuildSisuText()
            ex.HeaderPeriod = GetHeaderPeriod()
            ex.HeaderSchoolClass = GetHeaderSchoolClass()
            ex.HeaderDajim = GetHeaderDajim()
            Return ex
        End Function

        ''' <summary>
        ''' [나의다짐] 현재 주차의 다짐 텍스트 (Registry) — HWP 양식 머리말 우측에 출력
        ''' </summary>
        Private Function GetHeaderDajim() As String
            ' The per-week registry text wins; the database record is consulted only when the
            ' registry value is empty.
            Dim txt = LoadDajim()
            If txt <> "" Then Return txt

            ' A database failure is swallowed and leaves the header pledge empty rather than
            ' stopping the export.
            Try
                Dim wrow = LanleNixDb.Get주간정보(thak, tban, hakki, tyear, currentWeek)
                If wrow IsNot Nothing Then Return If(wrow("나의다짐"), "").ToString()
            Catch : End Try
            Return ""
        End Function

        ''' <summary>
        ''' [6단계] 세로 다그룹 한글 양식에 주입할 과목별 그룹 구성
        ''' — 현재 화면(Spread)의 과목 블록을 "과목그룹 경계(교과코드 그룹 전환)" 단위로 묶는다.
        ''' 보이는 데이터 행 중 rowLesson 보유 행만 출력 대상.
        ''' </summary>
        Private Function BuildHwpGroups() As List(Of WeeklySubjectHwpExporter.SubjectHwpGroup)
            ' An empty list is returned when there are no sheets, and also when no visible row
            ' qualifies.
            Dim result As New List(Of WeeklySubjectHwpExporter.SubjectHwpGroup)()
            If fpSpread1.Sheets.Count = 0 Then Return result

            Dim sheet = fpSpread1.ActiveSheet
            Dim cur As WeeklySubjectHwpExporter.SubjectHwpGroup = Nothing
            Dim curGc As String = Nothing

            For row = 2 To 2 + dataRowPool - 1
                ' Rows with a height below 1 are hidden and are skipped, so hidden rows never
                ' reach the HWP output.
                If sheet.Rows(row).Height < 1 Then Continue For                 ' 숨김 행 제외
                If Not rowLesson.ContainsKey(row) Then Continue For             ' 빈 행/푸터 슬롯 제외

                ' A row without a sub-code is looked up as "", and a blank group code drops the
                ' row.
                Dim gc = GroupCodeOf(If(rowSubCode.ContainsKey(row), rowSubCode(row), ""))
                If gc = "" Then Continue For

                ' 과목그룹 전환 시 새 그룹
                If cur Is Nothing OrElse gc <> curGc Then
                    ' Spaces are stripped from the label before it reaches the exporter.
                    cur = New WeeklySubjectHwpExporter.SubjectHwpGroup() With {
                        .Label = GroupLabel(gc).Replace(" ", ""),
                        .GroupCode = gc
                    }
                    result.Add(cur)
                    curGc = gc
                End If

                Dim soge = SafeCellText(sheet, row, 4)
                Dim unitName = (If(rowLesson(row).UnitName, "")).Trim()
                Dim compose As String = soge
                ' Example: unit "Fractions" and content "Fractions_ adding" give Substring "_
                ' adding", then TrimStart('_') and Trim leave "adding".
                If unitName <> "" AndAlso soge.StartsWith(unitName) Then
                    compose = soge.Substring(unitName.Length).TrimStart("_"c).Trim()
                Else                  ' 학습내용이 단원명으로 시작하지 않으면 단원명 칸은 비운다
                    ' Clearing the unit name here keeps the separate unit column blank, while
                    ' ContentOnly stays the full content text.
                    unitName = ""
                End If
                ' Both content variants are stored, so the exporter can pick merged or split
                ' layout without reading the sheet again.
                cur.Rows.Add(New WeeklySubjectHwpExporter.SubjectHwpRow() With {
                    .UnitName = unitName,
                    .Page = SafeCellText(sheet, row, 3),
                    .ContentMerged = soge,          ' 통합 출력용: 학습내용 칸 그대로
                    .ContentOnly = compose,         ' 단원명 별도 칸용: 학습내용만 (단원명 제외)
                    .Chasi = SafeCellText(sheet, row, 5),
                    .Material = SafeCellText(sheet, row, 6)
                })
            Next
            Return result
        End Function

        ''' <summary>[6단계] 한글 양식 하단 교과별 시수 표의 행들 (WeeklySisuTable.ExportRows).</summary>
        Private Function BuildSisuExportRows() As List(Of String())
            ' Holiday days are passed as keys only; the rows come back as string arrays for the
            ' HWP hours table.
            Return WeeklySisuTable.ExportRows(thak, tban, hakki, tyear, currentData, holidayDays.Keys)
        End Function

        ''' <summary>
        ''' [6단계] 한글 양식 하단 시수표의 좌측 세로 텍스트(SisuText 주입대상)를 구성한다.
        ''' Spread 의 '시수 계획 실시 누계 기준' 5행(FOOT_SISU)에서 3열 값을 읽어,
        ''' '시수 5' 형태로 CRLF 로 연결한다.
        ''' </summary>
        Private Function BuildSisuText() As String
            Try
                If fpSpread1.Sheets.Count = 0 Then Return ""
                Dim sheet = fpSpread1.ActiveSheet
                ' The five hour rows follow the data block at offset FOOT_SISU; for example, with
                ' dataRowPool 40 and FOOT_SISU 10 the rows 52 to 56 are read from column 3.
                Dim capStart = 2 + dataRowPool + FOOT_SISU
                Dim labels = {"시수", "계획", "실시", "누계", "기준"}
                Dim sb As New System.Text.StringBuilder()
                For k = 0 To 4
                    Dim v = SafeCellText(sheet, capStart + k, 3)
                    ' Blank cells are skipped, and CRLF goes only between entries; if only 시수 is 5
                    ' and 실시 is 4, the result is "시수 5", CRLF, "실시 4".
                    If v = "" Then Continue For
                    If sb.Length > 0 Then sb.Append(vbCrLf)
                    sb.Append(labels(k)).Append(" ").Append(v)
                Next
                Return sb.ToString()
            Catch
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' [한글] 당주차 기간(예: "04.09 ~ 04.13") — weekRanges 기반.
        ''' 양식의 '월.일~월.일' 칸에 주입.
        ''' </summary>
        Private Function GetHeaderPeriod() As String
            ' currentWeek is 1-based and weekRanges is 0-based, so week 5 reads weekRanges(4); a
            ' week of 0 or beyond the list yields "".
            If weekRanges IsNot Nothing AndAlso currentWeek > 0 AndAlso currentWeek <= weekRanges.Count Then
                Dim wr = weekRanges(currentWeek - 1)
                Return wr.StartMd & " ~ " & wr.EndMd
            End If
            Return ""
        End Function

        ''' <summary>
        ''' [한글] 상단 머리말 '학교명 N학년' — 학교명은 주안머리글 (없으면 gSchool fallback).
        ''' </summary>
        Private Function GetHeaderSchoolClass() As String
            Dim school = ""
            Try
                ' The school name stored in the header record is preferred, and lookup errors are
                ' ignored.
                Dim hdr = LanleNixDb.Get주안머리글(thak, tban, tyear)
                If hdr IsNot Nothing Then school = If(hdr("학교명"), "").ToString()
            Catch
            End Try
            ' Concatenating "" turns a Nothing setting into an empty string before formatting.
            If school = "" Then school = AppSettings.gSchool & ""
            ' Trim drops the leading space when the school is still empty; with thak "3" the
            ' result becomes "3학년".
            Return String.Format("{0} {1}학년", school, thak).Trim()
        End Function
#End Region

#Region "ExportHwp 동기버전 (테스트 전용)"

        ''' <summary>
        ''' 테스트 전용: 한글변환 팝업 없이 바로 HWP 생성.
        ''' </summary>
        Public Sub ExportHwpForTest(Optional weekOverride As Integer = 0, Optional includeUnit As Boolean = False)
            ' A weekOverride below 1 keeps the week already shown; otherwise the week is reloaded
            ' and redrawn before exporting.
            If weekOverride >= 1 Then
                currentWeek = weekOverride
                LoadWeekData()
                UpdateDisplay()
            End If
            ' This overwrites the form's unit-name flag, and the value stays in place after the
            ' test export.
            _단원명포함출력 = includeUnit
            Dim ex = NewExporter()
            ex.Export(True, False)
        End Sub

#End Region

#Region "메뉴단추 — 부분 토글 / 결재란 출력"
        ' ────────────────────────────────────────────────────────────────────────────
        '  메뉴단추 클릭 시 해당 부분만 토글한다.
        '  - 부분 표시/숨김 상태는 HKCU\...\WeeklySubject\HiddenParts 에 저장 (기본 = 전부 표시)
        '  - 결재란 출력 여부는 HKCU\...\WeeklySubject\결재란 에서 읽음
        '  - 숨김 시 해당 열은 감추고, 해당 행은 높이를 0 으로
        ' ────────────────────────────────────────────────────────────────────────────

        Private Sub LoadMenuToggleStates()
            ' Registry or parsing errors leave hiddenParts and the approval flag as they were.
            Try
                Dim v = TryCast(Registry.GetValue(
                    "HKEY_CURRENT_USER\Software\LanlenixInfo\LanlenixTogether\WeeklySubject",
                    "HiddenParts", ""), String)
                ' The stored value is a comma-separated list of part ids, and blank entries are
                ' dropped after trimming.
                If Not String.IsNullOrEmpty(v) Then
                    For Each s In v.Split(","c)
                        If s.Trim() <> "" Then hiddenParts.Add(s.Trim())
                    Next
                End If
                Dim a = TryCast(Registry.GetValue(
                    "HKEY_CURRENT_USER\Software\LanlenixInfo\LanlenixTogether\WeeklySubject",
                    "결재란", "0"), String)
                ' Only the string "1" turns the approval box on; a missing value, a default of "0"
                ' or a non-string value (which TryCast turns into Nothing) all mean off.
                _결재란출력 = (a = "1")
            Catch : End Try
        End Sub

        Private Sub SaveHiddenParts()
            Try
                ' The whole set is rewritten on every toggle, so the registry always mirrors
                ' hiddenParts after a change.
                Registry.SetValue(
                "HKEY_CURRENT_USER\Software\LanlenixInfo\LanlenixTogether\WeeklySubject",
                "HiddenParts", String.Join(",", hiddenParts))
            Catch : End Try
        End Sub

        ''' <summary>로드된 토글 상태를 화면/버튼색에 반영</summary>
        Private Sub ApplySavedToggles()
            ' Loops over an array copy of the set, so the set is not enumerated while parts are
            ' applied.
            For Each p In hiddenParts.ToArray()
                ApplyPartVisible(p, False)                       ' 숨김 부분 적용 (버튼색 포함)
            Next
            btnMenu결재란.BackColor = If(_결재란출력, Color.FromArgb(255, 240, 200), Color.White)
        End Sub

        ''' <summary>부분 토글 — 클릭 시 해당 부분만 표시/숨김 + 저장 + 버튼색</summary>
        Private Sub TogglePart(id As String, label As String)
            Dim wasHidden = hiddenParts.Contains(id)
            ' Flips the id's membership: a hidden part becomes shown, and a shown part becomes
            ' hidden.
            If wasHidden Then hiddenParts.Remove(id) Else hiddenParts.Add(id)
            SaveHiddenParts()
            ' wasHidden doubles as the new visibility, because a part that was hidden is now being
            ' shown.
            ApplyPartVisible(id, wasHidden)
            footerLabel.Text = String.Format("  {0} {1}", label, If(wasHidden, "표시", "숨김"))
        End Sub

        ''' <summary>
        ''' id 부분을 표시(visible=True) / 숨김(False). 메뉴 버튼색도 표시 여부에 맞춘다.
        ''' </summary>
        Private Sub ApplyPartVisible(id As String, visible As Boolean)
            Try
                ' With no sheets the method returns early, and the button colour is not updated
                ' either.
                If fpSpread1.Sheets.Count = 0 Then Return
                Dim sheet = fpSpread1.ActiveSheet
                Dim dataStart = 2 + dataRowPool

                Select Case id
                    Case "차시"
                        sheet.Columns(5).Visible = visible
                    Case "학습제재"
                        sheet.Columns(4).Visible = visible
                    Case "학교준비물"
                        sheet.Columns(6).Visible = visible
                    Case "속담", "퀴즈", "한자", "명언"
                        Dim fi = FooterSlotIndexOf(id)      ' 6단계: 동적 푸터 슬롯 행 높이
                        If fi >= 0 Then
                            ' Each footer slot takes two rows starting at the data end; for
                            ' example, slot 1 with dataStart 42 sets rows 44 and 45 to 34 and 30
                            ' when shown, or 0 when hidden.
                            sheet.Rows(dataStart + fi * 2).Height = If(visible, 34, 0)
                            sheet.Rows(dataStart + fi * 2 + 1).Height = If(visible, 30, 0)
                        End If
                    Case "가정통신"
                        For i = 0 To 12   ' 교사연구행1~13
                            ' Thirteen consecutive rows from offset FOOT_GAJEONG are resized
                            ' together at height 26.
                            sheet.Rows(dataStart + FOOT_GAJEONG + i).Height = If(visible, 26, 0)
                        Next
                    Case "시수누계"
                        For i = 0 To 4
                            sheet.Rows(dataStart + FOOT_SISU + i).Height = If(visible, 30, 0)
                        Next
                End Select

                ' Button colour is the inverse of visibility: orange marks a hidden part, white a
                ' shown one.
                Dim b = MenuButtonOf(id)
                ' 숨김 = 주황색(눌림), 표시 = 흰색(기본)
                If b IsNot Nothing Then b.BackColor = If(visible, Color.White, Color.FromArgb(255, 240, 200))
            Catch ex As Exception
                Debug.WriteLine("ApplyPartVisible(190) 오류: " & ex.Message)
            End Try
        End Sub

        ''' <summary>메뉴단추 id → 6단계 동적 푸터 슬롯 인덱스(footerSlots). 해당 없음=-1</summary>
        Private Function FooterSlotIndexOf(id As String) As Integer
            ' Ids not listed here return -1, so ApplyPartVisible leaves rows alone for them.
            Dim names As String() = Nothing
            Select Case id
                Case "속담" : names = New String() {"속담"}
                Case "퀴즈" : names = New String() {"수수께끼", "퀴즈", "사자성어퀴즈"}
                Case "한자" : names = New String() {"한자", "사자성어"}
                Case "명언" : names = New String() {"명언", "지혜의글"}
            End Select
            If names Is Nothing Then Return -1
            ' Names are tried in list order, and each is checked against every slot before the
            ' next name is tried, so for "퀴즈" a slot named "수수께끼" wins over a slot named "퀴즈".
            For Each nm In names
                For i = 0 To footerSlots.Length - 1
                    If footerSlots(i) = nm Then Return i
                Next
            Next
            Return -1
        End Function

        ''' <summary>메뉴단추 스타일</summary>
        Private Sub Style메뉴단추190(b As Button)
            b.FlatStyle = FlatStyle.Flat
            b.FlatAppearance.BorderColor = Color.FromArgb(196, 206, 220)
            b.FlatAppearance.BorderSize = 1
            b.FlatAppearance.MouseOverBackColor = Color.FromArgb(228, 240, 252)
            b.FlatAppearance.MouseDownBackColor = Color.FromArgb(208, 228, 248)
            b.Font = New Font("맑은 고딕", 9.0F, FontStyle.Bold)
            b.Margin = New Padding(3, 3, 3, 3)
            b.Padding = New Padding(10, 3, 10, 3)
            b.TextAlign = ContentAlignment.MiddleCenter
            b.AutoSize = False
            ' The width is the text width plus 32, with a minimum of 96; for example, 50 gives 96
            ' and 80 gives 112, and the height is always 30.
            Dim tw = TextRenderer.MeasureText(b.Text, b.Font).Width + 32
            b.Size = New Size(Math.Max(96, tw), 30)
            b.UseCompatibleTextRendering = False
            b.BackColor = Color.White
            b.ForeColor = Color.FromArgb(55, 70, 95)
            b.Cursor = Cursors.Hand
        End Sub

        ''' <summary>메뉴단추 id → 버튼</summary>
        Private Function MenuButtonOf(id As String) As Button
            Select Case id
                Case "차시" : Return btnMenu차시
                Case "학습제재" : Return btnMenu학습제재
                Case "학교준비물" : Return btnMenu학교준비물
                Case "속담" : Return btnMenu속담
                Case "퀴즈" : Return btnMenu퀴즈
                Case "한자" : Return btnMenu한자
                Case "명언" : Return btnMenu명언
                Case "가정통신" : Return btnMenu가정통신
                Case "시수누계" : Return btnMenu시수누계
            End Select
            ' Unknown ids give Nothing, which ApplyPartVisible checks before colouring.
            Return Nothing
        End Function

        ' 클릭 = 부분 토글
        Private Sub OnMenu차시Click(sender As Object, e As EventArgs) Handles btnMenu차시.Click
            ' The second argument is only the footer message text; the first is the id shared with
            ' the registry list and ApplyPartVisible.
            TogglePart("차시", "차시 열")
        End Sub
        Private Sub OnMenu학습제재Click(sender As Object, e As EventArgs) Handles btnMenu학습제재.Click
            TogglePart("학습제재", "학습내용 열")
        End Sub
        Private Sub OnMenu학교준비물Click(sender As Object, e As EventArgs) Handles btnMenu학교준비물.Click
            TogglePart("학교준비물", "준비물 열")
        End Sub
        Private Sub OnMenu속담Click(sender As Object, e As EventArgs) Handles btnMenu속담.Click
            TogglePart("속담", "속담")
        End Sub
        Private Sub OnMenu퀴즈Click(sender As Object, e As EventArgs) Handles btnMenu퀴즈.Click
            TogglePart("퀴즈", "퀴즈(수수께끼)")
        End Sub
        Private Sub OnMenu한자Click(sender As Object, e As EventArgs) Handles btnMenu한자.Click
            TogglePart("한자", "한자(사자성어)")
        End Sub
        Private Sub OnMenu명언Click(sender As Object, e As EventArgs) Handles btnMenu명언.Click
            TogglePart("명언", "명언(지혜의 글)")
        End Sub
        Private Sub OnMenu가정통신Click(sender As Object, e As EventArgs) Handles btnMenu가정통신.Click
            TogglePart("가정통신", "가정통신")
        End Sub
        Private Sub OnMenu시수누계Click(sender As Object, e As EventArgs) Handles btnMenu시수누계.Click
            TogglePart("시수누계", "시수누계")
        End Sub

        ''' <summary>인터넷 — 홈페이지 열기</summary>
        Private Sub OnMenu인터넷Click(sender As Object, e As EventArgs) Handles btnMenu인터넷.Click
            Try
                ' Any failure to launch the shell is ignored silently.
                Process.Start(New ProcessStartInfo With {.FileName = "https://school-home.example", .UseShellExecute = True})
            Catch : End Try
        End Sub

        ''' <summary>나의 다짐 — 입력→저장→머리말에 출력. Registry HKCU\...\주안다짐\{년도}_{학기}_{학년}_{주}</summary>
        Private Sub OnMenu나의다짐Click(sender As Object, e As EventArgs) Handles btnMenu나의다짐.Click
            Try
                Dim current = LoadDajim()
                Dim txt = InputBox(String.Format("{0}주차 나의 다짐을 입력하세요." & vbCrLf & "(한글변환 시 머리말에 출력됩니다)", currentWeek),
                                   "나의 다짐", current)
                ' InputBox returns "" when cancelled, so an empty answer over an existing pledge
                ' is treated as a cancel and keeps the old value; with no existing pledge, "" is
                ' saved.
                If txt = "" AndAlso current <> "" Then
                    ' 취소(빈 문자열 반환)는 기존 값을 건드리지 않는다
                    footerLabel.Text = "  나의 다짐 변경 취소"
                    Return
                End If
                SaveDajim(txt)
                ' The footer confirms the saved text, or notes that nothing was entered.
                footerLabel.Text = If(txt = "", "  나의 다짐 (입력 없음)", "  ✓ 나의 다짐 저장: " & txt)
            Catch ex As Exception
                footerLabel.Text = "  ⚠ 나의 다짐 오류: " & ex.Message
            End Try
        End Sub

        ' ── 나의 다짐 Registry (주차별) ────────────────────────────────────────────
        Private Function DajimRegKey() As String
            ' The key is built per year, term value, grade and week, so each week keeps its own
            ' pledge; for example, week 5 ends with "_5".
            Return String.Format("Software\LanlenixInfo\LanlenixTogether\주안다짐\{0}_{1}_{2}_{3}",
                                 tyear, hakki, thak, currentWeek)
        End Function

        Private Function LoadDajim() As String
            Try
                Dim v = Registry.GetValue("HKEY_CURRENT_USER\" & DajimRegKey(), "다짐", "")
                ' Registry.GetValue returns Nothing when the key is missing, which is mapped to
                ' "".
                Return If(v Is Nothing, "", v.ToString())
            Catch
                Return ""
            End Try
        End Function

        Private Sub SaveDajim(text As String)
            Try
                ' A Nothing argument is stored as "", and write failures are ignored.
                Registry.SetValue("HKEY_CURRENT_USER\" & DajimRegKey(), "다짐", If(text, ""))
            Catch : End Try
        End Sub

#End Region

    End Class

End Namespace
