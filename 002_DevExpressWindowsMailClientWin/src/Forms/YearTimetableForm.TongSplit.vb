' Rewrites the 바/슬/즐/통 cells of the active timetable sheet into the 바/슬/즐 order fetched for each
' semester, or shades them when the split option is off. ConvertTongToBarSeulJeul gathers the
' cells for each semester and builds a position signature for each semester. It then decides
' whether to relay the order, using the stored signatures and the first-scan and force flags, and
' 통깔기 writes the values. Force통다시깔기 sets the force flag and clears the order cache before taking
' the same path.
Imports System.Text
Imports FarPoint.Win.Spread

Namespace Forms
Partial Public Class YearTimetableForm
    Inherits EduXtraForm

    ''' <summary>
    ''' Adds one to the count for k in _통진단, so a missing key starts at 1.
    ''' </summary>
    Private Sub 진단올림(k As String)
        Dim c = 0 : _통진단.TryGetValue(k, c) : _통진단(k) = c + 1
    End Sub
    Private Function 진단값(k As String) As Integer
        Dim c = 0 : If _통진단.TryGetValue(k, c) Then Return c Else Return 0
    End Function
    ''' <summary>
    ''' Trims the input, treating null as empty, and maps the short, medium and full spelling of
    ''' each subject to its one-letter form; any other text gives "".
    ''' </summary>
    Private Shared Function 통교과글자(v As String) As String
        Dim s = If(v, "").Trim
        If s = "바" OrElse s = "바생" OrElse s = "바른생활" Then Return "바"
        If s = "슬" OrElse s = "슬생" OrElse s = "슬기로운생활" Then Return "슬"
        If s = "즐" OrElse s = "즐생" OrElse s = "즐거운생활" Then Return "즐"
        Return ""
    End Function


    ''' <summary>
    ''' Compares the sheet text with the expected order position by position, over the shorter list
    ''' only. Example: cells showing 바, 슬 against 바, 즐, 슬 compare two positions and return True at
    ''' the second.
    ''' </summary>
    Private Function 통차례어긋남(s As SheetView, cells As List(Of Integer()), seq As List(Of String)) As Boolean
        If cells Is Nothing OrElse cells.Count = 0 Then Return False
        If seq Is Nothing OrElse seq.Count = 0 Then Return False   ' 차례를 못 구하면 믿을 근거 없음
        Dim n = Math.Min(cells.Count, seq.Count)
        For i = 0 To n - 1
            Dim cur = SafeGetText(s, cells(i)(0), cells(i)(1)).Trim
            If cur <> seq(i) Then Return True
        Next
        Return False
    End Function


    Private Sub Force통다시깔기()
        _통강제 = True
        ' Clearing the cache makes the next lookup rebuild the order, and the flag makes the pass
        ' relay every semester that has cells.
        _통차례캐시.Clear()
        ConvertTongToBarSeulJeul()
    End Sub

    ''' <summary>
    ''' 통합 교과 칸에 바/슬/즐 차례를 학기별로 깐다.
    ''' 칸 자리나 차례가 달라졌을 때만 다시 깔고, 옵션이 꺼져 있으면 통합 음영을 칠한다.
    ''' </summary>
    Private Sub ConvertTongToBarSeulJeul()
        ' 3학년 이상이면 하지 않는다.
        If thak > 2 Then Return

        Dim renderOnly = Not AppSettings.gBaSeulJeulSplit ' 옵션이 꺼져 있으면 음영을 칠한다
        If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return
        Dim sheet = Spread.ActiveSheet

        ' 학기별로 칸 자리와 교과 차례를 따로 모은다
        Dim tag1 As String = "", tag2 As String = ""
        Dim seq1 = Get통교과차례("1학기", tag1), seq2 = Get통교과차례("2학기", tag2)

        ' 전담교과 칸은 건너뛴다
        Dim 전담맵 = If(전담옛방식, New Dictionary(Of String, Tuple(Of String, String, String))(), 전담칸맵(sheet))
        ' sepRow decides the semester only when hakki is neither 1학기 nor 2학기; a value below 2 puts
        ' every row in semester 1.
        Dim sepRow = FindSem2SeparatorRow(sheet)

        Dim cells1 As New List(Of Integer())(), cells2 As New List(Of Integer())()
        ' A signature lists each collected cell as "r,c;", e.g. "3,8;3,9;", so moving, adding or
        ' removing any cell changes it.
        Dim sig1 As New StringBuilder(), sig2 As New StringBuilder()
        Dim hasSem1 As Boolean = False, hasSem2 As Boolean = False
        Dim anyTong As Boolean = False
        Dim do1 As Boolean, do2 As Boolean
        Dim placed1 As List(Of String), placed2 As List(Of String)

        ' Rows 0 and 1 are never scanned.
        For r = 2 To sheet.RowCount - 1
            If Not sheet.Rows(r).Visible Then Continue For
            Dim z = If(sheet.Cells(r, 0).Tag, "").ToString
            If z = "summary" OrElse z = "sem2_separator" Then Continue For
            Dim sem As Integer
            If hakki = "1학기" Then
                sem = 1
            ElseIf hakki = "2학기" Then
                sem = 2
            Else
                ' 전체 표: 분리선 뒤=2학기, 그 밖=1학기
                sem = If(sepRow >= 2 AndAlso r > sepRow, 2, 1)
            End If
            If sem = 1 Then hasSem1 = True Else hasSem2 = True
            ' Only columns 8 to 67 are scanned, stopping early on a narrower sheet.
            For c = 8 To 67
                If c >= sheet.ColumnCount Then Exit For
                Dim t = If(sheet.Cells(r, c).Tag, "").ToString
                If t = "fixed" OrElse t = "holiday" OrElse t = "eventday" OrElse t = "vacation" Then Continue For
                ' When 전담옛방식 is set, the map is empty and the tag check is skipped, so 전담 cells
                ' are collected too.
                If Not 전담옛방식 AndAlso (t = "jeondam" OrElse 전담맵.ContainsKey(r & "," & c)) Then Continue For
                Dim vv = SafeGetText(sheet, r, c).Trim
                If vv = "바" OrElse vv = "슬" OrElse vv = "즐" OrElse vv = "통" Then
                    If vv = "통" Then anyTong = True
                    If sem = 1 Then
                        cells1.Add(New Integer() {r, c})
                        sig1.Append(r).Append(",").Append(c).Append(";")
                    Else
                        cells2.Add(New Integer() {r, c})
                        sig2.Append(r).Append(",").Append(c).Append(";")
                    End If
                End If
            Next
        Next

        do1 = False
        do2 = False
        ' With the split option on, do1 and do2 stay False, so 통깔기 fills only cells still showing
        ' 통.
        If AppSettings.gBaSeulJeulSplit Then
            _통강제 = False : _통첫훑기완료 = True
        ElseIf _통강제 Then
            _통강제 = False : _통첫훑기완료 = True
            do1 = hasSem1 : do2 = hasSem2
        ElseIf Not _통첫훑기완료 Then
            _통첫훑기완료 = True
            do1 = hasSem1 AndAlso (anyTong OrElse 통차례어긋남(sheet, cells1, seq1))
            do2 = hasSem2 AndAlso (anyTong OrElse 통차례어긋남(sheet, cells2, seq2))
        Else
            ' 칸 자리가 바뀌었거나 차례가 어긋났을 때만 다시 깐다
            If hasSem1 Then do1 = sig1.ToString <> _통자리서명1 OrElse 통차례어긋남(sheet, cells1, seq1)
            If hasSem2 Then do2 = sig2.ToString <> _통자리서명2 OrElse 통차례어긋남(sheet, cells2, seq2)
        End If
        ' A remaining 통 overrides the earlier decision: the orders are refetched and every
        ' semester with rows is relaid.
        If anyTong AndAlso Not AppSettings.gBaSeulJeulSplit Then       ' 아직 '통'인 칸이 있으면 차례를 새로 구해 다시 깐다
            _통차례캐시.Clear()
            seq1 = Get통교과차례("1학기", tag1) : seq2 = Get통교과차례("2학기", tag2)
            If hasSem1 Then do1 = True
            If hasSem2 Then do2 = True
        End If
        ' A semester with no rows keeps its old signature.
        If hasSem1 Then _통자리서명1 = sig1.ToString
        If hasSem2 Then _통자리서명2 = sig2.ToString

        ' _통부족칸 is reset on each pass, but _통복구칸 is never reset here.
        _통부족칸 = 0
        placed1 = New List(Of String)()
        placed2 = New List(Of String)()
        통깔기(sheet, cells1, seq1, do1, renderOnly, placed1)
        통깔기(sheet, cells2, seq2, do2, renderOnly, placed2)

        ' 안내띠 갱신(실패해도 조용히 넘어간다)
        Try : 안내띠갱신() : Catch : End Try


        _통마지막로그 = String.Format("1학기: 칸 {0} / 차시 {1} ({2}) 다시깔기={3}", cells1.Count, seq1.Count, tag1, do1) & vbCrLf &
                        String.Format("2학기: 칸 {0} / 차시 {1} ({2}) 다시깔기={3}", cells2.Count, seq2.Count, tag2, do2) & vbCrLf &
                        String.Format("모자라 '통'으로 남긴 칸: {0}", _통부족칸)

        ' 칸 나누기 진단(환경변수 EASYEDU_TONGSEQ=1일 때만)
        If Environment.GetEnvironmentVariable("EASYEDU_TONGSEQ") = "1" Then
            Try
                ' Errors from the dump are swallowed, so the diagnostics never stop the
                ' conversion.
                Dump통나누기(sheet, seq1, seq2, placed1, placed2, tag1, tag2,
                      cells1.Count, cells2.Count)
            Catch
            End Try
        End If
    End Sub

    Private Sub 통깔기(s As SheetView, cells As List(Of Integer()), seq As List(Of String),
                        relay As Boolean, 음영칠하기 As Boolean, 놓인 As List(Of String))
        ' k advances for every cell, including untouched ones, so cell i always pairs with seq(i).
        ' Example: with five cells, a three-item order and relay on, the last two cells get 통 and
        ' _통부족칸 rises by 2.
        Dim k = 0
        For Each c In cells
            Dim r = c(0), col = c(1)
            Dim cur = SafeGetText(s, r, col).Trim
            Dim nv = cur
            ' relay가 켜져 있거나 아직 '통'인 칸은 차례대로 채운다.
            If relay OrElse cur = "통" Then
                If k < seq.Count Then
                    nv = seq(k)
                    If nv <> cur Then _통복구칸 += 1   ' 값이 바뀐 칸 수 기록
                Else
                    nv = "통"                        ' 모자라면 '통'으로 남긴다
                    _통부족칸 += 1
                End If
                If nv <> cur Then s.Cells(r, col).Value = nv
            End If
            놓인.Add(nv)
            ' Every collected cell is shaded, including ones already showing 바, 슬 or 즐.
            If 음영칠하기 Then s.Cells(r, col).BackColor = AppSettings.ClrTonghapBg  ' 통합 음영
            k += 1
        Next
    End Sub

End Class
End Namespace
