Imports System.IO
Imports System.Net
Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils
Imports FarPoint.Win.Spread

Namespace Modules.Sisubaedang
    ''' <summary>
    ''' 시간배당(시수조정) 표를 한글(HWP)로 내보낸다.
    ''' 양식(.ssh)에는 제목 누름틀과 {표} 자리만 있고, 표는 시트의 줄을 읽어 만든 HTML 조각을
    ''' {표} 자리에 끼워 넣는다(InsertFile). 시트의 줄은 5열(0-based 4)의 구분 글
    ''' ('구분-과목'·'기준시수'·'편성시수'·'증감시수' …)로 알아본다 — 학년 시트와 전학년 시트가 같은 틀이다.
    ''' </summary>
    Public Class SisubaedangHwpExporter

        Private ReadOnly basePath As String
        Private ReadOnly grade As String
        Private ReadOnly tyear As String
        Private ReadOnly school As String
        ''' <summary>
        ''' The spread may be Nothing. ExportToHwp and ExportProportional check for that before
        ''' reading it.
        ''' </summary>
        Private ReadOnly fp As FpSpread
        Private hwp As HwpObjectLib.IHwpObject
        ''' <summary>
        ''' This timer is restarted when 내보내기 begins and after every 단계 call. Each logged number is
        ''' therefore the milliseconds since the previous step.
        ''' </summary>
        Private ReadOnly _재기 As New Stopwatch()

        ''' <summary>자동 테스트용. 지정하면 단계별 소요시간(ms)을 이 경로에 CSV로 덧붙이고, 뷰어를 띄우지 않는다.</summary>
        Public Property DiagLogPath As String

        ''' <summary>
        ''' Sheet rows are recognised by the text in column index 4. Subject values are read from
        ''' index 5 through 17 inclusive, which is at most 13 subjects.
        ''' </summary>
        Private Const 구분열 As Integer = 4      ' 0-based: 시트 5열
        Private Const 첫과목열 As Integer = 5    ' 0-based: 시트 6열
        Private Const 끝과목열 As Integer = 17   ' 0-based: 시트 18열

        Public Sub New(basePath As String, grade As String, tyear As String, school As String, fp As FpSpread)
            Me.basePath = basePath
            Me.grade = If(grade, "").Trim()
            Me.tyear = tyear
            Me.school = If(school, "")
            Me.fp = fp
        End Sub

        ''' <summary>지금 화면의 시트를 양식 1로 (전학년=올, 1·2학년=저, 3~6학년=고).</summary>
        Public Function ExportToHwp(yangsik As String) As String
            ' With no spread or no sheets, nothing is exported and "" is returned.
            If fp Is Nothing OrElse fp.Sheets.Count = 0 Then Return ""
            ' "전" or an empty grade selects 올. Otherwise Val of the grade picks 저 for 2 or less
            ' and 고 for anything higher. For example, "4" gives template 시간배당고.ssh, the title "4학년
            ' 시간배당표" and the file head "시간배당_4학년".
            Dim 판 = If(grade = "전" OrElse grade = "", "올", If(Val(grade) <= 2, "저", "고"))
            Dim 제목 = If(판 = "올", "전학년", grade & "학년") & " 시간배당표"
            Return 내보내기("시간배당" & 판 & ".ssh", 제목, 표Html(시트줄(fp.ActiveSheet)), "시간배당_" & If(판 = "올", "전학년", grade & "학년"))
        End Function

        ''' <summary>
        ''' 1~6학년을 한 파일로. "16": 학년마다 한 쪽, "군": 학년군 비교표.
        ''' 시트시킴(학년)이 내 준 시트에 그 학년의 저장된 시수를 채워 읽는다.
        ''' </summary>
        Public Function ExportMultiGrade(yangsik As String, 시트시킴 As Func(Of Integer, SheetView)) As String
            ' The dictionary holds the rows read for grades 1 to 6, keyed by grade.
            Dim 학년줄 As New Dictionary(Of Integer, List(Of 표줄))
            ' Each sheet handed back by 시트시킴 is cleared and refilled with saved data before it is
            ' read, so any earlier content on that sheet is replaced.
            For g As Integer = 1 To 6
                Dim sv = 시트시킴(g)
                학년표채우기(sv, g)
                학년줄(g) = 시트줄(sv)
            Next
            단계("학년읽기")
            ' "군" builds the comparison table. Any other value gives the one-section-per-grade
            ' layout.
            If yangsik = "군" Then
                Return 내보내기("시간배당학년군.ssh", "학년군 시간배당 비교표", 군Html(학년줄), "시간배당_학년군")
            End If
            Dim b As New StringBuilder()
            For g As Integer = 1 To 6
                ' A page separator goes before every grade except the first.
                If g > 1 Then b.Append("<hr class=""page"">")
                b.Append("<h3>" & g & "학년</h3>").Append(표Html(학년줄(g)))
            Next
            Return 내보내기("시간배당16.ssh", "학년별 시간배당표", b.ToString(), "시간배당_16절")
        End Function

        ''' <summary>수업일수 비례 배분 — 학년·과목마다 편성 시수와 1·2학기 몫 (저장된 시수조정에서).</summary>
        Public Function ExportProportional() As String
            Dim 방식 = ""
            ' The label is read only when cell (50, 1) exists, which needs at least 51 rows and 2
            ' columns on the active sheet.
            If fp IsNot Nothing AndAlso fp.Sheets.Count > 0 AndAlso fp.ActiveSheet.RowCount > 50 AndAlso fp.ActiveSheet.ColumnCount > 1 Then
                방식 = CStr(If(fp.ActiveSheet.Cells(50, 1).Value, "")).Trim()   ' 비례라벨 (시트 51행 2열)
            End If
            Dim b As New StringBuilder("<table border=""1""><tr><th>학년</th><th>과목</th><th>편성</th><th>1학기</th><th>2학기</th></tr>")
            For g As Integer = 1 To 6
                ' Values come from the saved 시수조정 data of each grade, not from the sheet on
                ' screen.
                For Each r As DataRow In 학년자료(g)
                    b.Append("<tr><td>" & g & "학년</td><td>" & 글(r("교과명")) & "</td><td>" & 글(r("편성시수")) &
                             "</td><td>" & 글(r("일학기시수")) & "</td><td>" & 글(r("이학기시수")) & "</td></tr>")
                Next
            Next
            b.Append("</table>")
            ' The distribution-method line is added only when a label was found.
            If 방식 <> "" Then b.Append("<p>배분 방식: " & 글(방식) & "</p>")
            Return 내보내기("시간배당수업일수비례.ssh", "수업일수 비례 1·2학기 시수 배분", b.ToString(), "시간배당_비례")
        End Function

#Region "시트 읽기"

        ''' <summary>시트의 구분 있는 줄 하나 — 학년(위에서 이어받음), 구분, 과목 칸 값들.</summary>
        Public Class 표줄
            Public 학년 As String = ""
            Public 구분 As String = ""
            Public 값들 As New List(Of String)
        End Class

        ''' <summary>구분 글이 있는 줄만 위에서부터. 빈 과목 칸뿐인 뒤쪽 열은 잘라 낸다.</summary>
        Public Shared Function 시트줄(sv As SheetView) As List(Of 표줄)
            Dim 줄들 As New List(Of 표줄)
            Dim 앞학년 = ""
            ' For each row, 학년 takes the rightmost non-empty value among columns 1 to 3. When all
            ' three are empty, it inherits the grade from the row above.
            For r As Integer = 0 To sv.RowCount - 1
                Dim 학년 = ""
                For c As Integer = 1 To Math.Min(3, sv.ColumnCount - 1)
                    Dim t = 칸(sv, r, c)
                    If t <> "" Then 학년 = t
                Next
                If 학년 = "" Then 학년 = 앞학년
                앞학년 = 학년
                ' Spaces are removed, so "기준 시수" matches "기준시수" in later comparisons.
                Dim 구분 = 칸(sv, r, 구분열).Replace(" ", "")
                If 구분 = "" Then Continue For
                Dim 줄 As New 표줄 With {.학년 = 학년, .구분 = 구분}
                ' The upper bound is limited by the column count, so narrow sheets give shorter
                ' value lists. Line breaks inside cells are dropped.
                For c As Integer = 첫과목열 To Math.Min(끝과목열, sv.ColumnCount - 1)
                    줄.값들.Add(칸(sv, r, c).Replace(vbLf, ""))
                Next
                줄들.Add(줄)
            Next
            ' 폭 is one more than the highest index holding a value in any row. For example, if the
            ' rightmost value anywhere is at index 8, every row is cut to 9 values. Blank values
            ' in the middle are kept, and if every value is blank, every list becomes empty.
            Dim 폭 = 0
            For Each 줄 In 줄들
                For i = 0 To 줄.값들.Count - 1
                    If 줄.값들(i) <> "" Then 폭 = Math.Max(폭, i + 1)
                Next
            Next
            For Each 줄 In 줄들
                If 줄.값들.Count > 폭 Then 줄.값들.RemoveRange(폭, 줄.값들.Count - 폭)
            Next
            Return 줄들
        End Function

        Private Shared Function 칸(sv As SheetView, r As Integer, c As Integer) As String
            ' Positions outside the sheet give "" instead of throwing. An empty cell also gives
            ' "".
            If r >= sv.RowCount OrElse c >= sv.ColumnCount Then Return ""
            Return CStr(If(sv.Cells(r, c).Value, "")).Trim()
        End Function

        ''' <summary>저장된 시수조정에서 그 학년 자기 몫(홀수학년/짝수학년) 줄들.</summary>
        Private Function 학년자료(g As Integer) As List(Of DataRow)
            ' Odd grades take the rows marked 홀수학년 and even grades take the rows marked 짝수학년, as
            ' recorded in the 학기구분 column.
            Dim 몫 = If(g Mod 2 = 1, "홀수학년", "짝수학년")
            Dim dt As DataTable = Nothing
            ' Any exception while reading leaves dt as Nothing, and the grade then gets an empty
            ' list.
            Try : dt = EasyEduDb.Get시수조정(g, tyear) : Catch : End Try
            If dt Is Nothing Then Return New List(Of DataRow)
            Return dt.Rows.Cast(Of DataRow)().Where(Function(r) CStr(r("학기구분")) = 몫).ToList()
        End Function

        ''' <summary>학년 시트와 같은 틀(5열 구분, 6열부터 과목)로 그 학년 시수를 채운다.</summary>
        Private Sub 학년표채우기(sv As SheetView, g As Integer)
            Dim 줄들 = 학년자료(g)
            ' Setting the row count to 0 before 6 removes every old row, so no stale values are
            ' left below or beside the new ones.
            sv.RowCount = 0
            sv.RowCount = 6
            ' Columns are added only when the subjects need more room; the column count is never
            ' reduced.
            sv.ColumnCount = Math.Max(sv.ColumnCount, 첫과목열 + 줄들.Count)
            ' 구분들(i) and 열들(i) belong together. Row 0 holds the subject names under "구분-과목", which
            ' is the header row that 시트줄, 표Html and 군Html look for.
            Dim 구분들 = {"구분-과목", "기준시수", "증감시수", "편성시수", "1학기", "2학기"}
            Dim 열들 = {"교과명", "기준시수", "증감시수", "편성시수", "일학기시수", "이학기시수"}
            For i = 0 To 5
                ' Only row 0 gets the grade label. 시트줄 carries it down to the other five rows.
                sv.Cells(i, 1).Value = If(i = 0, g & "학년", "")
                sv.Cells(i, 구분열).Value = 구분들(i)
                For k = 0 To 줄들.Count - 1
                    sv.Cells(i, 첫과목열 + k).Value = CStr(줄들(k)(열들(i)))
                Next
            Next
        End Sub

#End Region

#Region "표 만들기"

        ''' <summary>
        ''' Nothing gives ""; any other value is converted with ToString and then HTML-encoded.
        ''' </summary>
        Private Shared Function 글(v As Object) As String
            Return WebUtility.HtmlEncode(If(v Is Nothing, "", v.ToString()))
        End Function

        Private Shared Function 표Html(줄들 As List(Of 표줄)) As String
            Dim b As New StringBuilder("<table border=""1"">")
            For Each 줄 In 줄들
                ' The "구분-과목" row becomes a header row, with th cells in place of td.
                Dim 머리 = 줄.구분 = "구분-과목"
                Dim t = If(머리, "th", "td")
                b.Append("<tr><" & t & ">" & 글(줄.학년) & "</" & t & "><" & t & ">" & 글(줄.구분) & "</" & t & ">")
                For Each v In 줄.값들
                    b.Append("<" & t & ">" & 글(v) & "</" & t & ">")
                Next
                b.Append("</tr>")
            Next
            Return b.Append("</table>").ToString()
        End Function

        ''' <summary>과목마다 1~6학년 편성 시수와 학년군(1·2, 3·4, 5·6) 합.</summary>
        Private Shared Function 군Html(학년줄 As Dictionary(Of Integer, List(Of 표줄))) As String
            ' Subjects keep the order in which they are first seen across the grades. 값 is keyed
            ' "grade|subject".
            Dim 과목들 As New List(Of String)
            Dim 값 As New Dictionary(Of String, Integer)
            For Each kv In 학년줄
                ' A grade without both a "구분-과목" row and a "편성시수" row adds nothing, so all its
                ' values show as 0.
                Dim 머리 = kv.Value.FirstOrDefault(Function(z) z.구분 = "구분-과목")
                Dim 편성 = kv.Value.FirstOrDefault(Function(z) z.구분 = "편성시수")
                If 머리 Is Nothing OrElse 편성 Is Nothing Then Continue For
                For i = 0 To 머리.값들.Count - 1
                    Dim 과목 = 머리.값들(i)
                    If 과목 = "" Then Continue For
                    If Not 과목들.Contains(과목) Then 과목들.Add(과목)
                    값(kv.Key & "|" & 과목) = If(i < 편성.값들.Count, CInt(Val(편성.값들(i))), 0)
                Next
            Next
            ' Any grade and subject pair that was not recorded counts as 0.
            Dim 몇 = Function(g As Integer, 과목 As String) If(값.ContainsKey(g & "|" & 과목), 값(g & "|" & 과목), 0)
            Dim b As New StringBuilder("<table border=""1""><tr><th>과목</th>")
            For g = 1 To 6 : b.Append("<th>" & g & "학년</th>") : Next
            b.Append("<th>1·2학년군</th><th>3·4학년군</th><th>5·6학년군</th></tr>")
            For Each 과목 In 과목들
                b.Append("<tr><td>" & 글(과목) & "</td>")
                For g = 1 To 6 : b.Append("<td>" & 몇(g, 과목) & "</td>") : Next
                ' g takes the values 1, 3 and 5, and each cell adds grade g and grade g+1. For
                ' example, 34 in grade 1 plus 34 in grade 2 gives 68 under 1·2학년군.
                For g = 1 To 5 Step 2 : b.Append("<td>" & (몇(g, 과목) + 몇(g + 1, 과목)) & "</td>") : Next
                b.Append("</tr>")
            Next
            Return b.Append("</table>").ToString()
        End Function

#End Region

#Region "한글"

        Private Sub 단계(이름 As String)
            ' Without a log path nothing is written. The timer is not restarted in that case
            ' either.
            If String.IsNullOrEmpty(DiagLogPath) Then Return
            ' Each log line is "step,milliseconds". A failed write is ignored, so logging never
            ' stops the export.
            Try : File.AppendAllText(DiagLogPath, 이름 & "," & _재기.ElapsedMilliseconds & Environment.NewLine) : Catch : End Try
            _재기.Restart()
        End Sub

        ''' <summary>양식을 열어 제목을 넣고 {표} 자리에 표를 끼운 뒤 한글출력자료에 저장한다. 저장한 경로를 돌려준다.</summary>
        Private Function 내보내기(양식 As String, 제목 As String, 표 As String, 파일머리 As String) As String
            ' Test mode skips the permission check and all message boxes. It also quits Hangul at
            ' the end instead of showing the viewer.
            Dim 시험 = Not String.IsNullOrEmpty(DiagLogPath)
            _재기.Restart()
            If Not 시험 AndAlso Not AppSettings.한글출력허용() Then Return ""
            Dim 양식경로 = Path.Combine(basePath, "프로그램자료", 양식)
            ' A missing template ends the export with "". The warning is shown only outside test
            ' mode.
            If Not File.Exists(양식경로) Then
                If Not 시험 Then EduMsg.Show("HWP 템플릿 파일을 찾을 수 없습니다." & vbCrLf & 양식경로, "시간배당 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return ""
            End If
            Try
                hwp = CType(CreateObject("HWPFrame.HwpObject"), HwpObjectLib.IHwpObject)
                Try : hwp.RegisterModule("FilePathCheckDLL", "FilePathCheckerModuleExample") : Catch : End Try
                Try : hwp.SetMessageBoxMode(&H10) : Catch : End Try
                ' If the template does not open, the object is quit and "" is returned without any
                ' message.
                If Not hwp.Open(양식경로, "", "versionwarning:false") Then
                    Try : hwp.Quit() : Catch : End Try
                    hwp = Nothing
                    Return ""
                End If
                단계("양식열기")
                ' Only fields that exist in the template are filled. A template without a 학교 or
                ' 학년도 field still works.
                Dim 넣기 = Sub(f As String, v As String)
                             If hwp.FieldExist(f) Then hwp.PutFieldText(f, v)
                         End Sub
                넣기("제목", tyear & "학년도 " & 제목)
                넣기("학교", school)
                넣기("학년도", tyear & "학년도")

                Dim 임시 = Path.Combine(basePath, "프로그램자료", "Temp")
                Directory.CreateDirectory(임시)
                ' The fragment's name depends only on 파일머리, so each export of the same kind writes
                ' over the previous fragment.
                Dim 조각 = Path.Combine(임시, 파일머리 & "_표.html")
                File.WriteAllText(조각, "<html><head><meta charset=""utf-8""></head><body>" & 표 & "</body></html>", New UTF8Encoding(True))
                ' When the template has no 표 field, no table is inserted, but the document is
                ' still saved.
                If hwp.MoveToField("표", True, True, False) Then
                    ' The field is emptied first, so the inserted file replaces whatever the field
                    ' held.
                    hwp.PutFieldText("표", "")
                    With hwp.HParameterSet.HInsertFile
                        ' The InsertFile parameter set is loaded with its defaults first. Only the
                        ' file name and the three keep flags are changed before the action runs.
                        hwp.HAction.GetDefault("InsertFile", .HSet)
                        .filename = 조각
                        .KeepSection = 1
                        .KeepCharshape = 1
                        .KeepParashape = 1
                        hwp.HAction.Execute("InsertFile", .HSet)
                    End With
                End If
                단계("표넣기")

                Dim 폴더 = Path.Combine(basePath, "한글출력자료")
                Directory.CreateDirectory(폴더)
                ' The saved name ends with a timestamp to the second inside 한글출력자료.
                Dim 저장 = Path.Combine(폴더, 파일머리 & "(" & DateTime.Now.ToString("yyyy-MM-dd-HHmmss") & ").hwp")
                hwp.SaveAs(저장, "HWP", "")
                ' The PDF copy is best effort, like in the other exporter.
                Try : hwp.SaveAs(Path.ChangeExtension(저장, ".pdf"), "PDF", "") : Catch : End Try
                단계("저장")

                ' In test mode, Hangul is quit right away. Otherwise the viewer takes over the
                ' object and opens the saved file.
                If 시험 Then
                    Try : hwp.Quit() : Catch : End Try
                Else
                    Dim viewer As New DevExpress.WindowsMailClient.Win.Forms.HwpViewerForm()
                    viewer.InitHwp(hwp)
                    viewer.OpenFile(저장)
                    viewer.Show()
                End If
                ' The field is cleared after a successful handoff, so no later path quits the
                ' object the viewer is using.
                hwp = Nothing
                Return 저장
            Catch ex As Exception
                단계("오류 " & ex.Message.Replace(",", " "))
                ' On any failure, the object is quit if it was created, and the field is cleared.
                If hwp IsNot Nothing Then
                    Try : hwp.Quit() : Catch : End Try
                    hwp = Nothing
                End If
                If Not 시험 Then EduMsg.Show("한글 변환 오류: " & ex.Message, "시간배당 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return ""
            End Try
        End Function

#End Region

    End Class
End Namespace
