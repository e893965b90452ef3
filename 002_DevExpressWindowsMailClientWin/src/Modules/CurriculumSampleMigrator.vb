Imports System.IO
Imports System.Text.RegularExpressions
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Modules

''' <summary>
''' 옛 .ss7 교육과정 파일을 DB로 옮긴다.
'''   MigrateAll        : {학년}{학기}학기{코드}_{출판사}.ss7 (검인정 샘플) → 교육과정원본
'''   MigrateAllRegular : {학년}{학기}학기{코드}.ss7 (학급 작업본)      → 교육과정2
''' 파일은 [basePath]\N학년교육과정\교육과정내용 과 그 아래 원본 폴더에서 찾는다.
''' 결과는 (총, 성공, 실패, 건너뜀).
''' </summary>
Public Module CurriculumSampleMigrator

    ''' <summary>마지막 실패 한 건의 사유</summary>
    Public LastError As String = ""

    ''' <summary>
    ''' The keys are one-character subject codes. Both "창" and "종" map to the same full name.
    ''' </summary>
    Private ReadOnly SubjectFullNames As New Dictionary(Of String, String) From {
        {"국", "국어"}, {"수", "수학"}, {"사", "사회"}, {"과", "과학"}, {"도", "도덕"},
        {"실", "실과"}, {"체", "체육"}, {"음", "음악"}, {"미", "미술"}, {"영", "영어"},
        {"바", "바른생활"}, {"슬", "슬기로운생활"}, {"즐", "즐거운생활"}, {"통", "통합"},
        {"창", "창의적체험활동"}, {"종", "창의적체험활동"}, {"자", "자율활동"}, {"동", "동아리활동"},
        {"봉", "봉사활동"}, {"진", "진로활동"}, {"입", "입학초기적응활동"}, {"학", "학교자율시간"},
        {"안", "안전한생활"}, {"환", "환경"}, {"독", "독서"}, {"인", "인성"}, {"문", "문화"},
        {"정", "정보"}, {"보", "보건"}, {"한", "한자"}, {"외", "외국어"}, {"기", "기타"}
    }

    ''' <summary>교과 코드(한 글자) → 정식 이름. 모르는 코드는 그대로 돌려준다.</summary>
    Public Function GetSubjectFullName(code As String) As String
        ' A null code becomes "". An unknown code is returned trimmed.
        Dim c As String = If(code, "").Trim()
        Dim n As String = Nothing
        Return If(SubjectFullNames.TryGetValue(c, n), n, c)
    End Function

    ''' <summary>첫 시트를 교육과정 JSON 으로. 시트가 없으면 "{}".</summary>
    Public Function SpreadToJson(spread As FpSpread) As String
        ' Only the first sheet is converted, using the arguments 0 and -1 as given.
        If spread Is Nothing OrElse spread.Sheets.Count = 0 Then Return "{}"
        Return CurriculumGridJson.SheetToJson(spread.Sheets(0), 0, -1)
    End Function

    ''' <summary>
    ''' MigrateAll and MigrateAllRegular differ only in the withPublisher flag passed to Migrate.
    ''' </summary>
    Public Function MigrateAll(basePath As String, yr As String, overwrite As Boolean) As Tuple(Of Integer, Integer, Integer, Integer)
        Return Migrate(basePath, yr, overwrite, True)
    End Function

    Public Function MigrateAllRegular(basePath As String, yr As String, overwrite As Boolean) As Tuple(Of Integer, Integer, Integer, Integer)
        Return Migrate(basePath, yr, overwrite, False)
    End Function

    ' 출판사 파일(withPublisher) 또는 일반 파일을 옮긴다. 이미 자료가 있으면 overwrite 가 아닐 때 건너뛴다.
    Private Function Migrate(basePath As String, yr As String, overwrite As Boolean, withPublisher As Boolean) As Tuple(Of Integer, Integer, Integer, Integer)
        Dim total = 0, ok = 0, fail = 0, skip = 0
        ' For example, with a publisher the name "31학기국_X" gives grade 3, semester 1, code 국 and
        ' publisher X. Without a publisher the name must end right after the code.
        Dim pat As New Regex(If(withPublisher, "^(\d)(\d)학기(.)_(.+)$", "^(\d)(\d)학기(.)$"))
        For g = 1 To 6
            Dim baseRoot = Path.Combine(If(basePath, ""), g & "학년교육과정", "교육과정내용")
            ' Both the folder and its 원본 subfolder are scanned, so a file name present in both
            ' places is counted and migrated twice.
            For Each folder In {baseRoot, Path.Combine(baseRoot, "원본")}
                If Not Directory.Exists(folder) Then Continue For
                For Each fp In Directory.GetFiles(folder, "*.ss7")
                    Dim m = pat.Match(Path.GetFileNameWithoutExtension(fp))
                    ' Files whose name does not match, or whose grade digit differs from the
                    ' folder's grade, are skipped without being counted in total.
                    If Not m.Success OrElse Integer.Parse(m.Groups(1).Value) <> g Then Continue For
                    total += 1
                    Dim code = m.Groups(3).Value
                    ' The code "융" is stored as "학".
                    If code = "융" Then code = "학"
                    ' Any semester digit other than "1" is treated as 2학기.
                    Dim sem = If(m.Groups(2).Value = "1", "1학기", "2학기")
                    Dim pub = If(withPublisher, m.Groups(4).Value, "")
                    Dim name = GetSubjectFullName(code)
                    Try
                        Dim existing = If(withPublisher, EasyEduDb.Get교육과정원본(g, sem, code, pub, yr), EasyEduDb.Get교육과정2(g, sem, code, yr))
                        ' Stored data longer than 20 characters counts as existing and is skipped
                        ' unless overwrite is set. Empty or shorter data is replaced.
                        If Not overwrite AndAlso Not String.IsNullOrEmpty(existing) AndAlso existing.Length > 20 Then skip += 1 : Continue For
                        Dim sp As New FpSpread()
                        sp.Visible = False : sp.Size = New Size(100, 100)
                        Try
                            sp.Open(fp)
                            Dim json = SpreadToJson(sp)
                            ' An empty sheet or a very short JSON string counts as a failure and
                            ' records the reason.
                            If json = "{}" OrElse json.Length < 20 Then
                                fail += 1 : LastError = Path.GetFileName(fp) & ": 내용 없음"
                            ElseIf withPublisher Then
                                EasyEduDb.Save교육과정원본(g, sem, code, name, pub, yr, json, "migrate")
                                ok += 1
                            Else
                                EasyEduDb.Save교육과정2(g, sem, code, name, yr, json)
                                ok += 1
                            End If
                        Finally
                            ' Errors from Dispose are ignored, so they cannot turn a success into
                            ' a failure.
                            Try : sp.Dispose() : Catch : End Try
                        End Try
                    Catch ex As Exception
                        ' An exception from the DB lookup, the file open or the save counts as a
                        ' failure. LastError keeps only the most recent reason.
                        fail += 1 : LastError = Path.GetFileName(fp) & ": " & ex.Message
                    End Try
                Next
            Next
        Next
        ' Each counted file ends in exactly one of ok, fail or skip, so total always equals their
        ' sum.
        Return Tuple.Create(total, ok, fail, skip)
    End Function

End Module
End Namespace
