' Builds the printable notices and timetables of the output hub: a class timetable,
' academic-schedule, event and progress notices, and a related-area curriculum table. The builders
' read data, fill a Modules.Output.Hwpx문서 through the Append helpers, and return Nothing or ""
' when nothing is printable. The file writers then save the document as .hwpx or .docx under the
' 한글출력자료 folder with a timestamped name. The two opener functions launch the written file and
' otherwise fall back to loading an HTML file through the HWP COM object. Every message box needs
' a non-null owner and a false shared _조용히 flag.
Imports DevExpress.Mvvm.Native
Imports DevExpress.WindowsMailClient.Win.Data
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model

Namespace Forms
Partial Public Class OutputHubForm
    Inherits EduXtraForm


#Region "쪽지 출력자료"

#Region "상호 3 출력 (한글)"

    ''' <summary>
    ''' Tries the shell first: a non-empty HWPX path is started with Process.Start and returned. If
    ''' building gave "" or the launch threw, it falls back to COM automation on htmlFile. Returns
    ''' the path actually opened, or "" when both routes fail.
    ''' </summary>
    Private Shared Function Kid한글열기(hak As Integer, ban As Integer, hakki As String, 디자인 As String, 이름칸 As Boolean, 담임이름 As Boolean, htmlFile As String, owner As Form) As String
        Dim hwpx As String = Kid한글파일만들기(hak, ban, hakki, 디자인, 이름칸, 담임이름)
        If hwpx <> "" Then
            Try
                Process.Start(hwpx)
                Return hwpx
            Catch
            End Try
        End If
        ' Only CreateObject or Open failing reaches the outer Catch. The optional calls below each
        ' swallow their own errors, so an unsupported call does not abort the fallback.
        Try
            Dim hwp As Object = CreateObject("HWPFrame.HwpObject")
            Try
                hwp.RegisterModule("FilePathCheckDLL", "FilePathCheckerModuleExample")
            Catch
            End Try
            Try
                hwp.SetMessageBoxMode(&H10)
            Catch
            End Try
            hwp.Open(htmlFile, "HTML", "")
            Try
                hwp.XHwpWindows.Item(0).Visible = True
            Catch
            End Try
            ' Shown after a successful COM open, because the HTML route loses the HWPX layout.
            If owner IsNot Nothing AndAlso Not _조용히 Then Utils.EduMsg.Show(owner, "이 한글은 HWPX를 열지 못해 단순한 모양으로 불러왔습니다.", "출력")
            Return htmlFile
        Catch
            If owner IsNot Nothing AndAlso Not _조용히 Then Utils.EduMsg.Show(owner, "한글(HWP) 프로그램을 찾을 수 없습니다.", "출력")
            Return ""
        End Try
    End Function

#End Region

#Region "1-5) 유치원용 시간표"
    ''' <summary>
    ''' Works in two passes over the same rows. The first sizes the grid from the largest period
    ''' number and whether Saturday occurs. The second places subjects into it. Rows with an empty
    ''' or null 과목명 are ignored in both passes, so a table without that column yields Nothing.
    ''' </summary>
    Friend Shared Function Kid시간표만들기(hak As Integer, ban As Integer, hk As String, yr As String) As Modules.Output.KidTimetableHtml.시간표
        Try
            Dim dt As DataTable = Data.EasyEduDb.Get기본시간표(hak, ban, hk, yr)
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return Nothing
            Dim 요일들 As String() = {"월", "화", "수", "목", "금", "토"}
            Dim 최대교시 As Integer = 0, 토있음 As Boolean = False
            For Each r As DataRow In dt.Rows
                Dim 과목 As String = If(dt.Columns.Contains("과목명") AndAlso (r("과목명") IsNot DBNull.Value), r("과목명").ToString().Trim(), "")
                If 과목 = "" Then Continue For
                ' A non-numeric or null period parses to 0 and so never raises 최대교시.
                Dim no As Integer = 0 : Integer.TryParse(If(r("교시") Is DBNull.Value, "0", r("교시").ToString()), no)
                If no > 최대교시 Then 최대교시 = no
                ' One Saturday row is enough to widen the grid to six days, e.g. periods up to 6
                ' plus one "토" row give a 6×6 grid.
                If (If(r("요일") Is DBNull.Value, "", r("요일").ToString().Trim())) = "토" Then 토있음 = True
            Next
            ' No row had a usable positive period, so there is nothing to lay out.
            If 최대교시 = 0 Then Return Nothing
            Dim 요일수 As Integer = If(토있음, 6, 5)
            Dim sc As New Modules.Output.KidTimetableHtml.시간표 With {.요일수 = 요일수, .최대교시 = 최대교시, .학기 = hk}
            ' ReDim leaves every String cell as Nothing; the loop below turns them into "" so
            ' empty cells render as blanks.
            ReDim sc.칸(요일수 - 1, 최대교시 - 1)
            For i As Integer = 0 To 요일수 - 1
                For j As Integer = 0 To 최대교시 - 1 : sc.칸(i, j) = "" : Next
            Next
            For Each r As DataRow In dt.Rows
                Dim 과목 As String = If(dt.Columns.Contains("과목명") AndAlso (r("과목명") IsNot DBNull.Value), r("과목명").ToString().Trim(), "")
                If 과목 = "" Then Continue For
                Dim no As Integer = 0 : Integer.TryParse(If(r("교시") Is DBNull.Value, "0", r("교시").ToString()), no)
                ' Drops periods of 0 or less, which the first pass never filtered.
                If no < 1 OrElse no > 최대교시 Then Continue For
                Dim wd As String = If(r("요일") Is DBNull.Value, "", r("요일").ToString().Trim())
                Dim wi As Integer = Array.IndexOf(요일들, wd)
                ' A day name outside 월–토, such as "일", gives -1 and is skipped.
                If wi < 0 OrElse wi >= 요일수 Then Continue For
                ' When two rows share a day and period, the later row wins.
                sc.칸(wi, no - 1) = 과목
            Next
            Return sc
        Catch
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' "연간" expands to both semesters, and a semester without a timetable is skipped. If no
    ''' semester contributed a block, it returns "" and writes no file.
    ''' </summary>
    Friend Shared Function Kid한글파일만들기(hak As Integer, ban As Integer, hakki As String, 디자인 As String, 이름칸 As Boolean, 담임이름 As Boolean) As String
        Dim yr As String = AppSettings.gYear
        Dim 학기들 As String() = If(hakki = "연간", {"1학기", "2학기"}, {hakki})
        Dim doc As New Modules.Output.Hwpx문서()
        For Each hk As String In 학기들
            Dim sc As Modules.Output.KidTimetableHtml.시간표 = Kid시간표만들기(hak, ban, hk, yr)
            If sc Is Nothing Then Continue For
            Modules.Output.KidTimetableDoc.Append(doc, sc, 디자인, AppSettings.gSchool, AppSettings.gYear, hk, hak, AppSettings.반라벨(ban), AppSettings.gTeacher, 이름칸, 담임이름, "")
        Next
        If doc.블록들.Count = 0 Then Return ""
        Dim dir As String = System.IO.Path.Combine(AppSettings.GetBasePath(), "한글출력자료")
        Dim stamp As String = Date.Now.ToString("yyyy-MM-dd-HHmmss")
        ' Name pattern: "<grade>학년 <class label> 시간표(<yyyy-MM-dd-HHmmss>).hwpx". The per-second
        ' stamp keeps repeated runs from overwriting each other.
        Dim path As String = System.IO.Path.Combine(dir, hak & "학년 " & AppSettings.반라벨(ban) & " 시간표(" & stamp & ").hwpx")
        ' The writer's return value passes through unchanged; Kid한글열기 treats any non-empty result
        ' as a file to launch.
        Return Modules.Output.HwpxWriter.Write(doc, path)
    End Function

    ''' <summary>
    ''' Same assembly as Kid한글파일만들기 but saved through DocxWriter. It goes into the same 한글출력자료
    ''' folder with a .docx extension.
    ''' </summary>
    Friend Shared Function Kid워드파일만들기(hak As Integer, ban As Integer, hakki As String, 디자인 As String, 이름칸 As Boolean, 담임이름 As Boolean) As String
        Dim yr As String = AppSettings.gYear
        Dim 학기들 As String() = If(hakki = "연간", {"1학기", "2학기"}, {hakki})
        Dim doc As New Modules.Output.Hwpx문서()
        For Each hk As String In 학기들
            Dim sc As Modules.Output.KidTimetableHtml.시간표 = Kid시간표만들기(hak, ban, hk, yr)
            If sc Is Nothing Then Continue For
            Modules.Output.KidTimetableDoc.Append(doc, sc, 디자인, AppSettings.gSchool, AppSettings.gYear, hk, hak, AppSettings.반라벨(ban), AppSettings.gTeacher, 이름칸, 담임이름, "")
        Next
        If doc.블록들.Count = 0 Then Return ""
        Dim dir As String = System.IO.Path.Combine(AppSettings.GetBasePath(), "한글출력자료")
        Dim stamp As String = Date.Now.ToString("yyyy-MM-dd-HHmmss")
        Dim path As String = System.IO.Path.Combine(dir, hak & "학년 " & AppSettings.반라벨(ban) & " 시간표(" & stamp & ").docx")
        Return Modules.Output.DocxWriter.Write(doc, path)
    End Function

