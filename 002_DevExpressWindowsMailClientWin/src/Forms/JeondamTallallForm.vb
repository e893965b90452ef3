' Builds the specialist-teacher progress chart. For the chosen teacher and semester it lists each
' subject-and-class the teacher covers. When one is picked, it loads a spreadsheet template, reads
' the teacher's weekly timetable JSON, keeps the cells for that subject and class, and writes one
' grid row per lesson with curriculum content taken in order. Teacher buttons and the semester
' combo both call RefreshSubjectBanList, whose selection change runs SetCurrentKey, then
' LoadSubjectData, then LoadFromJson, all sharing the current* fields and _curriRows. Rows from
' the weekly specialist progress table can blank a timetable cell, swap in another subject or pin
' the lesson number, and the Shared 진도행만들기 repeats the whole pipeline without the form.
Imports System.Text
Imports System.IO
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam
Imports DevExpress.WindowsMailClient.Win.Modules.Tallall

Namespace Forms
Public Class JeondamTallallForm
    Inherits EduXtraForm

    ''' <summary>
    ''' Win32 DWM call used only in the constructor to colour the title bar; the value goes by
    ''' reference as a 4-byte Integer, matching the size argument of 4 passed with it.
    ''' </summary>
    Private Declare Function DwmSetWindowAttribute Lib "dwmapi.dll" (ByVal hwnd As IntPtr,
        ByVal attr As Integer, ByRef attrValue As Integer, ByVal attrSize As Integer) As Integer

    ''' <summary>
    ''' Fallback grade and class from the settings; SetCurrentKey keeps these when a combo key has
    ''' no grade-class part it can split.
    ''' </summary>
    Dim thak As Integer = 1
    Dim tban As Integer = 1
    ''' <summary>
    ''' Semester text that must be exactly "1학기" or "2학기" for FilterWeeksBySemester to filter; it is
    ''' also part of every database lookup made here.
    ''' </summary>
    Dim hakki As String = "1학기"
    Dim tyear As String = AppSettings.gYear
    ''' <summary>
    ''' Root folder for the spreadsheet templates, the preview temp file and the HWP output folder.
    ''' </summary>
    Private ReadOnly basePath As String = AppSettings.GetBasePath()

    ' ★ 현재 선택된 전담 항목 정보
    Private currentKey As String = ""         ' 콤보에서 선택한 "과목(학년-반)" 원문 키
    Private currentSubject As String = ""          ' 과목약칭 (창/국/수 등)
    Private currentSubjectName As String = ""      ' 표시용 과목명
    ''' <summary>
    ''' Start from thak/tban and are replaced by the numbers parsed from the selected key; they
    ''' decide which timetable cells match and which override rows are read.
    ''' </summary>
    Private currentTargetGrade As Integer = 1      ' 대상 학년
    Private currentTargetBan As Integer = 1        ' 대상 반
    ''' <summary>
    ''' Teacher whose timetable is read; starts from settings and changes when a teacher button is
    ''' clicked.
    ''' </summary>
    Private currentTeacher As String = ""          ' 현재 전담교사

    ' ★ 교육과정 내용 행 데이터 (과목별 재사용)
    Private _curriRows As List(Of String()) = Nothing

    ' ★ 전담주간진도 오버라이드 (기본주간진도 대신 전담주간진도에서 읽은 셀별 값)
    '   키: "주|요일idx(0=월~4=금)|교시" → 값: "과목약칭+학반" (예: "수3-1")
    Private ReadOnly _jeondamOverride As New Dictionary(Of String, String)()
    '   키: "주|요일idx|교시" → 값: 전담주간진도의 실제 차시 번호 (1-indexed)
    '   _curriRows[idx-1] 대신 이 번호로 취득하도록 해 자동진도와 전담진도 순서 분리
    Private ReadOnly _jeondamOverrideChasi As New Dictionary(Of String, Integer)()

    ''' <summary>
    ''' Rebuilds both override maps for the current teacher, target grade and class, semester and
    ''' year. Each database row becomes a key of week text, weekday index 0–4 and period: week "5",
    ''' 화, period 3 gives "5|1|3". Rows with any other weekday text, including 토, or a period of 0
    ''' or less are skipped, so Saturday cells are never overridden. An exception is only written to
    ''' debug output and leaves whatever was added before it.
    ''' </summary>
    Private Sub LoadJeondamOverrides()
        ' Cleared first so a teacher or class switch keeps no keys from the previous selection.
        _jeondamOverride.Clear()
        _jeondamOverrideChasi.Clear()
        Try
            ' Nothing from the query leaves both maps empty, and the JSON timetable is then used
            ' unchanged.
            Dim dt = EasyEduDb.Get전담주간진도전체(currentTeacher, currentTargetGrade, currentTargetBan, hakki, tyear)
            If dt Is Nothing Then Exit Sub
            For Each row As DataRow In dt.Rows
                Dim weekStr As String = Convert.ToString(row("주차"))
                Dim dowStr As String = Convert.ToString(row("요일"))
                Dim period As Integer = 0
                ' A non-numeric period stays 0 and the row is dropped by the check below.
                Integer.TryParse(Convert.ToString(row("교시")), period)
                Dim dayIdx = Array.IndexOf(New String() {"월", "화", "수", "목", "금"}, dowStr)
                If dayIdx < 0 OrElse period <= 0 Then Continue For
                Dim cellKey As String = weekStr & "|" & dayIdx & "|" & period
                ' A blank-marked row maps to an empty string, which LoadFromJson treats as no
                ' lesson in that cell even when the JSON has one.
                Dim isEmpty As Boolean = (Convert.ToString(row("비움")) = "1")
                If isEmpty Then
                    _jeondamOverride(cellKey) = ""
                    Continue For
                End If
                Dim subjCode As String = Convert.ToString(row("과목코드"))
                ' A row that is neither blanked nor given a subject code leaves the JSON cell as
                ' it is.
                If subjCode = "" Then Continue For
                ' The value has the same shape as a timetable cell, e.g. "수" & "3-1" gives "수3-1",
                ' so it goes through the same JeondamCell.Split step as JSON data.
                _jeondamOverride(cellKey) = subjCode & Convert.ToString(row("학반"))

                ' 전담주간진도 차시 번호 저장
                Dim chasiStr As String = Convert.ToString(row("차시"))
                If chasiStr <> "" Then
                    Dim n As Integer = 0
                    ' Only the part before a slash counts, so "7/34" pins lesson 7; zero,
                    ' negatives and text are ignored and that cell falls back to sequential
                    ' numbering.
                    If Integer.TryParse(chasiStr.Split("/"c)(0).Trim(), n) AndAlso n > 0 Then
                        _jeondamOverrideChasi(cellKey) = n
                    End If
                End If
            Next
        Catch ex As Exception
            Debug.WriteLine("LoadJeondamOverrides 오류: " & ex.Message)
        End Try
    End Sub

    ' ★ 소속 색상
    Private ReadOnly clrBlue As Color = Color.FromArgb(47, 111, 180)

    ''' <summary>
    ''' The setup order matters for the handlers. Settings are read and the semester combo is filled
    ''' before its change handler is attached, so selecting index 0 does not trigger a refresh. The
    ''' teacher buttons are built next. Only then does RefreshSubjectBanList fill the subject combo,
    ''' and its selection change loads the first grid.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        Try
            ' Takes the first embedded resource whose name ends with the icon file name; any
            ' failure is swallowed so the form still opens with its default icon.
            Dim asm = System.Reflection.Assembly.GetExecutingAssembly()
            For Each rname In asm.GetManifestResourceNames()
                If rname.EndsWith("EasyEdu.ico") Then
                    Using s = asm.GetManifestResourceStream(rname)
                        Me.Icon = New System.Drawing.Icon(s)
                    End Using
                    Exit For
                End If
            Next
        Catch : End Try

        ' ★ 타이틀바 색상
        Try
            ' Reading Handle makes WinForms create the window handle, so the DWM attributes have a
            ' window to apply to.
            Dim hwnd As IntPtr = Me.Handle
            ' 35 and 36 are the DWM caption colour and caption text colour attributes, both a
            ' 4-byte COLORREF; &HFFFFFF below is white. Any exception is ignored and the default
            ' title bar stays.
            Dim DWMWA_CAPTION_COLOR As Integer = 35
            Dim DWMWA_TEXT_COLOR As Integer = 36
            Dim borderColor As Integer = EasyEduColors.HeaderCaptionRef
            DwmSetWindowAttribute(hwnd, DWMWA_CAPTION_COLOR, borderColor, 4)
            Dim textColor As Integer = &HFFFFFF
            DwmSetWindowAttribute(hwnd, DWMWA_TEXT_COLOR, textColor, 4)
        Catch : End Try


        ' Math.Max keeps grade and class at 1 or more even when the settings hold 0 or a negative
        ' value.
        thak = Math.Max(1, AppSettings.gHaknyun)
        tban = Math.Max(1, AppSettings.gBan)
        tyear = AppSettings.gYear
        ' A Nothing teacher setting becomes "" so the later comparisons and database calls always
        ' get a string.
        currentTeacher = If(AppSettings.gTeacher, "")

        ' ★ F5 단축키 — KeyPreview로 폼 레벨에서 처리
        Me.KeyPreview = True
        ' KeyPreview lets F5 reach OnFormKeyDown even while the grid or a combo has focus.
        AddHandler Me.KeyDown, AddressOf OnFormKeyDown

        ' 콤보 초기화
        cboSemester.Properties.Items.AddRange(New String() {"1학기", "2학기"})
        ' Set before the change handler is attached below, so no list refresh runs here; hakki is
        ' set by hand to match.
        cboSemester.SelectedIndex = 0
        hakki = "1학기"

        ' ★ 한 번만 — 이벤트 핸들러 등록
        AddHandler cboSemester.SelectedIndexChanged,
            Sub()
                ' EditValue is the chosen item text, so hakki becomes "1학기" or "2학기" before the
                ' subject list is rebuilt for that semester.
                hakki = CStr(cboSemester.EditValue)
                RefreshSubjectBanList()
            End Sub
        AddHandler cboSubjectBan.SelectedIndexChanged,
            Sub()
                ' Ignores a negative index and empty text; otherwise the key is parsed into the
                ' current* fields and the grid is reloaded from scratch.
                If cboSubjectBan.SelectedIndex >= 0 Then
                    Dim selKey As String = CStr(cboSubjectBan.EditValue)
                    If selKey <> "" Then
                        SetCurrentKey(selKey)
                        LoadSubjectData()
                    End If
                End If
            End Sub

        ' Anchored top-right 300 pixels from the header's right edge; clicking it runs the same
        ' export as F5.
        Dim btnHwp As New Button()
        btnHwp.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        EasyEduDesign.ApplyHwpButton(btnHwp, Nothing)
        btnHwp.Location = New Point(headerPanel.Width - 300, 8)
        AddHandler btnHwp.Click, Sub() OnHwpExport()
        headerPanel.Controls.Add(btnHwp)

        ' ★ 전담교사 버튼 구성 (헤더 우측)
        InitTeacherButtons()

        ' ★ 과목·반 콤보 초기화
        RefreshSubjectBanList()

        ResizeGripHelper.AddResizeGrip(Me, footerPanel)
    End Sub

    ' =============================================================
    ' ★ 전담교사 버튼 헤더 우측 구성
    ' =============================================================
    Private Sub InitTeacherButtons()
        ' One button per roster teacher for the year, laid out right to left in the header. When
        ' the roster is empty, only the current teacher gets a button; with no current teacher
        ' either, no buttons are made. Errors go to debug output, and the buttons added before the
        ' error stay.
        Try
            Dim allTeachers As List(Of String) = JeondamRoster.GetTeacherNames(tyear)

            If allTeachers Is Nothing OrElse allTeachers.Count = 0 Then
                If Not String.IsNullOrEmpty(currentTeacher) Then
                    allTeachers = New List(Of String)()
                    allTeachers.Add(currentTeacher)
                Else
                    Return
                End If
            End If

            ' Offset from the panel's right edge; after each button its width plus a 6-pixel gap
            ' is subtracted, so the next button sits further left.
            Dim posX As Integer = -170

            For Each teacher As String In allTeachers
                Dim btnT As New DevExpress.XtraEditors.SimpleButton()
                btnT.Text = teacher
                btnT.Font = New Font("맑은 고딕", 8.5F)
                ' Width follows name length: 3 characters give 3*13+16 = 55 pixels, while 2
                ' characters give 42 and are raised to the 50 minimum. After a 55-pixel button the
                ' offset moves from -170 to -231.
                Dim bw As Integer = Math.Max(50, teacher.Length * 13 + 16)
                btnT.Size = New Size(bw, 28)
                btnT.Anchor = AnchorStyles.Top Or AnchorStyles.Right
                btnT.Location = New Point(headerPanel.Width + posX, 17)
                btnT.Cursor = Cursors.Hand

                ' The current teacher's button is white with blue text; the others are light blue
                ' with white text, the same scheme the click handler reapplies.
                If teacher = currentTeacher Then
                    btnT.Appearance.BackColor = Color.White
                    btnT.Appearance.ForeColor = clrBlue
                Else
                    btnT.Appearance.BackColor = Color.FromArgb(100, 170, 220)
                    btnT.Appearance.ForeColor = Color.White
                End If
                btnT.Appearance.Options.UseBackColor = True
                btnT.Appearance.Options.UseForeColor = True
                btnT.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat

                ' ★ 클릭: 전담교사 전환 → 해당 교사의 콤보·버튼·데이터 갱신
                AddHandler btnT.Click,
                    Sub()
                        ' The lambda captures this button's teacher name and the allTeachers list.
                        ' It recolours only SimpleButton controls whose text is one of those
                        ' names, so the plain export Button is left alone. Then it rebuilds the
                        ' subject list for the new teacher.
                        currentTeacher = teacher
                        For Each ctrl As Control In headerPanel.Controls
                            If TypeOf ctrl Is DevExpress.XtraEditors.SimpleButton Then
                                Dim btnO = CType(ctrl, DevExpress.XtraEditors.SimpleButton)
                                If allTeachers.Contains(btnO.Text) Then
                                    If btnO.Text = currentTeacher Then
                                        btnO.Appearance.BackColor = Color.White
                                        btnO.Appearance.ForeColor = clrBlue
                                    Else
                                        btnO.Appearance.BackColor = Color.FromArgb(100, 170, 220)
                                        btnO.Appearance.ForeColor = Color.White
                                    End If
                                    btnO.Appearance.Options.UseBackColor = True
                                    btnO.Appearance.Options.UseForeColor = True
                                End If
                            End If
                        Next
                        ' Rebuilding the combo selects an item, and the selection handler then
                        ' reloads the grid for this teacher.
                        RefreshSubjectBanList()
                    End Sub

                headerPanel.Controls.Add(btnT)
                posX -= (bw + 6)
            Next
        Catch ex As Exception
            Debug.WriteLine("InitTeacherButtons 오류: " & ex.Message)
        End Try
    End Sub

    ' =============================================================
    ' ★ 과목·반 콤보 초기화 — 생성 시, 학기 변경·교사 전환 시 호출
    '   전담시간표에서 해당 교사·학기의 과목(학년-반) 목록을 추출
    ' =============================================================
    Private Sub RefreshSubjectBanList()
        ' Each class pair from the database becomes a key like "수(3-1)", or "?(3-1)" when the
        ' timetable JSON names no subject for that class; repeated keys are dropped. An exception
        ' stops the loop, and the keys gathered so far are still shown.
        cboSubjectBan.Properties.Items.Clear()
        Dim keys As New List(Of String)
        Try
            Dim classList = EasyEduDb.GetJeondamTeacherClasses(currentTeacher, hakki, tyear)
            ' A Nothing class list counts as empty, which leads to the "(데이터 없음)" branch below.
            If classList Is Nothing Then classList = New List(Of Integer())
            Dim json = EasyEduDb.GetJeondamTeacher(currentTeacher, hakki, tyear)
            For Each cls In classList
                ' Each element is an Integer array with the grade at index 0 and the class at
                ' index 1.
                Dim g = cls(0), b = cls(1)
                Dim subjAbbr As String = ExtractSubjectAbbrFromJson(json, g, b)
                If subjAbbr <> "" Then
                    Dim key As String = $"{subjAbbr}({g}-{b})"
                    If Not keys.Contains(key) Then keys.Add(key)
                Else
                    Dim nokey As String = $"?({g}-{b})"
                    If Not keys.Contains(nokey) Then keys.Add(nokey)
                End If
            Next
            ' 과목명순 → 전체 문자열순 정렬
            keys.Sort(Function(a, b)
                          ' Sorts by the subject part before "(" and then by the whole key.
                          ' "국(4-1)" and "국(3-2)" share "국", so whole-key order puts 3-2 first. A
                          ' key with "(" at index 0 is compared whole.
                          Dim aN = If(a.IndexOf("("c) > 0, a.Substring(0, a.IndexOf("("c)), a)
                          Dim bN = If(b.IndexOf("("c) > 0, b.Substring(0, b.IndexOf("("c)), b)
                          If aN <> bN Then Return String.Compare(aN, bN, StringComparison.CurrentCulture)
                          Return String.Compare(a, b, StringComparison.CurrentCulture)
                      End Function)
        Catch ex As Exception
            Debug.WriteLine("RefreshSubjectBanList 오류: " & ex.Message)
        End Try

        For Each k In keys
            cboSubjectBan.Properties.Items.Add(k)
        Next
        If keys.Count > 0 Then
            ' 이전 선택 유지 또는 첫 번째 선택 → 변경 이벤트 발생 → 자동 로딩
            Dim sel As Integer = keys.IndexOf(currentKey)
            ' Keeps the previous choice when the same key still exists, otherwise takes the first;
            ' the handler attached in the constructor then runs SetCurrentKey and LoadSubjectData.
            cboSubjectBan.SelectedIndex = If(sel >= 0, sel, 0)
        Else
            ' The placeholder has "(" at index 0, so SetCurrentKey leaves the subject empty and
            ' LoadSubjectData stops after UpdateInfo. The info text set next replaces the one
            ' UpdateInfo wrote during that handler.
            cboSubjectBan.Properties.Items.Add("(데이터 없음)")
            cboSubjectBan.SelectedIndex = 0
            infoLabel.Text = "  전담 시간표 데이터가 없습니다. 085_전담연간시간표에서 먼저 저장하세요."
        End If
    End Sub

    ''' <summary>JSON에서 특정 학년반이 포함된 과목 약칭 추출</summary>
    Private Function ExtractSubjectAbbrFromJson(json As String, grade As Integer, ban As Integer) As String
        Try
            ' Any exception from the lookup yields "", which the caller turns into a "?" key.
            Return JeondamCell.FindSubjectInJson(json, grade, ban)
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>콤보 선택값으로 대상학년/반/과목 정보 설정</summary>
    Private Sub SetCurrentKey(key As String)
        ' Parses a combo key. "수(3-1)" gives subject "수", grade 3, class 1 and display name
        ' "수학(3-1반)". Without "(" after the first character, the whole key becomes the display
        ' name and the subject stays "", so LoadSubjectData stops early. Without "-" inside the
        ' parentheses, grade and class keep the thak/tban defaults.
        currentKey = key
        currentSubject = ""
        currentSubjectName = key
        currentTargetGrade = thak
        currentTargetBan = tban

        Dim pi = key.IndexOf("("c)
        If pi > 0 Then
            currentSubject = key.Substring(0, pi).Trim()
            Dim gb = key.Substring(pi + 1).TrimEnd(")"c)
            Dim di = gb.IndexOf("-"c)
            If di > 0 Then
                ' TryParse writes 0 into the field when the text is not a number, so a key like
                ' "수(x-1)" ends up with grade 0.
                Integer.TryParse(gb.Substring(0, di), currentTargetGrade)
                Integer.TryParse(gb.Substring(di + 1), currentTargetBan)
            End If
            currentSubjectName = $"{SubjectAbbrToFull(currentSubject)}({currentTargetGrade}-{currentTargetBan}반)"
        End If
    End Sub

    ''' <summary>과목약칭 → 과목명 변환 (약칭이 아니면 원본 반환)</summary>
    Private Shared Function SubjectAbbrToFull(abbr As String) As String
        ' Unknown abbreviations such as the "?" placeholder come back unchanged; "창" and "종" both
        ' map to the same name.
        Select Case abbr.Trim()
            Case "국" : Return "국어" : Case "사" : Return "사회"
            Case "도" : Return "도덕" : Case "수" : Return "수학"
            Case "과" : Return "과학" : Case "실" : Return "실과"
            Case "체" : Return "체육" : Case "음" : Return "음악"
            Case "미" : Return "미술" : Case "영" : Return "영어"
            Case "창", "종" : Return "창체" : Case "입" : Return "정보"
            Case "학" : Return "학교자율"
            Case Else : Return abbr
        End Select
    End Function

    ' =============================================================
    ' F5 → 출력 미리보기 (한글/DOCX 출력)
    ' =============================================================
    Private Sub OnFormKeyDown(sender As Object, e As KeyEventArgs)
        ' Marked handled so the focused control does not also act on F5.
        If e.KeyCode = Keys.F5 Then
            e.Handled = True
            OnHwpExport()
        End If
    End Sub

    ''' <summary>
    ''' Requires a real selected key. It first renders the active sheet to preview HTML. When that
    ''' succeeds, it opens the preview window and leaves the actual export to that window's
    ''' callbacks. Otherwise it writes the HWP straight from the grid.
    ''' </summary>
    Private Sub OnHwpExport()
        If String.IsNullOrEmpty(currentKey) OrElse currentKey = "(데이터 없음)" Then
            EduMsg.Show("진도표를 먼저 선택하세요.", "전담 진도표", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        Dim previewHtml As String = BuildJeondamTallallPreview()
        If previewHtml <> "" Then
            ' 결과창 — 한글/DOCX 출력
            Dim outForm As New OutputPreviewForm()
            outForm.Setup("전담 진도표 — " & currentSubjectName, previewHtml, "")
            outForm.DocKind  = "jeondamtallall"
            outForm.DocGrade = currentTargetGrade
            outForm.DocBan   = currentTargetBan
            ' Both callbacks read the form's fields when they run, not when the window opens. Each
            ' run creates a new exporter and sets the teacher on it before exporting the grid.
            outForm.MakeHwp =
                Function(tag As String) As String
                    Dim exp As New TallallHwpExporter(basePath, currentTargetGrade, currentTargetBan, hakki, tyear)
                    exp.SetJeondam(currentTeacher)
                    exp.ExportSingleSubject(fpResult, currentSubject, currentSubjectName)
                    Return "열었습니다"
                End Function
            outForm.MakeDocx =
                Function(tag As String) As String
                    Dim exp As New TallallHwpExporter(basePath, currentTargetGrade, currentTargetBan, hakki, tyear)
                    exp.SetJeondam(currentTeacher)
                    Return exp.ExportSingleSubjectDocx(fpResult, currentSubject, currentSubjectName)
                End Function
            outForm.Show(Me)
            Return
        End If

        ' 미리보기 생성 실패(시트 없음)면 기존 경로 유지
        Dim exporter As New TallallHwpExporter(basePath, currentTargetGrade, currentTargetBan, hakki, tyear)
        ' Reached when the preview is empty, meaning no sheet or a rendering exception; the
        ' teacher is set on the exporter before ExportSingleSubject.
        exporter.SetJeondam(currentTeacher)  ' ★ 전담교사 설정
        exporter.ExportSingleSubject(fpResult, currentSubject, currentSubjectName)
    End Sub

    ''' <summary>
    ''' Returns "" when the grid has no sheets or rendering throws, which sends OnHwpExport down its
    ''' direct-export path. The subtitle joins school, year, semester and teacher with middle dots.
    ''' </summary>
    Private Function BuildJeondamTallallPreview() As String
        Try
            If fpResult Is Nothing OrElse fpResult.Sheets.Count = 0 Then Return ""
            Dim tmpHtml As String = Path.Combine(basePath, "프로그램자료", "Temp", "전담진도표미리보기.html")
            Return Output.SpreadHtmlBuilder.Build(fpResult.ActiveSheet, "전담 진도표 — " & currentSubjectName, AppSettings.gSchool & "   ·   " & tyear & "학년도   ·   " & hakki & "   ·   " & currentTeacher, tmpHtml, "", "", False)
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Gives other code in the same assembly the preview HTML without opening the export window.
    ''' </summary>
    Friend Function BuildPreviewForVerify() As String
        Return BuildJeondamTallallPreview()
    End Function

    ''' <summary>
    ''' Shows "과목 미선택" until a real key is chosen, otherwise subject, grade and the class label from
    ''' AppSettings.반라벨. LoadFromJson later replaces this footer with one that includes the lesson
    ''' count.
    ''' </summary>
    Private Sub UpdateInfo()
        If String.IsNullOrEmpty(currentKey) OrElse currentKey = "(데이터 없음)" Then
            infoLabel.Text = $"  {currentTeacher} · {hakki} · 과목 미선택"
        Else
            infoLabel.Text = $"  {currentTeacher} · {hakki} · {currentSubjectName} ({currentTargetGrade}학년{AppSettings.반라벨(currentTargetBan)})"
        End If
        footerLabel.Text = $"  EASYEDU 교육과정 {tyear}  |  전담 진도표  |  {currentTeacher}"
    End Sub

    ' =============================================================
    ' 과목별 열번호 매핑 (601부터 과목마다 50씩, 그 외 5000)
    ' =============================================================
    Private Function GetSubjectCol(subj As String) As Integer
        ' Each abbreviation maps to 601 + 50·n in the order listed: "수" is the fourth entry and
        ' gives 751. Anything not listed gives 5000.
        Select Case subj
            Case "국" : Return 601
            Case "사" : Return 651
            Case "도" : Return 701
            Case "수" : Return 751
            Case "과" : Return 801
            Case "실" : Return 851
            Case "체" : Return 901
            Case "음" : Return 951
            Case "미" : Return 1001
            Case "영" : Return 1051
            Case "창" : Return 1101
            Case "입" : Return 1151
            Case "정" : Return 1201
            Case "보" : Return 1251
            Case "한" : Return 1301
            Case "독" : Return 1351
            Case "환" : Return 1401
            Case "외" : Return 1451
            Case "안" : Return 1501
            Case "인" : Return 1551
            Case "문" : Return 1601
            Case "자" : Return 1651
            Case "동" : Return 1701
            Case "봉" : Return 1751
            Case "진" : Return 1801
            Case "종" : Return 1851
            Case "바" : Return 1901
            Case "슬" : Return 1951
            Case "즐" : Return 2001
            Case "통" : Return 2051
            Case "학" : Return 2101
            Case Else : Return 5000  ' 기본
        End Select
    End Function

    ' =============================================================
    ' JSON 데이터를 결과 그리드에 로딩
    ' =============================================================
    Private Sub LoadSubjectData()
        ' UpdateInfo runs first so the labels follow the selection even when loading stops below.
        UpdateInfo()

        If String.IsNullOrEmpty(currentKey) OrElse currentKey = "(데이터 없음)" Then Exit Sub
        ' An empty subject comes from a key SetCurrentKey could not split.
        If String.IsNullOrEmpty(currentSubject) Then Exit Sub

        Cursor = Cursors.WaitCursor
        Try
            ' Contains on this string of one-character abbreviations works as a membership test.
            ' It picks both the template file and the column layout used in LoadFromJson.
            Dim isChangche As Boolean = "창자동봉진안환독인융종".Contains(currentSubject)

            ' ── 양식 설정 (.ss7 바이너리 파일 로드) ──
            Dim formFile As String = Path.Combine(basePath, "프로그램자료",
                                                 If(isChangche, "창체진도표폼.ss7", "과목진도표폼12.ss7"))
            ' If the template file is missing, the sheet already in the control is kept and
            ' written over.
            If File.Exists(formFile) Then
                fpResult.Open(formFile)
            End If

            ' ── 교육과정2 내용 행 로드 (과목별 1회, CurriculumRowsReader 경유) ──
            _curriRows = CurriculumRowsReader.Load(currentTargetGrade, hakki, If(currentSubject = "창", "종", currentSubject), tyear)

            ' ── JSON 데이터 취득 (전담시간표) ──
            Dim json = EasyEduDb.GetJeondamTeacher(currentTeacher, hakki, tyear)
            ' Curriculum rows have already been loaded at this point, with "창" reading the "종"
            ' rows. An empty JSON shows a message and leaves the template unfilled.
            If json = "" Then
                EduMsg.Show(
                    $"전담 시간표 데이터가 없습니다.{Environment.NewLine}" &
                    $"[{currentTeacher}] {currentTargetGrade}학년 {currentTargetBan}반 {hakki}{Environment.NewLine}" &
                    "085_전담연간시간표폼에서 먼저 저장하세요.",
                    "전담 진도표", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' The window title changes only after the grid is filled.
            LoadFromJson(json, isChangche)
            Me.Text = $"EASYEDU 교육과정 {tyear} - {currentSubjectName} ({currentTargetGrade}학년 {currentTargetBan}반 {hakki})"
        Catch ex As Exception
            EduMsg.Show("로딩 실패: " & ex.Message, "전담 진도표", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Finally restores the cursor on every path, including the early Exit Sub above.
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Fills the active sheet from the timetable JSON. Weeks are parsed and semester-filtered, and
    ''' the overrides are reloaded. Then every weekday cell of every week is checked in week, day,
    ''' period order. Each cell for this subject and target class becomes a row from row index 4 and
    ''' takes the next curriculum row unless an override pins a lesson number. Afterwards the sheet
    ''' is protected and a total row is added; exceptions show a warning with the stack trace.
    ''' </summary>
    Private Sub LoadFromJson(json As String, isChangche As Boolean)
        Try
            Dim sheet As SheetView = fpResult.ActiveSheet
            If sheet Is Nothing Then Exit Sub

            Dim jsonData As New List(Of Object())
            ' The index in day doubles as the weekday index in override keys (0 = Monday).
            ' dayofweek starts at Sunday, so dayIdx + 1 picks the Korean weekday name.
            Dim day As String() = {"mon", "tue", "wed", "thu", "fri", "sat"}
            Dim dayofweek As String() = {"일", "월", "화", "수", "목", "금", "토"}

            ' ★ JSON을 직접 파싱
            Dim jsonWeeks As List(Of Dictionary(Of String, Object))
            jsonWeeks = ParseWeeksFromJson(json)

            ' ★ 학기 필터: 기간의 첫 숫자(월)가 3~7이면 1학기, 그 외는 2학기
            jsonWeeks = FilterWeeksBySemester(jsonWeeks, hakki)

            Dim subjectCol As Integer = GetSubjectCol(currentSubject)

            ' ★ 기본 대상 열 (과목마다 동적 결정)
            Dim targetCols As New List(Of Integer)
            If currentSubject = "창" Then
                targetCols.Add(GetSubjectCol("종"))  ' 창 = 종합으로 표시
            Else
                targetCols.Add(subjectCol)
            End If

            ' ── ★ 전처리: JSON 데이터 추출 → List 저장 ──
            For Each weekData As Dictionary(Of String, Object) In jsonWeeks
                ' Turns each week's period into numbers: "3.4-3.8" gives start 3/4 and end 3/8, so
                ' sortKey is 304 and sortEnd 308. Weeks without a period are skipped.
                Dim sPeriod As String = If(weekData.ContainsKey("period"), CStr(weekData("period")), "")
                Dim sWeek As String = If(weekData.ContainsKey("week"), CStr(weekData("week")), "")

                If String.IsNullOrEmpty(sPeriod) Then Continue For

                ' ★ 기간 파싱: "3.4-3.8" → 시작 월·일, 종료 월·일
                Dim sMonth As Integer = 0
                Dim sDay As Integer = 0
                Dim eMonth As Integer = 0
                Dim eDay As Integer = 0
                Dim cleanPeriod As String = sPeriod.Replace(" ", "")
                Dim pts() As String = cleanPeriod.Split("-"c)
                ' Only text split into exactly two parts by "-" is parsed; any other shape leaves
                ' all four numbers at 0.
                If pts.Length = 2 Then
                    Dim s() As String = pts(0).Split("."c)
                    Dim e() As String = pts(1).Split("."c)
                    If s.Length >= 2 Then
                        Integer.TryParse(s(0), sMonth)
                        Integer.TryParse(s(1), sDay)
                    End If
                    If e.Length >= 2 Then
                        Integer.TryParse(e(0), eMonth)
                        Integer.TryParse(e(1), eDay)
                    End If
                    ' A missing or unparsable end month falls back to the start month.
                    If eMonth = 0 Then eMonth = sMonth  ' 종료 월이 없으면 시작 월
                End If

                ' ★ 날짜비교 숫자: 월*100+일
                Dim sortKey As Integer = sMonth * 100 + sDay
                Dim sortEnd As Integer = eMonth * 100 + eDay

                jsonData.Add(New Object() {sWeek, sPeriod, sortKey, sortEnd})
            Next

            ' ★ 전담주간진도 오버라이드 로드 (_jeondamOverride에 채움)
            LoadJeondamOverrides()

            ' ★ 과목별 열맵 1회 구축
            Dim cm As Dictionary(Of String, Integer) = CurriculumRowsReader.MapFor(If(currentSubject = "창", "종", currentSubject))

            ' ★ 변수 초기화
            Dim nRowStart As Integer = 4

            ' ★ 모든 일자의 원시 데이터 수집 (전담주간진도 override 적용)
            Dim allDataA As New List(Of Object())
            ' Collects matching lessons in week, weekday, period order, which is the order in
            ' which rows and curriculum content are handed out below.
            For Each weekData As Dictionary(Of String, Object) In jsonWeeks
                Dim sWeekA As String = If(weekData.ContainsKey("period"), CStr(weekData("period")), "")
                Dim sWeekBA As String = If(weekData.ContainsKey("week"), CStr(weekData("week")), "")
                For dayIdx As Integer = 0 To day.Length - 1
                    Dim dayKey As String = day(dayIdx)
                    If Not weekData.ContainsKey(dayKey) Then Continue For
                    ' Position i in a day's array is period i + 1, so empty strings in the array
                    ' hold their periods' places.
                    Dim lastItem As String() = CType(weekData(dayKey), String())
                    For i As Integer = 0 To lastItem.Length - 1
                        Dim itemValue As String = lastItem(i).Trim()
                        ' ★ 전담주간진도 오버라이드 적용 (비움 or 다른 과목인 경우)
                        Dim ovKey As String = sWeekBA & "|" & dayIdx & "|" & (i + 1)
                        If _jeondamOverride.ContainsKey(ovKey) Then
                            ' An override replaces the JSON value; a blanked cell becomes "" and
                            ' is skipped by the next check.
                            itemValue = _jeondamOverride(ovKey).Trim()
                        End If
                        ' 원시 데이터 추가
                        If itemValue <> "" Then
                            Dim val_name As String = ""
                            Dim val_num As String = ""
                            JeondamCell.Split(itemValue, val_name, val_num)
                            ' 학반 번호 불일치 시 제외 (빈 학반은 통과)
                            If val_num <> "" AndAlso val_num <> currentTargetGrade & "-" & currentTargetBan Then Continue For
                            Dim okSubject As Boolean = (val_name = currentSubject)
                            If Not okSubject Then
                                ' 창체 과목인 경우 창체 영역 약칭도 허용
                                If currentSubject = "창" AndAlso "창자동봉진안환독인융종".Contains(val_name) Then
                                    okSubject = True
                                End If
                            End If
                            If okSubject Then
                                ' Stored as day key, 1-based weekday, period, subject part, period
                                ' text, week text and override key; the second pass reads them
                                ' back by these positions.
                                allDataA.Add(New Object() {dayKey, dayIdx + 1, i + 1, val_name, sWeekA, sWeekBA, ovKey})
                            End If
                        End If
                    Next
                Next
            Next

            ' ★ 그리드 작성 — 순서대로 읽어서 행 순차 채우기
            Dim curriIdx As Integer = 0  ' 기본 내용 인덱스 (1씩 증가)

            ' Each collected lesson writes exactly one row and nRowStart advances once per lesson,
            ' so the number of rows equals the number of lessons.
            For Each datRow As Object() In allDataA
                Dim dayKey As String = CStr(datRow(0))
                Dim dayPos As Integer = CInt(datRow(1))
                Dim idx As Integer = CInt(datRow(2))
                Dim val_name As String = CStr(datRow(3))
                Dim sWeek As String = CStr(datRow(4))
                Dim sWeekBA As String = CStr(datRow(5))

                ' ★ 요일 판정: 월=1, 화=2 ... (dayofweek 배열 인덱스)
                Dim callDay As String = If(dayPos >= 1 AndAlso dayPos <= 7, dayofweek(dayPos), "")

                Dim dayWeek As String = sWeekBA  ' 주차 번호
                Dim dayPeriod As String = sWeek  ' period 원문

                Dim nRow As Integer = nRowStart

                ' ★ 새 행 추가 시 RowCount 확장
                If nRow >= sheet.RowCount Then sheet.RowCount = nRow + 20

                ' ★ 교육과정2 내용 읽기 (자동진도와 동일)
                Dim currDe As String = "", curSo As String = "", curCha As String = ""
                Dim curBu As String = "", curJu As String = "", curHal As String = ""
                Dim curJok As String = "", curKall As String = ""
                ' 전담주간진도 차시 번호로 직접 매핑 (없으면 순차 폴백)
                Dim overKey As String = If(datRow.Length > 6, CStr(datRow(6)), "")
                If overKey <> "" AndAlso _jeondamOverrideChasi.ContainsKey(overKey) Then
                    Dim jchasi As Integer = _jeondamOverrideChasi(overKey)
                    If jchasi >= 1 Then curriIdx = jchasi - 1  ' 0기반으로 변환
                End If
                ' Once the pointer passes the last curriculum row, all content stays empty, but
                ' the row is still written with week, weekday and period.
                If _curriRows IsNot Nothing AndAlso curriIdx < _curriRows.Count Then
                    Dim crow() As String = _curriRows(curriIdx)
                    curriIdx += 1
                    ' Cell reads each field through the column map cm built once by MapFor; map
                    ' and rows both use "종" when the subject is "창", so they line up.
                    currDe  = CurriculumRowsReader.Cell(crow, cm, "de")
                    curSo   = CurriculumRowsReader.Cell(crow, cm, "so")
                    curCha  = CurriculumRowsReader.Cell(crow, cm, "cha")
                    curBu   = CurriculumRowsReader.Cell(crow, cm, "bu")
                    curJu   = CurriculumRowsReader.Cell(crow, cm, "ju")
                    curHal  = CurriculumRowsReader.Cell(crow, cm, "hal")
                    curJok  = CurriculumRowsReader.Cell(crow, cm, "jok")
                    curKall = CurriculumRowsReader.Cell(crow, cm, "kall")

                    ' ★ 창체 과목: curSo 없으면 curDe로 폴백
                    If isChangche AndAlso curSo = "" Then curSo = currDe
                End If

                ' ★ 공통 열
                sheet.Cells(nRow, V(2)).Value = dayWeek     ' 주차
                ' V turns the template's 1-based column numbers into 0-based indices, so V(7)
                ' writes index 6.
                sheet.Cells(nRow, V(7)).Value = callDay     ' 요일
                sheet.Cells(nRow, V(22)).Value = idx        ' 교시

                ' ★ 단원/차시/주제별 열 분기
                If isChangche Then
                    ' 창체형: 열(3)·열(6)=기간, 열(8)="1", 열(12)=대단원, 열(13)=소단원, 열(14)=차시, 열(15)=영역
                    Dim resolvedSubject As String = ""
                    ' Activity abbreviations become area names. Anything not listed, "융" included,
                    ' leaves resolvedSubject empty, and the area falls back to the curriculum "bu"
                    ' field.
                    Select Case val_name.Trim()
                        Case "자" : resolvedSubject = "자율자치활동"
                        Case "동" : resolvedSubject = "동아리활동"
                        Case "봉" : resolvedSubject = "봉사활동"
                        Case "진" : resolvedSubject = "진로활동"
                        Case "안" : resolvedSubject = "안전교육"
                        Case "환" : resolvedSubject = "환경교육"
                        Case "독" : resolvedSubject = "독서교육"
                        Case "인" : resolvedSubject = "인성교육"
                        Case "학" : resolvedSubject = "학교자율"
                        Case "창", "종" : resolvedSubject = "창의적체험활동"
                    End Select

                    ' The activity layout writes the period text into both columns 3 and 6 and
                    ' always marks the row as a lesson, even without curriculum content.
                    sheet.Cells(nRow, V(3)).Value = dayPeriod   ' 기간
                    sheet.Cells(nRow, V(6)).Value = dayPeriod   ' 날짜
                    sheet.Cells(nRow, V(8)).Value = "1"         ' 수업구분
                    sheet.Cells(nRow, V(12)).Value = currDe     ' 대단원
                    sheet.Cells(nRow, V(13)).Value = curSo      ' 소단원
                    sheet.Cells(nRow, V(14)).Value = curCha     ' 차시
                    sheet.Cells(nRow, V(15)).Value = If(resolvedSubject <> "", resolvedSubject, curBu)  ' 영역
                Else
                    ' 과목형: 열(3)=기간, 내용이 있으면 열(8)="1", 열(12)/열(13)/열(40)/열(41)/열(43)/열(44)/열(47)/열(48)/열(50)
                    sheet.Cells(nRow, V(3)).Value = dayPeriod  ' 기간
                    ' The subject layout writes content only when a main unit exists, so rows past
                    ' the curriculum's end show only week, period text, weekday and period.
                    If currDe <> "" Then
                        sheet.Cells(nRow, V(8)).Value = "1"          ' 수업구분
                        sheet.Cells(nRow, V(12)).Value = currDe      ' 대단원
                        sheet.Cells(nRow, V(13)).Value = curSo       ' 소단원
                        sheet.Cells(nRow, V(40)).Value = currDe      ' 대단원
                        sheet.Cells(nRow, V(41)).Value = currDe      ' 대단원
                        sheet.Cells(nRow, V(43)).Value = curSo       ' 소단원
                        sheet.Cells(nRow, V(44)).Value = curCha      ' 차시
                        sheet.Cells(nRow, V(47)).Value = curJu       ' 학습주제
                        sheet.Cells(nRow, V(48)).Value = curHal      ' 학습내용
                        sheet.Cells(nRow, V(50)).Value = curJok      ' 쪽수
                    End If
                End If

                nRowStart += 1
            Next

            ' ★ 시트 보호 (그리드 생성 후 적용)
            sheet.Protect = True
            sheet.LockBackColor = Color.Transparent
            fpResult.HorizontalScrollBarPolicy = ScrollBarPolicy.Always

            ' ★ 마지막 행에 합시수
            If nRowStart > 4 Then
                ' With at least one lesson, RowCount is cut to one row past the last lesson,
                ' dropping spare template rows and rows added in 20-row steps. The total goes in
                ' that final row: 34 lessons end with nRowStart 38, RowCount 39 and 34 in row 38.
                ' These cells use 0-based columns 2 and 6 directly, the same cells as V(3) and
                ' V(7).
                sheet.RowCount = nRowStart + 1
                sheet.Cells(nRowStart, 2).Value = "합시수"
                sheet.Cells(nRowStart, 6).Value = nRowStart - 4  ' 합시수 = 마지막행 - 시작행(4)
            End If

            ' nRowStart - 4 is the lesson count; with no lessons the footer shows 0 and no total
            ' row exists.
            footerLabel.Text = $"  EASYEDU 교육과정 {tyear}  |  전담 진도표  |  {currentSubjectName} {nRowStart - 4}시간"

        Catch ex As Exception
            EduMsg.Show("JSON 로딩 오류: " & ex.Message & Environment.NewLine &
                             ex.StackTrace, "전담 진도표",
                             MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub


    ''' <summary>학기 필터 적용 — 1학기: 기간의 첫 숫자(월)가 3~7, 2학기: 그 외 (숫자 없으면 모두 포함)</summary>
    Private Shared Function FilterWeeksBySemester(weeks As List(Of Dictionary(Of String, Object)), hk As String) As List(Of Dictionary(Of String, Object))
        ' A Nothing list is returned as is, and the full list comes back unfiltered for any
        ' semester text other than the two exact values.
        If weeks Is Nothing Then Return weeks
        If hk <> "1학기" AndAlso hk <> "2학기" Then Return weeks

        Dim filtered As New List(Of Dictionary(Of String, Object))
        For Each wk In weeks
            Dim period As String = If(wk.ContainsKey("period"), CStr(wk("period")), "")

            ' 기간의 첫 숫자(월) 추출
            Dim weekNum As Integer = 0
            ' Takes the first run of digits in the period, which is the start month. "3.4-3.8"
            ' gives 3 and stays in 1학기; "9.2-9.6" gives 9 and goes to 2학기, as do months 1, 2 and
            ' 8. A period with no digits gives 0, and that week is kept for both semesters.
            Dim m = System.Text.RegularExpressions.Regex.Match(If(period, ""), "\d+")
            If m.Success Then Integer.TryParse(m.Value, weekNum)

            If weekNum <= 0 Then
                filtered.Add(wk)
                Continue For
            End If

            Dim inFirstHalf As Boolean = (weekNum >= 3 AndAlso weekNum <= 7)

            If hk = "1학기" AndAlso inFirstHalf Then
                filtered.Add(wk)
            ElseIf hk = "2학기" AndAlso Not inFirstHalf Then
                filtered.Add(wk)
            End If
        Next

        Return filtered
    End Function

    ''' <summary>JSON 문자열에서 주차 데이터를 직접 파싱 (Newtonsoft 없이)</summary>
    Private Shared Function ParseWeeksFromJson(json As String) As List(Of Dictionary(Of String, Object))
        ' Hand-written reader for the timetable JSON. It needs the exact text "weeks":[ with no
        ' space. Each {…} object is found by counting braces and yields week, period, days and the
        ' six day arrays. Reading stops at "]", at an unclosed object or at the end of the text.
        ' Missing fields become 0, "" or empty arrays, so every returned week carries all keys; an
        ' exception returns the weeks read so far.
        Dim result As New List(Of Dictionary(Of String, Object))
        If String.IsNullOrEmpty(json) Then Return result

        Try
            ' "weeks":[ 위치 찾기
            Dim weeksStart As Integer = json.IndexOf("""weeks"":[")
            If weeksStart < 0 Then Return result

            ' 9 is the length of "weeks":[ so pos starts just past the bracket.
            weeksStart += 9  ' "weeks":[ 길이
            Dim pos As Integer = weeksStart

            While pos < json.Length
                ' 각 객체 찾기
                Dim objStart As Integer = json.IndexOf("{"c, pos)
                If objStart < 0 Then Exit While

                ' 객체 끝 찾기 (balanced braces)
                Dim depth As Integer = 1
                Dim objIdx As Integer = objStart + 1
                While objIdx < json.Length AndAlso depth > 0
                    If json(objIdx) = "{"c Then depth += 1
                    If json(objIdx) = "}"c Then depth -= 1
                    objIdx += 1
                End While

                ' An unclosed object ends parsing and keeps only the weeks read before it.
                If depth <> 0 Then Exit While

                Dim objStr As String = json.Substring(objStart, objIdx - objStart)
                Dim wk As New Dictionary(Of String, Object)

                ' 각 필드 파싱
                wk("week") = ExtractJsonInt(objStr, "week")
                wk("period") = ExtractJsonStr(objStr, "period")
                wk("days") = ExtractJsonInt(objStr, "days")

                Dim days() As String = {"mon", "tue", "wed", "thu", "fri", "sat"}
                For Each d In days
                    wk(d) = ExtractJsonStrArray(objStr, d)
                Next

                result.Add(wk)

                ' Skips commas, spaces, CR and LF between objects; a "]" ends the array, and
                ' anything else becomes the start of the next "{" search.
                pos = objIdx
                While pos < json.Length AndAlso (json(pos) = ","c OrElse json(pos) = " "c OrElse json(pos) = vbCr OrElse json(pos) = vbLf)
                    pos += 1
                End While

                If pos < json.Length AndAlso json(pos) = "]"c Then Exit While
            End While
        Catch ex As Exception
            Debug.WriteLine("ParseWeeksFromJson 오류: " & ex.Message)
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Finds the first "key": in the object, skips spaces and reads digits and minus signs, so
    ''' "week": 12 gives 12. A missing key or a value with no digits gives 0. The quote before the
    ''' colon keeps "week" from matching "weeks".
    ''' </summary>
    Private Shared Function ExtractJsonInt(json As String, key As String) As Integer
        Dim pattern As String = """" & key & """:"
        Dim idx As Integer = json.IndexOf(pattern)
        If idx < 0 Then Return 0

        idx += pattern.Length
        While idx < json.Length AndAlso json(idx) = " "c : idx += 1 : End While

        Dim endIdx As Integer = idx
        While endIdx < json.Length AndAlso (Char.IsDigit(json(endIdx)) OrElse json(endIdx) = "-"c)
            endIdx += 1
        End While

        Dim val As Integer = 0
        Integer.TryParse(json.Substring(idx, endIdx - idx), val)
        Return val
    End Function

    ''' <summary>
    ''' The value must follow the colon with no space: "period":"3.4-3.8" gives 3.4-3.8. Reading
    ''' stops at the first quote not preceded by a backslash, and \" becomes a plain quote. A
    ''' missing key gives "".
    ''' </summary>
    Private Shared Function ExtractJsonStr(json As String, key As String) As String
        Dim pattern As String = """" & key & """:"""
        Dim idx As Integer = json.IndexOf(pattern)
        If idx < 0 Then Return ""

        idx += pattern.Length
        Dim endIdx As Integer = idx
        While endIdx < json.Length
            If json(endIdx) = """"c AndAlso (endIdx = 0 OrElse json(endIdx - 1) <> "\"c) Then
                Exit While
            End If
            endIdx += 1
        End While

        Return json.Substring(idx, endIdx - idx).Replace("\""", """")
    End Function

    ''' <summary>
    ''' Reads the array text up to the first "]" after "key":[ and collects every quoted string in
    ''' it. ["수3-1","","국"] gives three items with the empty one kept in place. Only quoted entries
    ''' are collected, so positions count quoted items alone. Escaped quotes are unescaped, and the
    ''' two-character sequence \n is removed.
    ''' </summary>
    Private Shared Function ExtractJsonStrArray(json As String, key As String) As String()
        Dim pattern As String = """" & key & """:["
        Dim idx As Integer = json.IndexOf(pattern)
        If idx < 0 Then Return New String() {}

        idx += pattern.Length
        Dim endIdx As Integer = json.IndexOf("]"c, idx)
        If endIdx < 0 Then Return New String() {}

        Dim arrStr As String = json.Substring(idx, endIdx - idx)
        Dim items As New List(Of String)

        Dim pos As Integer = 0
        While pos < arrStr.Length
            Dim qIdx As Integer = arrStr.IndexOf(""""c, pos)
            If qIdx < 0 Then Exit While

            qIdx += 1
            Dim qEnd As Integer = qIdx
            While qEnd < arrStr.Length
                If arrStr(qEnd) = """"c AndAlso (qEnd = 0 OrElse arrStr(qEnd - 1) <> "\"c) Then Exit While
                qEnd += 1
            End While

            items.Add(arrStr.Substring(qIdx, qEnd - qIdx).Replace("\""", """").Replace("\n", ""))
            pos = qEnd + 1
        End While

        Return items.ToArray()
    End Function

    ''' <summary>전담 진도행 생성 — 폼 없이 전담시간표 JSON과 교육과정 내용으로 진도행 목록을 만든다.
    ''' 반환: 주·기간·요일·교시·대주제·소주제·차시·주제 등 진도행 리스트</summary>
    Friend Shared Function 진도행만들기(
            교사 As String, hak As Integer, ban As Integer,
            hakki As String, year As String, 과목코드 As String) As List(Of 진도행)

        ' Same selection and numbering as LoadFromJson, for any teacher, grade, class and subject
        ' code, without touching the form. An empty teacher or code, no JSON or no weeks in the
        ' semester return an empty list; an exception returns the rows built so far.
        Dim rows As New List(Of 진도행)()
        Try
            If String.IsNullOrWhiteSpace(교사) OrElse String.IsNullOrWhiteSpace(과목코드) Then Return rows

            Dim json As String = EasyEduDb.GetJeondamTeacher(교사, hakki, year)
            If String.IsNullOrEmpty(json) Then Return rows

            ' Weeks are parsed and semester-filtered the same way the form does it.
            Dim jsonWeeks As List(Of Dictionary(Of String, Object)) = FilterWeeksBySemester(ParseWeeksFromJson(json), hakki)
            If jsonWeeks Is Nothing OrElse jsonWeeks.Count = 0 Then Return rows

            Dim isChangche As Boolean = "창자동봉진안환독인융종".Contains(과목코드)
            ' 창체 과목: 종(종합) 과목명으로 내용 조회
            Dim searchSubject As String = If(과목코드 = "창", "종", 과목코드)

            ' 과목 내용 행 로드 (Load + MapFor)
            Dim curriRows As List(Of String()) = CurriculumRowsReader.Load(hak, hakki, searchSubject, year)
            ' Rows and column map both come from "종" when the code is "창", as in the form.
            Dim cm As Dictionary(Of String, Integer) = CurriculumRowsReader.MapFor(searchSubject)

            ' 전담주간진도 오버라이드 로드 (비움/타과목 적용)
            Dim cellOverride As New Dictionary(Of String, String)()
            ' New maps filled by 오버라이드읽기, so nothing is shared with the form's own override
            ' fields.
            Dim chasiOverride As New Dictionary(Of String, Integer)()
            오버라이드읽기(교사, hak, ban, hakki, year, cellOverride, chasiOverride)

            Dim day As String() = {"mon", "tue", "wed", "thu", "fri", "sat"}
            Dim dayofweek As String() = {"일", "월", "화", "수", "목", "금", "토"}

            ' 1단계: JSON에서 유효한 수업 행 수집
            Dim allDat As New List(Of String())
            For Each weekData As Dictionary(Of String, Object) In jsonWeeks
                Dim sWeek As String = If(weekData.ContainsKey("period"), CStr(weekData("period")), "")
                Dim sWeekBA As String = If(weekData.ContainsKey("week"), CStr(weekData("week")), "")
                For dayIdx As Integer = 0 To day.Length - 1
                    Dim dayKey As String = day(dayIdx)
                    If Not weekData.ContainsKey(dayKey) Then Continue For
                    ' TryCast and the If(…, "") guard below skip a missing array or a Nothing
                    ' entry instead of throwing.
                    Dim lastItem As String() = TryCast(weekData(dayKey), String())
                    If lastItem Is Nothing Then Continue For
                    For i As Integer = 0 To lastItem.Length - 1
                        Dim itemValue As String = (If(lastItem(i), "")).Trim()
                        Dim ovKey As String = sWeekBA & "|" & dayIdx & "|" & (i + 1)
                        If cellOverride.ContainsKey(ovKey) Then
                            itemValue = cellOverride(ovKey).Trim()
                        End If
                        If itemValue = "" Then Continue For
                        Dim val_name As String = ""
                        Dim val_num As String = ""
                        JeondamCell.Split(itemValue, val_name, val_num)
                        ' A cell naming another grade and class is dropped; one with no class part
                        ' passes.
                        If val_num <> "" AndAlso val_num <> hak & "-" & ban Then Continue For
                        Dim okSubject As Boolean = (val_name = 과목코드)
                        If Not okSubject AndAlso 과목코드 = "창" AndAlso "창자동봉진안환독인융종".Contains(val_name) Then
                            okSubject = True
                        End If
                        ' Kept as Korean weekday, period, subject part, period text, week text and
                        ' override key; dayofweek(dayIdx + 1) maps index 0 to 월.
                        If okSubject Then
                            ' period 원문 그대로 보관
                            allDat.Add(New String() {dayofweek(dayIdx + 1), (i + 1).ToString(), val_name, sWeek, sWeekBA, ovKey})
                        End If
                    Next
                Next
            Next

            ' 2단계: 수집된 행을 순서대로 리스트에 추가
            Dim curriIdx As Integer = 0
            For Each datRow As String() In allDat
                Dim weekDigit As Integer = 0
                ' Week and period go back to numbers here; text that does not parse gives 0.
                Integer.TryParse(datRow(4), weekDigit)
                Dim idxVal As Integer = 0
                Integer.TryParse(datRow(1), idxVal)
                ' 기간 and 날짜 both hold the raw period text, and 태그 is always "jeondam".
                Dim row As New 진도행() With {
                    .주 = weekDigit,
                    .기간 = datRow(3),
                    .날짜 = datRow(3),
                    .요일 = datRow(0),
                    .교시 = idxVal,
                    .교과 = datRow(2),
                    .태그 = "jeondam"
                }

                ' 차시 계산: override 맵 우선, 없으면 순차
                Dim ovKey As String = datRow(5)
                ' Same pointer rule as the form: a pinned lesson n sets the index to n - 1, and
                ' later rows continue from n.
                If ovKey <> "" AndAlso chasiOverride.ContainsKey(ovKey) Then
                    Dim jc As Integer = chasiOverride(ovKey)
                    If jc >= 1 Then curriIdx = jc - 1
                End If

                ' 교육과정2 내용 취득
                If curriRows IsNot Nothing AndAlso curriIdx < curriRows.Count Then
                    Dim crow() As String = curriRows(curriIdx)
                    curriIdx += 1
                    row.대주제 = CurriculumRowsReader.Cell(crow, cm, "de")
                    row.소주제 = CurriculumRowsReader.Cell(crow, cm, "so")
                    row.차시 = CurriculumRowsReader.Cell(crow, cm, "cha")
                    row.학습주제 = CurriculumRowsReader.Cell(crow, cm, "ju")
                    row.학습내용 = CurriculumRowsReader.Cell(crow, cm, "hal")
                    row.쪽수 = CurriculumRowsReader.Cell(crow, cm, "jok")
                    row.관련영역 = CurriculumRowsReader.Cell(crow, cm, "kall")
                    Dim cBu As String = CurriculumRowsReader.Cell(crow, cm, "bu")
                    ' 창체 단원/영역 분기
                    If isChangche Then
                        ' For activity subjects, 단원 takes the sub-topic, or the main topic when
                        ' that is empty. 영역 takes the area name for the cell's abbreviation, or
                        ' else the "bu" field. Other subjects leave both unset.
                        row.단원 = If(row.소주제 <> "", row.소주제, row.대주제)
                        row.영역 = If(영역이름(datRow(2)) <> "", 영역이름(datRow(2)), cBu)
                    End If
                End If

                rows.Add(row)
            Next

        Catch ex As Exception
            Debug.WriteLine("진도행만들기 오류: " & ex.Message)
        End Try
        Return rows
    End Function

    ''' <summary>약칭 → 영역이름 (창체 과목 전용)</summary>
    Private Shared Function 영역이름(code As String) As String
        ' Nothing is treated as "" and unknown codes return "", which callers use to fall back to
        ' another field; here "융" maps to 학교자율.
        Select Case (If(code, "")).Trim()
            Case "자" : Return "자율자치활동"
            Case "동" : Return "동아리활동"
            Case "봉" : Return "봉사활동"
            Case "진" : Return "진로활동"
            Case "안" : Return "안전교육"
            Case "환" : Return "환경교육"
            Case "독" : Return "독서교육"
            Case "인" : Return "인성교육"
            Case "학", "융" : Return "학교자율"
            Case "창", "종" : Return "창의적체험활동"
            Case Else : Return ""
        End Select
    End Function

    ''' <summary>전담주간진도 오버라이드 맵 읽기 — LoadJeondamOverrides의 Shared 버전 (외부 입력)</summary>
    Private Shared Sub 오버라이드읽기(
            교사 As String, hak As Integer, ban As Integer,
            hakki As String, year As String,
            셀맵 As Dictionary(Of String, String),
            차시맵 As Dictionary(Of String, Integer))
        ' Fills the caller's dictionaries with the same keys and values as LoadJeondamOverrides,
        ' but does not clear them first. Exceptions are swallowed silently, keeping whatever was
        ' added before them.
        Try
            Dim dt = EasyEduDb.Get전담주간진도전체(교사, hak, ban, hakki, year)
            If dt Is Nothing Then Exit Sub
            For Each row As DataRow In dt.Rows
                Dim weekStr As String = Convert.ToString(row("주차"))
                Dim dowStr As String = Convert.ToString(row("요일"))
                Dim period As Integer = 0
                Integer.TryParse(Convert.ToString(row("교시")), period)
                Dim dayIdx = Array.IndexOf(New String() {"월", "화", "수", "목", "금"}, dowStr)
                If dayIdx < 0 OrElse period <= 0 Then Continue For
                Dim cellKey As String = weekStr & "|" & dayIdx & "|" & period
                Dim isEmpty As Boolean = (Convert.ToString(row("비움")) = "1")
                If isEmpty Then
                    셀맵(cellKey) = ""
                    Continue For
                End If
                Dim subjCode As String = Convert.ToString(row("과목코드"))
                If subjCode = "" Then Continue For
                셀맵(cellKey) = subjCode & Convert.ToString(row("학반"))
                Dim chasiStr As String = Convert.ToString(row("차시"))
                If chasiStr <> "" Then
                    Dim n As Integer = 0
                    If Integer.TryParse(chasiStr.Split("/"c)(0).Trim(), n) AndAlso n > 0 Then
                        차시맵(cellKey) = n
                    End If
                End If
            Next
        Catch
        End Try
    End Sub

    ''' <summary>한글출력 경로 헤드리스 검증. OnHwpExport 실행 후 출력 파일 수와 최신 파일 반환.</summary>
    Public Function HeadlessHwpExport() As String
        ' Counts .hwp files in the output folder before and after OnHwpExport and reports both
        ' counts with the newest file by write time. When the preview builds, OnHwpExport only
        ' opens the preview window, so the count can stay the same. A missing folder makes
        ' GetFiles throw, and the error text is returned instead.
        Try
            If String.IsNullOrEmpty(currentSubject) Then
                Return "선택된 과목 없음(전담 자료 없음)"
            End If
            Dim outDir As String = Path.Combine(basePath, "한글출력자료")
            Dim before As Integer = Directory.GetFiles(outDir, "*.hwp").Length
            OnHwpExport()
            Dim files() As String = Directory.GetFiles(outDir, "*.hwp")
            Dim latest = files.OrderByDescending(Function(f) File.GetLastWriteTime(f)).FirstOrDefault()
            Return $"파일수 {before} → {files.Length}, 최신={Path.GetFileName(If(latest, "(없음)"))}"
        Catch ex As Exception
            Return "출력 오류: " & ex.Message
        End Try
    End Function

    ' 열번호 헬퍼 — 1기반 열번호 → 0기반 열번호
    Private Function V(vb6Col As Integer) As Integer
        ' Template column numbers are 1-based and the grid is 0-based, so V(22) addresses index
        ' 21.
        Return vb6Col - 1
    End Function

    ''' <summary>
    ''' The read counterpart of V: takes a 1-based column and passes the 0-based index to GC.
    ''' </summary>
    Private Function GV(s As SheetView, r As Integer, vb6Col As Integer) As String
        Return GC(s, r, vb6Col - 1)
    End Function

    Private Function GC(s As SheetView, r As Integer, c As Integer) As String
        ' Negative indices, an empty cell or any read exception give "", so the dump never fails
        ' on a short sheet.
        If r < 0 OrElse c < 0 Then Return ""
        Try
            Dim v = s.Cells(r, c).Value
            If v Is Nothing Then Return ""
            Return v.ToString().Trim()
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>헤드리스 모드용 텍스트 덤프 — 과목-반 콤보 + 선택 + 진도표 그리드 내용</summary>
    Public Function HeadlessDump() As String
        ' Text report of teacher, semester and year; the class pairs from the database; combo
        ' items and selection; the parsed target; up to five curriculum rows; and grid rows 4 to
        ' 11. The class lookup has its own guard, so its failure is noted and the rest still
        ' prints. Any other failure ends the report with the exception text.
        Dim sb As New StringBuilder()
        sb.AppendLine("=== 087 전담진도표 덤프 ===")
        Try
            sb.AppendLine($"교사={currentTeacher} 학기={hakki} 연도={tyear}")

            ' 전담시간표에서 직접 파싱한 담당반 목록
            Try
                Dim directClasses = EasyEduDb.GetJeondamTeacherClasses(currentTeacher, hakki, tyear)
                If directClasses Is Nothing Then
                    sb.AppendLine("담당반목록: null")
                Else
                    ' Each pair prints as grade-class, so {3, 1} appears as 3-1.
                    sb.AppendLine($"담당반목록: {directClasses.Count}건 — " & String.Join(", ", directClasses.Select(Function(a) String.Join("-", a))))
                End If
            Catch ex As Exception : sb.AppendLine("담당반목록 조회 오류: " & ex.Message) : End Try

            sb.AppendLine($"과목·반 콤보={cboSubjectBan.Properties.Items.Count}개")
            Dim codes As New List(Of String)
            For Each it In cboSubjectBan.Properties.Items
                codes.Add(it.ToString())
            Next
            sb.AppendLine("목록: " & String.Join(", ", codes))
            sb.AppendLine($"선택={If(cboSubjectBan.SelectedIndex >= 0, cboSubjectBan.EditValue.ToString(), "(없음)")}")
            sb.AppendLine($"→ 과목={currentSubject}({currentSubjectName}) 대상={currentTargetGrade}학년 {currentTargetBan}반")

            ' 교육과정2 내용 행
            Dim curriN As Integer = If(_curriRows Is Nothing, -1, _curriRows.Count)
            ' -1 means no curriculum rows have been loaded yet, as distinct from 0 rows loaded.
            sb.AppendLine($"교육과정2 내용 행={curriN}건 (키: {currentTargetGrade}학년 {hakki} {currentSubject} {tyear})")
            If _curriRows IsNot Nothing AndAlso _curriRows.Count > 0 Then
                Dim cmDump As Dictionary(Of String, Integer) = CurriculumRowsReader.MapFor(currentSubject)
                ' Math.Min limits the listing to indices 0–4, or fewer when there are fewer rows.
                For ci As Integer = 0 To Math.Min(4, _curriRows.Count - 1)
                    Dim crow() As String = _curriRows(ci)
                    sb.AppendLine($"  내용{ci + 1}: 대단원='{CurriculumRowsReader.Cell(crow, cmDump, "de")}'" &
                        $" 소단원='{CurriculumRowsReader.Cell(crow, cmDump, "so")}'" &
                        $" 차시='{CurriculumRowsReader.Cell(crow, cmDump, "cha")}'" &
                        $" 주제='{CurriculumRowsReader.Cell(crow, cmDump, "ju")}'")
                Next
            End If

            ' 진도표 그리드 (행 4~11)
            If fpResult.Sheets.Count > 0 AndAlso fpResult.ActiveSheet IsNot Nothing Then
                Dim sh As SheetView = fpResult.ActiveSheet
                sb.AppendLine($"진도표 그리드: 행={sh.RowCount} 열={sh.ColumnCount}")
                ' Rows 4 to 11 are the first eight lesson rows LoadFromJson writes; the column
                ' numbers are template numbers that GV converts.
                For r As Integer = 4 To Math.Min(11, sh.RowCount - 1)
                    sb.AppendLine($"  r{r}: 주='{GV(sh, r, 2)}' 기간='{GV(sh, r, 3)}' 요일='{GV(sh, r, 7)}'" &
                                  $" 교시='{GV(sh, r, 22)}' 대단원='{GV(sh, r, 41)}' 소단원='{GV(sh, r, 43)}'" &
                                  $" 차시='{GV(sh, r, 44)}' 주제='{GV(sh, r, 47)}'")
                Next
            Else
                sb.AppendLine("진도표 그리드 없음")
            End If
        Catch ex As Exception
            sb.AppendLine("덤프 오류: " & ex.ToString())
        End Try
        Return sb.ToString()
    End Function
End Class

End Namespace
