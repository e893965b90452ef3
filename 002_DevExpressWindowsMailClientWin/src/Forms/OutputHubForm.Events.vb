Imports DevExpress.WindowsMailClient.Win.Data

Namespace Forms
Partial Public Class OutputHubForm
    Inherits EduXtraForm

    ' 점검용 — 자료가 없다는 안내 메시지를 띄우지 않는다(기본은 꺼짐).

#Region "학년행사 — 자료 모으기 → 표 만들기 → 선택 창"

    ''' <summary>
    ''' Builds the grade-event table for grade hak and returns its HTML. It returns "" when there is
    ''' no data, when the builder gives nothing, or when anything throws. With owner Nothing the
    ''' HTML is returned without a message or preview window.
    ''' </summary>
    Private Shared Function 학년행사열기(hak As Integer, owner As Form,
            Optional 문서옵션 As Dictionary(Of String, Boolean) = Nothing) As String
        Try
            ' A Nothing table and a table with no rows take the same no-data path.
            Dim dt = EasyEduDb.Get학년행사(hak)
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then
                ' The notice appears only when there is an owner and _조용히 is off, but the caller
                ' gets "" either way.
                If owner IsNot Nothing AndAlso Not _조용히 Then Utils.EduMsg.Show(owner, "학년행사 자료가 없습니다.", "출력")
                Return ""
            End If

            ' Both lists start as Nothing and are expected back from 행사열고르기, which gets False here
            ' and True from 학교행사열기. cols and widths are then read by the same index, so widths
            ' must be at least as long as cols.
            Dim 열이름 As List(Of String) = Nothing
            Dim 열폭 As List(Of Integer) = Nothing
            행사열고르기(문서옵션, 열이름, 열폭, False)
            Dim cols As String() = 열이름.ToArray()
            Dim widths As Integer() = 열폭.ToArray()

            ' Row 0 is the styled header holding the column names, the same layout 표만들기 builds.
            ' Data rows are appended after it, so DataTable row i lands on sheet row i+1.
            Dim sh As New FarPoint.Win.Spread.SheetView()
            sh.ColumnCount = cols.Length
            sh.RowCount = 1
            For c = 0 To cols.Length - 1
                sh.Columns(c).Width = widths(c)
                sh.Cells(0, c).Value = cols(c)
                sh.Cells(0, c).BackColor = Color.FromArgb(52, 96, 148)
                sh.Cells(0, c).ForeColor = Color.White
                sh.Cells(0, c).Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
                sh.Cells(0, c).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            Next

            ' Each DataRow grows the sheet by one row and fills that new last row, so the sheet
            ' keeps the DataTable's order.
            For Each r As DataRow In dt.Rows
                Dim row As Integer
                sh.RowCount += 1
                row = sh.RowCount - 1
                For c = 0 To cols.Length - 1
                    Dim v As String = ""
                    ' A chosen column that the table lacks, or a DBNull cell, leaves the cell
                    ' empty instead of failing.
                    If dt.Columns.Contains(cols(c)) AndAlso r(cols(c)) IsNot DBNull.Value Then
                        v = r(cols(c)).ToString().Trim()
                    End If
                    ' 날짜 values are shortened to month.day with no leading zeros. Dots become
                    ' dashes so a yyyy.MM.dd value parses, and a parsed month 3, day 2 prints as
                    ' "3.2". A value TryParse rejects under the current culture stays as written.
                    If cols(c) = "날짜" AndAlso v <> "" Then
                        Dim 날짜 As DateTime
                        If DateTime.TryParse(v.Replace(".", "-"), 날짜) Then
                            v = 날짜.Month & "." & 날짜.Day
                        End If
                    End If
                    sh.Cells(row, c).Value = v
                    ' Only narrow columns get centered body cells: 96 or less here, 110 or less in
                    ' the school table. Wider columns keep the default alignment.
                    If widths(c) <= 96 Then sh.Cells(row, c).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                Next
            Next

            ' The file name is fixed, so every grade overwrites the same temp file.
            Dim tempPath As String = IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp", "출력_학년행사.html")
            ' The title embeds the grade, e.g. hak 2 gives "2학년 행사". The subtitle joins the school
            ' name and the school year.
            Dim html As String = Modules.Output.SpreadHtmlBuilder.Build(
                sh, hak & "학년 행사", AppSettings.gSchool & "   ·   " & AppSettings.gYear & "학년도",
                tempPath, "", "", False)
            ' An empty builder result is passed on as failure. Without an owner, the HTML is the
            ' whole result.
            If html = "" OrElse owner Is Nothing Then Return html

            ' The preview opens modeless over owner, tagged "hangsa" with this grade and class 0.
            Dim win As New OutputPreviewForm
            win.Setup(hak & "학년 행사", html, "")
            win.DocKind = "hangsa" : win.DocGrade = hak : win.DocBan = 0
            win.Show(owner)
            Return html
        Catch
            Return ""
        End Try
    End Function

#End Region

#Region "학교행사 — 자료 모으기 → 표 만들기 → 선택 창"

    ''' <summary>
    ''' Creates a sheet holding only the styled header row, one column per name, each with the width
    ''' at the same index. widths shorter than cols makes the loop throw.
    ''' </summary>
    Private Shared Function 표만들기(cols As String(), widths As Integer()) As FarPoint.Win.Spread.SheetView
        Dim sh As New FarPoint.Win.Spread.SheetView()
        sh.ColumnCount = cols.Length
        sh.RowCount = 1
        For c = 0 To cols.Length - 1
            sh.Columns(c).Width = widths(c)
            sh.Cells(0, c).Value = cols(c)
            sh.Cells(0, c).BackColor = Color.FromArgb(52, 96, 148)
            sh.Cells(0, c).ForeColor = Color.White
            sh.Cells(0, c).Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
            sh.Cells(0, c).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Next
        Return sh
    End Function

    ''' <summary>
    ''' Follows the same steps as 학년행사열기, but for school-wide events with no grade filter and a
    ''' message that points to the entry screen.
    ''' </summary>
    Private Shared Function 학교행사열기(owner As Form,
            Optional 문서옵션 As Dictionary(Of String, Boolean) = Nothing) As String
        Try
            Dim dt = EasyEduDb.Get학교행사()
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then
                If owner IsNot Nothing AndAlso Not _조용히 Then Utils.EduMsg.Show(owner,
                    "학교행사 자료가 없습니다." & vbCrLf &
                    "학교전체행사 화면에서 먼저 입력·저장해 주세요.", "출력")
                Return ""
            End If

            ' 행사열고르기 is called with True here, where 학년행사열기 passes False, so it can pick the
            ' school-event columns.
            Dim 열이름 As List(Of String) = Nothing
            Dim 열폭 As List(Of Integer) = Nothing
            행사열고르기(문서옵션, 열이름, 열폭, True)
            Dim cols As String() = 열이름.ToArray()
            Dim widths As Integer() = 열폭.ToArray()
            Dim sh As FarPoint.Win.Spread.SheetView = 표만들기(cols, widths)

            For Each r As DataRow In dt.Rows
                Dim row As Integer
                sh.RowCount += 1
                row = sh.RowCount - 1
                For c = 0 To cols.Length - 1
                    Dim v As String = ""
                    If dt.Columns.Contains(cols(c)) AndAlso r(cols(c)) IsNot DBNull.Value Then
                        v = r(cols(c)).ToString().Trim()
                    End If
                    If cols(c) = "날짜" AndAlso v <> "" Then
                        Dim 날짜 As DateTime
                        If DateTime.TryParse(v.Replace(".", "-"), 날짜) Then
                            v = 날짜.Month & "." & 날짜.Day
                        End If
                    End If
                    sh.Cells(row, c).Value = v
                    ' The threshold is 110 rather than 96, so a column of width 100 is centered
                    ' here but not in the grade table.
                    If widths(c) <= 110 Then sh.Cells(row, c).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                Next
            Next

            Dim tempPath As String = IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp", "출력_학교행사.html")
            Dim html As String = Modules.Output.SpreadHtmlBuilder.Build(
                sh, "학교행사", AppSettings.gSchool & "   ·   " & AppSettings.gYear & "학년도",
                tempPath, "", "", False)
            If html = "" OrElse owner Is Nothing Then Return html

            Dim win As New OutputPreviewForm
            win.Setup("학교행사", html, "")
            ' Grade 0 in the preview marks the school-wide table.
            win.DocKind = "hangsa" : win.DocGrade = 0 : win.DocBan = 0
            win.Show(owner)
            Return html
        Catch
            Return ""
        End Try
    End Function

#End Region

#Region "학사일정 안내 문서 — 자료 모으기 → 만들기 → 선택 창"

    ''' <summary>
    ''' Reads loosely written dates. It trims the text and cuts it at the first space, turns dots
    ''' and slashes into dashes, strips trailing dashes, and then uses DateTime.TryParse. For
    ''' example, "yyyy.MM.dd. (note)" becomes "yyyy-MM-dd". Nothing or blank input returns False.
    ''' </summary>
    Private Shared Function 날짜읽기(v As String, ByRef d As DateTime) As Boolean
        Dim s As String = If(v, "").Trim()
        If s = "" Then Return False
        Dim sp As Integer = s.IndexOf(" "c)
        ' Since the text is already trimmed, any space found is inside it, and everything from
        ' that space on is dropped before parsing.
        If sp > 0 Then s = s.Substring(0, sp)
        ' TrimEnd removes the dash left by a trailing dot, e.g. "MM.dd." becomes "MM-dd" rather
        ' than "MM-dd-".
        s = s.Replace(".", "-").Replace("/", "-").TrimEnd("-"c)
        Return DateTime.TryParse(s, d)
    End Function

    ''' <summary>학사 항목을 모은다 — 일정 → 행사 → 쉬는날 순서대로.</summary>
    Friend Shared Function 학사항목모으기(hak As Integer, 쉬는날 As Boolean, 행사넣나 As Boolean) As List(Of Modules.Output.HaksaNoticeHtml.항목)
        ' Items are only appended in source order (schedule, then events, then holidays); nothing
        ' here sorts them by date.
        Dim 모음 As New List(Of Modules.Output.HaksaNoticeHtml.항목)
        Dim 들어간행사 As New HashSet(Of String)
        ' 더 is a local lambda closing over 모음, so each source adds items the same way and differs
        ' only by its kind label.
        Dim 더 = Sub(d As DateTime, 이름 As String, 종류 As String)
                    모음.Add(New Modules.Output.HaksaNoticeHtml.항목 _
                        With {.날짜 = d, .이름 = 이름, .갈래 = 종류})
                End Sub

        Dim dtS = EasyEduDb.Get학사일정(hak)
        If dtS IsNot Nothing Then
            For Each r As DataRow In dtS.Rows
                ' In every source, rows with a missing or blank name, or an unreadable date, are
                ' skipped.
                Dim 항목명 As String = If(dtS.Columns.Contains("항목명") AndAlso r("항목명") IsNot DBNull.Value,
                       r("항목명").ToString().Trim(), "")
                If 항목명 = "" Then Continue For
                Dim d As DateTime
                If Not 날짜읽기(If(r("날짜") Is DBNull.Value, "", r("날짜").ToString()), d) Then Continue For
                ' A name made only of digits is dropped. Blank names are already skipped above, so
                ' this check never sees an empty string.
                Dim 숫자만 As Boolean = True
                For Each ch As Char In 항목명
                    If Not Char.IsDigit(ch) Then 숫자만 = False : Exit For
                Next
                If 숫자만 Then Continue For '숫자만으로 된 항목명은 넣지 않는다
                더(d, 항목명, "일정")
            Next
        End If

        If 행사넣나 Then
            ' Keys join the yyyyMMdd day and the name. A school event is dropped only when the
            ' schedule already has the same name on the same day; the same name on another day
            ' still goes in. Repeats within the event table itself are not filtered.
            Dim 있는행사 As New HashSet(Of String)
            For Each 행사x In 모음
                있는행사.Add(행사x.날짜.ToString("yyyyMMdd") & "|" & 행사x.이름)
            Next
            Dim dtE = EasyEduDb.Get학교행사()
            If dtE IsNot Nothing Then
                For Each r As DataRow In dtE.Rows
                    Dim 행사명 As String = If(dtE.Columns.Contains("행사명") AndAlso r("행사명") IsNot DBNull.Value,
                           r("행사명").ToString().Trim(), "")
                    If 행사명 = "" Then Continue For
                    Dim d As DateTime
                    If Not 날짜읽기(If(r("날짜") Is DBNull.Value, "", r("날짜").ToString()), d) Then Continue For
                    If 있는행사.Contains(d.ToString("yyyyMMdd") & "|" & 행사명) Then Continue For
                    더(d, 행사명, "행사")
                Next
            End If
        End If

        ' Holidays are added with no duplicate check against schedule or event items.
        If 쉬는날 Then
            Dim dtH = EasyEduDb.Get공휴일(hak)
            If dtH IsNot Nothing Then
                For Each r As DataRow In dtH.Rows
                    Dim 휴일명 As String = If(dtH.Columns.Contains("휴일명") AndAlso r("휴일명") IsNot DBNull.Value,
                           r("휴일명").ToString().Trim(), "")
                    If 휴일명 = "" Then Continue For
                    Dim d As DateTime
                    If Not 날짜읽기(If(r("날짜") Is DBNull.Value, "", r("날짜").ToString()), d) Then Continue For
                    더(d, 휴일명, "휴일")
                Next
            End If
        End If

        Return 모음
    End Function

    ''' <summary>
    ''' Builds the school-calendar notice: it collects the items, renders the body with the chosen
    ''' design (default "letter"), wraps it in a page and writes it to a fixed temp file. It returns
    ''' the file path rather than HTML, or "" on no data, an empty body, a write failure or any
    ''' exception.
    ''' </summary>
    Private Shared Function 학사일정안내열기(hak As Integer, owner As Form, Optional 디자인 As String = "",
            Optional 문서옵션 As Dictionary(Of String, Boolean) = Nothing) As String
        Try
            Dim 디자인이름 As String = If(디자인, "").Trim()
            If 디자인이름 = "" Then 디자인이름 = "letter"
            ' The first two options also decide which sources 학사항목모으기 reads, besides being passed
            ' to the renderer.
            Dim 쉬는날 As Boolean = 칸넣나(문서옵션, "쉬는날")
            Dim 행사 As Boolean = 칸넣나(문서옵션, "행사")
            Dim 보조 As Boolean = 칸넣나(문서옵션, "보호자칸")

            Dim 배열 As List(Of Modules.Output.HaksaNoticeHtml.항목) = 학사항목모으기(hak, 쉬는날, 행사)
            If 배열.Count = 0 Then
                If owner IsNot Nothing AndAlso Not _조용히 Then Utils.EduMsg.Show(owner,
                    "학사일정 자료가 없습니다." & vbCrLf &
                    "학사일정 화면에서 먼저 입력·저장해 주세요.", "출력")
                Return ""
            End If

            Dim 기관명 As String = AppSettings.gSchool
            Dim 학년도 As String = AppSettings.gYear
            Dim 해 As Integer = 0
            Integer.TryParse(AppSettings.gYear, 해)
            ' If gYear is not a number or is below 2000 (a failed parse leaves 0), the earliest
            ' item's year is used. 배열 is non-empty here, so Min cannot throw.
            If 해 < 2000 Then 해 = 배열.Min(Function(x) x.날짜).Year
            Dim 본문 As String = Modules.Output.HaksaNoticeHtml.Build(배열, 디자인이름, 기관명, 학년도, 해, 쉬는날, 행사, 보조)
            If 본문 = "" Then Return ""
            Dim 문서제목 As String = 학년도 & "학년도 학사일정 안내"

            ' The page builder takes a list of bodies; this document always supplies exactly one.
            Dim page As String = Modules.Output.HaksaNoticeHtml.BuildPage(
                New List(Of String) From {본문}, 문서제목)
            Dim tempPath As String = IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp", "출력_학사일정안내.html")
            Try
                IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(tempPath))
                ' The page is written as UTF-8 with a byte-order mark. Failing to create the
                ' folder or write the file yields "" instead of a path.
                IO.File.WriteAllText(tempPath, page, New System.Text.UTF8Encoding(True))
            Catch
                Return ""
            End Try
            ' Without an owner, the caller gets the written path and no window opens.
            If owner Is Nothing Then Return tempPath

            Dim win As New OutputPreviewForm
            ' This preview receives the file path, whereas the table previews above receive HTML
            ' text.
            win.Setup(문서제목, tempPath, "")
            win.DocKind = "haksa" : win.DocGrade = hak : win.DocBan = 0
            ' The export object's two methods are handed to the preview as MakeHwp and MakeDocx.
            ' Those delegates keep the object and its assigned settings alive for as long as the
            ' preview holds them.
            Dim 안내 As New HaksaGuideExport With {.Title = 디자인이름, .IncludeHeader = 쉬는날, .IncludeFooter = 행사,
                .IncludeSignature = 보조, .FilePath = 문서제목, .DisplayName = tempPath, .Preview = win,
                .Holder = New GradeContext With {.Grade = hak}}
            win.MakeHwp = AddressOf 안내.OpenGuideInHwpx
            win.MakeDocx = AddressOf 안내.SaveGuideFile
            win.Show(owner)
            Return tempPath
        Catch
            Return ""
        End Try
    End Function

#End Region

#Region "행사 안내 문서 — 자료 모으기 → 묶음 가르기 → 선택 창"

    ''' <summary>행사 항목을 모은다 — 학교 행사가 먼저, 그다음 학년 행사. 같은 날 같은 이름은 학교·학년 따로 한 번만 넣는다.</summary>
    Friend Shared Function 행사모으기(hak As Integer, 학년함께 As Boolean, 대상보임 As Boolean) _
            As List(Of Modules.Output.HangsaNoticeHtml.행사)
        ' School events come first, then grade events when 학년함께 is set and hak is at least 1. Keys
        ' carry an S or G prefix plus the yyyyMMdd day and the name. A repeat within one source is
        ' dropped, while the same event in both sources is kept twice.
        Dim 모음 As New List(Of Modules.Output.HangsaNoticeHtml.행사)
        Dim 들어간 As New HashSet(Of String)

        '학교행사
        Dim dtE = EasyEduDb.Get학교행사()
        If dtE IsNot Nothing Then
            For Each r As DataRow In dtE.Rows
                Dim 행사명 As String = If(dtE.Columns.Contains("행사명") AndAlso r("행사명") IsNot DBNull.Value,
                       r("행사명").ToString().Trim(), "")
                If 행사명 = "" Then Continue For
                Dim d As DateTime
                If Not 날짜읽기(If(r("날짜") Is DBNull.Value, "", r("날짜").ToString()), d) Then Continue For
                Dim 대상 As String = ""
                ' The 적용학년 text is used only when 대상보임 is on and the column exists. Grade events
                ' instead get "hak학년", e.g. "3학년" for hak 3.
                If 대상보임 AndAlso dtE.Columns.Contains("적용학년") AndAlso r("적용학년") IsNot DBNull.Value _
                    Then 대상 = r("적용학년").ToString().Trim()
                ' HashSet.Add returns False on a repeat, so this line both tests for the key and
                ' records it.
                If Not 들어간.Add("S" & d.ToString("yyyyMMdd") & 행사명) Then Continue For
                모음.Add(New Modules.Output.HangsaNoticeHtml.행사 _
                    With {.날짜 = d, .이름 = 행사명, .대상 = 대상, .학교냐 = True,
                          .참여 = Modules.Output.HangsaNoticeHtml.참여행사냐(행사명)})
            Next
        End If

        '학년행사
        If 학년함께 AndAlso hak >= 1 Then
            Dim dtG = EasyEduDb.Get학년행사(hak)
            If dtG IsNot Nothing Then
                For Each r As DataRow In dtG.Rows
                    Dim 행사명 As String = If(dtG.Columns.Contains("행사명") AndAlso r("행사명") IsNot DBNull.Value,
                           r("행사명").ToString().Trim(), "")
                    If 행사명 = "" Then Continue For
                    Dim d As DateTime
                    If Not 날짜읽기(If(r("날짜") Is DBNull.Value, "", r("날짜").ToString()), d) Then Continue For
                    If Not 들어간.Add("G" & d.ToString("yyyyMMdd") & 행사명) Then Continue For
                    모음.Add(New Modules.Output.HangsaNoticeHtml.행사 _
                        With {.날짜 = d, .이름 = 행사명, .대상 = If(대상보임, hak & "학년", ""), .학교냐 = False,
                              .참여 = Modules.Output.HangsaNoticeHtml.참여행사냐(행사명)})
                Next
            End If
        End If

        Return 모음
    End Function

    ''' <summary>
    ''' Builds the event notice, for grade hak when 학년문서 is True and for the whole school otherwise.
    ''' The default design is "join". Grade events are included only for a grade document with the
    ''' 학년행사 option on. It returns the written temp path, or "" on no data, an empty body, a write
    ''' failure or any exception.
    ''' </summary>
    Private Shared Function 행사안내열기(hak As Integer, 학년문서 As Boolean, owner As Form, Optional 디자인 As String = "",
            Optional 문서옵션 As Dictionary(Of String, Boolean) = Nothing) As String
        Try
            Dim 디자인이름 As String = If(디자인, "").Trim()
            If 디자인이름 = "" Then 디자인이름 = "join"
            Dim 학년함께 As Boolean = 학년문서 AndAlso 칸넣나(문서옵션, "학년행사")
            Dim 대상보임 As Boolean = 칸넣나(문서옵션, "대상")
            Dim 해설 As Boolean = 칸넣나(문서옵션, "보호자칸")

            Dim 배열 As List(Of Modules.Output.HangsaNoticeHtml.행사) = 행사모으기(hak, 학년함께, 대상보임)
            If 배열.Count = 0 Then
                If owner IsNot Nothing AndAlso Not _조용히 Then Utils.EduMsg.Show(owner,
                    "행사 자료가 없습니다." & vbCrLf &
                    "학교행사·학년행사 화면에서 먼저 입력·저장해 주세요.", "출력")
                Return ""
            End If

            ' With 학년문서 and hak 2 the title ends "2학년 행사 안내". A school document ends "학교 행사 안내"
            ' whatever hak is.
            Dim 제목 As String = AppSettings.gYear & "학년도 " &
                                  If(학년문서, hak & "학년 행사 안내", "학교 행사 안내")
            Dim 본문 As String = Modules.Output.HangsaNoticeHtml.Build(배열, 디자인이름, AppSettings.gSchool, AppSettings.gYear, 제목, hak, 학년함께, 해설)
            If 본문 = "" Then Return ""

            Dim page As String = Modules.Output.HangsaNoticeHtml.BuildPage(
                New List(Of String) From {본문}, 제목)
            ' Grade and school notices use separate fixed files, so one does not overwrite the
            ' other.
            Dim tempPath As String = IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp",
                If(학년문서, "출력_학년행사안내.html", "출력_학교행사안내.html"))
            Try
                IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(tempPath))
                IO.File.WriteAllText(tempPath, page, New System.Text.UTF8Encoding(True))
            Catch
                Return ""
            End Try
            If owner Is Nothing Then Return tempPath

            Dim win As New OutputPreviewForm
            win.Setup(제목, tempPath, "")
            ' DocGrade is set to hak even for a school document.
            win.DocKind = "hangsa" : win.DocGrade = hak : win.DocBan = 0
            Dim 안내 As New EventGuideExport With {.Title = 디자인이름, .IncludeHeader = 학년함께, .IncludeFooter = 대상보임,
                .IncludeSignature = 해설, .FilePath = 제목, .DisplayName = tempPath, .Preview = win,
                .Holder = New EventContext With {.Year = hak, .IsSpring = 학년문서}}
            win.MakeHwp = AddressOf 안내.OpenGuideInHwpx
            win.MakeDocx = AddressOf 안내.SaveGuideFile
            win.Show(owner)
            Return tempPath
        Catch
            Return ""
        End Try
    End Function

