Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Modules
Partial Public Module CurriculumSeedBuilder

#Region " 학년자료 공유 — 진도내용(교육과정2) 올리기·받아 적용 "

    ''' <summary>
    ''' 학년의 진도내용(교육과정2)을 학기마다 과목별로 중앙 공유실(curri/share)에 올린다.
    ''' 결과: (올린 과목 수, 올린 행 수, 실패 과목 수). progress 가 있으면 과목마다 진행 문구를 넘긴다.
    ''' </summary>
    Public Function ShareJindoUpload(grade As Integer, terms As String(), year As String,
                                     progress As Action(Of String)) As Tuple(Of Integer, Integer, Integer)
        Dim okN As Integer = 0, rowN As Integer = 0, failN As Integer = 0
        ' A Nothing terms array is treated as empty, so the result is (0, 0, 0) and no server call
        ' is made.
        For Each term In If(terms, New String() {})
            Dim list As DataTable = Data.EasyEduDb.GetAll교육과정2목록(grade, term, year)
            For Each r As DataRow In list.Rows
                Dim code As String = r("교과코드").ToString()
                Dim name As String = r("교과명").ToString()
                If progress IsNot Nothing Then progress(term & " " & name & " 올리는 중...")
                Dim rows As DataTable = JsonToWebRows(r("데이터").ToString(), code)
                ' A subject whose JSON yields no rows with 차시 or 학습주제 is skipped and counted
                ' neither as uploaded nor as failed.
                If rows.Rows.Count = 0 Then Continue For
                Dim pub As String = ""
                ' A lookup error or a Nothing result leaves the publisher blank instead of
                ' stopping the upload.
                Try : pub = If(Data.EasyEduDb.Get학교검인정선택(grade, term, code, year), "").Trim() : Catch : End Try
                Dim ok = EduApiClient.CurriShareSave(If(AppSettings.gCity, ""), If(AppSettings.gSchool, ""), CStr(AppSettings.gBan),
                                                     grade, term, code, name, pub, year, rows)
                ' Nothing from CurriShareSave counts as a failure, the same as False. rowN adds
                ' the locally extracted row count, so two subjects of 34 and 30 rows give (2, 64,
                ' 0).
                If ok.HasValue AndAlso ok.Value Then
                    okN += 1 : rowN += rows.Rows.Count
                Else
                    failN += 1
                End If
            Next
        Next
        Return Tuple.Create(okN, rowN, failN)
    End Function

    ''' <summary>
    ''' 공유실의 한 학교·반 진도내용을 받아 내 교육과정2(학년·학기·과목)에 덮어쓴다.
    ''' 성공이면 "적용 n차시", 아니면 실패 사유.
    ''' </summary>
    Public Function ShareJindoDownloadApply(sido As String, school As String, ban As String, grade As Integer,
                                            hakki As String, code As String, name As String, year As String) As String
        Dim got = EduApiClient.CurriShareGet(sido, school, ban, grade, hakki, code, year)
        ' Nothing or a missing table returns before any template is opened, so the local 교육과정2 is
        ' left untouched.
        If got Is Nothing OrElse got.Item1 Is Nothing Then Return "서버에서 받지 못함"
        If got.Item1.Rows.Count = 0 Then Return "공유본에 내용 없음"
        Dim isChangche As Boolean = IsChangcheCode(code)
        Dim sheet As SheetView = Nothing
        Dim sp As FpSpread = Nothing
        Try
            Dim tpl As String = FormTemplatePath(isChangche)
            ' A missing template file, or one with no sheets, leaves sheet as Nothing and falls
            ' through to the blank sheet below.
            If System.IO.File.Exists(tpl) Then
                sp = New FpSpread() With {.Visible = False, .Size = New Size(100, 100)}
                sp.Open(tpl)
                If sp.Sheets.Count > 0 Then sheet = sp.Sheets(0)
            End If
            ' 양식이 없으면 열 지도만큼 넓은 빈 시트에, 머리 행(0행)은 비워 두고 채운다.
            Dim skip As HashSet(Of Integer) = Nothing
            ' When a template was loaded, skip stays Nothing and ApplyRowsToGrid gets no excluded
            ' rows.
            If sheet Is Nothing Then sheet = BlankCurriSheet(isChangche, 0) : skip = New HashSet(Of Integer) From {0}
            ApplyRowsToGrid(sheet, got.Item1, isChangche, skip)
            ' The whole sheet is serialised and overwrites the saved 교육과정2 for this grade, term
            ' and subject.
            Data.EasyEduDb.Save교육과정2(grade, hakki, code, name, year, CurriculumGridJson.SheetToJson(sheet, 0, -1))
        Finally
            ' Dispose errors are swallowed. If the save throws, the exception still reaches the
            ' caller after the spread is disposed.
            If sp IsNot Nothing Then Try : sp.Dispose() : Catch : End Try
        End Try
        ' The reported count is the number of downloaded rows, not the number of grid rows that
        ' were written.
        Return "적용 " & got.Item1.Rows.Count & "차시"
    End Function

    ' 교육과정2 JSON → 웹 행 표 (머리 행(0행)을 빼고 차시나 학습주제가 있는 행만, _gridRow 없이 — CurriculumRowsReader 와 같은 규칙)
    Private Function JsonToWebRows(json As String, code As String) As DataTable
        Dim isChangche As Boolean = IsChangcheCode(code)
        Dim colCount As Integer = 0
        ' Only the first "colCount" followed directly by digits, with no spaces around the colon,
        ' is matched. If nothing matches, colCount stays 0 and the column map alone sets the
        ' width.
        Dim m = System.Text.RegularExpressions.Regex.Match(If(json, ""), """colCount"":(\d+)")
        If m.Success Then colCount = Integer.Parse(m.Groups(1).Value)
        Dim sheet As SheetView = BlankCurriSheet(isChangche, colCount)
        CurriculumGridJson.ApplyJsonToSheet(sheet, json, 0, Nothing, False)
        Dim dt = ExtractRowsFromGrid(sheet, isChangche)
        ' The loop walks backward so that RemoveAt does not shift rows that are still to be
        ' visited.
        For i = dt.Rows.Count - 1 To 0 Step -1
            ' Grid row 0 is always dropped, even when it has text. Any other row with both cha and
            ' ju blank is also dropped.
            If CInt(dt.Rows(i)("_gridRow")) = 0 OrElse
               (dt.Rows(i)("cha").ToString().Trim() = "" AndAlso dt.Rows(i)("ju").ToString().Trim() = "") Then dt.Rows.RemoveAt(i)
        Next
        ' _gridRow is only needed for the filter above and is removed so it is not sent to the
        ' server.
        dt.Columns.Remove("_gridRow")
        Return dt
    End Function

    ' 열 지도의 가장 큰 열까지 담는 빈 시트
    Private Function BlankCurriSheet(isChangche As Boolean, colCount As Integer) As SheetView
        Dim cm = If(isChangche, CurriChangcheColMap, CurriSubjectColMap)
        ' The width is the larger of colCount and the highest mapped index plus one. For example,
        ' colCount 0 with a highest index of 43 gives 44 columns, so every mapped column exists.
        Return New SheetView() With {.ColumnCount = Math.Max(colCount, cm.Values.Max() + 1), .RowCount = 0}
    End Function

#End Region

End Module
End Namespace
