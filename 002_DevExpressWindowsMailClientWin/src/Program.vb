Imports DevExpress.WindowsMailClient.Win.Forms

''' <summary>
''' 프로그램 시작점. 인자 없이 켜면 시작화면(StartForm), 시작화면의 타일이
''' "학년 반 키" 인자로 다시 켜면 그 키의 폼을 연다. 열린 창은 MultiFormContext 가 지켜보고
''' 마지막 창이 닫히면 끝난다.
''' </summary>
Module Program
    Private _context As MultiFormContext

    <STAThread>
    Public Sub Main(args As String())
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)

        ' 인자 실행은 표시만 하고, 정식 실행만 이중 실행을 정리한다.
        If args.Length > 0 Then StartupGuard.인자실행표시() Else StartupGuard.중복실행정리()
        StartupGuard.시작로그("시작 인자=[" & String.Join(" ", args) & "]")
        ' 홈화면의 "시작화면으로 나가기"가 다시 켠 실행
        StartForm.재시작으로시작 = (Environment.GetEnvironmentVariable("LANLENIX_RESTART") = "1")

        If args.Length = 0 Then SplashScreen.ShowSplash()
        PreWarm.Start()
        AppSettings.ParseCommandLineArgs()
        AppSettings.LoadFromDatFile(AppSettings.GetBasePath())

        Dim first As Form = If(args.Length = 0, New StartForm(), 시작폼(AppSettings.gStartForm))
        If TypeOf first Is EduCurriculumEditForm Then
            ' 교육과정 편집 창(듀얼 창 포함)이 모두 닫힐 때까지 살아 있는다.
            first.Show()
            Application.Run(New CurriculumDualAppContext())
            Return
        End If
        _context = New MultiFormContext()
        TrackForm(first)
        first.Show()
        Application.Run(_context)
    End Sub

    ''' <summary>인자의 시작 키(HomeForm.작업폼열기와 같은 별칭)가 가리키는 폼</summary>
    Friend Function 시작폼(key As String) As Form
        Select Case (key & "").ToLowerInvariant()
            Case "", "home" : Return New HomeForm()
            Case "today", "tuk", "310" : Return New TodayClassForm()
            Case "tukmain", "212" : Return New TukMainForm()
            Case "weekly" : Return New WeeklyPlanForm()
            Case "weeklyhoriz" : Return New WeeklyHorizForm()
            Case "weeklysubject" : Return New WeeklySubjectForm()
            Case "weeklyjeondam" : Return New WeeklyJeondamForm()
            Case "edumaterial", "230" : Return New EduMaterialForm()
            Case "workmaterial", "240" : Return New EduWorkMaterialForm()
            Case "edu", "130" : Return New EduCurriculumEditForm()
            Case "siganpyo", "120" : Return New YearTimetableForm()
            Case Else : Return New StartForm()
        End Select
    End Function

    ''' <summary>따로 띄운 창도 닫힐 때 마지막 창인지 보게 한다.</summary>
    Public Sub TrackForm(f As Form)
        If _context IsNot Nothing Then _context.Track(f)
    End Sub
End Module

''' <summary>스플래시가 기준으로 삼는 프로그램의 주 창(먼저 열린 창)</summary>
Friend NotInheritable Class AppProvider
    Public Shared ReadOnly Property MainForm As Form
        Get
            Return If(Application.OpenForms.Count > 0, Application.OpenForms(0), Nothing)
        End Get
    End Property
End Class