#End Region

#Region "기본시간표 — 자료 모으기 → 만들기 → 선택 창"

    ''' <summary>
    ''' Builds timetable pages for grade hak, class ban. hakki "연간" yields terms 1학기 and 2학기, and
    ''' any other value yields just that term. Terms with no timetable or empty HTML are skipped,
    ''' and the no-data path is taken only when no page results. The default design is "pastel", and
    ''' it returns the temp path or "".
    ''' </summary>
    Private Shared Function 기본시간표열기(hak As Integer, ban As Integer, hakki As String, owner As Form,
            Optional 디자인 As String = "", Optional 문서옵션 As Dictionary(Of String, Boolean) = Nothing) As String
        Try
            Dim 디자인이름 As String = If(디자인, "").Trim()
            If 디자인이름 = "" Then 디자인이름 = "pastel"
            Dim 첫째위 As Boolean = 칸넣나(문서옵션, "이름칸")
            Dim 마지막위 As Boolean = 칸넣나(문서옵션, "담임이름")
            Dim hakkiList As String() = If(hakki = "연간", {"1학기", "2학기"}, {hakki})
            Dim pages As New List(Of String)
            Dim 칸수 As Integer = 0
            Dim 제목 As String
            Dim html As String
            For Each hk As String In hakkiList
                Dim tt As Modules.Output.KidTimetableHtml.시간표 = Kid시간표만들기(hak, ban, hk, AppSettings.gYear)
                If tt Is Nothing Then Continue For
                ' 칸수 counts non-empty timetable cells across all terms and is used only in the log
                ' line below.
                For Each 칸 As String In tt.칸
                    If If(칸, "") <> "" Then 칸수 += 1
                Next
                html = Modules.Output.KidTimetableHtml.Build(tt, 디자인이름, AppSettings.gSchool, AppSettings.gYear,
                    hk, hak, AppSettings.반라벨(ban), AppSettings.gTeacher, 첫째위, 마지막위, "", True)
                If html <> "" Then pages.Add(html)
            Next
            If pages.Count = 0 Then
                If owner IsNot Nothing AndAlso Not _조용히 Then Utils.EduMsg.Show(owner,
                    "기본시간표 자료가 없습니다." & vbCrLf &
                    "기본시간표 화면에서 먼저 짜 주세요.", "출력")
                Return ""
            End If
            제목 = hak & "학년 " & AppSettings.반라벨(ban) & " 시간표"
            ' All term pages go into one HTML file, e.g. two pages for "연간".
            Dim page As String = Modules.Output.KidTimetableHtml.BuildPage(pages, 제목)
            Dim tempPath As String = IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp", "출력_기본시간표.html")
            Try
                IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(tempPath))
                IO.File.WriteAllText(tempPath, page, New System.Text.UTF8Encoding(True))
            Catch
                Return ""
            End Try
            ' Only when EASYEDU_KIDTT is exactly "1" is a summary line (design, cell count, page
            ' count) appended to outopt.log beside the executable. A logging failure is swallowed
            ' and does not stop the output.
            If Environment.GetEnvironmentVariable("EASYEDU_KIDTT") = "1" Then
                Try
                    IO.File.AppendAllText(IO.Path.Combine(Application.StartupPath, "outopt.log"),
                        "기본시간표 디자인=" & 디자인이름 & " · 생성 OK · 표 칸 수 " & 칸수 & " · 장 " & pages.Count &
                        Environment.NewLine, New System.Text.UTF8Encoding(True))
                Catch
                End Try
            End If
            If owner Is Nothing Then Return tempPath

            Dim win As New OutputPreviewForm
            win.Setup(제목, tempPath, "")
            win.DocKind = "basic" : win.DocGrade = hak : win.DocBan = ban
            ' Period gets the original hakki, so "연간" passes through as-is rather than as a single
            ' term.
            Dim 시간표 As New KidExport(Nothing) With {.Title = 디자인이름, .IncludeNotes = 첫째위, .IncludeActivities = 마지막위,
                .ExtraText = tempPath, .Preview = win,
                .Options = New KidDocOptions(Nothing) With {.Grade = hak, .ClassNumber = ban, .Period = hakki}}
            win.MakeHwp = AddressOf 시간표.OpenKidHwpx
            win.MakeDocx = AddressOf 시간표.SaveKidDocx
            win.Show(owner)
            Return tempPath
        Catch
            Return ""
        End Try
    End Function

#End Region

End Class
End Namespace
