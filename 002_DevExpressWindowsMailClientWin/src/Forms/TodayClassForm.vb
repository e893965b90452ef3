' Shows one day's timetable on the left and a textbook or class-material website on the right,
' each in its own WebView2 inside a split container whose panels collapse according to the view
' mode. On load, command-line arguments, environment variables and the saved mode can override the
' date, mode, class and teacher. The form then creates one shared WebView2 environment and loads
' the HTML template on the left. Once the page has loaded or sends "ready", SendData posts a JSON
' message built by TodayClassService for the current _date and _mode. Every command the page sends
' back (navigate, change mode, open a site, meal settings, share) changes state and then calls
' SendData again, so the page always redraws from the latest data.
Imports System.Diagnostics
Imports System.IO
Imports System.Text.Encodings.Web
Imports System.Text.Json
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules.Today
Imports DevExpress.WindowsMailClient.Win.Utils
Imports Microsoft.Web.WebView2.Core

Namespace Forms
''' <summary>
''' "오늘 수업"(투클) 창 - 시간표와 교과서·수업자료 사이트를 한 화면에서.
''' 왼쪽 시간표와 오른쪽 사이트를 가운데 분할선을 끌어 크기를 조절할 수 있는 SplitContainer로 보여 준다.
''' 본문은 WebView2로 그린다.
''' 왼쪽 화면은 웹 양식(프로그램자료\웹양식\오늘수업.html)이 WebMessage로 주고받는 자료를
''' TodayClassService가 만들어 준다.
''' </summary>
Partial Public Class TodayClassForm
    Inherits EduXtraForm

    ''' <summary>
    ''' The day whose timetable is sent to the page. Every date move changes it and then calls
    ''' SendData.
    ''' </summary>
    Private _date As Date = 기본날짜()
    ''' <summary>
    ''' ApplyMode treats any value other than these three like "split". A mode taken from the
    ''' command line is not checked against this list.
    ''' </summary>
    Private _mode As String = "split"          ' page | split | site
    ''' <summary>
    ''' Gates SendData. Either NavigationCompleted or the page's "ready" message can set it, so data
    ''' may be sent twice while the page loads.
    ''' </summary>
    Private _pageReady As Boolean = False
    ''' <summary>
    ''' True only after the right-hand view is set up. Until then, OpenSite stores the address in
    ''' _pendingUrl instead of navigating.
    ''' </summary>
    Private _siteReady As Boolean = False
    Private _pendingUrl As String = ""
    Private _templatePath As String = ""

    ''' <summary>
    ''' 기본 날짜 - 오늘이 이번 학년도(3월~이듬해 2월) 안이면 오늘,
    ''' 학년도 밖이면 그 해 새 학기 첫날(3월 2일).
    ''' </summary>
    Public Shared Function 기본날짜() As Date
        ' Worked example: with gYearInt 2025, the range is 2025-03-01 to 2026-02-28. A today of
        ' 2025-11-10 is returned as is, while 2025-02-10 gives 2025-03-02. A year that Date
        ' rejects throws, and the Catch falls back to today.
        Try
            Dim 해 As Integer = AppSettings.gYearInt
            Dim 시작 As New Date(해, 3, 1)
            ' DaysInMonth gives the last day of February, so leap years end on the 29th.
            Dim 끝 As New Date(해 + 1, 2, Date.DaysInMonth(해 + 1, 2))
            If Date.Today >= 시작 AndAlso Date.Today <= 끝 Then Return Date.Today
            Return New Date(해, 3, 2)
        Catch
            Return Date.Today
        End Try
    End Function

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' An empty mode keeps the default "split". Load can still overwrite both _date and _mode
    ''' afterwards from arguments or the saved setting.
    ''' </summary>
    Public Sub New(startDate As Date, Optional mode As String = "")
        Me.New()
        _date = startDate
        If mode <> "" Then _mode = mode
    End Sub

    ''' <summary>헤더에 표시할 학급 문구.</summary>
    Private Function WhoText() As String
        ' Appending "" turns Nothing into an empty string before Trim. The teacher name is added
        ' at the end only when it is not empty.
        Dim 학교 = (AppSettings.gSchool & "").Trim()
        If AppSettings.Is전담() Then
            Return 학교 & "  ·  전담 " & AppSettings.gTeacher
        Else
            Return 학교 & "  ·  " & AppSettings.gHaknyun & "학년 " & AppSettings.gBan & "반" & If(AppSettings.gTeacher & "" <> "", "  ·  " & AppSettings.gTeacher, "")
        End If
    End Function

    ' ── WebView2 초기화 ──
    Private Async Sub TodayClassForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' 외부에서 오늘수업 인자로 실행되면 날짜·모드·학년반을 인자와 환경변수로 덮어쓴다
        ' 사용법: EasyEdu2027.exe <학년> <반> today [yyyyMMdd] [split|page|site]
        Try
            Dim A() As String = Environment.GetCommandLineArgs()
            ' Element 0 of GetCommandLineArgs is the program path, so the grade is A(1), the class
            ' is A(2) and the "today" keyword is A(3).
            If A.Length > 3 AndAlso A(3).ToLower = "today" Then
                If A.Length > 4 Then
                    Dim 일자 As Date
                    ' The date must be exactly eight digits, for example "20250311" for March 11,
                    ' 2025. A value that fails to parse leaves _date unchanged.
                    If Date.TryParseExact(A(4), "yyyyMMdd", Nothing, System.Globalization.DateTimeStyles.None, 일자) Then _date = 일자
                End If
                If A.Length > 5 Then _mode = A(5).ToLower
                ' 직무 환경변수
                Dim 직무 = (Environment.GetEnvironmentVariable("EASYEDU_ROLE") & "").Trim()
                If 직무 <> "" Then AppSettings.gTeacherType = 직무
                ' 학급 환경변수 - 지정한 학급의 시간표를 띄운다
                Dim 인학년 As Integer = 0
                Dim 인반 As Integer = 0
                ' A grade is accepted only from 1 to 6. The class number only has to be at least
                ' 1.
                If Integer.TryParse(Environment.GetEnvironmentVariable("EASYEDU_GRADE") & "", 인학년) AndAlso 인학년 >= 1 AndAlso 인학년 <= 6 Then
                    AppSettings.gHaknyun = 인학년
                End If
                If Integer.TryParse(Environment.GetEnvironmentVariable("EASYEDU_BAN") & "", 인반) AndAlso 인반 >= 1 Then
                    AppSettings.gBan = 인반
                End If
                ' 교사 환경변수
                Dim 인교사 = (Environment.GetEnvironmentVariable("EASYEDU_TEACHER") & "").Trim()
                If 인교사 <> "" Then AppSettings.gTeacher = 인교사
            End If
        Catch
        End Try

        ' 사용자가 마지막에 쓰던 보기 모드를 기억한다(인자로 모드가 강제되지 않았을 때만)
        Try
            Dim 저장모드 As String = EasyEduDb.GetSetting("투클_보기모드", "")
            ' The saved mode wins unless there are more than five arguments, that is, unless a
            ' mode was given at A(5). This argument count is checked whether or not A(3) is
            ' "today".
            If 저장모드 <> "" AndAlso Environment.GetCommandLineArgs.Length <= 5 Then _mode = 저장모드
        Catch
        End Try

        lblWho.Text = WhoText()
        _templatePath = Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "웹양식", "오늘수업.html")
        ' Called before WebView2 is ready so the panels already have the right layout while the
        ' browsers start.
        ApplyMode()

        Try
            ' WebView2 사용자데이터 폴더를 임시경로로 - Program Files 같은 쓰기 금지 영역 회피
            Dim ud As String = Path.Combine(Path.GetTempPath(), "EasyEduWebView2")
            ' Both views share this one environment, so they share the user-data folder under the
            ' temp path, along with its cookies and logins.
            Dim env = Await CoreWebView2Environment.CreateAsync(Nothing, ud)
            Await webPage.EnsureCoreWebView2Async(env)
            Await webSite.EnsureCoreWebView2Async(env)

            ' ── 왼쪽: 시간표 웹 양식 ──
            AddHandler webPage.CoreWebView2.WebMessageReceived, AddressOf OnPageMessage
            AddHandler webPage.CoreWebView2.NavigationCompleted, AddressOf OnPageLoaded
            webPage.CoreWebView2.Settings.AreDefaultContextMenusEnabled = False
            webPage.CoreWebView2.Settings.IsStatusBarEnabled = False
            ' Returning here skips all of the right-hand setup, so _siteReady stays False and
            ' later OpenSite calls only store _pendingUrl.
            If Not File.Exists(_templatePath) Then
                EduMsg.Show(Me, "오늘 수업 화면 양식이 없습니다." & vbCrLf & _templatePath, Text)
                Return
            End If
            webPage.CoreWebView2.Navigate(New Uri(_templatePath).AbsoluteUri)

            ' ── 오른쪽: 교과서 · 수업자료 실제 사이트 ──
            '  로그인까지 다른 창 없이 한 화면에서 처리하려고 자동완성을 켠다
            Try
                ' The settings object is used through late binding, so these properties are looked
                ' up at run time. If the installed runtime lacks them, the exception is swallowed
                ' and autofill keeps its default.
                Dim 사이트설정 As Object = webSite.CoreWebView2.Settings
                사이트설정.IsPasswordAutofillEnabled = True
                사이트설정.IsGeneralAutofillEnabled = True
            Catch
            End Try
            AddHandler webSite.CoreWebView2.NewWindowRequested, AddressOf OnSiteNewWindow
            AddHandler webSite.CoreWebView2.SourceChanged,
                Sub(s, ev)
                    Try
                        ' Keeps the address box in step with the site, including redirects and
                        ' links clicked inside the page.
                        txtUrl.Text = webSite.CoreWebView2.Source
                    Catch
                    End Try
                End Sub
            _siteReady = True

            ' 외부에서 주소를 인자로 넘기면 바로 연다
            '  사용법: EasyEdu2027.exe <학년> <반> today <날짜> <모드> <주소>
            Try
                Dim A() As String = Environment.GetCommandLineArgs()
                ' A sixth argument is used as the first address only if A(3) is "today" and the
                ' argument starts with "http".
                If A.Length > 6 AndAlso A(3).ToLower = "today" AndAlso A(6).StartsWith("http") Then _pendingUrl = A(6)
            Catch
            End Try
            If _pendingUrl <> "" Then
                webSite.CoreWebView2.Navigate(_pendingUrl)
                _pendingUrl = ""
            Else
                ShowSitePlaceholder()
            End If
        Catch ex As Exception
            ' Any failure during setup ends up here, not just a missing runtime. The full
            ' exception goes to the log, while the message box only shows ex.Message.
            Log("Load ERROR " & ex.ToString())
            EduMsg.Show(Me, "이 컴퓨터에는 WebView2 런타임이 없어 오늘 수업 화면을 열 수 없습니다." & vbCrLf &
                    "Microsoft Edge WebView2 런타임을 설치한 뒤 다시 열어 주세요." & vbCrLf &
                    "(" & ex.Message & ")", Text)
        End Try
    End Sub

    Private Sub OnPageLoaded(sender As Object, e As CoreWebView2NavigationCompletedEventArgs)
        Log("NavigationCompleted ok=" & e.IsSuccess & " err=" & e.WebErrorStatus.ToString())
        ' 시연용: 환경변수 EASYEDU_TODAYCAL=1 로 실행하면 양식을 열자마자 달력을 띄운다
        If Environment.GetEnvironmentVariable("EASYEDU_TODAYCAL") = "1" Then
            ' BeginInvoke defers opening the calendar until after this handler returns. By then
            ' _pageReady is set, so the SendData inside Navigate will go through.
            BeginInvoke(Sub() Navigate("calendar", -1))
        End If
        _pageReady = True
        SendData()
    End Sub

    ' ── 디버그 로그: 배포본(EXE 폴더)의 today_form.log ──
    Private Sub Log(msg As String)
        Try
            ' Writes next to the executable. Any write failure, such as a read-only folder, is
            ' silently ignored.
            File.AppendAllText(Path.Combine(Application.StartupPath, "today_form.log"),
                               DateTime.Now.ToString("HH:mm:ss.fff") & " " & msg & Environment.NewLine, System.Text.Encoding.UTF8)
        Catch
        End Try
    End Sub

    ''' <summary>왼쪽 화면에 현재 날짜·모드 자료를 보낸다.</summary>
    Private Sub SendData()
        ' Calls made before the page is ready are dropped rather than queued. The ready path later
        ' sends the current state anyway.
        If Not _pageReady OrElse webPage.CoreWebView2 Is Nothing Then
            Log("SendData skip ready=" & _pageReady)
            Return
        End If
        Try
            Dim t = TodayClassService.Build(_date, True)
            Dim json As String = TodayClassService.ToJson(t, False)
            ' The payload is assembled by hand with the shape
            ' {"type":"data","mode":"split","today":{...}}. _mode is inserted as a raw string,
            ' while the Build result is embedded as a JSON object.
            Dim payload As String = "{" & Chr(34) & "type" & Chr(34) & ":" & Chr(34) & "data" & Chr(34) &
                                    "," & Chr(34) & "mode" & Chr(34) & ":" & Chr(34) & _mode & Chr(34) &
                                              "," & Chr(34) & "today" & Chr(34) & ":" & json & "}"
            Log("SendData " & _date.ToString("yyyy-MM-dd") & " periods=" & t.periods.Count & " len=" & payload.Length)
            webPage.CoreWebView2.PostWebMessageAsJson(payload)
            ' The window title is updated only after the post succeeds. Because it is inside the
            ' same Try, a failure leaves the old title.
            Text = "오늘 수업 " & _date.ToString("M월 d일") & "(" & TodayClassService.WeekdayKo(_date) & ") - EASYEDU 교육과정 " & AppSettings.gYear
        Catch ex As Exception
            Log("SendData ERROR " & ex.ToString())
            EduMsg.Show(Me, "오늘 수업 자료를 만들지 못했습니다." & vbCrLf & ex.Message, Text)
        End Try
    End Sub

    Private Sub OnPageMessage(sender As Object, e As CoreWebView2WebMessageReceivedEventArgs)
        Try
            Dim raw = e.WebMessageAsJson
            Log("web→app " & raw)
            Using doc = JsonDocument.Parse(raw)
                Dim el = doc.RootElement
                ' Only JSON objects carrying a "cmd" property are acted on. Arrays, strings and
                ' unknown commands do nothing.
                If el.ValueKind <> JsonValueKind.Object Then Return
                Select Case Prop(el, "cmd")
                    Case "ready"
                        _pageReady = True : SendData()
                        ' 환경변수 EASYEDU_TCNAV가 있으면 양식이 준비되자마자 그 위치로 이동한다
                        Dim tcNav = (Environment.GetEnvironmentVariable("EASYEDU_TCNAV") & "").Trim()
                        If tcNav <> "" Then BeginInvoke(Sub() Navigate(tcNav, -1))
                    ' PropInt returns -1 when "day" is missing, and Navigate ignores -1 for the
                    ' "day" target.
                    Case "nav" : Navigate(Prop(el, "to"), PropInt(el, "day"))
                    Case "mode" : SetMode(Prop(el, "value"))
                    Case "open" : OpenSite(Prop(el, "url"), Prop(el, "grade"), Prop(el, "subj"))
                    Case "edit" : OpenEditor(Prop(el, "target"))
                    Case "allergy"
                        ' 알레르기 번호 목록을 저장하고 급식 정보를 새로 보낸다
                        Dim nums As New List(Of Integer)
                        Dim arr As JsonElement
                        ' A missing or non-array "nums" saves an empty list. Entries that are not
                        ' 32-bit integers are skipped.
                        If el.TryGetProperty("nums", arr) AndAlso arr.ValueKind = JsonValueKind.Array Then
                            For Each v In arr.EnumerateArray()
                                Dim n As Integer
                                If v.TryGetInt32(n) Then nums.Add(n)
                            Next
                        End If
                        MealAllergy.SaveWatchAllergens(nums)
                        ' Clearing the cache makes the next Build fetch meal data again, so the
                        ' new allergy list shows at once.
                        MealService.ClearCache()
                        SendData()
                    Case "mealalarm"
                        ' 학급 식단 알리미 설정 - 화면에서 누른 단추값을 저장하고 즉시 반영
                        Dim 알림 As New MealAlarmSetting
                        Dim 켬 = Prop(el, "on")
                        알림.on = (켬 = "1" OrElse 켬.ToLower = "true")
                        Dim 방식 = Prop(el, "mode")
                        알림.mode = If(방식 = "직접", "직접", "시정표")
                        알림.start = Prop(el, "start")
                        알림.end = Prop(el, "end")
                        Dim 켬2 = Prop(el, "pet")
                        알림.pet = (켬2 = "1" OrElse 켬2.ToLower = "true")
                        MealAlarm.Save(알림)
                        SendData()
                    Case "mealrefresh"
                        ' 급식 정보 다시 확인 - 급식 캐시를 비우고 새로 조회해 보낸다
                        MealService.ClearCache()
                        SendData()
                    Case "share"
                        ShareTodayPage()
                End Select
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>웹 메시지에서 문자열 속성 하나를 꺼낸다.</summary>
    Private Function Prop(el As JsonElement, name As String) As String
        Dim v As JsonElement
        If el.TryGetProperty(name, v) Then
            ' A null string becomes "". Numbers come back as their raw text, for example 3 gives
            ' "3" and 1.5 gives "1.5". Booleans, objects and arrays give "".
            If v.ValueKind = JsonValueKind.String Then Return If(v.GetString(), "")
            If v.ValueKind = JsonValueKind.Number Then Return v.GetRawText()
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Returns -1 when the property is missing, is not a number, or does not fit Int32 (for example
    ''' 2.5). A numeric string such as "3" also gives -1.
    ''' </summary>
    Private Function PropInt(el As JsonElement, name As String) As Integer
        Dim v As JsonElement
        If el.TryGetProperty(name, v) AndAlso v.ValueKind = JsonValueKind.Number Then
            Dim x As Integer
            If v.TryGetInt32(x) Then Return x
        End If
        Return -1
    End Function

    ''' <summary>날짜 이동 - today/prev/next/prevweek/nextweek/day(양식에서 선택한 요일)/calendar(달력에서 고르기).</summary>
    Private Sub Navigate(toWhere As String, day As Integer)
        ' The week-based moves ("prevweek", "nextweek", "day") all count from this date, which is
        ' _date moved back by DayIndexOf days.
        Dim 이번주월 As Date = _date.AddDays(-TodayClassService.DayIndexOf(_date))
        Select Case toWhere
            Case "today" : _date = 기본날짜()
            ' Monday jumps back three days to Friday; any other day goes back one. Starting from
            ' Sunday, the first step lands on Saturday and the next line moves it on to Friday.
            Case "prev" : _date = If(_date.DayOfWeek = DayOfWeek.Monday, _date.AddDays(-3), _date.AddDays(-1))
                If _date.DayOfWeek = DayOfWeek.Saturday Then _date = _date.AddDays(-1)
            ' Friday jumps ahead three days to Monday. Starting from Saturday, the first step
            ' lands on Sunday and the next line moves it on to Monday.
            Case "next" : _date = If(_date.DayOfWeek = DayOfWeek.Friday, _date.AddDays(3), _date.AddDays(1))
                If _date.DayOfWeek = DayOfWeek.Sunday Then _date = _date.AddDays(1)
            Case "prevweek" : _date = 이번주월.AddDays(-7)
            Case "nextweek" : _date = 이번주월.AddDays(7)
            ' An out-of-range day, such as the -1 from PropInt, leaves the date as it is, but
            ' SendData still resends the data.
            Case "day" : If day >= 0 AndAlso day <= 6 Then _date = 이번주월.AddDays(day)
            Case "calendar"
                ' 달력을 띄워 날짜를 고른다
                Dim 학년, 반 As Integer
                학년 = If(AppSettings.Is전담(), 0, AppSettings.gHaknyun)
                반 = If(AppSettings.Is전담(), 0, AppSettings.gBan)
                Dim 시작, 끝 As Date
                DevCalendarPicker.학년도범위(시작, 끝, "")
                ' Widens the picker range to at least six months either side of today, with the
                ' start snapped to the first of its month. Example: today 2025-09-15 gives a start
                ' no later than 2025-03-01.
                If Date.Today.AddMonths(-6) < 시작 Then 시작 = New Date(Date.Today.AddMonths(-6).Year, Date.Today.AddMonths(-6).Month, 1)
                If Date.Today.AddMonths(6) > 끝 Then 끝 = Date.Today.AddMonths(6)
                Dim s = DevCalendarPicker.Pick(Me, _date, 시작, 끝, Nothing, Cursor.Position, 학년, 반)
                ' Cancelling the picker returns without resending data.
                If s Is Nothing Then Return
                _date = s.Value
            ' An unknown target returns before SendData, so nothing is redrawn.
            Case Else : Return
        End Select
        SendData()
    End Sub

    ' ── 보기 모드: page | split | site ──
    Private Sub SetMode(mode As String)
        ' An invalid value is ignored completely: the mode is not saved and no data is resent.
        If mode <> "page" AndAlso mode <> "split" AndAlso mode <> "site" Then Return
        _mode = mode
        ApplyMode()
        Try
            EasyEduDb.SetSetting("투클_보기모드", _mode)
        Catch
        End Try
        SendData()   ' 양식이 상단 단추 줄을 자료에 따라 그린다
    End Sub

    Private Sub ApplyMode()
        Try
            Select Case _mode
                Case "page"
                    split.Panel2Collapsed = True : split.Panel1Collapsed = False
                Case "site"
                    split.Panel1Collapsed = True : split.Panel2Collapsed = False
                Case Else
                    split.Panel1Collapsed = False : split.Panel2Collapsed = False
                    If split.Width > 0 Then
                        ' Places the splitter at 52% of the width, but never below Panel1MinSize.
                        ' For example, a width of 1000 gives 520. This is skipped when the width
                        ' is still 0 before layout.
                        split.SplitterDistance = Math.Max(split.Panel1MinSize, CInt(split.Width * 0.52))
                    End If
            End Select
            btnSplit.Visible = (_mode = "site")   ' 사이트만 보는 중일 때 두 칸으로 돌리는 단추
        Catch
        End Try
    End Sub

    Private Sub btnSplit_Click(sender As Object, e As EventArgs) Handles btnSplit.Click
        SetMode("split")
    End Sub

    ' ── 교과서·수업자료 사이트 열기 ──
    ''' <summary>카드에서 누른 사이트를 오른쪽 칸에 연다. 주소인지 확인하고, 사이트를 다시 고를 때마다
    ''' 그 학교급·과목의 기본 사이트를 기억한다(다음 번 우선 추천).</summary>
    Private Sub OpenSite(url As String, grade As String, subj As String)
        If url = "" OrElse url = "#" Then Return
        If Not url.StartsWith("http", StringComparison.OrdinalIgnoreCase) Then url = "http://" & url
        ' 그 학교급·과목에서 마지막으로 누른 사이트를 기본으로 기억한다
        Try
            Dim siteKey = TextbookLinks.SiteKeyOf(url)
            ' The preference key is 투클우선_<grade>_<subj>. It is saved only when all three values
            ' are present, so addresses typed into the address box never change it.
            If siteKey <> "" AndAlso grade <> "" AndAlso subj <> "" Then
                EasyEduDb.SetSetting("투클우선_" & grade & "_" & subj, siteKey)
            End If
        Catch
        End Try
        ' When the external-browser setting is "1", the address goes to the default browser and
        ' the view mode stays as it is.
        If EasyEduDb.GetSetting("투클_외부브라우저", "") = "1" Then
            OpenOuter(url)
            Return
        End If
        If _mode = "page" Then SetMode("split")   ' 사이트를 열면 양쪽 보기로 돌아온다
        txtUrl.Text = url
        If _siteReady AndAlso webSite.CoreWebView2 IsNot Nothing Then
            webSite.CoreWebView2.Navigate(url)
        Else
            ' The address waits in _pendingUrl, which Load navigates to once the right-hand view
            ' has been set up.
            _pendingUrl = url
        End If
    End Sub

    ''' <summary>시간표를 공개 웹에 올리고 링크를 복사한다 - 가정 공유용.</summary>
    Private Sub ShareTodayPage()
        Dim url As String = ""
        Dim err As String = ""
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim t = TodayClassService.Build(_date, True)
            ' An empty url means publishing failed, with err holding the reason shown to the user.
            url = TodayShareExporter.Publish(t, err)
        Catch ex As Exception
            err = ex.Message
        Finally
            Me.Cursor = Cursors.Default
        End Try
        Log("share url=" & url & " err=" & err)
        If url <> "" Then
            Try : Clipboard.SetText(url) : Catch : End Try
        End If
        Try
            Dim msg As String = If(url <> "", "공개 링크를 복사했습니다. 알림장·문자에 붙여 넣으세요.", "공개 링크를 만들지 못했습니다. " & err)
            ' Url and msg are serialized as JSON string literals, so any quotes in them are
            ' escaped. The message shape is {"type":"share","url":...,"msg":...}.
            Dim payload As String = "{" & Chr(34) & "type" & Chr(34) & ":" & Chr(34) & "share" & Chr(34) &
                                    "," & Chr(34) & "url" & Chr(34) & ":" & JsonSerializer.Serialize(url) &
                                    "," & Chr(34) & "msg" & Chr(34) & ":" & JsonSerializer.Serialize(msg) & "}"
            webPage.CoreWebView2.PostWebMessageAsJson(payload)
        Catch
        End Try
    End Sub

    Private Sub ShowSitePlaceholder()
        Try
            ' Shown only when no starting address was given. It is replaced as soon as any site is
            ' opened.
            webSite.CoreWebView2.NavigateToString(
                "<!doctype html><html lang='ko'><head><meta charset='utf-8'><style>" &
                "html,body{height:100%;margin:0;background:#f7f9fc;font-family:'맑은 고딕','Malgun Gothic',sans-serif;color:#6b7280}" &
                ".c{height:100%;display:flex;flex-direction:column;align-items:center;justify-content:center;gap:10px;text-align:center;padding:24px}" &
                ".c b{font-size:18px;color:#2f6fb4}.c p{margin:0;font-size:14px;line-height:1.6}</style></head><body>" &
                "<div class='c'><b>교과서 · 수업자료 사이트</b>" &
                "<p>왼쪽 교시 카드의 링크 단추를 누르면<br>여기에 그 사이트가 열립니다.</p>" &
                "<p>위 주소줄에 주소를 넣어도 됩니다.</p></div></body></html>")
        Catch
        End Try
    End Sub

    ''' <summary>사이트가 팝업·새 창을 요청하면 같은 칸에서 연다.</summary>
    Private Sub OnSiteNewWindow(sender As Object, e As CoreWebView2NewWindowRequestedEventArgs)
        Try
            ' Marking the event handled stops WebView2 from opening its own popup window, and the
            ' address is loaded in the same panel instead.
            e.Handled = True
            webSite.CoreWebView2.Navigate(e.Uri)
        Catch
        End Try
    End Sub

    Private Sub OpenOuter(url As String)
        Try
            ' UseShellExecute lets the shell open the address in the default browser.
            Process.Start(New ProcessStartInfo(url) With {.UseShellExecute = True})
        Catch ex As Exception
            EduMsg.Show(Me, "브라우저를 열지 못했습니다." & vbCrLf & ex.Message, Text)
        End Try
    End Sub

    ' 시간표 편집 화면으로 통합 - 교사가 수정하려면 편집기로
    Private Sub OpenEditor(target As String)
        ' Only the targets "120" and "130" map to the "siganpyo" and "edu" arguments. Anything
        ' else does nothing.
        Dim args As String = If(target = "120", "siganpyo", If(target = "130", "edu", ""))
        If args = "" Then Return
        Try
            ' Starts a new instance of this program with "<grade> <class> <args>". This window
            ' stays open.
            Process.Start(Application.ExecutablePath, AppSettings.gHaknyun & " " & AppSettings.gBan & " " & args)
        Catch ex As Exception
            EduMsg.Show(Me, "화면을 열지 못했습니다." & vbCrLf & ex.Message, Text)
        End Try
    End Sub

    ' ── 사이트 칸 주소줄 ──
    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        Try
            If webSite.CoreWebView2 IsNot Nothing AndAlso webSite.CoreWebView2.CanGoBack Then webSite.CoreWebView2.GoBack()
        Catch
        End Try
    End Sub

    Private Sub btnFwd_Click(sender As Object, e As EventArgs) Handles btnFwd.Click
        Try
            If webSite.CoreWebView2 IsNot Nothing AndAlso webSite.CoreWebView2.CanGoForward Then webSite.CoreWebView2.GoForward()
        Catch
        End Try
    End Sub

    Private Sub btnGo_Click(sender As Object, e As EventArgs) Handles btnGo.Click
        Dim url = txtUrl.Text.Trim()
        If url = "" Then Return
        ' Empty grade and subject mean the site preference is not recorded. OpenSite still adds a
        ' missing scheme.
        OpenSite(url, "", "")
    End Sub

    Private Sub txtUrl_KeyDown(sender As Object, e As KeyEventArgs) Handles txtUrl.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' SuppressKeyPress stops the Enter key from making the text box beep.
            e.SuppressKeyPress = True
            btnGo_Click(sender, EventArgs.Empty)
        End If
    End Sub

    Private Sub btnOuter_Click(sender As Object, e As EventArgs) Handles btnOuter.Click
        Dim url = txtUrl.Text.Trim()
        If url = "" Then Return
        ' The address is passed exactly as typed, without a scheme being added, and regardless of
        ' the external-browser setting.
        OpenOuter(url)
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Close()
    End Sub

    ''' <summary>현재 표시 중인 날짜.</summary>
    Public ReadOnly Property CurrentDate As Date
        Get
            ' Reflects every date move made through Navigate, including moves started from the
            ' page.
            Return _date
        End Get
    End Property

End Class
End Namespace
