' Builds and shows two borderless, draggable popups for a timetable cell: an editable one for a
' grade event and a read-only one for a non-curricular class. Both scan a DataTable for the first
' row whose date, rendered as yyyy-MM-dd, equals the requested date and whose start to end period
' range contains the requested period. They then stack controls in 35px rows, apply the rounded
' region and border through ApplyPopupChrome, and place the form beside the anchor point through
' PositionPopupAtPoint. The edit popup is tracked in the shared _eventEditPopup and the instance
' entry Show비교과ViewDialog tracks its popup in eventEditForm, so opening a new one first closes the
' old one.
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils


Namespace Forms
Partial Public Class YearTimetableForm
    Inherits EduXtraForm


#Region "상수"

    Private Const CW_학자시간 As Integer = 20

#End Region

#Region "필드 선언"

    ' 비교과 팝업 전용 재사용 폼 (행사 수정 팝업 _eventEditPopup 과 별개)

    ' 학년 행사 수정 팝업 (한 번에 하나만 열림)

#End Region

    ' ============================================================
    '   학년 행사 수정 팝업 (행사 클릭 진입점)
    ' ============================================================

    ''' <summary>
    ''' 학년 행사 수정 팝업 OPEN.
    ''' 행사 클릭 시 해당 날짜/교시에 걸치는 행사를 찾아 행사수정 팝업을 띄운다.
    ''' 반환: 열기 성공 여부 (행사 없으면 False).
    ''' </summary>
    Public Shared Function 행사수정팝업(owner As Form, 학년 As Integer, 날짜 As String, 교시 As Integer, anchorPt As Point,
                                        Optional onSaved As Action = Nothing) As Boolean
        ' Holds the date text and period to match. The date must already be in yyyy-MM-dd form,
        ' because each row's parsed date is reformatted that way and compared as text.
        Dim key = New With {.DateStr = 날짜, .Period = 교시}
        Try
            ' With no table the function returns False without showing anything. Any exception
            ' thrown anywhere below also ends in False through the outer Catch.
            Dim dt As DataTable = EasyEduDb.Get학년행사(학년)
            If dt Is Nothing Then Return False

            ' 해당 날짜/교시 셀을 감싸는 행사 행 찾기 (다교시 지원)
            Dim targetRow As DataRow = Nothing
            For Each r As DataRow In dt.Rows
                Dim rd As Date
                ' Rows whose 날짜 cannot be parsed as a date are skipped rather than failing the
                ' whole search.
                If Not DateTime.TryParse(r("날짜").ToString(), rd) Then Continue For
                If Not rd.ToString("yyyy-MM-dd") = key.DateStr Then Continue For
                Dim sp As Integer = 0, ep As Integer = 0
                ' The "교시" suffix is stripped before parsing, so "2교시" becomes 2. Example: start
                ' "2교시" and end "4교시" give the range 2..4, which matches period 3 and skips period
                ' 5.
                Integer.TryParse(r("시작시간").ToString().Replace("교시", "").Trim(), sp)
                Integer.TryParse(r("종료시간").ToString().Replace("교시", "").Trim(), ep)
                ' An end that is earlier than the start, or that fails to parse and becomes 0,
                ' collapses the event to its start period alone.
                If ep < sp Then ep = sp
                If key.Period < sp OrElse key.Period > ep Then Continue For
                ' The first matching row wins, so any later row that overlaps the same cell is
                ' never opened.
                targetRow = r
                Exit For
            Next
            If targetRow Is Nothing Then Return False

            ' 기존 팝업 닫기
            Try
                ' The old popup is closed before the new one is assigned, so only one edit popup
                ' is open at a time. A failure while closing is swallowed so that it cannot block
                ' the new popup.
                If _eventEditPopup IsNot Nothing AndAlso Not _eventEditPopup.IsDisposed Then _eventEditPopup.Close()
            Catch
            End Try

            ' 팝업 폼 설정
            Dim popup As New Form()
            _eventEditPopup = popup
            ' The handler compares identity so that an older popup closing late cannot clear the
            ' reference to a newer one.
            AddHandler popup.FormClosed, Sub()
                                             If _eventEditPopup Is popup Then _eventEditPopup = Nothing
                                         End Sub
            AddHandler popup.Deactivate, Sub() OnPopupDeactivated(popup)

            popup.Text = "행사 수정"
            popup.StartPosition = FormStartPosition.Manual
            popup.Font = New Font("맑은 고딕", 10.0F)
            popup.BackColor = Color.White
            ' With no system border, the custom title bar below supplies moving and closing.
            ' TopMost keeps the popup above the timetable.
            popup.FormBorderStyle = FormBorderStyle.None
            popup.ShowInTaskbar = False
            popup.TopMost = True

            ' W is the client width and also anchors the button positions and the width of the
            ' save-result label.
            Dim W As Integer = 500

            ' 드래그 지원
            Dim dragging As Boolean = False
            Dim dragStartPos As Point = Point.Empty

            ' 커스텀 타이틀바
            Dim titleBar As New Panel With {
                .Dock = DockStyle.Top,
                .Height = 40,
                .BackColor = EasyEduColors.BtnBlue,
                .Cursor = Cursors.SizeAll
            }
            Dim lblTitle As New Label With {
                .Text = "학년행사 수정",
                .Font = New Font("맑은 고딕", 12.0F, FontStyle.Bold),
                .ForeColor = Color.White,
                .Location = New Point(12, 7),
                .AutoSize = True,
                .Cursor = Cursors.SizeAll
            }
            titleBar.Controls.Add(lblTitle)
            AddHandler titleBar.MouseDown, Sub(s, e1args)
                                               If e1args.Button = MouseButtons.Left Then
                                                   dragging = True : dragStartPos = e1args.Location
                                                   ' Capturing the mouse keeps MouseMove and MouseUp
                                                   ' arriving at the bar even when a fast drag leaves
                                                   ' its bounds.
                                                   titleBar.Capture = True
                                               End If
                                           End Sub
            AddHandler titleBar.MouseUp, Sub(s, e1args)
                                             dragging = False
                                             titleBar.Capture = False
                                         End Sub
            AddHandler titleBar.MouseMove, Sub(s, e1args)
                                               If dragging Then
                                                   ' The form moves by the distance from the grab
                                                   ' point, both measured in title bar coordinates.
                                                   ' Example: grabbed at (50,10), mouse now at (60,12),
                                                   ' so the form shifts by (10,2). The bar moves with
                                                   ' the form, so the grab offset stays constant.
                                                   popup.Location = New Point(popup.Location.X + e1args.X - dragStartPos.X,
                                                                              popup.Location.Y + e1args.Y - dragStartPos.Y)
                                               End If
                                           End Sub
            AddHandler lblTitle.MouseDown, Sub(s, e1args)
                                               If e1args.Button = MouseButtons.Left Then
                                                   ' The label-local press point is converted through
                                                   ' screen coordinates into title bar coordinates, so
                                                   ' the bar's MouseMove and MouseUp handlers, which
                                                   ' receive input once capture is set, use a
                                                   ' consistent grab offset.
                                                   dragging = True : dragStartPos = titleBar.PointToClient(lblTitle.PointToScreen(e1args.Location))
                                                   titleBar.Capture = True
                                               End If
                                           End Sub
            AddHandler lblTitle.MouseMove, Sub(s, e1args)
                                               If dragging Then
                                                   Dim sp = titleBar.PointToScreen(e1args.Location)
                                                   popup.Location = New Point(sp.X - dragStartPos.X, sp.Y - dragStartPos.Y)
                                               End If
                                           End Sub
            Dim btnClose As New Button With {
                .Text = "X", .Size = New Size(36, 40), .Dock = DockStyle.Right,
                .FlatStyle = FlatStyle.Flat, .BackColor = EasyEduColors.BtnBlue,
                .ForeColor = Color.White,
                .Font = New Font("맑은 고딕", 11.0F, FontStyle.Bold),
                .Cursor = Cursors.Hand
            }
            btnClose.FlatAppearance.BorderSize = 0
            AddHandler btnClose.Click, Sub() popup.Close()
            titleBar.Controls.Add(btnClose)
            popup.Controls.Add(titleBar)

            ' y is used only as the 77px width of every field caption made by createLb. Captions
            ' start at x=20 and the inputs start at x=105.
            Dim y As Integer = 77

            Dim createLb = Function(txt As String, ly As Integer) _
                    New Label With {.Text = txt, .Location = New Point(20, ly), .AutoSize = False, .Size = New Size(y, 25), .TextAlign = ContentAlignment.MiddleLeft}

            ' 날짜
            Dim py As Integer = 52
            Dim lblDate As New Label With {
                .Text = "날짜:  " & key.DateStr,
                .Location = New Point(20, py), .AutoSize = True,
                .Font = New Font("맑은 고딕", 10.0F, FontStyle.Bold)
            }
            popup.Controls.Add(lblDate)

            ' 행사명
            py += 35
            Dim lblEvName As Label = createLb.Invoke("행사명:", py)
            Dim eventCb As New TextBox With {.Text = targetRow("행사명").ToString(), .Location = New Point(105, py), .Size = New Size(370, 25)}
            popup.Controls.Add(lblEvName)
            popup.Controls.Add(eventCb)

            ' 적용과목
            py += 35
            Dim lblEvField As Label = createLb.Invoke("적용과목:", py)
            Dim fieldCb As New ComboBox With {.Location = New Point(105, py), .Size = New Size(200, 25),
                                              .DropDownStyle = ComboBoxStyle.DropDownList, .Font = New Font("맑은 고딕", 10.0F)}
            fieldCb.Items.AddRange(SubjectCatalog.적용과목목록(학년, True, True))
            Dim curField As String = targetRow("적용과목").ToString().Trim()
            ' A DropDownList cannot show text that is absent from its items, so a stored subject
            ' missing from the catalog is appended to keep it selectable.
            If curField <> "" AndAlso fieldCb.Items.IndexOf(curField) < 0 Then fieldCb.Items.Add(curField)
            Dim fidx = fieldCb.Items.IndexOf(curField)
            ' A blank stored subject leaves nothing selected, so fieldCb.Text is empty when
            ' saving.
            If fidx >= 0 Then fieldCb.SelectedIndex = fidx
            popup.Controls.Add(lblEvField)
            popup.Controls.Add(fieldCb)

            ' 시간
            py += 35
            Dim lblEvTime As Label = createLb.Invoke("시간:", py)

            ' The start and end times are shown as plain labels, so this popup cannot change them.
            Dim lb = New Label With {
                    .Text = targetRow("시작시간").ToString(),
                    .Location = New Point(105, py + 3),
                    .AutoSize = True,
                    .Font = New Font("맑은 고딕", 10.0F)
                }
            Dim lb2 = New Label With {
                    .Text = "~",
                    .Location = New Point(180, py + 3),
                    .AutoSize = True
                }
            Dim lb3 = New Label With {
                    .Text = targetRow("종료시간").ToString(),
                    .Location = New Point(200, py + 3),
                    .AutoSize = True,
                    .Font = New Font("맑은 고딕", 10.0F)
                }

            popup.Controls.Add(lblEvTime)
            popup.Controls.Add(lb)
            popup.Controls.Add(lb2)
            popup.Controls.Add(lb3)

            ' 학습주제
            py += 35
            Dim lblSubject As Label = createLb.Invoke("학습주제:", py)
            Dim subjectCb As New TextBox With {.Text = targetRow("학습주제").ToString(), .Location = New Point(105, py), .Size = New Size(370, 25)}
            popup.Controls.Add(lblSubject)
            popup.Controls.Add(subjectCb)

            ' 관련영역 (최대 3개, 선택값이 아닐 수 있으므로 값이 있으면 목록에 주입)
            py += 35
            ' This is called before gRelatedAreas is read below.
            AppSettings.EnsureRelatedAreas()
            ' 와일드카드 "" 를 확실히 첫 항목으로 고정:
            '   AppSettings.gRelatedAreas 의 순서에 기대지 않고 목록을 직접 구성한다.
            Dim relatedList As New List(Of String)
            relatedList.Add("")  ' 와일드카드 — 항상 맨 위
            If AppSettings.gRelatedAreas.Count > 0 Then
                relatedList.AddRange(AppSettings.gRelatedAreas)
            End If
            ' 중복 제거 (위에서 이미 "" 를 맨 앞에 넣었음)
            Dim relatedSeen As New HashSet(Of String)
            Dim relatedItems As New List(Of String)
            For Each itm In relatedList
                ' Nothing counts as "" for duplicate checking, and first occurrences keep their
                ' order. Example: "", A, "", B, A becomes "", A, B.
                If relatedSeen.Add(If(itm, "")) Then relatedItems.Add(itm)
            Next

            ' There are three slots, for 관련영역1 through 관련영역3.
            Dim relatedCombos(2) As ComboBox
            For ri As Integer = 0 To 2
                Dim lblR As Label = createLb.Invoke("관련영역" & CStr(ri + 1) & ":", py)
                ' DropDown style, unlike the subject box, lets the user type an area that is not
                ' in the list.
                Dim cbR As New ComboBox With {.Location = New Point(105, py), .Size = New Size(370, 25),
                                              .DropDownStyle = ComboBoxStyle.DropDown, .Font = New Font("맑은 고딕", 10.0F),
                                              .MaxDropDownItems = 20}
                cbR.Items.AddRange(relatedItems.ToArray())
                Dim curR As String = ""
                ' If the row lacks this column, the exception is swallowed and the box starts
                ' empty.
                Try : curR = targetRow("관련영역" & CStr(ri + 1)).ToString().Trim() : Catch : End Try
                ' A stored area that is not in the shared list is appended, so the box still
                ' offers it.
                If curR <> "" AndAlso cbR.Items.IndexOf(curR) < 0 Then cbR.Items.Add(curR)
                cbR.Text = curR  ' 와일드카드는 빈 문자열("")로 표시됨
                relatedCombos(ri) = cbR
                popup.Controls.Add(lblR)
                popup.Controls.Add(cbR)
                py += 35
            Next

            ' 비고
            Dim lblNote As Label = createLb.Invoke("비고:", py)
            Dim noteTb As New TextBox()
            ' As with the related areas, a missing 비고 column leaves the note empty.
            Try : noteTb.Text = targetRow("비고").ToString() : Catch : End Try
            noteTb.Location = New Point(105, py)
            noteTb.Size = New Size(370, 25)
            popup.Controls.Add(lblNote)
            popup.Controls.Add(noteTb)

            ' 버튼
            py += 45

            ' The buttons sit at x = 250-180 = 70, 250-50 = 200 and 250+80 = 330, with widths 110,
            ' 110 and 100, so they leave 20px gaps between them.
            Dim btnOk As New Button With {.Text = "저  장", .Size = New Size(110, 34), .Location = New Point(W \ 2 - 180, py)}
            EasyEduDesign.ApplyBarButton(btnOk, EasyEduColors.BtnGold, Color.FromArgb(90, 61, 0))
            ' The save uses the clicked date and period captured here, not the start period stored
            ' in the row.
            Dim sj = key.DateStr
            Dim sp0 = key.Period
            ' This label sits 40px below the buttons and spans the full width. The final
            ' ClientSize of py+70 leaves room for its 20px height.
            Dim lblSave As New Label With {
                .Text = "",
                .AutoSize = False,
                .Location = New Point(0, py + 40),
                .Size = New Size(W, 20),
                .TextAlign = ContentAlignment.MiddleCenter,
                .Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold),
                .ForeColor = AppSettings.ClrSaveBg
            }
            popup.Controls.Add(lblSave)
            ' The popup stays open after saving. The related areas are always sent as a three-item
            ' list of trimmed strings, with empty ones included.
            AddHandler btnOk.Click, Sub(s, e1args)
                                        ' 수정 내용을 저장하고 결과를 lblSave 에 표시, 저장되면 호출측 갱신
                                        If EventLoadSelect(True,
                                                           학년,
                                                           sj,
                                                           sp0,
                                                           lblSave,
                                                           eventCb.Text.Trim(),
                                                           fieldCb.Text.Trim(),
                                                           subjectCb.Text.Trim(),
                                                           New List(Of String) From {relatedCombos(0).Text.Trim(), relatedCombos(1).Text.Trim(), relatedCombos(2).Text.Trim()},
                                                           noteTb.Text.Trim()) Then
                                            ' The caller's callback runs only when EventLoadSelect
                                            ' returns True.
                                            If onSaved IsNot Nothing Then onSaved.Invoke()
                                        End If
                                    End Sub
            popup.Controls.Add(btnOk)

            ' 학년행사 → 연간시간표의 학년행사 탭으로 이동
            Dim btnYear As New Button With {.Text = "학년행사", .Size = New Size(110, 34), .Location = New Point(W \ 2 - 50, py)}
            EasyEduDesign.ApplyBarButton(btnYear, EasyEduColors.BtnBlue)
            ' The edit popup is left open while the grade event view opens.
            AddHandler btnYear.Click, Sub() 학년행사보기(owner, 학년)
            popup.Controls.Add(btnYear)

            Dim btnCancel As New Button With {.Text = "닫  기", .Size = New Size(100, 34), .Location = New Point(W \ 2 + 80, py)}
            EasyEduDesign.ApplyBarButton(btnCancel, EasyEduColors.BtnBlue)
            AddHandler btnCancel.Click, Sub(s, e1args) popup.Close()
            popup.Controls.Add(btnCancel)

            ' 다이얼로그 총 크기 설정
            popup.ClientSize = New Size(W, py + 70)
            ' The chrome is applied after the final size is set, so the first rounded region
            ' matches the finished form.
            ApplyPopupChrome(popup)
            ' 전달된 화면 좌표 기준으로 배치
            PositionPopupAtPoint(popup, anchorPt)

            ' If there is no usable owner, the popup is shown unowned instead of failing.
            If owner IsNot Nothing AndAlso Not owner.IsDisposed Then
                popup.Show(owner)
            Else
                popup.Show()
            End If
            Try : popup.BringToFront() : Catch : End Try

            ' True is returned only after the popup has been shown.
            Return True

        Catch
            ' A caller cannot tell an exception apart from the no-match case, because both return
            ' False.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 팝업 폼에 표준 외곽 적용: 라운드 영역 + 3D 테두리.
    ''' </summary>
    Private Shared Sub ApplyPopupChrome(frm As Form)
        ' The region is applied once now and again on every Resize, so the rounded shape follows
        ' size changes. The border is redrawn on every Paint. Each call adds new handlers, so it
        ' is meant to be called once per form.
        Dim applyRegion = Sub() EasyEduDesign.ApplyRoundRegion(frm)
        applyRegion.Invoke()
        AddHandler frm.Resize, Sub() applyRegion.Invoke()
        AddHandler frm.Paint, Sub(s, pe) EasyEduDesign.PaintBorder3D(frm, pe)
    End Sub

    ''' <summary>
    ''' [외부 호출 API] 비교과 수업 보기 (행사 등록 폼의 이벤트 행 보기버튼 등에서 진입).
    ''' 해당 날짜/교시/반 조건에 일치하는 비교과 수업을 찾아
    ''' 비교과 팝업을 띄운다. 일치하는 수업이 없으면 안내 메시지 표시.
    ''' </summary>
    Public Shared Sub 비교과팝업열기(owner As Form, 학년 As Integer, 반 As Integer, 날짜 As String, 교시 As Integer, 화면위치 As Point)
        Try
            ' Nothing from the body means either that no row matched or that an exception
            ' occurred. Both cases show the same notice. The returned form is not stored here,
            ' unlike in Show비교과ViewDialog.
            Dim popup = 비교과팝업본체(owner, 학년, 반, 날짜, 교시, 화면위치)
            If popup Is Nothing Then
                EduMsg.Show(owner, "그 시각에 해당하는 비교과 수업을 찾지 못했습니다.", "비교과 수업",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' 비교과 팝업 본체: 학년/반 조건으로 DB에서 로드한 뒤 요청한 날짜와 반에 맞고
    ''' 시작~종료 교시 범위에 요청 교시가 포함되는 첫 행을 찾아 띄운다.
    ''' 일반 행사 팝업(행사수정팝업)과 동일한 스타일로 구성.
    ''' </summary>
    Private Shared Function 비교과팝업본체(owner As Form, 학년 As Integer, 반 As Integer, dateStr As String, 교시 As Integer, anchorPt As Point) As Form
        Try
            ' If this returns Nothing, dt.Rows throws and the outer Catch returns Nothing.
            Dim dt As DataTable = Load비교과RowsFor(학년, 반)
            Dim nRow As DataRow = Nothing
            For Each r As DataRow In dt.Rows
                Dim rd As Date
                ' YYYY.MM.DD 혹은 YYYY-MM-DD 형식 모두 대응하도록 Replace 처리
                Dim sDate As String = r("날짜").ToString().Trim().Replace(".", "-")
                If Not DateTime.TryParse(sDate, rd) Then Continue For
                If Not rd.ToString("yyyy-MM-dd") = dateStr Then Continue For
                Dim rb = 0
                Integer.TryParse(r("대상반").ToString().Trim(), rb)
                ' A 대상반 of 0, or one that fails to parse, applies to every class. Otherwise it
                ' must equal 반. Example: 대상반 "3" with 반 2 is skipped.
                If rb <> 0 AndAlso rb <> 반 Then Continue For

                ' 요청 교시가 시작~종료 교시 범위에 포함되는 첫 번째 행 채택
                Dim sp As Integer = 1
                Dim ep As Integer = 10
                Integer.TryParse(r("시작시간").ToString().Replace("교시", "").Trim(), sp)
                Integer.TryParse(r("종료시간").ToString().Replace("교시", "").Trim(), ep)
                If ep < sp Then ep = sp
                ' The same inclusive period range test as the edit popup is used. Example: 1교시 to
                ' 3교시 accepts periods 1, 2 and 3.
                If 교시 < sp OrElse 교시 > ep Then Continue For
                nRow = r
                Exit For
            Next
            If nRow Is Nothing Then Return Nothing

            ' 비교과 전용 팝업 폼
            Dim popup As New Form()
            ' No shared field tracks this popup. Show비교과ViewDialog attaches its own tracking to
            ' the returned form.
            AddHandler popup.Deactivate, Sub() OnPopupDeactivated(popup)

            popup.Text = "비교과 수업"
            popup.StartPosition = FormStartPosition.Manual
            popup.Font = New Font("맑은 고딕", 10.0F)
            popup.BackColor = Color.White
            popup.FormBorderStyle = FormBorderStyle.None
            popup.ShowInTaskbar = False
            popup.TopMost = True

            Dim W As Integer = 500
            ' goldC holds the green used for the title bar, the close button and the 비교과 시간 보기
            ' button.
            Dim goldC As Color = Color.FromArgb(56, 142, 80)  ' 그린 타이틀

            ' 드래그 지원 (행사수정팝업과 동일 — 헤더 영역에서 드래그)
            Dim dragging As Boolean = False
            Dim dragStartPos As Point = Point.Empty

            ' 커스텀 타이틀바
            Dim titleBar As New Panel With {
                .Dock = DockStyle.Top,
                .Height = 40,
                .BackColor = goldC,
                .Cursor = Cursors.SizeAll
            }
            Dim lblTitle As New Label With {
                .Text = "비교과 수업",
                .Font = New Font("맑은 고딕", 12.0F, FontStyle.Bold),
                .ForeColor = Color.White,
                .Location = New Point(12, 7),
                .AutoSize = True,
                .Cursor = Cursors.SizeAll
            }
            titleBar.Controls.Add(lblTitle)
            AddHandler titleBar.MouseDown, Sub(s, e1args)
                                               If e1args.Button = MouseButtons.Left Then
                                                   dragging = True : dragStartPos = e1args.Location
                                                   titleBar.Capture = True
                                               End If
                                           End Sub
            AddHandler titleBar.MouseUp, Sub(s, e1args)
                                             dragging = False
                                             titleBar.Capture = False
                                         End Sub
            AddHandler titleBar.MouseMove, Sub(s, e1args)
                                               If dragging Then
                                                   popup.Location = New Point(popup.Location.X + e1args.X - dragStartPos.X,
                                                                              popup.Location.Y + e1args.Y - dragStartPos.Y)
                                               End If
                                           End Sub
            AddHandler lblTitle.MouseDown, Sub(s, e1args)
                                               If e1args.Button = MouseButtons.Left Then
                                                   dragging = True : dragStartPos = titleBar.PointToClient(lblTitle.PointToScreen(e1args.Location))
                                                   titleBar.Capture = True
                                               End If
                                           End Sub
            AddHandler lblTitle.MouseMove, Sub(s, e1args)
                                               If dragging Then
                                                   Dim sp = titleBar.PointToScreen(e1args.Location)
                                                   popup.Location = New Point(sp.X - dragStartPos.X, sp.Y - dragStartPos.Y)
                                               End If
                                           End Sub
            Dim btnClose As New Button With {
                .Text = "X", .Size = New Size(36, 40), .Dock = DockStyle.Right,
                .FlatStyle = FlatStyle.Flat, .BackColor = goldC,
                .ForeColor = Color.White,
                .Font = New Font("맑은 고딕", 11.0F, FontStyle.Bold),
                .Cursor = Cursors.Hand
            }
            btnClose.FlatAppearance.BorderSize = 0
            AddHandler btnClose.Click, Sub() popup.Close()
            titleBar.Controls.Add(btnClose)
            popup.Controls.Add(titleBar)

            Dim y As Integer = 77

            Dim createLb = Function(txt As String, ly As Integer) _
                    New Label With {.Text = txt, .Location = New Point(20, ly), .AutoSize = False, .Size = New Size(y, 25), .TextAlign = ContentAlignment.MiddleLeft}
            ' Values are shown as fixed-size labels at the same x=105, width 370 slot used by the
            ' edit popup's inputs, so this popup is read-only.
            Dim createValueLb = Function(txt As String, ly As Integer) _
                    New Label With {.Text = txt, .Location = New Point(105, ly), .AutoSize = False, .Size = New Size(370, 25), .TextAlign = ContentAlignment.MiddleLeft}

            ' 날짜
            Dim py As Integer = 52
            Dim lblDate As New Label With {
                .Text = "날짜:  " & dateStr,
                .Location = New Point(20, py), .AutoSize = True,
                .Font = New Font("맑은 고딕", 10.0F, FontStyle.Bold)
            }
            popup.Controls.Add(lblDate)

            ' 행사명
            py += 35
            popup.Controls.Add(createLb.Invoke("행사명:", py))
            popup.Controls.Add(createValueLb.Invoke(nRow("행사명").ToString(), py))

            ' 적용과목
            py += 35
            popup.Controls.Add(createLb.Invoke("적용과목:", py))
            popup.Controls.Add(createValueLb.Invoke(nRow("적용과목").ToString(), py))

            ' 시간
            py += 35
            Dim evtTimeStr As String = nRow("시작시간").ToString() & "  ~  " & nRow("종료시간").ToString()
            popup.Controls.Add(createLb.Invoke("시간:", py))
            popup.Controls.Add(createValueLb.Invoke(evtTimeStr, py))

            ' 담당
            py += 35
            Dim evtTeacher As String = nRow("담당").ToString()
            ' The 담당아이디 is appended in parentheses only when it is present and differs from the
            ' name. Example: name N with id n1 gives "N (n1)".
            If nRow("담당아이디").ToString() <> "" AndAlso nRow("담당아이디").ToString() <> evtTeacher Then
                evtTeacher &= " (" & nRow("담당아이디").ToString() & ")"
            End If
            popup.Controls.Add(createLb.Invoke("담당:", py))
            popup.Controls.Add(createValueLb.Invoke(evtTeacher, py))

            ' 학습주제
            py += 35
            popup.Controls.Add(createLb.Invoke("학습주제:", py))
            popup.Controls.Add(createValueLb.Invoke(nRow("학습주제").ToString(), py))

            ' 비고
            py += 35
            popup.Controls.Add(createLb.Invoke("비고:", py))
            popup.Controls.Add(createValueLb.Invoke(nRow("비고").ToString(), py))

            ' 안내 문구
            py += 39
            ' The width is W-40 = 460, matching the 20px side margins.
            Dim lblGuide As New Label With {
                .Text = "비교과 수업은 담당 선생님만 수정할 수 있습니다.",
                .Location = New Point(20, py),
                .AutoSize = False,
                .Size = New Size(W - 40, 24),
                .TextAlign = ContentAlignment.MiddleLeft,
                .Font = New Font("맑은 고딕", 9.0F),
                .ForeColor = Color.FromArgb(120, 120, 120)
            }
            popup.Controls.Add(lblGuide)

            ' 버튼
            py += 34

            ' 비교과 시간 보기
            Dim btnNac As New Button With {.Text = "비교과 시간 보기", .Size = New Size(180, 34), .Location = New Point(20, py)}
            EasyEduDesign.ApplyBarButton(btnNac, goldC)
            ' The window is opened first and then the popup closes itself.
            AddHandler btnNac.Click, Sub()
                                         비교과수업창열기(owner)
                                         popup.Close()
                                     End Sub
            popup.Controls.Add(btnNac)

            ' x = 500-90-20 = 390, which right-aligns the button with a 20px margin.
            Dim btnCancel As New Button With {.Text = "닫  기", .Size = New Size(90, 34), .Location = New Point(W - 90 - 20, py)}
            EasyEduDesign.ApplyBarButton(btnCancel, Color.FromArgb(90, 100, 110))
            AddHandler btnCancel.Click, Sub(s, e1args) popup.Close()
            popup.Controls.Add(btnCancel)

            ' 다이얼로그 총 크기 설정
            popup.ClientSize = New Size(W, py + 55)
            ' As in the edit popup, the chrome is applied after the final size is set.
            ApplyPopupChrome(popup)
            ' 행사수정 팝업과 동일 위치 규칙: anchorPt 기준 배치
            PositionPopupAtPoint(popup, anchorPt)

            popup.Show(owner)
            Try : popup.BringToFront() : Catch : End Try

            ' The form is returned so the caller can track it and close it later.
            Return popup

        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' 팝업을 기준 좌표 근처에 배치 (화면 밖으로 벗어나지 않도록 보정).
    ''' </summary>
    Private Shared Sub PositionPopupAtPoint(frm As Form, anchorPt As Point)
        Try
            '   anchor(+ 6px 우하향)에서 우하향으로 띄우되, 우/아래 경계를 벗어나면 안쪽으로 보정
            '   좌/상 경계 침범 시 경계 클램프
            Dim scr = Screen.FromPoint(anchorPt).WorkingArea
            ' The popup starts 6px right of and below the anchor. Example: anchor (1000,700),
            ' working area 1920x1040 at the origin, form 500x500 gives x=1006, y=706. Since
            ' 706+500 exceeds 1032, y becomes 1040-500-8 = 532.
            Dim x As Integer = anchorPt.X + 6
            Dim y As Integer = anchorPt.Y + 6
            ' 오른쪽 넘으면 왼쪽으로 당김
            If x + frm.Width > scr.Right - 8 Then x = scr.Right - frm.Width - 8
            ' 아래로 넘으면 위로 당김
            If y + frm.Height > scr.Bottom - 8 Then y = scr.Bottom - frm.Height - 8
            ' 경계 클램프
            If x < scr.Left + 8 Then x = scr.Left + 8
            ' The left and top clamps run last, so a form larger than the working area keeps its
            ' top-left corner visible.
            If y < scr.Top + 8 Then y = scr.Top + 8
            frm.StartPosition = FormStartPosition.Manual
            frm.Location = New Point(x, y)
        Catch
            ' On any error, the location is not set and placement falls back to centering on the
            ' parent.
            frm.StartPosition = FormStartPosition.CenterParent
        End Try
    End Sub

    ''' <summary>
    ''' Opens the read-only 비교과 popup for a clicked sheet cell. It uses the cell's date and period,
    ''' the grade thak and the class tban, and keeps at most one such popup open through
    ''' eventEditForm.
    ''' </summary>
    Private Sub Show비교과ViewDialog(row As Integer, col As Integer)
        ' 팝업 위치는 마우스 커서 위치 기준
        Dim anchorPt As Point = Cursor.Position
        If Spread.Sheets.Count = 0 Then Return
        ' 실제 클릭한 날짜를 먼저 구한 뒤 학년/반/날짜/교시 조건으로 비교과 로드
        Dim di As CellDateInfo = GetDateFromCell(row, col)
        ' Cells with no date information open nothing.
        If di Is Nothing Then Return
        Try
            ' 이전 비교과 팝업이 남아 있으면 먼저 닫기
            Try
                ' The previous popup is closed first. Its FormClosed handler clears eventEditForm
                ' when it is still the tracked form.
                If eventEditForm IsNot Nothing AndAlso Not eventEditForm.IsDisposed Then eventEditForm.Close()
            Catch
            End Try
            Dim currentForm As Form = 비교과팝업본체(Me, thak, tban, di.DateStr, di.Period, anchorPt)
            ' 팝업이 정상적으로 생성되었다면 관리 변수 할당, 닫히면 해제
            If currentForm IsNot Nothing Then
                eventEditForm = currentForm
                AddHandler currentForm.FormClosed, Sub()
                                                       ' The identity check keeps a late close of an older
                                                       ' popup from clearing the reference to a newer one.
                                                       If eventEditForm Is currentForm Then eventEditForm = Nothing
                                                   End Sub
            End If
        Catch
            ' 비교과 데이터 없음 등 예외 상황 방지
        End Try
    End Sub

End Class
End Namespace
