' Builds a school-schedule preview page by reading an HTML template, replacing the text between
' two marker comments with a JavaScript DATA literal, and saving the result under 프로그램자료\Temp.
' BuildDataBlock reads schedule rows, holidays and school events from EasyEduDb, works out the
' opening, closing, semester and vacation dates, and serializes everything through J and Ymd.
' Build then writes up to four linked documents to their own files. If any of those writes
' succeed, it adds a methodB map from document key to file name into the literal before splicing
' it in. A missing template or misplaced markers make Build return an empty string instead of a
' path.
Imports System.IO
Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules.Output

Namespace Modules.Haksa

    ''' <summary>
    ''' 학사일정 "편집전체보기(미리보기.html)"의 데이터 주입기.
    ''' '학사일정_출력양식.html' 의 DATA_START/DATA_END 마커 사이를
    ''' 스키마(year/school/className/haksa/holidays/events +
    ''' open/close/sem1End/sem2Start/vacSummer/vacFinal)로 교체하고, 연계된 문서
    ''' 내용을 easyedu_haksa_{키}.html 파일로 떨궈 methodB 에 매핑한 뒤
    ''' 프로그램자료\Temp 아래에 학사일정미리보기.html을 생성한다. 경로 문자열만 반환.
    ''' </summary>
    Public Class HaksaHtmlBuilder
        Private Const DATA_START As String = "/*__DATA_START__*/"
        Private Const DATA_END As String = "/*__DATA_END__*/"

        Public Shared Function Build(basePath As String, thak As Integer) As String
            Dim template As String = FindTemplate(basePath)
            If template = "" Then Return ""
            Dim html As String = File.ReadAllText(template, Encoding.UTF8)

            Dim sIdx As Integer = html.IndexOf(DATA_START)
            Dim eIdx As Integer = html.IndexOf(DATA_END)
            ' Only the first occurrence of each marker counts, and the end marker must come after
            ' the start marker or nothing is written.
            If sIdx < 0 OrElse eIdx < 0 OrElse eIdx <= sIdx Then Return ""

            Dim dataBlock As String = BuildDataBlock(thak)

            Dim outDir As String = Path.Combine(basePath, "프로그램자료", "Temp")
            If Not Directory.Exists(outDir) Then Directory.CreateDirectory(outDir)

            ' 연계 문서 → 파일 추출 → methodB 매핑 빌드
            Dim methodBInner As New StringBuilder()
            ' Null or empty documents are skipped. A failed write is swallowed and its key is left
            ' out of methodB, so the page only names files that were actually written.
            Dim writeDoc As Action(Of String, String) =
                Sub(fkey As String, 문서html As String)
                    If String.IsNullOrEmpty(문서html) Then Return
                    Dim fn As String = "easyedu_haksa_" & fkey & ".html"
                    Try
                        File.WriteAllText(Path.Combine(outDir, fn), 문서html, New UTF8Encoding(True))
                        If methodBInner.Length > 0 Then methodBInner.Append(", ")
                        methodBInner.Append(fkey & ": """ & fn & """")
                    Catch
                    End Try
                End Sub

            ' Each builder call has its own Try, so an exception in one document does not stop the
            ' rest. The call order fixes the order of the methodB entries.
            Try : writeDoc("f11", HaksaIlramDoc.Build(thak)) : Catch : End Try
            Try : writeDoc("f2", HaksaSummaryDoc.Build(thak)) : Catch : End Try
            Try : writeDoc("f4", HaksaStatDoc.Build(thak)) : Catch : End Try
            Try : writeDoc("f6", HaksaCalendarDoc.Build(thak)) : Catch : End Try

            If methodBInner.Length > 0 Then
                ' The literal from BuildDataBlock ends in "};", so methodB becomes its last
                ' property, e.g. `..., methodB: {f11: "easyedu_haksa_f11.html", f2:
                ' "easyedu_haksa_f2.html"}` followed by the closing "};".
                Dim idx As Integer = dataBlock.LastIndexOf("};", StringComparison.Ordinal)
                If idx >= 0 Then
                    dataBlock = dataBlock.Substring(0, idx) & ", methodB: {" & methodBInner.ToString() & "}" & vbCrLf & "};"
                End If
            End If

            ' Both markers are kept. Everything up to the end of DATA_START and from the start of
            ' DATA_END onward survives, and only the text between them is replaced.
            html = html.Substring(0, sIdx + DATA_START.Length) & vbCrLf & dataBlock & vbCrLf & html.Substring(eIdx)
            Dim outPath As String = Path.Combine(outDir, "학사일정미리보기.html")
            ' The preview is written without a BOM, while the linked documents are written with
            ' one.
            File.WriteAllText(outPath, html, New UTF8Encoding(False))
            Return outPath
        End Function


        Private Shared Function FindTemplate(basePath As String) As String
            Dim p As String = Path.Combine(basePath, "프로그램자료", "학사일정_출력양식.html")
            If File.Exists(p) Then Return p
            p = Path.Combine(basePath, "html양식", "학사일정_출력양식.html")
            If File.Exists(p) Then Return p
            Return ""
        End Function

        ''' <summary>템플릿에 넣을 DATA 리터럴을 생성.</summary>
        Private Shared Function BuildDataBlock(thak As Integer) As String
            Dim year As Integer = AppSettings.gYearInt
            Dim school As String = If(AppSettings.gSchool, "").Trim()
            ' A school name without the 학교 suffix gets 초등학교 appended, so "가나" becomes "가나초등학교"
            ' while "가나중학교" is unchanged. A blank name becomes "우리학교".
            If school <> "" AndAlso Not school.EndsWith("학교") Then school &= "초등학교"
            If school = "" Then school = "우리학교"
            Dim className As String = thak & "학년 " & AppSettings.반표시()

            Dim haksa As DataTable = EasyEduDb.Get학사일정(thak)
            Dim holidays As DataTable = EasyEduDb.Get공휴일(thak)
            Dim 교행 As DataTable = EasyEduDb.Get학교행사()

            ' haksa rows → [label,date,dow,note]
            Dim hD As New StringBuilder()
            ' Grade 6 ends with 졸업식 and every other grade with 종업식. The row with that label sets
            ' closeDate.
            Dim endLabel As String = 학사일정계산기.학년끝항목(thak)
            ' 학사일정 시트의 값을 우선 사용하고, 해당 항목이 없을 때만 기본값으로 대체한다.
            Dim summerVacD As DateTime = DateTime.MinValue
            Dim summerOpenD As DateTime = DateTime.MinValue
            ' These defaults (March 2 and February 28 of the next year) stay in effect only when
            ' the sheet has no 시업식 or end-of-year row.
            Dim openDate As New DateTime(year, 3, 2)
            Dim closeDate As New DateTime(year + 1, 2, 28)
            ' MinValue means the label was not found in the sheet. It is replaced by a default
            ' after the loop.
            Dim sem1EndD As DateTime = DateTime.MinValue
            Dim sem2StartD As DateTime = DateTime.MinValue
            For Each r As DataRow In haksa.Rows
                Dim label As String = r("항목명")
                Dim dt As DateTime
                ' A row whose 날짜 does not parse is dropped completely. It is neither emitted nor
                ' used for any derived date.
                If Not TryParseYmd(r("날짜"), dt) Then Continue For
                If hD.Length > 0 Then hD.Append("," & vbCrLf)
                hD.Append("    [" & J(label) & "," & J(Ymd(dt)) & "," & J(Convert.ToString(r("요일"))) & "," & J(Convert.ToString(r("비고"))) & "]")
                ' If a label appears more than once, the later row overwrites the earlier date.
                Select Case label
                    Case "시업식" : openDate = dt
                    Case "1학기종료일" : sem1EndD = dt
                    Case "2학기시작일" : sem2StartD = dt
                    Case "여름방학식" : summerVacD = dt
                    Case "여름개학식" : summerOpenD = dt
                End Select
                If label = endLabel Then closeDate = dt
            Next
            ' 시트에 없을 때만 기본값으로 대체
            If summerVacD = DateTime.MinValue Then summerVacD = New DateTime(year, 7, 25)
            If summerOpenD = DateTime.MinValue Then summerOpenD = New DateTime(year, 8, 20)
            ' Semester boundaries fall back to the summer ceremony dates, which have already been
            ' given their own defaults (July 25 and August 20) above.
            If sem1EndD = DateTime.MinValue Then sem1EndD = summerVacD
            If sem2StartD = DateTime.MinValue Then sem2StartD = summerOpenD
            ' 여름방학 기간 = 여름방학식 다음날 ~ 여름개학식 전날
            Dim vacSummerStart As DateTime = summerVacD.AddDays(1)
            Dim vacSummerEnd As DateTime = summerOpenD.AddDays(-1)
            ' The final vacation runs from the day after closeDate to the last day of the next
            ' year's February, using that month's real length.
            Dim vac2Start As DateTime = closeDate.AddDays(1)
            Dim vac2End As DateTime = New DateTime(year + 1, 2, DateTime.DaysInMonth(year + 1, 2))

            ' holidays rows → [date,label]
            Dim hoD As New StringBuilder()
            For Each r As DataRow In holidays.Rows
                Dim dt As DateTime
                If Not TryParseYmd(r("날짜"), dt) Then Continue For
                If hoD.Length > 0 Then hoD.Append("," & vbCrLf)
                hoD.Append("    [" & J(Ymd(dt)) & "," & J(r("휴일명")) & "]")
            Next

            ' 학교행사 rows → [date,label]
            Dim evD As New StringBuilder()
            For Each r As DataRow In 교행.Rows
                Dim dt As DateTime
                If Not TryParseYmd(r("날짜"), dt) Then Continue For
                ' Events without a 비고 column or with a blank note are left out, because the note
                ' is the only text shown for an event.
                Dim note As String = If(교행.Columns.Contains("비고"), Convert.ToString(r("비고")), "")
                If note.Trim() = "" Then Continue For
                If evD.Length > 0 Then evD.Append("," & vbCrLf)
                evD.Append("    [" & J(Ymd(dt)) & "," & J(note) & "]")
            Next

            Dim sb As New StringBuilder()
            sb.AppendLine("const DATA = {")
            ' year is emitted as a bare number; all other scalar values go through J.
            sb.AppendLine("  year: " & year & ", school: " & J(school) & ", className: " & J(className) & ",")
            sb.AppendLine("  haksa: [")
            sb.AppendLine(hD.ToString())
            sb.AppendLine("  ],")
            sb.AppendLine("  holidays: [")
            sb.AppendLine(hoD.ToString())
            sb.AppendLine("  ],")
            sb.AppendLine("  events: [")
            sb.AppendLine(evD.ToString())
            sb.AppendLine("  ],")
            sb.AppendLine("  open: " & J(Ymd(openDate)) & ", close: " & J(Ymd(closeDate)) & ",")
            sb.AppendLine("  sem1End: " & J(Ymd(sem1EndD)) & ", sem2Start: " & J(Ymd(sem2StartD)) & ",")
            sb.AppendLine("  vacSummer: [" & J(Ymd(vacSummerStart)) & "," & J(Ymd(vacSummerEnd)) & "], vacFinal: [" & J(Ymd(vac2Start)) & "," & J(Ymd(vac2End)) & "]")
            sb.Append("};")
            Return sb.ToString()
        End Function

        Private Shared Function TryParseYmd(s As String, ByRef result As DateTime) As Boolean
            ' Dots and slashes become dashes, so "yyyy.MM.dd" or "yyyy/MM/dd" input parses the
            ' same way. Nothing becomes an empty string, which fails to parse.
            s = If(s, "").Trim().Replace(".", "-").Replace("/", "-")
            Return DateTime.TryParse(s, result)
        End Function

        Private Shared Function Ymd(d As DateTime) As String
            Return d.ToString("yyyy-MM-dd")
        End Function

        Private Shared Function J(s As String) As String
            ' Backslashes are escaped first so the escapes added for quotes are not doubled. CR is
            ' dropped and LF becomes a space, keeping each value a one-line JavaScript string, and
            ' Nothing yields "".
            Return """" & If(s, "").Replace("\", "\\").Replace("""", "\""").Replace(vbCr, "").Replace(vbLf, " ") & """"
        End Function
    End Class
End Namespace