#End Region


#Region "2-6) 학사안내문(출력 허브)"

    ''' <summary>
    ''' Returns Nothing when no items were collected, so callers must check before writing.
    ''' </summary>
    Friend Shared Function 학사안내문서만들기(hak As Integer, 디자인 As String, 쉬는날 As Boolean, 행사넣나 As Boolean, 보호자칸 As Boolean) As Modules.Output.Hwpx문서
        Dim 항목들 As List(Of Modules.Output.HaksaNoticeHtml.항목) = 학사항목모으기(hak, 쉬는날, 행사넣나)
        If 항목들.Count = 0 Then Return Nothing
        Dim seYear As Integer = 0 : Integer.TryParse(AppSettings.gYear, seYear)
        ' If gYear is not a number or is below 2000, the year of the earliest item is used
        ' instead. For example, an unparsable gYear gives 0, then falls back to Min(날짜).Year. The
        ' Count check above guarantees Min has items.
        If seYear < 2000 Then seYear = 항목들.Min(Function(x) x.날짜).Year
        Dim doc As New Modules.Output.Hwpx문서()
        Modules.Output.HaksaNoticeDoc.Append(doc, 항목들, 디자인, AppSettings.gSchool, AppSettings.gYear, seYear, 쉬는날, 행사넣나, 보호자칸)
        Return doc
    End Function
#End Region

#Region "2-9) 행사안내문(출력 허브)"

    Friend Shared Function 행사안내문서만들기(hak As Integer, 학년문서 As Boolean, 디자인 As String, 학년함께 As Boolean, 대상보임 As Boolean, 보호자칸 As Boolean) As Modules.Output.Hwpx문서
        Dim 행사들 As List(Of Modules.Output.HangsaNoticeHtml.행사) = 행사모으기(hak, 학년함께, 대상보임)
        If 행사들.Count = 0 Then Return Nothing
        ' With 학년문서 set and hak = 3 the title ends in "3학년 행사 안내"; otherwise it ends in "학교 행사
        ' 안내". The gYear prefix applies in both cases.
        Dim title As String = AppSettings.gYear & "학년도 " & If(학년문서, hak & "학년 행사 안내", "학교 행사 안내")
        Dim doc As New Modules.Output.Hwpx문서()
        Modules.Output.HangsaNoticeDoc.Append(doc, 행사들, 디자인, AppSettings.gSchool, AppSettings.gYear, title, hak, 학년함께, 보호자칸)
        Return doc
    End Function
#End Region

#Region "2-10) 진도안내문(출력 허브)"

    ''' <summary>
    ''' Subject code "*" switches to all-subject mode, using the list from 전과목열목록. Each entry is
    ''' {code, display name}, and a single code is paired with its name the same way. A blank design
    ''' falls back to "month".
    ''' </summary>
    Friend Shared Function 진도안내문서만들기(hak As Integer, ban As Integer, hakki As String, 과목코드 As String, 디자인 As String, 보호자칸 As Boolean, Optional 옵션 As 출력옵션 = Nothing) As Modules.Output.Hwpx문서
        Dim yr As String = AppSettings.gYear
        Dim 전과목모드 As Boolean = (과목코드 = "*")
        Dim 디자인s As String = If((디자인 Is Nothing OrElse 디자인.Trim() = ""), "month", 디자인.Trim())
        Dim 학기들 As String() = If(hakki = "연간", {"1학기", "2학기"}, {hakki})
        Dim 과목들 As List(Of String()) = If(전과목모드, 전과목열목록(hak, 옵션), New List(Of String()) From {New String() {과목코드, 과목이름(hak, 과목코드)}})
        Dim doc As New Modules.Output.Hwpx문서()
        Dim 자료빈과목이름들 As New List(Of String)
        Dim 주간letter공용 As New List(Of Tuple(Of String, List(Of Modules.Output.JindoNoticeHtml.주묶음)))
        For Each 한과목 As String() In 과목들
            Dim 한과목자료있음 As Boolean = False
            For Each hk As String In 학기들
                Dim rows As List(Of Modules.Tallall.진도행) = Modules.Tallall.JindoRowProvider.Build(hak, ban, hk, yr, 한과목(0))
                If rows Is Nothing OrElse rows.Count = 0 Then Continue For
                Dim 주들 As List(Of Modules.Output.JindoNoticeHtml.주묶음) = 주묶음만들기(rows, 한과목(0))
                If 주들.Count = 0 Then Continue For
                한과목자료있음 = True
                ' In all-subject mode with the "letter" design, weeks are not appended per
                ' subject. They are gathered under a label, such as "<subject> · 1학기" when two
                ' semesters are printed, and emitted together after the loop by AppendLetterMulti.
                If 전과목모드 AndAlso 디자인s = "letter" Then
                    주간letter공용.Add(Tuple.Create(한과목(1) & (If(학기들.Length > 1, " · " & hk, "")), 주들))
                    Continue For
                End If
                Modules.Output.JindoNoticeDoc.Append(doc, 주들, 디자인s, AppSettings.gSchool, yr, hk, hak, AppSettings.반라벨(ban), AppSettings.gTeacher, 한과목(1), 보호자칸)
            Next
            ' A subject is listed as empty only when none of its semesters produced any week
            ' groups.
            If 전과목모드 AndAlso Not 한과목자료있음 Then 자료빈과목이름들.Add(한과목(1))
        Next
        If 주간letter공용.Count > 0 Then Modules.Output.JindoNoticeDoc.AppendLetterMulti(doc, 주간letter공용, AppSettings.gSchool, yr, hakki, hak, AppSettings.반라벨(ban), AppSettings.gTeacher, 보호자칸)
        ' Checked before the note is added, so a document is never returned holding only the "no
        ' data" note.
        If doc.블록들.Count = 0 Then Return Nothing
        ' The note goes last, small, grey and centred, naming the subjects left out.
        If 자료빈과목이름들.Count > 0 Then
            Dim 표시 As New Modules.Output.Hwpx문단()
            표시.Text = "자료가 없어 뺀 과목: " & String.Join(", ", 자료빈과목이름들)
            표시.SizePt = 9 : 표시.Color = "#8B98A6" : 표시.Align = "CENTER"
            doc.블록들.Add(표시)
        End If
        Return doc
    End Function

