' Builds the home form's history accordion and shows the server version beside the local one. Up
' to 300 of the newest work-history rows are read from the SQLite database, only menus that have
' an action in menuActions are kept, and the entries are grouped by day into at most five date
' groups, each item carrying its action in Tag. If no rows can be read, the recent-items list from
' BuildRecentElements is used instead. The version check fetches update info on a background task
' and updates lbl홈서버 on the UI thread.
Imports DevExpress.XtraBars.Navigation
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
    Partial Public Class HomeForm
        Inherits EduXtraForm

        ' ── 메뉴명 → 실행 액션 딕셔너리 ────────────────────────────────


        ''' <summary>작업이력에서 실제 메뉴 실행 기록 읽어 날짜별 그룹핑</summary>
        Private Function BuildHistoryElements() As List(Of AccordionControlElement)
            Dim rows As New List(Of String())
            ' Any database error is swallowed here, which leaves rows empty and triggers the
            ' fallback below.
            Try
                Using cn = EasyEduDb.GetConnection()
                    Using cmd As New SQLite.SQLiteCommand(
                        "SELECT 일시, 메뉴 FROM 작업이력 ORDER BY id DESC LIMIT 300", cn)
                        Using dr = cmd.ExecuteReader()
                            While dr.Read()
                                rows.Add({RowStr(dr(0)), RowStr(dr(1))}) ' [일시, 메뉴]
                            End While
                        End Using
                    End Using
                End Using
            Catch : End Try
            If rows.Count = 0 Then Return BuildRecentElements()
            Dim result As New List(Of AccordionControlElement)
            Dim curItems As New List(Of AccordionControlElement)
            Dim curDay As String = ""
            Dim curMnu As String = ""
            For Each r In rows
                Dim menu = r(1).Trim()
                If menu = "" OrElse IsNonMenuItem(menu) Then Continue For
                If Not menuActions.ContainsKey(menu) Then Continue For  ' 트리/메뉴에 없는 메뉴는 제외
                Dim dt = r(0)           ' 일시 전체
                ' A stamp shaped "yyyy-MM-dd HH:mm:ss" gives day = the first 10 characters and tm
                ' = the 5 characters after the space. A stamp shorter than 10 characters is used
                ' whole as day, and one shorter than 16 gets an empty time.
                Dim day As String = If(dt.Length >= 10, dt.Substring(0, 10), dt)   ' yyyy-MM-dd
                Dim tm As String = If(dt.Length >= 16, dt.Substring(11, 5), "")   ' HH:mm
                ' Rows arrive newest first, so a change of day closes the previous day's group. If
                ' the same day shows up again after another day, it forms a separate group.
                If day <> curDay Then
                    If curItems.Count > 0 Then result.Add(MakeDateGroup(curDay, curItems))
                    ' The check runs right after a group is added, so the loop stops once five day
                    ' groups exist.
                    If result.Count >= 5 Then Exit For
                    curItems = New List(Of AccordionControlElement)
                    curDay = day
                    ' Resetting curMnu stops the first entry of a new day from being dropped as a
                    ' repeat of the previous day's last entry.
                    curMnu = ""
                End If
                ' Only back-to-back repeats are skipped. The same menu separated by another menu
                ' appears again.
                If menu = curMnu Then Continue For  ' 같은 날 동일 메뉴 연속 중복 제거
                curMnu = menu
                ' ── 항목: "시간   메뉴명" ──
                Dim item As New AccordionControlElement With {.Style = ElementStyle.Item}
                item.Text = tm & "   " & menu
                item.Hint = menu
                item.Appearance.Normal.Font = MF(10, False)
                item.Appearance.Normal.Options.UseFont = True
                ' Storing the action in Tag lets a click run it directly, without looking the name
                ' up again.
                item.Tag = menuActions(menu)
                curItems.Add(item)
            Next
            ' The last open day is added only while fewer than five groups exist.
            If curItems.Count > 0 AndAlso result.Count < 5 Then result.Add(MakeDateGroup(curDay, curItems))
            Return result
        End Function

        ''' <summary>날짜 그룹 생성 — 오늘이면 펼침</summary>
        Private Function MakeDateGroup(d As String, items As List(Of AccordionControlElement)) As AccordionControlElement
            Dim lbl = d  ' yyyy-MM-dd
            Dim dt As Date
            ' If parsing fails, the label stays as the raw day string without a weekday.
            If Date.TryParse(d, dt) Then lbl = dt.ToString("yyyy-MM-dd") & " (" & WeekdayKo(dt) & ")"
            Dim grp = AccGroup(lbl, items.ToArray())
            ' The raw string is compared, not the parsed date, so the group expands only when the
            ' stored text exactly matches today's yyyy-MM-dd.
            grp.Expanded = (d = Date.Today.ToString("yyyy-MM-dd"))  ' 오늘이면 펼침
            SetSvg(grp, "svgimages/scheduling/today.svg")
            Return grp
        End Function

        Private Shared Function WeekdayKo(d As Date) As String
            Dim w = {"일", "월", "화", "수", "목", "금", "토"}
            ' DayOfWeek numbers Sunday as 0, which matches index 0 of the array.
            Return w(CInt(d.DayOfWeek))
        End Function

        ''' <summary>메뉴명으로 실행 (비상용, Tag 방식 위주 사용)</summary>
        Private Sub RunRecentMenu(nm As String)
            If nm IsNot Nothing AndAlso menuActions.ContainsKey(nm) Then
                ' RecordRecent runs only if the action returns normally. If it throws, the use is
                ' not recorded and a warning is shown.
                Try : menuActions(nm).Invoke() : RecordRecent(nm) : Catch ex As Exception : Utils.EduMsg.Show(nm & " 실행 오류: " & ex.Message, nm, MessageBoxButtons.OK, MessageBoxIcon.Warning) : End Try
            End If
        End Sub

        ' ── 홈버전: 텍스트 ──────────────────────────────────────────────────────
        Private Function 내버전글() As String
            Dim sTxt As String = ""
            Try
                Dim bOn As Boolean = False
            Catch
            End Try
            Return "내 버전 " & AppSettings.MyVer & sTxt
        End Function

        ' ── 홈버전: 서버 업데이트 파일 확인 ────────────────────
        Private Sub 홈버전_서버붙이기()
            Try
                ' The fetch runs off the UI thread. Any failure leaves sTxt empty, so the label is
                ' left untouched.
                Task.Run(Sub()
                             Dim sTxt As String = ""
                             Dim bNew As Boolean = False
                             Try
                                 Dim info = UpdateService.FetchUpdateInfo()
                                 If info.VerOk Then
                                     sTxt = CStr(info.Server)
                                     ' bNew is true when the server version is newer, and it turns
                                     ' the label red.
                                     bNew = info.Local < info.Server
                                 End If
                             Catch
                             End Try
                             If sTxt = "" Then Return
                             ' 비동기 완료 시점에 폼이 이미 닫혀 있으면 UI 갱신 시도 시 예외 방지
                             Try
                                 If IsDisposed OrElse Not IsHandleCreated Then Return
                                 ' BeginInvoke moves the label update onto the UI thread. The cast
                                 ' gives the lambda a concrete delegate type.
                                 BeginInvoke(DirectCast(Sub()
                                                            lbl홈서버.Text = sTxt
                                                            lbl홈서버.Appearance.ForeColor = If(bNew, Color.Red, Color.Black)
                                                            lbl홈서버.Visible = True
                                                        End Sub, MethodInvoker))
                             Catch
                             End Try
                         End Sub)
            Catch
            End Try
        End Sub
    End Class
End Namespace
