Imports DevExpress.WindowsMailClient.Win.Forms.Dialogs
Imports DevExpress.WindowsMailClient.Win.Modules.Output
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class OutputHubForm
    Inherits EduXtraForm

    ''' <summary>출력 문서 열기(허브·실무출력 공용 단일 진입점).</summary>
    ''' <param name="문서코드">문서 코드(jindo·curri·hangsa·jeondamyear·sisupyo·haksaform 등)</param>
    Friend Shared Function 열기(문서코드 As String, hak As Integer, ban As Integer, hakki As String,
                                과목코드 As String, 양식 As String, owner As Form,
                                Optional 옵션 As 출력옵션 = Nothing, Optional 문서옵션 As Dictionary(Of String, Boolean) = Nothing, Optional 디자인 As String = "") As String
        ' Each branch hands off to one opener and returns what that opener gives back. With no
        ' owner this is usually the HTML text or a written file path. With a preview shown it is
        ' usually a code string or the file path. It is "" when there is no data or the build
        ' fails.
        Select Case 문서코드
            Case "jindo", "jindoall", "jindohak"
                ' "jindohak" swaps the subject code for "학", the same value the jd_hak and
                ' jindodoc "hak" branches pass for the grade-level table. "jindo" and "jindoall"
                ' keep 과목코드.
                Dim 과목조건 = If(문서코드 = "jindohak", "학", 과목코드)
                If 칸넣나끔기본(문서옵션, "학부모용") Then
                    ' For "jindoall" the subject condition sent to the parent version is "*". The
                    ' other two codes send the same condition the teacher table would use.
                    Return 학부모진도열기(hak, ban, hakki, If(문서코드 = "jindoall", "*", 과목조건), owner, 디자인, 문서옵션, 옵션)
                Else
                    ' The first argument is True only for "jindoall", which picks the all-subject
                    ' table. 양식 passes through unchanged, so a value of "f2" opens the preview
                    ' without export handlers. The last two arguments leave official-form mode off
                    ' and give no teacher name.
                    Return 진도표열기(문서코드 = "jindoall", hak, ban, hakki, 과목조건, 양식, owner, 옵션, False, "")
                End If
            Case "curri"
                ' "curri" forces form "f2", so 진도표열기 shows the preview with no Hangul or Word
                ' export attached. The 성취 and 평가 flags in 옵션 still apply.
                Return 진도표열기(False, hak, ban, hakki, 과목코드, "f2", owner, 옵션, False, "")
            Case "kansisu"
                Return 관련영역시수열기(hak, owner)
            Case "yeargrid"
                Return 연간시간표열기(hak, ban, hakki, owner, 문서옵션)
            Case "hangsa"
                Return 행사안내열기(hak, True, owner, 디자인, 문서옵션)
            Case "jeondamyear"
                Return 전담연간열기(과목코드, hakki, owner)
            Case "sisupyo"
                Return 시수표열기(hak, ban, 양식, owner)
            Case "haksa"
                Return 학사일정안내열기(hak, owner, 디자인, 문서옵션)
            Case "haksaform"
                ' The form is shown modelessly, and only when there is an owner to attach it to.
                If owner IsNot Nothing Then
                    Dim frm As New HaksaOutputForm() : frm.Show(owner)
                End If
                ' "haksa" comes back with or without an owner, so a caller with no window gets a
                ' non-empty result even though no form was opened.
                Return "haksa"
            Case "hakgyohangsa"
                ' "hakgyohangsa" uses the same opener as "hangsa", but with grade 0 and False in
                ' place of hak and True.
                Return 행사안내열기(0, False, owner, 디자인, 문서옵션)
            Case "timebasic", "timeyear", "timedoc", "timedocy"
                ' When 양식 is blank, "timeyear" starts on "yeardoc" and the other three codes start
                ' on "basicdoc". A non-blank 양식 wins after Trim. For example, "timedoc" with 양식 "
                ' sisu " takes the sisu branch.
                Dim 화면디폴트 = If(문서코드 = "timeyear", "yeardoc", "basicdoc")
                Dim 실제양식 = If(String.IsNullOrWhiteSpace(양식),
                                  화면디폴트, 양식.Trim())

                Select Case 실제양식
                    Case "basicdoc"
                        ' Both builders capture the same ban and hakki. The first makes the
                        ' preview HTML. The second builds the export document again at every
                        ' export, using the page settings current at that moment. The code
                        ' "basicdoc" also names the temp file easyedu_basicdoc_{hak}.html.
                        Return 학사방법B열기(hak, owner, "기본시간표", "basicdoc",
                            Function(h) BasicTimeDoc.Build(h, ban, hakki),
                            Function(h, 사양) BasicTimeDoc.BuildDoc(h, ban, hakki, 사양))
                    Case "yeardoc"
                        Return 학사방법B열기(hak, owner, "연간시간표", "yeardoc",
                            Function(h) YearTimeDoc.Build(h, ban, hakki),
                            Function(h, 사양) YearTimeDoc.BuildDoc(h, ban, hakki, 사양))
                    Case "yearweek"
                        ' "yearweek" is the same YearTimeDoc pair as "yeardoc" with 주별:=True set
                        ' on both builders, so the preview and the exports agree.
                        Return 학사방법B열기(hak, owner, "교육과정 연간시간운영계획 (시간표)", "yearweek",
                            Function(h) YearTimeDoc.Build(h, ban, hakki, 주별:=True),
                            Function(h, 사양) YearTimeDoc.BuildDoc(h, ban, hakki, 사양, 주별:=True))
                    Case "yearsisu"
                        Return 학사방법B열기(hak, owner, "종합시수표", "yearsisu",
                            Function(h) YearTimeDoc.Build종합(h, ban, hakki),
                            Function(h, 사양) YearTimeDoc.BuildDoc종합(h, ban, hakki, 사양))
                    Case "year"
                        ' The same "year" layout opens the teacher's subject-wide yearly view for
                        ' a 전담 teacher and the class yearly grid for everyone else.
                        If 전담신분인가() Then
                            Return 전담연간열기(과목코드, hakki, owner)   ' 전담 교사
                        Else
                            Return 연간시간표열기(hak, ban, hakki, owner, 문서옵션)
                        End If
                    Case "sisu"
                        ' The sisu layout always asks 시수표열기 for form "1", whatever the outer code
                        ' was.
                        Return 시수표열기(hak, ban, "1", owner)
                    Case Else  ' basic 및 기타
                        ' The blank and "basic" layouts for a 전담 teacher open the subject
                        ' timetable keyed by 과목코드 instead of hak and ban.
                        If 전담신분인가() Then
                            Return 전담기본시간표열기(과목코드, hakki, owner, 디자인, 문서옵션)
                        Else
                            Return 기본시간표열기(hak, ban, hakki, owner, 디자인, 문서옵션)
                        End If
                End Select
            Case "jd_jeondam"
                ' Every jd_ code passes form "f1" and official-form True, so 진도표열기 also attaches
                ' the gallery and document builder. Only jd_jeondam passes the teacher name, and a
                ' Nothing gTeacher becomes "" before Trim.
                Return 진도표열기(False, hak, ban, hakki, 과목코드, "f1", owner, 옵션, True, If(AppSettings.gTeacher, "").Trim()) ' 전담 진도표
            Case "jd_gwamok"
                Return 진도표열기(False, hak, ban, hakki, 과목코드, "f1", owner, 옵션, True, "")
            Case "jd_all"
                Return 진도표열기(True, hak, ban, hakki, 과목코드, "f1", owner, 옵션, True, "") ' 전체 진도표
            Case "jd_hak"
                Return 진도표열기(False, hak, ban, hakki, "학", "f1", owner, 옵션, True, "") ' 학년 진도표
            Case "jd_month"
                Return 월별열기(hak, ban, hakki, owner, 문서옵션) ' 월별 학습안내문
            Case "jd_week"
                Return 주별열기(hak, ban, hakki, owner) ' 주별 학습안내문
            Case "jindodoc"
                ' "jindodoc" repeats the jd_ routes but picks one by 양식. A blank or unrecognised
                ' 양식 gives the single-subject table.
                Dim 세부양식 As String = If(String.IsNullOrWhiteSpace(양식), "gwamok", 양식.Trim())
                Select Case 세부양식
                    Case "all"
                        Return 진도표열기(True, hak, ban, hakki, 과목코드, "f1", owner, 옵션, True, "") ' 전체 진도표
                    Case "hak"
                        Return 진도표열기(False, hak, ban, hakki, "학", "f1", owner, 옵션, True, "") ' 학년 진도표
                    Case "month"
                        Return 월별열기(hak, ban, hakki, owner, 문서옵션) ' 월별 학습안내문
                    Case "week"
                        Return 주별열기(hak, ban, hakki, owner) ' 주별 학습안내문
                    Case Else
                        Return 진도표열기(False, hak, ban, hakki, 과목코드, "f1", owner, 옵션, True, "") ' 개별 교과 진도표
                End Select
            Case "kandoc"
                ' A blank 양식 falls to the 관련영역시수열기 table. "pyunsung" uses the same "f2" call as
                ' "curri", so it also has no export handlers.
                Dim 세부양식 As String = If(String.IsNullOrWhiteSpace(양식), "sisu", 양식.Trim())
                Select Case 세부양식
                    Case "yeongan"
                        Return 관련영역연간열기(hak, ban, hakki, owner, False) ' 영역별 연간시간배당
                    Case "byarea"
                        Return 관련영역연간열기(hak, ban, hakki, owner, True) ' 영역별 연간학습안내(교과별)
                    Case "curri"
                        Return 관련영역교육과정열기(hak, hakki, owner, 문서옵션) ' 교육과정 성취기준 분석표
                    Case "pyunsung"
                        Return 진도표열기(False, hak, ban, hakki, 과목코드, "f2", owner, 옵션, False, "")
                    Case Else 'sisu
                        Return 관련영역시수열기(hak, owner) ' 시수표
                End Select
            Case "basic"
                Return 기본시간표열기(hak, ban, hakki, owner, 디자인, 문서옵션)
            Case "kancurri"
                Return 관련영역교육과정열기(hak, hakki, owner, 문서옵션) ' 교육과정 성취기준 분석표
            Case "jindomonth"
                Return 월별열기(hak, ban, hakki, owner, 문서옵션) ' 월별 학습안내문
            Case "jindoweek"
                Return 주별열기(hak, ban, hakki, owner) ' 주별
            Case "jeondambasic"
                Return 전담기본시간표열기(과목코드, hakki, owner, 디자인, 문서옵션) ' 교과전담 기본시간표
            Case "sisudoc"
                ' A blank 양식 becomes "timeplan", which has no case of its own here and reaches
                ' Case Else. That gives the same result as the top-level "timeplan" code.
                Dim 세부양식 As String = If(String.IsNullOrWhiteSpace(양식), "timeplan", 양식.Trim())
                Select Case 세부양식
                    Case "allgradetime" : Return 표준HTML열기(EduExtraPlanBuilders.BuildAllGradeTime(), "전 학년 시간배당 총괄표", "allgrade", owner, "시간배당 자료가 아직 없습니다.")
                    Case "jeungbae" : Return 증배감축열기(hak, ban, hakki, 과목코드, owner, Nothing)
                    Case "changcheplan" : Return 표준HTML열기(EduExtraPlanBuilders.BuildChangche(hak, ban), $"{hak}학년 창의적 체험활동 운영 계획", $"changche_{hak}", owner, "창체 자료(시간배당·연간시간표)가 아직 없습니다.")
                    Case "hakjaplan" : Return 표준HTML열기(EduExtraPlanBuilders.BuildHakja(hak, ban), $"{hak}학년 학교자율시간 운영 계획", $"hakja_{hak}", owner, "학교자율시간 자료(약속·시간표·주제)가 아직 없습니다.")
                    Case "jinroplan" : Return 표준HTML열기(EduExtraPlanBuilders.BuildJinro(hak, ban), $"{hak}학년 진로연계교육 편성표", $"jinro_{hak}", owner, "진로 자료(진로활동·행사)가 아직 없습니다.")
                    ' The SisuAllocDoc builders ignore the grade they are given, and only the mode
                    ' string changes. The preview title and the temp file name still carry hak,
                    ' because none of these codes ends in "all".
                    Case "sisualloc" : Return 학사방법B열기(hak, owner, "연간 교육과정 시간 배당", "sisualloc", Function(h) SisuAllocDoc.Build("year"), Function(h, 사양) SisuAllocDoc.BuildDoc(사양, "year"))
                    Case "sisuallocgun" : Return 학사방법B열기(hak, owner, "연간 교육과정 시간 배당(학년군)", "sisuallocgun", Function(h) SisuAllocDoc.Build("gun"), Function(h, 사양) SisuAllocDoc.BuildDoc(사양, "gun"))
                    Case "sisuallochakki" : Return 학사방법B열기(hak, owner, "연간 교육과정 시간 배당(학기)", "sisuallochakki", Function(h) SisuAllocDoc.Build("hakki"), Function(h, 사양) SisuAllocDoc.BuildDoc(사양, "hakki"))
                    Case Else : Return 시간운영계획열기(hak, ban, owner)
                End Select
            Case "timeplan"
                Return 시간운영계획열기(hak, ban, owner)
            Case "haksadoc"
                Dim 세부양식 As String = If(String.IsNullOrWhiteSpace(양식), "std", 양식.Trim())
                ' 학교행사전체 picks the school-wide builders and a code ending in "all". 학사방법B열기 reads
                ' that ending to leave the grade out of the title and the export file name. For
                ' example, ilram becomes "haksailramall", titled without "N학년".
                Dim IsSchool As Boolean = 칸넣나(문서옵션, "학교행사전체")
                Select Case 세부양식
                    Case "ilram"
                        Return 학사방법B열기(hak, owner, "연간 학사일정 및 학교 행사 일람표", If(IsSchool, "haksailramall", "haksailram"),
                            Function(h) If(IsSchool, HaksaIlramDoc.BuildSchool(h), HaksaIlramDoc.Build(h)), Function(h, 사양) If(IsSchool, HaksaIlramDoc.BuildDocSchool(h, 사양), HaksaIlramDoc.BuildDoc(h, 사양)))
                    Case "sum"
                        Return 학사방법B열기(hak, owner, "주요 학사일정 요약", If(IsSchool, "haksasumall", "haksasum"),
                            Function(h) If(IsSchool, HaksaSummaryDoc.BuildSchool(h), HaksaSummaryDoc.Build(h)), Function(h, 사양) If(IsSchool, HaksaSummaryDoc.BuildDocSchool(h, 사양), HaksaSummaryDoc.BuildDoc(h, 사양)))
                    Case "stat"
                        Return 학사방법B열기(hak, owner, "주요 학사일정(수업일수 통계)", If(IsSchool, "haksastatall", "haksastat"),
                            Function(h) If(IsSchool, HaksaStatDoc.BuildSchool(h), HaksaStatDoc.Build(h)), Function(h, 사양) If(IsSchool, HaksaStatDoc.BuildDocSchool(h, 사양), HaksaStatDoc.BuildDoc(h, 사양)))
                    Case "cal"
                        Return 학사방법B열기(hak, owner, If(IsSchool, "달력형 학사일정(학교행사 전체학년)", "달력형 학사일정(학년행사)"), If(IsSchool, "haksacalall", "haksacal"),
                            Function(h) If(IsSchool, HaksaCalendarDoc.BuildSchool(h), HaksaCalendarDoc.Build(h)),
                            Function(h, 사양) If(IsSchool, HaksaCalendarDoc.BuildDocSchool(h, 사양), HaksaCalendarDoc.BuildDoc(h, 사양)))
                    Case Else  ' 표준
                        ' The standard schedule gets the same school flag and does not go through
                        ' 학사방법B열기.
                        Return 학사일정표준열기(hak, owner, IsSchool)
                End Select
            Case "haksastd"
                Return 학사일정표준열기(hak, owner, False)
            Case "haksailram"
                ' The direct haksa codes pass the grade-level builders as method references. Of
                ' these codes, only "haksacalall" takes the school-wide pair.
                Return 학사방법B열기(hak, owner, "연간 학사일정 및 학교 행사 일람표", "haksailram",
                    AddressOf HaksaIlramDoc.Build,
                    AddressOf HaksaIlramDoc.BuildDoc)
            Case "haksasum"
                Return 학사방법B열기(hak, owner, "주요 학사일정 요약", "haksasum",
                    AddressOf HaksaSummaryDoc.Build,
                    AddressOf HaksaSummaryDoc.BuildDoc)
            Case "haksastat"
                Return 학사방법B열기(hak, owner, "주요 학사일정(수업일수 통계)", "haksastat",
                    AddressOf HaksaStatDoc.Build,
                    AddressOf HaksaStatDoc.BuildDoc)
            Case "haksacal"
                Return 학사방법B열기(hak, owner, "달력형 학사일정(학년행사)", "haksacal",
                    AddressOf HaksaCalendarDoc.Build,
                    AddressOf HaksaCalendarDoc.BuildDoc)
            Case "haksacalall"
                Return 학사방법B열기(hak, owner, "달력형 학사일정(학교행사 전체학년)", "haksacalall",
                    AddressOf HaksaCalendarDoc.BuildSchool,
                    AddressOf HaksaCalendarDoc.BuildDocSchool)
            Case "hangsaschool", "hangsaschool1", "hangsaschool2", "hangsaschool3"
                ' 학교행사 계획서/보고서 양식 1~3
                Dim Grade As Integer = 2
                ' Integer.TryParse sets Grade to 0 when it fails. "hangsaschool3" gives 3. Plain
                ' "hangsaschool" ends in "l", so 양식 is parsed instead, with "2" used only when 양식
                ' is Nothing. An empty or out-of-range 양식, such as "5", ends up as 2.
                Dim 꼬리 As String = 문서코드.Substring(문서코드.Length - 1) '"hangsaschool2" 마지막 1자=양식번호
                If Not Integer.TryParse(꼬리, Grade) Then Integer.TryParse(If(양식, "2"), Grade)
                If Grade < 1 OrElse Grade > 3 Then Grade = 2
                ' The flag read from 과목없는행제외 is passed as the third argument to both
                ' HangsaSchoolFormsDoc builders.
                Dim IncludeHeader As Boolean = 칸넣나(문서옵션, "과목없는행제외")
                Return 학사방법B열기(hak, owner, HangsaSchoolFormsDoc.양식제목(Grade), "hangsaschool",
                    Function(h) HangsaSchoolFormsDoc.Build(h, Grade, IncludeHeader),
                    Function(h, 사양) HangsaSchoolFormsDoc.BuildDoc(h, Grade, IncludeHeader, 사양))
            Case "weeklyplan"
                ' 주간학습안내 형식 1~5
                Dim Week As Integer = 1
                ' A failed parse leaves Week at 0, and that and any value above 5 both become 1.
                ' For example, "7" gives format 1.
                Integer.TryParse(If(양식, "1"), Week)
                If Week < 1 OrElse Week > 5 Then Week = 1
                ' This week's data is read once, before the preview opens. Both builders capture
                ' the same tuple, so later exports reuse it and do not read again.
                Dim PlanAndSettings = WeeklyVertDoc.이번주자료(hak, ban)
                If PlanAndSettings Is Nothing Then
                    ' The message is skipped when there is no owner or when _조용히 is set. The empty
                    ' return happens either way.
                    If owner IsNot Nothing AndAlso Not _조용히 Then EduMsg.Show(owner, "이번 주 주간학습 자료가 아직 없습니다(주간학습·연간시간표를 먼저 채우십시오).", "출력")
                    Return ""
                End If
                Return 학사방법B열기(hak, owner, "주간학습안내 — " & WeeklyVertDoc.형식이름(Week), "weeklyplan",
                    Function(h) WeeklyVertDoc.BuildHtml(Week, PlanAndSettings.Item1, PlanAndSettings.Item2),
                    Function(h, 사양) WeeklyVertDoc.BuildDoc(Week, PlanAndSettings.Item1, PlanAndSettings.Item2, 사양))
            Case "specialroom"
                ' 특별실 전체 배정표
                Dim UseSchoolName As Boolean = If(양식, "") <> "simple"
                Return 학사방법B열기(hak, owner, "특별실 전체 배정표", "specialroom",
                    Function(h) DevExpress.WindowsMailClient.Win.Modules.Output.SpecialRoomDoc.Build(hakki, UseSchoolName),
                    Function(h, 사양) DevExpress.WindowsMailClient.Win.Modules.Output.SpecialRoomDoc.BuildDoc(hakki, 사양, UseSchoolName))
            Case "sijeong"
                ' 학급 시정표
                Dim IncludeDetails As Boolean = (If(양식, "") <> "class")
                Dim Adjustments As New List(Of DevExpress.WindowsMailClient.Win.Modules.Sijeong.학급시정)
                ' The list is filled once, before the preview opens. An exception anywhere ends
                ' the loop quietly and keeps the entries read so far, so the document may be built
                ' from a partial or empty list.
                Try
                    For Each x In DevExpress.WindowsMailClient.Win.Modules.Sijeong.SijeongStore.학급목록()
                        Adjustments.Add(DevExpress.WindowsMailClient.Win.Modules.Sijeong.SijeongStore.읽기(x.Item1, x.Item2, ""))
                    Next
                Catch ex As Exception
                End Try
                Return 학사방법B열기(hak, owner, "학급 시정표 (" & If(IncludeDetails, "학년별", "학급별") & ")", "sijeong",
                    Function(h) DevExpress.WindowsMailClient.Win.Modules.Output.SijeongDoc.BuildHtml(Adjustments, IncludeDetails),
                    Function(h, 사양) DevExpress.WindowsMailClient.Win.Modules.Output.SijeongDoc.BuildDoc(Adjustments, IncludeDetails, 사양))
            Case "bigyo"
                ' 비교과 행사 계획
                Return 학사방법B열기(hak, owner, "비교과 행사 계획", "bigyo",
                    Function(h) DevExpress.WindowsMailClient.Win.Modules.Output.BigyoHangsaDoc.Build(h),
                    Function(h, 사양) DevExpress.WindowsMailClient.Win.Modules.Output.BigyoHangsaDoc.BuildDoc(h, 사양))
            Case "hangsagrade", "hangsagrade1", "hangsagrade2", "hangsagrade3"
                ' 학년 행사 계획서/보고서 양식 1~3
                Dim Grade As Integer = 1
                ' This parses the same way as the school forms, but defaults to 1. For example,
                ' "hangsagrade" with 양식 Nothing gives 1, and "hangsagrade2" gives 2.
                Dim 꼬리 As String = 문서코드.Substring(문서코드.Length - 1)
                If Not Integer.TryParse(꼬리, Grade) Then Integer.TryParse(If(양식, "1"), Grade)
                If Grade < 1 OrElse Grade > 3 Then Grade = 1
                Dim IsFormal As Boolean = 칸넣나(문서옵션, "과목없는행제외")
                Return 학사방법B열기(hak, owner, HangsaGradeFormsDoc.양식제목(Grade), "hangsagrade",
                    Function(h) HangsaGradeFormsDoc.Build(h, Grade, IsFormal),
                    Function(h, 사양) HangsaGradeFormsDoc.BuildDoc(h, Grade, IsFormal, 사양))
            ' These four codes repeat the sisudoc sub-branches with the same titles and temp
            ' names. Both routes write the same easyedu_ file, for example
            ' easyedu_changche_{hak}.html.
            Case "changcheplan"
                ' 창체 시간운영계획
                Return 표준HTML열기(EduExtraPlanBuilders.BuildChangche(hak, ban), $"{hak}학년 창의적 체험활동 운영 계획", $"changche_{hak}", owner, "창체 자료(시간배당·연간시간표)가 아직 없습니다.")
            Case "hakjaplan"
                ' 학교자율시간 운영계획
                Return 표준HTML열기(EduExtraPlanBuilders.BuildHakja(hak, ban), $"{hak}학년 학교자율시간 운영 계획", $"hakja_{hak}", owner, "학교자율시간 자료(약속·시간표·주제)가 아직 없습니다.")
            Case "allgradetime"
                ' 전 학년 시간배당 총괄표 (학년 무관)
                Return 표준HTML열기(EduExtraPlanBuilders.BuildAllGradeTime(), "전 학년 시간배당 총괄표", "allgrade", owner, "시간배당 자료가 아직 없습니다.")
            Case "jinroplan"
                ' 진로연계교육 편성표
                Return 표준HTML열기(EduExtraPlanBuilders.BuildJinro(hak, ban), $"{hak}학년 진로연계교육 편성표", $"jinro_{hak}", owner, "진로 자료(진로활동·행사)가 아직 없습니다.")
            Case "jeungbae"
                ' Passing Nothing for the draft makes 증배감축열기 build without a draft and without the
                ' compact layout. A blank 과목코드 stops it with a message.
                Return 증배감축열기(hak, ban, hakki, 과목코드, owner, Nothing)           ' 증배감축표
            Case Else
                ' An unknown code returns "" with no message, even when an owner is given.
                Return ""
        End Select
    End Function

End Class
End Namespace
