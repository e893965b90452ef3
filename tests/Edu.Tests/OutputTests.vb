Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Text
Imports DevExpress.WindowsMailClient.Win
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Forms
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam
Imports DevExpress.WindowsMailClient.Win.Modules.Sijeong
Imports DevExpress.WindowsMailClient.Win.Services

''' <summary>
''' The output hub (HomeForm's 출력): each document code builds its preview from the data entered through the
''' program's own save functions, and the preview window's 한글로/워드로 exports write .hwpx/.docx packages that
''' hold that data. The licence check sits on the preview window's buttons (OutputPreviewForm.OnHwpOpen/OnDocx)
''' and stays there; these tests call the exports that lie behind it. Each test puts the local database back as it found it.
''' </summary>
Public Class OutputTests
    Implements IDisposable
    ''' <summary>
    ''' Grade and class every document here is built for; Seed saves its rows under the same pair,
    ''' so the hub finds them when it opens a code for 3-1.
    ''' </summary>
    Private Const 학년 As Integer = 3, 반 As Integer = 1
    ''' <summary>
    ''' GetTempFileName creates the empty file at once, so the constructor's File.Copy with
    ''' overwrite True can fill it with the database snapshot.
    ''' </summary>
    Private ReadOnly _본 As String = Path.GetTempFileName()

    Public Sub New()
        EduEnv.Init(학년, 반)
        ' The snapshot is taken after EduEnv.Init, so it holds the database exactly as the test
        ' finds it; every Save… a test makes goes into DbPath and is undone in Dispose.
        File.Copy(EasyEduDb.DbPath, _본, True)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The snapshot is copied back over the live file and then deleted. Because tests run one
        ' at a time, each test starts from the same data even though Seed and the other Save calls
        ' write real rows.
        File.Copy(_본, EasyEduDb.DbPath, True)
        File.Delete(_본)
    End Sub

    ' A calendar, a holiday, a school and a grade event, a basic and an annual timetable and the hour allocation.
    Private Shared Sub Seed()
        ' 시업식 is what the 학사일정 test looks for in every output. The semester rows give the
        ' documents a first and a second term.
        EasyEduDb.Save학사일정(학년, Table("항목명,날짜,요일,학기", {"시업식", "2027-03-02", "화", "1학기"}, {"여름방학식", "2027-07-16", "금", "1학기"},
                                        {"2학기시작일", "2027-08-17", "화", "2학기"}, {"종업식", "2028-01-06", "목", "2학기"}))
        EasyEduDb.Save공휴일(학년, Table("날짜,요일,휴일명", {"2027-05-05", "수", "어린이날"}))
        ' The school event 봄맞이운동회 applies to 전학년. The haksadoc and hakgyohangsa checks look for
        ' it, and it must be absent once the 학교행사전체 option is off.
        EasyEduDb.Save학교행사(Table("순번,날짜,요일,행사명,적용학년,시작시간,종료시간,적용과목", {"1", "2027-04-21", "수", "봄맞이운동회", "전학년", "1", "4", "창"}))
        ' Grade event 과학관현장학습: the hangsa documents must show it, and the hakgyohangsa preview
        ' must not.
        EasyEduDb.Save학년행사(학년, Table("순번,날짜,요일,행사명,시작시간,종료시간,적용과목", {"1", "2027-05-12", "수", "과학관현장학습", "1", "6", "창"}))
        Dim bt = Table("요일,교시,과목명")
        For Each d In {"월", "화", "수", "목", "금"}
            ' Every weekday gets the same five subjects, with period p taking the p-th one, so 과학
            ' sits in period 3 each day; that is the word the timetable documents are checked for.
            For p = 1 To 5 : bt.Rows.Add(d, p, {"국어", "수학", "과학", "사회", "체육"}(p - 1)) : Next
        Next
        EasyEduDb.Save기본시간표(학년, 반, "1학기", AppSettings.gYear, bt)
        ' One day of the annual timetable as a JSON array of ten quoted strings: the five short
        ' subject names followed by five empty periods.
        Dim day = "[" & String.Join(",", {"국", "수", "과", "사", "체", "", "", "", "", ""}.Select(Function(x) ChrW(34) & x & ChrW(34))) & "]"
        ' Written with single quotes for readability; Replace turns them into JSON double quotes
        ' and puts the day array in place of the D markers. The two weeks carry the notes 새학기적응주간
        ' and 2학기첫주, which the timetable and progress checks look for.
        Dim json = ("{'weeks':[{'week':1,'period':'3.2~3.5','days':4,'mon':D,'tue':D,'wed':D,'thu':D,'fri':D,'bigo':'새학기적응주간'}," &
                    "{'week':2,'period':'8.17~8.20','days':4,'mon':D,'tue':D,'wed':D,'thu':D,'fri':D,'bigo':'2학기첫주'}],'totalDays':8}").Replace("'", ChrW(34)).Replace("D", day)
        EasyEduDb.Save연간시간표2(학년, 반, "연간", AppSettings.gYear, "", json)
        ' 국어 gets 편성시수 210 (기준 204 plus 증감 6), the number every hour-allocation document is
        ' checked for.
        EasyEduDb.Save시수조정(학년, AppSettings.gYear, Table("학기구분,교과명,기준시수,증감시수,편성시수,일학기시수,이학기시수,비례모드",
            {"홀수학년", "국어", "204", "6", "210", "105", "105", "52:48"}, {"홀수학년", "창의적체험활동", "102", "0", "102", "51", "51", "52:48"}))
    End Sub

    ' One document as the hub opens it: the preview text (the code with no owner), then the preview window built in a
    ' panel as the hub does, whose 한글/워드 exports are run; gives { preview, .hwpx XML, .docx XML }.
    Private Shared Function 뽑기(code As String, 양식 As String, Optional 옵션 As Dictionary(Of String, Boolean) = Nothing) As String()
        ' The first call has no owner window, so it only produces the preview. It returns either
        ' the text or the path of an HTML file; a path is read in, so all three results can be
        ' compared as text.
        Dim html = OutputHubForm.열기(code, 학년, 반, "1학기", "국", 양식, Nothing, Nothing, 옵션)
        If html <> "" AndAlso File.Exists(html) Then html = File.ReadAllText(html)
        Using owner As New Form, holder As New Panel
            ' _조용히 and 담을자리 are shared static fields. They are set before the second call so the
            ' preview window is built into holder, and reset in Finally so a failed assert does
            ' not leave later tests pointing at a disposed panel.
            OutputHubForm._조용히 = True
            OutputPreviewForm.담을자리 = holder
            Try
                ' The second call passes an owner; this is the call that adds an OutputPreviewForm
                ' to holder.
                OutputHubForm.열기(code, 학년, 반, "1학기", "국", 양식, owner, Nothing, 옵션)
                Dim 창 = holder.Controls.OfType(Of OutputPreviewForm)().FirstOrDefault()
                Assert.True(창 IsNot Nothing, code & ": no preview")
                Using pv = 창
                    ' The order preview, hwpx, docx is the order 담겼다 relies on when it names which
                    ' output lacked a word. HtmlDecode lets entities in the HTML match the plain
                    ' text the packages carry.
                    Return {WebUtility.HtmlDecode(html), 꾸러미(pv.MakeHwp, "hwpx"), 꾸러미(pv.MakeDocx, "docx")}
                End Using
            Finally
                OutputHubForm._조용히 = False
                OutputPreviewForm.담을자리 = Nothing
            End Try
        End Using
    End Function

    ' Runs one export and reads the package it wrote (the path it gives, or the newest file it left in 한글출력자료 when it
    ' answers "열었습니다" or falls back to HWP); every part must read back as a valid zip entry.
    Private Shared Function 꾸러미(make As Func(Of String, String), ext As String) As String
        ' The mark is set one second back so that a package written as the call begins still
        ' passes the >= filter below.
        Dim t0 = Date.Now.AddSeconds(-1)
        Dim p = make.Invoke("")
        ' An answer that does not end in the extension is treated as a message. The newest
        ' matching file written in 한글출력자료 since t0 is used instead; if there is none, p is Nothing
        ' and the File.Exists assert fails.
        If Not p.EndsWith("." & ext) Then
            p = New DirectoryInfo(Path.Combine(AppSettings.GetBasePath(), "한글출력자료")).GetFiles("*." & ext).
                Where(Function(f) f.LastWriteTime >= t0).OrderBy(Function(f) f.LastWriteTime).LastOrDefault()?.FullName
        End If
        Assert.True(File.Exists(p), "no ." & ext & " written")
        Dim sb As New StringBuilder
        Using z = ZipFile.OpenRead(p)
            ' Each package must hold its main body part: Contents/section0.xml for hwpx,
            ' word/document.xml for docx.
            Assert.Contains(z.Entries, Function(e) e.FullName = If(ext = "hwpx", "Contents/section0.xml", "word/document.xml"))
            ' All non-empty entries are joined into one string, so a word counts as present when
            ' it appears in any part of the package.
            For Each e In z.Entries.Where(Function(x) x.Length > 0)
                Using r As New StreamReader(e.Open()) : sb.Append(r.ReadToEnd()) : End Using
            Next
        End Using
        Return sb.ToString()
    End Function

    Private Shared Sub 담겼다(글 As String, code As String, 문서 As String())
        ' For example, a missing word in the docx fails with "hangsa: docx lacks 과학관현장학습".
        For i = 0 To 2
            Assert.True(문서(i).Contains(글), code & ": " & {"preview", "hwpx", "docx"}(i) & " lacks " & 글)
        Next
    End Sub

    <Fact>
    Public Sub 학사일정_표준_일람_달력_가정통신문에_일정과_학교행사가_실린다()
        Seed()
        ' Each entry is code/template split at "/"; "haksa/" gives the code haksa with an empty
        ' template.
        For Each c In {"haksadoc/std", "haksadoc/ilram", "haksadoc/cal", "haksa/"}
            Dim d = 뽑기(c.Split("/"c)(0), c.Split("/"c)(1))
            담겼다("시업식", c, d)
            담겼다("봄맞이운동회", c, d)
        Next
    End Sub

    <Fact>
    Public Sub 학사일정_학교행사전체를_끄면_학년행사로_만든다()
        Seed()
        ' With 학교행사전체 off, the std document is made from grade events. So 과학관현장학습 must appear in
        ' all three outputs, and 봄맞이운동회 must be absent from the hwpx (d(1)).
        Dim d = 뽑기("haksadoc", "std", New Dictionary(Of String, Boolean) From {{"학교행사전체", False}})
        담겼다("과학관현장학습", "haksadoc/std 학년", d)
        Assert.DoesNotContain("봄맞이운동회", d(1))
    End Sub

    <Fact>
    Public Sub 행사안내와_행사양식에_입력한_행사가_실린다()
        Seed()
        Dim 학교 = 뽑기("hakgyohangsa", "")
        담겼다("봄맞이운동회", "hakgyohangsa", 학교)
        ' Only the preview (index 0) is checked for leaving out the grade event.
        Assert.DoesNotContain("과학관현장학습", 학교(0))
        담겼다("과학관현장학습", "hangsa", 뽑기("hangsa", ""))
        For Each c In {"hangsagrade1", "hangsagrade2", "hangsagrade3"}
            담겼다("과학관현장학습", c, 뽑기(c, ""))
        Next
        담겼다("봄맞이운동회", "hangsaschool2", 뽑기("hangsaschool2", ""))
    End Sub

    <Fact>
    Public Sub 학교공식_묶어뽑기에_학교행사와_학년행사가_함께_실린다()
        Seed()
        ' The fixed file the bundle writes; it is read after the hub has closed.
        Dim 묶음 = Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp", "출력_묶음.html")
        Using hub As New OutputHubForm, t As New Timer With {.Interval = 150}
            ' The bundle dialog is modal: tick the two event documents and press 묶어 뽑기 (after the tick, so the
            ' timer goes on closing any other box).
            AddHandler t.Tick, Sub()
                                   ' The timer fires on the UI thread while the modal dialog runs
                                   ' its own loop. Each open modal form is checked: one with no
                                   ' CheckedListBox is closed, and the bundle dialog gets both
                                   ' items ticked and the first button of its first panel clicked.
                                   For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToList()
                                       Dim l = f.Controls.OfType(Of CheckedListBox)().FirstOrDefault()
                                       If l Is Nothing Then f.Close() : Continue For
                                       For Each n In {"학교행사", "학년행사"} : l.SetItemChecked(l.Items.IndexOf(n), True) : Next
                                       f.BeginInvoke(New MethodInvoker(AddressOf f.Controls.OfType(Of Panel)().First().Controls.OfType(Of Button)().First().PerformClick))
                                   Next
                               End Sub
            t.Start()
            hub.Show()
            ' The hub is switched to its 공식 page before the bundle button is pressed.
            hub.btnPage공식.PerformClick()
            hub.btnBundle.PerformClick()
        End Using
        Dim 글 = File.ReadAllText(묶음)
        Assert.Contains("봄맞이운동회", 글)
        Assert.Contains("과학관현장학습", 글)
    End Sub

    <Fact>
    Public Sub 시간표_문서에_기본시간표와_연간시간표가_실린다()
        Seed()
        담겼다("과학", "basic", 뽑기("basic", ""))            ' 아이용 시간표
        담겼다("과학", "timebasic", 뽑기("timebasic", "basicdoc"))
        담겼다("새학기적응주간", "timeyear", 뽑기("timeyear", "yeardoc"))
        담겼다("새학기적응주간", "yeargrid", 뽑기("yeargrid", ""))
        ' The weeklyplan document is built with template "1".
        Dim 주간 = 뽑기("weeklyplan", "1")
        담겼다("과학", "weeklyplan", 주간)
        ' Each of the three outputs must name one of Seed's two week notes.
        Assert.True(주간.All(Function(x) x.Contains("새학기적응주간") OrElse x.Contains("2학기첫주")))
    End Sub

    <Fact>
    Public Sub 진도표_문서에_연간시간표의_주가_실린다()
        Seed()
        ' Both progress documents must carry the first week's period string from Seed.
        For Each c In {"jd_all", "jindoweek"}
            담겼다("3.2~3.5", c, 뽑기(c, ""))
        Next
        담겼다("2027년 3월", "jindomonth", 뽑기("jindomonth", ""))
    End Sub

    <Fact>
    Public Sub 진도표_창에_고른_과목의_연간시간표_시간이_양식대로_실린다()
        ' A single week: Monday holds 국 and 자, Tuesday holds 국 and 수. For 국 the sheet shows one
        ' line for 월 and one for 화, so the sum row (row 6) holds 2.
        EasyEduDb.Save연간시간표2(학년, 반, "연간", AppSettings.gYear, "",
            "{""weeks"":[{""week"":1,""period"":""3. 3- 3. 7"",""days"":5,""mon"":[""국"",""자""],""tue"":[""국"",""수""],""bigo"":""""}],""totalDays"":5}")
        ' The form is placed far off screen, so it can be shown and filled without appearing.
        Using f As New TallallForm With {.StartPosition = FormStartPosition.Manual, .Location = New Drawing.Point(-6000, -6000)}
            f.Show()
            f.과목로드ForExport("국", "국어")
            Dim s = f.FpResultForExport.ActiveSheet
            Assert.Equal({"월", "화", "합시수"}, {s.Cells(4, 6).Text, s.Cells(5, 6).Text, s.Cells(6, 2).Text})   ' 요일, 요일, 합계줄
            Assert.Equal(2, CInt(s.Cells(6, 6).Value))
            ' Reloading for 창 turns Monday's 자 into the area 자율자치활동. With one data line, the sum
            ' row moves up to row 5.
            f.과목로드ForExport("창", "창체(종합)")
            s = f.FpResultForExport.ActiveSheet
            Assert.Equal({"자율자치활동", "합시수"}, {s.Cells(4, 14).Text, s.Cells(5, 2).Text})                 ' 영역, 합계줄
        End Using
    End Sub

    <Fact>
    Public Sub 진도표_창에서_학년을_바꾸면_그_학년의_전담_시간이_표시된다()
        ' A one-week timetable with 자 on Monday, saved for grades 3 and 4.
        Dim 주 = "{""weeks"":[{""week"":1,""period"":""3. 1- 3. 5"",""days"":5,""mon"":[""자""]}],""totalDays"":5}"
        For h = 3 To 4 : EasyEduDb.Save연간시간표2(h, 반, "연간", AppSettings.gYear, "", 주) : Next
        ' The specialist's copy swaps 자 for 음4-1, so only grade 4 has specialist time to show.
        EasyEduDb.SaveJeondamTeacher("학년바꿈전담", "연간", AppSettings.gYear, 주.Replace("""자""", """음4-1"""))
        Using f As New TallallForm With {.StartPosition = FormStartPosition.Manual, .Location = New Drawing.Point(-6000, -6000)}
            f.Show()
            ' Opened for grade 3, the cell stays empty.
            Assert.Equal("", f.FpResultForExport.ActiveSheet.Cells(4, 11).Text)
            ' The first combo in checkPanel other than cboSemester is switched to index 3, which
            ' the next check reads as grade 4.
            f.checkPanel.Controls.OfType(Of DevExpress.XtraEditors.ComboBoxEdit)().First(Function(c) c IsNot f.cboSemester).SelectedIndex = 3
            Assert.StartsWith("전담 수업", f.FpResultForExport.ActiveSheet.Cells(4, 11).Text)     ' 4학년의 전담 시간
        End Using
    End Sub

    <Fact>
    Public Sub 월별_학습안내문에서_행사표시를_끄면_휴일_이름이_빠진다()
        ' Monday's entry 개교기념일 carries the tag holiday.
        EasyEduDb.Save연간시간표2(학년, 반, "연간", AppSettings.gYear, "",
            "{""weeks"":[{""week"":1,""period"":""3. 2- 3. 5"",""days"":4,""mon"":[""개교기념일""],""tue"":[""국""],""tags"":{""mon"":[""holiday""]},""bigo"":""""}],""totalDays"":4}")
        Assert.Contains("개교기념일", 뽑기("jindomonth", "")(0))
        ' With 행사표시 off, the holiday name must drop out of the preview.
        Assert.DoesNotContain("개교기념일", 뽑기("jindomonth", "", New Dictionary(Of String, Boolean) From {{"행사표시", False}})(0))
    End Sub

    <Fact>
    Public Sub 시간배당_문서에_편성시수가_실린다()
        Seed()
        For Each c In {"sisudoc/sisualloc", "sisudoc/allgradetime", "sisudoc/timeplan"}
            담겼다("210", c, 뽑기(c.Split("/"c)(0), c.Split("/"c)(1)))
        Next
    End Sub

    <Fact>
    Public Sub 시정표와_특별실배정표에_저장한_시각과_배정이_실린다()
        Seed()
        ' Every grade-3 class in SijeongStore gets its first period at "0840", which the document
        ' shows as 08:40.
        For Each x In SijeongStore.학급목록().Where(Function(t) t.Item1 = 학년)
            Dim v = SijeongStore.읽기(x.Item1, x.Item2)
            v.첫교시 = "0840"
            SijeongStore.저장(v)
        Next
        담겼다("08:40", "sijeong", 뽑기("sijeong", "grade"))
        Try
            ' The room and its assignment are saved on the server. Finally clears the assignments
            ' and saves an empty room list, so later tests meet no leftover rooms.
            EduApiClient.TukClassSave(AppSettings.gCity, AppSettings.gSchool, New List(Of Dictionary(Of String, String)) From {
                New Dictionary(Of String, String) From {{"name", "과학실"}, {"count", "1"}}})
            EduApiClient.TukTotalSave(AppSettings.gCity, AppSettings.gSchool, "1학기", New List(Of Dictionary(Of String, String)) From {
                New Dictionary(Of String, String) From {{"day", "1"}, {"time", "2"}, {"subject", "3-1 과학실험"}, {"room", "과학실"}}})
            담겼다("3-1 과학실험", "specialroom", 뽑기("specialroom", "detail"))
        Finally
            EduApiClient.TukTotalClear(AppSettings.gCity, AppSettings.gSchool, "1학기")
            EduApiClient.TukClassSave(AppSettings.gCity, AppSettings.gSchool, New List(Of Dictionary(Of String, String)))
        End Try
    End Sub

    <Fact>
    Public Sub 자료가_없으면_미리보기도_파일도_만들지_않는다()
        Seed()
        ' A table with columns and no rows empties the grade's events.
        EasyEduDb.Save학년행사(학년, Table("순번,날짜,요일,행사명"))
        ' The school-wide hour allocation reads every grade's 시수조정 for this year.
        For h = 1 To 6 : EasyEduDb.Save시수조정(h, AppSettings.gYear, Table("학기구분,교과명,기준시수,증감시수,편성시수,비례모드")) : Next
        Using owner As New Form, holder As New Panel
            OutputHubForm._조용히 = True
            OutputPreviewForm.담을자리 = holder
            Try
                ' With no data, both codes must return "" and add no preview window.
                For Each c In {"hangsagrade1/", "sisudoc/sisualloc"}
                    Assert.Equal("", OutputHubForm.열기(c.Split("/"c)(0), 학년, 반, "1학기", "국", c.Split("/"c)(1), owner))
                Next
                Assert.Empty(holder.Controls.OfType(Of OutputPreviewForm)())
            Finally
                OutputHubForm._조용히 = False
                OutputPreviewForm.담을자리 = Nothing
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub 전담시수표에_담당_학반의_주별_시수가_실린다()
        Dim 학교 = AppSettings.gSchool, 교사 = "시수표시험", 해 = AppSettings.gYear
        ' A fresh school name, so the server holds only this test's specialist records; the old
        ' name is restored in Finally.
        AppSettings.gSchool = "시수표" & Guid.NewGuid().ToString("N").Substring(0, 8) & "초등학교"
        Try
            ' A teacher record and a plan that place the teacher in 3-1 for music.
            EduApiClient.TukTeacherSave(AppSettings.gCity, AppSettings.gSchool, 해, "t", New List(Of Dictionary(Of String, String)) From {New Dictionary(Of String, String) From {
                {"id", "A-교사"}, {"jname", 교사}, {"sCount", "1과목"}, {"subject", "음악"}, {"gCount", "3학년"}, {"grade", "3학년"}, {"timeNum", "2"}, {"desc", ""}}})
            EduApiClient.TukPlanSave(AppSettings.gCity, AppSettings.gSchool, 해, "1학기", "A-교사", 교사, "t", "", New List(Of Dictionary(Of String, String)) From {
                New Dictionary(Of String, String) From {{"day", "0"}, {"time", "0"}, {"subject", "음악"}, {"grade", "3"}, {"cls", "1"}, {"room", ""}}})
            ' no grade events that week (the 학년행사 screens' 학사일정 sync puts 시업식 on 3/2, period 1)
            EasyEduDb.Save학년행사(학년, Table("순번,날짜,요일,행사명,시작시간,종료시간,적용과목"))
            ' the specialist's annual timetable: 3-1 music twice in the first week
            EasyEduDb.SaveJeondamTeacher(교사, "연간", 해, "{""weeks"":[{""week"":1,""period"":""3. 2- 3. 6"",""days"":5,""mon"":[""음3-1""],""wed"":["""",""음3-1""]}],""totalDays"":5}")
            ' The exporter's .hwp output is read as text and searched for its field markup.
            Dim 파일 = New JeondamSisupyoHwpExporter(AppSettings.GetBasePath(), 교사, 해).Export()
            Assert.EndsWith(".hwp", 파일)
            Dim 글 = File.ReadAllText(파일)
            ' Week 1 has two 음3-1 entries (Monday period 1, Wednesday period 2), so the field
            ' shows 2.
            Assert.Contains("data-field=""0107"">2<", 글)          ' week 1, the 3-1 music column
            Assert.Contains(해 & "학년도 2학기", 글)
        Finally
            AppSettings.gSchool = 학교
        End Try
    End Sub

    <Fact>
    Public Sub 행사안내에_학부모가_오는_행사가_넷이어도_모두_실린다()
        ' Four school events, with 봄맞이운동회 last; the check requires the fourth one to show as well.
        EasyEduDb.Save학교행사(Table("순번,날짜,요일,행사명,적용학년", {"1", "2027-03-02", "화", "입학식", "1학년"}, {"2", "2027-03-17", "수", "학부모총회", "전학년"},
                                    {"3", "2027-04-07", "수", "공개수업", "전학년"}, {"4", "2027-04-21", "수", "봄맞이운동회", "전학년"}))
        담겼다("봄맞이운동회", "hakgyohangsa", 뽑기("hakgyohangsa", ""))
    End Sub

    <Fact>
    Public Sub 지면에서_여백좁게를_켜면_문서_여백이_좁아진다()
        Seed()
        ' Runs the timebasic export with 여백좁게 set to 켬 in the registry for the duration, then
        ' reads the left value of the first hp:margin tag in the hwpx text.
        Dim 왼 = Function(켬 As String)
                    Dim x = 0
                    레지스트리잠시("Software\EasyEdu2026\출력옵션\지면", "여백좁게", 켬,
                        Sub() x = CInt(RegularExpressions.Regex.Match(뽑기("timebasic", "basicdoc")(1), "<hp:margin[^/]*?left=""(\d+)""").Groups(1).Value))
                    Return x
                End Function
        Assert.True(왼("1") < 왼("0"))
    End Sub

    <Fact>
    Public Sub 한글_워드_문서의_표에도_HTML과_같은_칸_이름이_실린다()
        ' Each document's table headings must appear in the hwpx and the docx too, not only in the
        ' HTML.
        Seed()
        담겼다("날짜 · 기간", "haksadoc/sum", 뽑기("haksadoc", "sum"))
        담겼다("하  교", "sijeong", 뽑기("sijeong", "grade"))
        담겼다("증감비율", "sisudoc/sisualloc", 뽑기("sisudoc", "sisualloc"))
        담겼다("증감비율", "sisudoc/sisuallocgun", 뽑기("sisudoc", "sisuallocgun"))
        담겼다(">교시<", "timebasic", 뽑기("timebasic", "basicdoc"))
    End Sub

    <Fact>
    Public Sub 기본시간표에_빈_칸이_있어도_문서에_시간표가_실린다()
        Seed()
        ' Friday period 1 is changed directly in SQL, not through the save functions; 과학 in period
        ' 3 must still come out.
        Using cn = EasyEduDb.GetConnection(), cmd = cn.CreateCommand()
            cmd.CommandText = "UPDATE 기본시간표 SET 과목명=NULL WHERE 요일='금' AND 교시=1"      ' an empty cell stored as NULL
            cmd.ExecuteNonQuery()
        End Using
        담겼다("과학", "timebasic", 뽑기("timebasic", "basicdoc"))
    End Sub
End Class
