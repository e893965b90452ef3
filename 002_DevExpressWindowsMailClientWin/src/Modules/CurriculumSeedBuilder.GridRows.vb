Imports System.IO
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Modules
Partial Public Module CurriculumSeedBuilder

#Region " 교육과정 행(CurriRowCols) ↔ 그리드 "

    ''' <summary>교육과정2 한 물리행의 관련영역 1~3 수정 한 건</summary>
    Public Class Curri2AreaEdit
        Public 학년 As Integer
        Public 학기 As String
        Public 교과코드 As String
        Public 교과명 As String
        Public 물리행 As Integer
        Public 관1 As String
        Public 관2 As String
        Public 관3 As String
    End Class

    ''' <summary>(학년·학기·교과) 한 묶음의 순번별 관련영역 수정 (순번, 값1, 값2, 값3)</summary>
    Public Class GroupPatch
        Public 학년 As Integer
        Public 학기 As String
        Public 교과코드 As String
        Public 교과명 As String
        Public 항목 As New List(Of Tuple(Of Integer, String, String, String))
    End Class

    ' 창체 교과 코드인지
    Public Function IsChangcheCode(code As String) As Boolean
        ' A Nothing code is treated as empty, and spaces are trimmed before the CurriChangcheCodes
        ' lookup, so " X " matches "X".
        Return CurriChangcheCodes.Contains(If(code, "").Trim())
    End Function

    ' 범위 밖은 "" — CurriculumGridJson.SafeGet 과 같은 규칙
    Public Function CurriCell(s As SheetView, r As Integer, c As Integer) As String
        Return CurriculumGridJson.SafeGet(s, r, c)
    End Function

    ' 양식의 '필요시 입력하세요' 안내 행인지
    Public Function IsCurriNoticeRow(s As SheetView, r As Integer) As Boolean
        ' Only these five columns are checked, and the marker only has to appear inside a cell
        ' (Contains, not equality) for the whole row to count as a notice row.
        For Each c In {1, 3, 22, 24, 31}
            If CurriCell(s, r, c).Contains("필요시 입력") Then Return True
        Next
        Return False
    End Function

    ' 자료 행의 시작 (창체 양식은 1행부터)
    Private Function CurriStartRow(isChangche As Boolean) As Integer
        Return If(isChangche, 1, 0)
    End Function

    ' 단원·내용 열 가운데 하나라도 차 있으면 자료 행 (순번 세는 규칙과 같다)
    Private Function CurriHasData(s As SheetView, r As Integer) As Boolean
        For Each c In {1, 2, 3, 24, 27, 31}
            ' The c < ColumnCount guard lets narrower sheets skip columns they lack, and
            ' whitespace-only cells count as empty.
            If c < s.ColumnCount AndAlso Not String.IsNullOrWhiteSpace(CurriCell(s, r, c)) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' 그리드 → 행 표(CurriRowCols + _gridRow). 안내 행과 빈 행은 빼고, _gridRow 에 물리행을 남긴다.
    ''' </summary>
    Public Function ExtractRowsFromGrid(sheet As SheetView, isChangche As Boolean) As DataTable
        ' The table has every CurriRowCols column plus _gridRow even when sheet is Nothing, so an
        ' empty result keeps the same schema.
        Dim dt As New DataTable()
        For Each c In EduApiClient.CurriRowCols : dt.Columns.Add(c, GetType(String)) : Next
        dt.Columns.Add("_gridRow", GetType(Integer))
        If sheet Is Nothing Then Return dt
        Dim cm = If(isChangche, CurriChangcheColMap, CurriSubjectColMap)
        For r = CurriStartRow(isChangche) To sheet.RowCount - 1
            ' Dropped rows make table order differ from sheet order, which is why _gridRow is
            ' kept: if sheet row 0 is a notice row and row 2 is empty, table rows 0 and 1 come
            ' from sheet rows 1 and 3.
            If IsCurriNoticeRow(sheet, r) OrElse Not CurriHasData(sheet, r) Then Continue For
            Dim dr = dt.NewRow()
            For Each c In EduApiClient.CurriRowCols
                Dim col As Integer = -1
                ' Keys missing from the map or mapped to a negative column get "", so every field
                ' is a String and never DBNull.
                dr(c) = If(cm.TryGetValue(c, col) AndAlso col >= 0, CurriCell(sheet, r, col), "")
            Next
            dr("_gridRow") = r
            dt.Rows.Add(dr)
        Next
        Return dt
    End Function

    ''' <summary>
    ''' 행 표 → 그리드. 자료 행의 칸을 비운 뒤 위에서부터 차례로 채운다. 안내 행과 skipRows 는 건너뛰고,
    ''' 모자라면 행을 늘린다.
    ''' </summary>
    Public Sub ApplyRowsToGrid(sheet As SheetView, rows As DataTable, isChangche As Boolean, skipRows As HashSet(Of Integer))
        If sheet Is Nothing OrElse rows Is Nothing Then Return
        Dim skip As HashSet(Of Integer) = If(skipRows, New HashSet(Of Integer)())
        Dim cm = If(isChangche, CurriChangcheColMap, CurriSubjectColMap)
        Dim cols = cm.Values.Where(Function(c) c >= 0 AndAlso c < sheet.ColumnCount).Distinct().ToList()
        Dim start = CurriStartRow(isChangche)
        ' First pass: the mapped columns of every non-skipped, non-notice row from start onward
        ' are cleared, including rows past the incoming data, so old rows do not survive a shorter
        ' table.
        For r = start To sheet.RowCount - 1
            If skip.Contains(r) OrElse IsCurriNoticeRow(sheet, r) Then Continue For
            For Each c In cols
                If sheet.Cells(r, c).Value IsNot Nothing Then sheet.Cells(r, c).Value = Nothing
            Next
        Next
        Dim target = start
        For Each dr As DataRow In rows.Rows
            ' Skip rows are honoured even beyond RowCount, but the notice check only runs on rows
            ' that already exist.
            While skip.Contains(target) OrElse (target < sheet.RowCount AndAlso IsCurriNoticeRow(sheet, target))
                target += 1
            End While
            ' Appends just enough rows at the end: with RowCount 10 and target 12 it adds 3 rows
            ' (10, 11, 12).
            If target >= sheet.RowCount Then sheet.AddRows(sheet.RowCount, target - sheet.RowCount + 1)
            For Each kv In cm
                ' Map entries that point outside the sheet, or whose key is not a column of rows,
                ' are ignored.
                If kv.Value < 0 OrElse kv.Value >= sheet.ColumnCount OrElse Not rows.Columns.Contains(kv.Key) Then Continue For
                Dim v = If(dr(kv.Key) Is DBNull.Value, "", dr(kv.Key).ToString())
                ' Empty or DBNull values write nothing, so those cells stay cleared from the first
                ' pass.
                If v <> "" Then sheet.Cells(target, kv.Value).Value = v
            Next
            ' Each DataRow uses exactly one sheet row, in table order.
            target += 1
        Next
    End Sub

    ' 웹 올리기용 행 표 — 차시나 학습주제가 있는 행만, _gridRow 없이
    Public Function ExtractRowsForWeb(sheet As SheetView) As DataTable
        If sheet Is Nothing Then Return ExtractRowsFromGrid(Nothing, False)
        ' The column count picks the layout: a sheet with 60 or fewer columns is read with the
        ' changche map, starting at row 1.
        Dim dt = ExtractRowsFromGrid(sheet, sheet.ColumnCount <= 60)
        ' Walks backwards so RemoveAt does not shift rows that have not been checked yet; a row is
        ' dropped only when both cha and ju are blank after trimming.
        For i = dt.Rows.Count - 1 To 0 Step -1
            If dt.Rows(i)("cha").ToString().Trim() = "" AndAlso dt.Rows(i)("ju").ToString().Trim() = "" Then dt.Rows.RemoveAt(i)
        Next
        dt.Columns.Remove("_gridRow")
        Return dt
    End Function

    ' .ss7 파일 → 행 표 (앱의 추출 경로)
    Public Function ExtractRowsFromSs7(path As String, code As String) As DataTable
        Dim sp As New FpSpread()
        ' A hidden FpSpread is used only to load the file; it is disposed in Finally, and errors
        ' from Dispose are swallowed.
        sp.Visible = False : sp.Size = New Size(100, 100)
        Try
            sp.Open(path)
            ' A file with no sheets gives Nothing rather than an empty table, and only the first
            ' sheet is read.
            If sp.Sheets.Count = 0 Then Return Nothing
            Return ExtractRowsFromGrid(sp.Sheets(0), IsChangcheCode(code))
        Finally
            Try : sp.Dispose() : Catch : End Try
        End Try
    End Function

    ' 로컬 출판사 이름 → 웹 버전 이름 (국정·빈값은 '기본')
    Public Function ToWebPublisher(pub As String) As String
        Dim p = If(pub, "").Trim()
        ' The comparison runs on the trimmed value, so " 국정 " also maps to 기본, and other names
        ' come back trimmed.
        Return If(p = "" OrElse p = "국정", "기본", p)
    End Function

    Public Function FormTemplatePath(isChangche As Boolean) As String
        ' Only Item1 of the tuple from FormTemplateFile is used.
        Return FormTemplateFile(isChangche).Item1
    End Function

#End Region

#Region " 교육과정2 자동 채움 (웹 우선, 로컬 원본 다음) "

    ''' <summary>
    ''' 한 과목·학기의 교육과정2가 비었으면 웹 원본(출판사)을 양식에 채워 저장하고, 웹에 없으면 로컬 원본으로 채운다.
    ''' 새로 채웠으면 True.
    ''' </summary>
    Public Function AutoFillSubjectWebFirst(grade As Integer, 학기 As String, code As String, 교과명 As String, pub As String, year As String) As Boolean
        Dim existing = Data.EasyEduDb.Get교육과정2(grade, 학기, code, year)
        ' Stored data longer than 100 characters counts as already filled and returns False
        ' without any web or DB write; Nothing or shorter data counts as empty.
        If existing IsNot Nothing AndAlso existing.Length > 100 Then Return False
        Try
            If EduApiClient.UseServerApi() Then
                ' The web lookup uses the publisher normalized by ToWebPublisher.
                Dim res = EduApiClient.CurriGet(grade, 학기, code, ToWebPublisher(pub), year)
                If res IsNot Nothing AndAlso res.Item1 IsNot Nothing AndAlso res.Item1.Rows.Count > 0 Then
                    Dim isChangche = IsChangcheCode(code)
                    Dim tpl = FormTemplatePath(isChangche)
                    If File.Exists(tpl) Then
                        Dim sp As New FpSpread()
                        sp.Visible = False : sp.Size = New Size(100, 100)
                        Try
                            sp.Open(tpl)
                            If sp.Sheets.Count > 0 Then
                                ' Web rows are laid onto a fresh copy of the form template read
                                ' from disk, with no skip rows, then the first sheet is turned
                                ' into JSON for the save.
                                ApplyRowsToGrid(sp.Sheets(0), res.Item1, isChangche, Nothing)
                                Dim json = CurriculumGridJson.SheetToJson(sp.Sheets(0), 0, -1)
                                ' Only a True save ends here. A False save, empty web rows, a
                                ' missing template or any exception falls through to the local
                                ' original.
                                If Data.EasyEduDb.AutoFill교육과정2FromJson(grade, 학기, code, 교과명, year, json) Then Return True
                            End If
                        Finally
                            Try : sp.Dispose() : Catch : End Try
                        End Try
                    End If
                End If
            End If
        Catch ex As Exception
            Debug.WriteLine("AutoFillSubjectWebFirst 웹: " & ex.Message)
        End Try
        ' The local fallback gets pub only trimmed, not mapped through ToWebPublisher.
        Return Data.EasyEduDb.AutoFill교육과정2FromOriginal(grade, 학기, code, 교과명, If(pub, "").Trim(), year)
    End Function

    ''' <summary>
    ''' 학년의 과목(화이트리스트) × 1·2학기 가운데 비어 있는 교육과정2를 채운다. 검인정 과목은 학교가 고른 출판사로,
    ''' 나머지는 '기본'으로. 채운 (교과코드, 학기) 목록을 돌려준다.
    ''' </summary>
    Public Function AutoFillGradeFromWeb(grade As Integer, year As String) As List(Of Tuple(Of String, String))
        Dim filled As New List(Of Tuple(Of String, String))
        For Each 학기 In {"1학기", "2학기"}
            For Each code In GetCurriWhitelist(grade)
                Dim pub As String = "기본"
                ' For codes in AutoFillTextbookCodes the school's choice is required. Without a
                ' choice the subject is skipped entirely, neither web nor local.
                If AutoFillTextbookCodes.Contains(code) Then
                    pub = If(Data.EasyEduDb.Get학교검인정선택(grade, 학기, code, year), "").Trim()
                    If pub = "" Then Continue For
                End If
                Try
                    ' Each subject has its own Try, so one failure does not stop the rest, and
                    ' only subjects that report a new fill are added to the list.
                    If AutoFillSubjectWebFirst(grade, 학기, code, CurriculumSampleMigrator.GetSubjectFullName(code), pub, year) Then filled.Add(Tuple.Create(code, 학기))
                Catch ex As Exception
                    Debug.WriteLine("AutoFillGradeFromWeb " & code & ": " & ex.Message)
                End Try
            Next
        Next
        Return filled
    End Function

#End Region

End Module
End Namespace