#End Region

#Region "안내문 파일 쓰기 + 한글에 열기"
    ''' <summary>
    ''' Returns "" for a Nothing or empty document and writes nothing. Otherwise it picks the writer
    ''' and extension from the docx flag and stamps the name like the timetable files.
    ''' </summary>
    Friend Shared Function 안내파일쓰기(문서 As Modules.Output.Hwpx문서, 이름 As String, docx As Boolean) As String
        If 문서 Is Nothing OrElse 문서.블록들.Count = 0 Then Return ""
        Dim dir As String = System.IO.Path.Combine(AppSettings.GetBasePath(), "한글출력자료")
        Dim path As String = System.IO.Path.Combine(dir, 이름 & "(" & Date.Now.ToString("yyyy-MM-dd-HHmmss") & ")." & If(docx, "docx", "hwpx"))
        Return If(docx, Modules.Output.DocxWriter.Write(문서, path), Modules.Output.HwpxWriter.Write(문서, path))
    End Function

    ''' <summary>
    ''' Same launch-then-COM-fallback sequence as Kid한글열기, but it receives an already written path
    ''' instead of building one.
    ''' </summary>
    Private Shared Function 안내한글열기(hwpx As String, htmlFile As String, owner As Form) As String
        If hwpx <> "" Then
            Try
                Process.Start(hwpx)
                Return hwpx
            Catch
            End Try
        End If
        Try
            Dim hwp As Object = CreateObject("HWPFrame.HwpObject")
            Try
                hwp.RegisterModule("FilePathCheckDLL", "FilePathCheckerModuleExample")
            Catch
            End Try
            Try
                hwp.SetMessageBoxMode(&H10)
            Catch
            End Try
            hwp.Open(htmlFile, "HTML", "")
            Try
                hwp.XHwpWindows.Item(0).Visible = True
            Catch
            End Try
            If owner IsNot Nothing AndAlso Not _조용히 Then Utils.EduMsg.Show(owner, "이 한글은 HWPX를 열지 못해 단순한 모양으로 불러왔습니다.", "출력")
            Return htmlFile
        Catch
            If owner IsNot Nothing AndAlso Not _조용히 Then Utils.EduMsg.Show(owner, "한글(HWP) 프로그램을 찾을 수 없습니다.", "출력")
            Return ""
        End Try
    End Function
#End Region

#End Region

#Region "6) 관련영역"

#Region "6) 관련영역 (전부 한 번에)"
    Private Shared Function 관련영역교육과정열기(hak As Integer, hakki As String, owner As Form, Optional 문서옵션 As Dictionary(Of String, Boolean) = Nothing) As String
        Try
            ' "연간" is passed to the query as an empty semester, and the subtitle later shows it as
            ' "연간" again.
            Dim 학기 As String = If(hakki = "연간", "", hakki)
            Dim dt As DataTable = Data.RelatedAreaService.GetAllCurriculumUnified(hak, 학기, "", AppSettings.gYear)
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then
                If owner IsNot Nothing AndAlso Not _조용히 Then Utils.EduMsg.Show(owner, "관련영역 교육과정 자료가 없습니다." & vbCrLf & "관련영역편집 화면에서 먼저 채워 주세요.", "출력")
                Return ""
            End If
            ' 고정열 사양 (불변)
            Dim 고정헤더 As New List(Of String) From {"순", "학기", "날짜", "교과", "단원명", "차시", "학습주제"}
            ' 헤더, 폭 and 꺼내기키 are parallel lists: index i of each describes the same column. Every
            ' addition below therefore appends to all three in the same order. Key "" marks the
            ' running-number column, which is filled from 순번, not from the table.
            Dim 고정폭 As New List(Of Integer) From {44, 56, 60, 60, 180, 48, 220}
            Dim 고정꺼내기키 As New List(Of String) From {"", "학기", "날짜", "교과명", "단원명", "차시", "학습주제"}
            ' 옵션 추가열
            If 문서옵션 IsNot Nothing AndAlso 문서옵션.ContainsKey("대단원") AndAlso 문서옵션("대단원") Then
                고정헤더.Add("대단원") : 고정폭.Add(140) : 고정꺼내기키.Add("대단원")
            End If
            ' 기본열 (불변)
            고정헤더.AddRange({"관련영역1", "관련영역2", "관련영역3", "시수"})
            고정폭.AddRange({140, 140, 140, 48})
            고정꺼내기키.AddRange({"관련영역1", "관련영역2", "관련영역3", "시수"})
            ' Optional columns always come after 시수, in the order 성취기준, 학습활동, 쪽수, 비고. The 성취기준
            ' column reads the 핵심역량 field and 학습활동 reads 활동내용.
            If 문서옵션 IsNot Nothing AndAlso 문서옵션.ContainsKey("성취") AndAlso 문서옵션("성취") Then
                고정헤더.Add("성취기준") : 고정폭.Add(240) : 고정꺼내기키.Add("핵심역량")
            End If
            If 문서옵션 IsNot Nothing AndAlso 문서옵션.ContainsKey("학습활동") AndAlso 문서옵션("학습활동") Then
                고정헤더.Add("학습활동") : 고정폭.Add(220) : 고정꺼내기키.Add("활동내용")
            End If
            If 문서옵션 IsNot Nothing AndAlso 문서옵션.ContainsKey("쪽수") AndAlso 문서옵션("쪽수") Then
                고정헤더.Add("쪽수") : 고정폭.Add(60) : 고정꺼내기키.Add("쪽수")
            End If
            If 문서옵션 IsNot Nothing AndAlso 문서옵션.ContainsKey("비고") AndAlso 문서옵션("비고") Then
                고정헤더.Add("비고") : 고정폭.Add(140) : 고정꺼내기키.Add("비고")
            End If
            Dim 헤더 As String() = 고정헤더.ToArray()
            Dim 폭 As Integer() = 고정폭.ToArray()
            Dim 꺼내기키 As String() = 고정꺼내기키.ToArray()
            Dim sv As SheetView = 표만들기(헤더, 폭)
            Dim 순번 As Integer = 0
            For Each r As DataRow In dt.Rows
                ' 관련영역열 3개 모두 비면 그 줄 건너뜀
                Dim 있음 As Boolean = False
                ' A row counts when at least one of the three area columns holds non-blank text.
                ' Absent columns are treated as blank.
                For Each 영역 As String In {"관련영역1", "관련영역2", "관련영역3"}
                    If dt.Columns.Contains(영역) AndAlso r(영역) IsNot DBNull.Value AndAlso r(영역).ToString().Trim() <> "" Then 있음 = True : Exit For
                Next
                If Not 있음 Then Continue For
                순번 += 1
                sv.RowCount += 1 : Dim ri As Integer = sv.RowCount - 1
                For ci As Integer = 0 To 헤더.Length - 1
                    Dim v As String = ""
                    If ci = 0 Then
                        v = 순번.ToString()
                    ElseIf dt.Columns.Contains(꺼내기키(ci)) AndAlso r(꺼내기키(ci)) IsNot DBNull.Value Then
                        v = r(꺼내기키(ci)).ToString().Trim()
                    End If
                    sv.Cells(ri, ci).Value = v
                    ' Columns 60 wide or narrower are centred: 순, 학기, 날짜, 교과, 차시, 시수 and 쪽수. Wider
                    ' text columns keep the sheet's default alignment.
                    If 폭(ci) <= 60 Then
                        sv.Cells(ri, ci).HorizontalAlignment = CellHorizontalAlignment.Center
                    End If
                Next
            Next
            ' A sheet of one row or fewer is treated as having no data rows to print.
            If sv.RowCount <= 1 Then
                If owner IsNot Nothing AndAlso Not _조용히 Then Utils.EduMsg.Show(owner, "관련영역이 적힌 줄이 없습니다." & vbCrLf & "관련영역편집에서 영역을 넣어 주세요.", "출력")
                Return ""
            End If
            Dim 파일 As String = System.IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp", "출력_관련영역교육과정.html")
            Dim 중앙 As String = Modules.Output.SpreadHtmlBuilder.Build(sv, hak & "학년 관련영역 교육과정", AppSettings.gSchool & "   ·   " & AppSettings.gYear & "학년도   ·   " & If(학기 = "", "연간", 학기), 파일, "", "", False)
            ' Without an owner the HTML result is returned without opening a viewer; "" also means
            ' the build produced nothing.
            If 중앙 = "" OrElse owner Is Nothing Then Return 중앙
            Dim viewer As New OutputPreviewForm()
            viewer.Setup(hak & "학년 관련영역 교육과정", 중앙, "")
            한글워드붙이기(viewer, 중앙, $"{hak}학년 관련영역 교육과정", False)
            ' These fields tag the preview with document kind and grade; class 0 is used because
            ' the table covers the whole grade.
            viewer.DocKind = "kancurri" : viewer.DocGrade = hak : viewer.DocBan = 0
            viewer.Show(owner)
            Return 중앙
        Catch ex As Exception
            ' Any failure returns "" after telling the user why.
            If owner IsNot Nothing AndAlso Not _조용히 Then Utils.EduMsg.Show(owner, "관련영역 교육과정을 출력하지 못했습니다." & vbCrLf & ex.Message, "출력")
            Return ""
        End Try
    End Function
#End Region

#End Region

End Class
End Namespace
