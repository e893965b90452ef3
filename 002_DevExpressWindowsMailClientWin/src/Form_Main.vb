' Keeps a class roster as an in-memory grid of string rows that mirrors the 학반 table of EasyEduDb,
' next to a module of shared form state. RosterSheet loads the table on first access and exposes
' cells through a Row/Col cursor or SetText. It deletes rows through Action and writes the whole
' grid back in SaveToFile, which saves each row, removes database rows absent from the grid and
' compares homeroom ids against the server roster. Row -1000 addresses a separate header array,
' whose columns 12 to 14 feed the current-class settings. Form_Main holds one shared RosterSheet
' and checks whether the server has a password for the selected class.
Imports System.Data
Imports System.Windows.Forms
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Public Class RosterSheet
    ''' <summary>
    ''' Each entry is one 1-based grid row of MAX_COLS+1 strings. Column 1 is the label, 2 the grade
    ''' or category, 3 the class or name and 4 the teacher name; SortRows drops any row whose label
    ''' is empty.
    ''' </summary>
    Private ReadOnly _rows As New List(Of String())
    ''' <summary>
    ''' Header cells, addressed through row -1000; unlike data rows, column 0 is usable here.
    ''' </summary>
    Private ReadOnly _header(0 To MAX_COLS) As String
    Private Const MAX_COLS As Integer = 16

    Private _row As Integer, _col As Integer, _action As Integer
    Private _loaded As Boolean = False

    Public Sub New()
        For i = 0 To MAX_COLS : _header(i) = "" : Next

        ' Loading in the constructor means the database is read as soon as an instance is built,
        ' for example when Form_Main is first used.
        EnsureLoaded()
    End Sub

    Public Property Row As Integer
        Get
            Return _row
        End Get
        Set(value As Integer)
            _row = value
        End Set
    End Property
    Public Property Col As Integer
        Get
            Return _col
        End Get
        Set(value As Integer)
            _col = value
        End Set
    End Property
    Public Property Text As String
        Get
            ' Reads at the cursor; with Row = -1000 this reads the header instead of a grid row.
            Return GetCell(_col, _row)
        End Get
        Set(value As String)
            SetCell(_col, _row, value)
        End Set
    End Property

    Public Property Action As Integer
        Get
            Return _action
        End Get
        Set(value As Integer)
            _action = value
            ' Only 0 triggers a delete of the row under the cursor, including its database record
            ' when the row yields a key; other values are just stored.
            If value = 0 Then
                DeleteRow(_row)
            End If
        End Set
    End Property

    Public ReadOnly Property MaxRows As Integer
        Get
            EnsureLoaded()
            Return _rows.Count
        End Get
    End Property

    Public ReadOnly Property MaxCols As Integer
        Get
            Return MAX_COLS
        End Get
    End Property

    Public Sub SetText(c As Integer, r As Integer, s As String)
        SetCell(c, r, s)
    End Sub

    ' Sort keeps its own fixed order (grade, class, label), so the keys set here are not used.
    Public WriteOnly Property SortKey(index As Integer) As Integer
        Set(value As Integer)
        End Set
    End Property

    Public WriteOnly Property SortKeyOrder(index As Integer) As Integer
        Set(value As Integer)
        End Set
    End Property

    ''' <summary>
    ''' All seven arguments are ignored: the rows are resorted by SortRows and True is returned in
    ''' every case.
    ''' </summary>
    Public Function Sort(a As Integer, b As Integer, c As Integer, d As Integer, e As Integer, f As Integer, g As Integer) As Boolean
        SortRows()

        Return True
    End Function

    ''' <summary>
    ''' path and flag are not used; everything goes to EasyEduDb. Each stage swallows or logs its
    ''' own errors and the function returns True regardless, so a caller cannot tell a failed save
    ''' from a good one.
    ''' </summary>
    Public Function SaveToFile(path As String, flag As Boolean) As Boolean
        Try
            EnsureLoaded()

            Try
                EasyEduDb.SetSetting("현재학년", _header(12) & "")
                EasyEduDb.SetSetting("현재반", _header(13) & "")
                EasyEduDb.SetSetting("교사명", _header(14) & "")
            Catch
            End Try

            ' The header is turned into an id: header 12 "3" and 13 "2" give "3-2", while 12
            ' "비교과", 13 "" and 14 "N" give "비-N". An empty id leaves the stored setting untouched.
            Dim 학반아이디 As String = 학반아이디만들기(Safe헤더(12), Safe헤더(13), Safe헤더(14))
            If 학반아이디 <> "" Then
                Try
                    EasyEduDb.SetSetting("현재학반아이디", 학반아이디)
                Catch
                End Try
            End If

            ' keys collects every id saved in the loop and drives the deletion pass; 담임들 holds
            ' only homeroom ids for the server check.
            Dim keys As New HashSet(Of String)
            Dim 담임들 As New List(Of String)

            For Each arr As String() In _rows
                Dim 학년Str As String = Safe(arr, 2).Trim
                Dim 반Str As String = Safe(arr, 3).Trim
                Dim 이름 As String = Safe(arr, 4).Trim

                Dim 구분 As String, 학년뉴 As Integer, 반뉴 As Integer, 교사Key As String

                Dim 학년 As Integer
                ' A numeric grade of 1 to 6 makes a homeroom row: grade "3" and class "2" give key
                ' "3-2", saved with grade 3 and class 2. Other categories save 0/0 and build the
                ' key from the name, e.g. 교직원 with name N and column 3 R gives "N[R]".
                If Integer.TryParse(학년Str, 학년) AndAlso 학년 >= 1 AndAlso 학년 <= 6 Then
                    Dim 반 As Integer
                    If Not Integer.TryParse(반Str, 반) Then Continue For

                    구분 = "담임" : 학년뉴 = 학년 : 반뉴 = 반
                    교사Key = 학년뉴 & "-" & 반뉴
                ElseIf 학년Str = "전담" Then
                    구분 = "전담" : 학년뉴 = 0 : 반뉴 = 0 : 교사Key = "전-" & 이름
                ElseIf 학년Str = "비교과" Then
                    구분 = "비교과" : 학년뉴 = 0 : 반뉴 = 0 : 교사Key = "비-" & 이름
                ElseIf 학년Str = "교직원" Then
                    구분 = "교직원" : 학년뉴 = 0 : 반뉴 = 0 : 교사Key = 이름 & "[" & 반Str & "]"
                Else
                    ' Unrecognised rows are skipped and never reach keys, so a database row with
                    ' their id is removed in the deletion pass.
                    Continue For
                End If

                If 교사Key.Trim = "" OrElse 교사Key = "-" Then Continue For

                keys.Add(교사Key)

                '비번 보존: 기존 학반에 비번이 설정돼 있으면 그대로 가져온다.
                Dim 비번사용 As Boolean = False
                Dim 비번 As String = ""
                Dim 기존있음 As Boolean = False
                Try
                    ' Password fields are copied from the stored row. If the lookup throws, the
                    ' row is saved with the password off and empty.
                    Dim 기존Row As DataRow = EasyEduDb.Get학반ById(교사Key)
                    If 기존Row IsNot Nothing Then
                        기존있음 = True
                        비번사용 = (Convert.ToInt32(기존Row("비번사용")) <> 0)
                        비번 = Convert.ToString(기존Row("비번"))
                    End If
                Catch
                End Try

                ' Saving is per key, so two grid rows that produce the same key write to the same
                ' id, the later row last.
                EasyEduDb.Save학반ById(교사Key, 학년뉴, 반뉴, 이름, 구분, 비번사용, 비번)

                If 구분 = "담임" Then 담임들.Add(교사Key)
            Next

            '헤더(그리드) 행에 없는 DB 학반 제거
            Try
                ' Any database id not produced in the loop is deleted, so saving an empty grid
                ' clears the table; failures here are ignored.
                Dim db학반 As DataTable = EasyEduDb.Get학반목록()
                For Each dbRow As DataRow In db학반.Rows
                    Dim 아이디 As String = Convert.ToString(dbRow("아이디"))
                    If Not keys.Contains(아이디) Then
                        EasyEduDb.Delete학반ById(아이디)
                    End If
                Next
            Catch
            End Try

            '[서버 매칭] 내 컴퓨터 등록(DB)이 정본 — 서버에 없는 반은 로컬 유지(차단/삭제하지 않음)
            Try
                Dim 서버명부 As HashSet(Of String) = RosterLocalSync.서버명부아이디()
                ' A missing or empty server set skips the check. Only homeroom keys are compared,
                ' and the message is informational: nothing is undone.
                If 서버명부 IsNot Nothing AndAlso 서버명부.Count > 0 Then
                    Dim 서버없음 As New List(Of String)
                    For Each 아이디 As String In 담임들
                        If Not 서버명부.Contains(아이디) Then 서버없음.Add(아이디)
                    Next
                    If 서버없음.Count > 0 Then
                        EduMsg.Show("서버 학교 명부에 없는 반이 있습니다: " & String.Join(", ", 서버없음) & vbCrLf &
                                     "저장은 되었습니다(내 컴퓨터 등록이 정본). 학교 명부는 [학년초 설정 > 학반/전담/비교과 편성]에서 확인해 주세요.",
                                     "서버 명부 확인", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            Catch
            End Try
        Catch ex As Exception
            LogError("SaveToFile", ex)
        End Try

        Return True
    End Function

    Private Function Safe헤더(i As Integer) As String
        ' Out-of-range indexes and Nothing read as "", and values come back trimmed.
        If i < 0 OrElse i > MAX_COLS OrElse _header(i) Is Nothing Then Return ""
        Return _header(i).Trim
    End Function

    ''' <summary>
    ''' For 전담 and 비교과 the column-13 value wins over the name, so ("전담", "", "N") gives "전-N" and
    ''' ("전담", "R", "N") gives "전-R". A homeroom also needs a class of at least 1.
    ''' </summary>
    Private Function 학반아이디만들기(구분Str As String, 반Str As String, 이름 As String) As String
        Dim 학년 As Integer
        If Integer.TryParse(구분Str, 학년) AndAlso 학년 >= 1 AndAlso 학년 <= 6 Then
            Dim 반 As Integer
            If Integer.TryParse(반Str, 반) AndAlso 반 >= 1 Then Return 학년 & "-" & 반
            Return ""
        End If
        If 구분Str = "전담" Then Return If(반Str <> "", "전-" & 반Str, If(이름 <> "", "전-" & 이름, ""))
        If 구분Str = "비교과" Then Return If(반Str <> "", "비-" & 반Str, If(이름 <> "", "비-" & 이름, ""))
        If 구분Str = "교직원" Then Return If(이름 <> "", 이름 & "[" & 반Str & "]", "")
        Return ""
    End Function

    Public Sub LoadFromFile(path As String)
        ' path is ignored; clearing the flag forces a fresh read from the database, discarding
        ' grid edits not yet saved.
        _loaded = False
        EnsureLoaded()
    End Sub

    Private Sub EnsureLoaded()
        If _loaded Then Return
        ' The flag is set before loading and cleared again when the load fails, so the next
        ' access retries it.
        _loaded = True
        Try
            EnsureDb()
            ' Cleared so a reload replaces the grid rather than appending to it.
            _rows.Clear()

            Dim dt As DataTable = EasyEduDb.Get학반목록()

            For Each row As DataRow In dt.Rows
                Dim 학년 As String = Convert.ToString(row("학년"))
                Dim 반 As String = Convert.ToString(row("반"))
                Dim 교사명 As String = Convert.ToString(row("교사명"))
                Dim 구분 As String = Convert.ToString(row("구분"))
                Dim 아이디 As String = Convert.ToString(row("아이디"))

                Dim 학반 As String, 구분뉴 As String, 반뉴 As String
                ' A homeroom with grade "3" and class "2" becomes label "3학년2반" with columns 2 =
                ' "3" and 3 = "2". A 전담 teacher N becomes label "전담학년N반" with N in both columns 3
                ' and 4.
                If 구분 = "전담" Then
                    구분뉴 = "전담" : 반뉴 = 교사명 : 학반 = "전담학년" & 교사명 & "반"
                ElseIf 구분 = "비교과" Then
                    구분뉴 = "비교과" : 반뉴 = 교사명 : 학반 = "비교과학년" & 교사명 & "반"
                ElseIf 구분 = "교직원" Then
                    Dim 반이름 As String = ""
                    ' For id "ab[cd]": ss = 2, se = 5, Substring(3, 2) = "cd". Without a bracket
                    ' pair the name stays empty.
                    Dim ss = 아이디.IndexOf("["c)
                    Dim se = 아이디.IndexOf("]"c)
                    If ss >= 0 AndAlso se > ss Then 반이름 = 아이디.Substring(ss + 1, se - ss - 1)
                    구분뉴 = "교직원" : 반뉴 = 반이름 : 학반 = 교사명 & "[" & 반이름 & "]"
                Else
                    구분뉴 = 학년 : 반뉴 = 반 : 학반 = 학년 & "학년" & 반 & "반"
                End If

                Dim arr(0 To MAX_COLS) As String
                For i = 0 To MAX_COLS : arr(i) = "" : Next
                ' Columns 1 and 5 both carry the label.
                arr(1) = 학반 : arr(2) = 구분뉴 : arr(3) = 반뉴 : arr(4) = 교사명
                arr(5) = 학반

                _rows.Add(arr)
            Next

            ' Sorting here also drops any loaded row whose label came out empty.
            SortRows()

        Catch ex As Exception
            _loaded = False
            LogError("EnsureLoaded", ex)
        End Try
    End Sub

    Private Sub EnsureDb()
        Try
            ' Initialises only when no path is set yet; a failure is logged and the caller carries
            ' on.
            If String.IsNullOrEmpty(EasyEduDb.DbPath) Then EasyEduDb.Initialize(AppSettings.GetBasePath())
        Catch ex As Exception
            LogError("EnsureDb", ex)
        End Try
    End Sub

    Private Function RowArr(r As Integer) As String()
        EnsureLoaded()
        ' Rows are 1-based. Out-of-range rows give Nothing, which GetCell reads as "" and
        ' DeleteRow treats as nothing to do.
        If r < 1 OrElse r > _rows.Count Then Return Nothing
        Return _rows(r - 1)
    End Function

    Private Function EnsureRow(r As Integer) As String()
        EnsureLoaded()

        ' Writing row 5 into a 2-row grid appends blank rows 3 to 5. Such rows vanish on the next
        ' SortRows unless column 1 is filled.
        While _rows.Count < r
            Dim arr(0 To MAX_COLS) As String
            For i = 0 To MAX_COLS : arr(i) = "" : Next
            _rows.Add(arr)
        End While
        Return _rows(r - 1)
    End Function

    Private Function GetCell(c As Integer, r As Integer) As String
        If r = -1000 Then
            If c < 0 OrElse c > MAX_COLS Then Return ""
            Return _header(c) & ""
        End If
        Dim arr = RowArr(r)
        If arr Is Nothing Then Return ""

        ' Column 0 of a data row is never exposed and always reads as "".
        If c < 1 OrElse c > MAX_COLS Then Return ""

        Return arr(c) & ""
    End Function

    Private Sub SetCell(c As Integer, r As Integer, s As String)
        If r = -1000 Then
            If c >= 0 AndAlso c <= MAX_COLS Then _header(c) = s & ""
            Return
        End If

        If c < 1 OrElse c > MAX_COLS Then Return

        Dim arr = EnsureRow(r)
        ' Appending "" turns a Nothing value into an empty string.
        arr(c) = s & ""
    End Sub

    Private Sub DeleteRow(r As Integer)
        Dim arr = RowArr(r)

        If arr Is Nothing Then Return

        '빈 뼈대 행(추가 도중 삭제)은 DB를 건드리지 않음.
        Dim 학반ID As String = RowId(arr)
        If 학반ID <> "" Then
            Try
                EnsureDb()
                EasyEduDb.Delete학반ById(학반ID)
            Catch ex As Exception
                LogError("DeleteRow", ex)
            End Try
        End If

        ' The grid row is removed even when the database delete failed and was only logged.
        _rows.RemoveAt(r - 1)
    End Sub

    '행에 들어 있는 기존 학반아이디(키), 없으면 빈문자열.
    Private Shared Function RowId(arr() As String) As String
        ' Columns "3" and "2" give "3-2"; 전담 with name N gives "전-N". A non-numeric class on a
        ' homeroom row gives "".
        Dim 학년 = Safe(arr, 2).Trim
        Dim 반 = Safe(arr, 3).Trim
        Dim 이름 = Safe(arr, 4).Trim

        Dim 학년값 As Integer
        If Integer.TryParse(학년, 학년값) AndAlso 학년값 >= 1 AndAlso 학년값 <= 6 Then
            Dim 반값 As Integer
            If Not Integer.TryParse(반, 반값) Then Return ""
            Return 학년값 & "-" & 반값
        End If
        If 학년 = "전담" Then Return "전-" & 이름
        If 학년 = "비교과" Then Return "비-" & 이름
        If 학년 = "교직원" Then Return 이름 & "[" & 반 & "]"
        Return ""
    End Function

    Private Sub SortRows()
        ' Iterating backwards keeps RemoveAt from shifting indexes not yet visited.
        For i = _rows.Count - 1 To 0 Step -1
            If Safe(_rows(i), 1).Trim = "" Then
                _rows.RemoveAt(i)
            End If
        Next

        ' Rows order by grade, then class, then label. Category rows have a non-numeric grade, so
        ' they sort after grades 1 to 6. Their column 3 is usually a name, which also parses to
        ' MaxValue, so they fall back to label order. List.Sort is not stable.
        _rows.Sort(Function(x As String(), y As String())
                       Dim 학년X = ParseSort(Safe(x, 2))
                       Dim 학년Y = ParseSort(Safe(y, 2))
                       If 학년X <> 학년Y Then Return 학년X.CompareTo(학년Y)
                       Dim 반X = ParseSort(Safe(x, 3))
                       Dim 반Y = ParseSort(Safe(y, 3))
                       If 반X <> 반Y Then Return 반X.CompareTo(반Y)
                       Return String.Compare(Safe(x, 1), Safe(y, 1))
                   End Function)
    End Sub

    Private Shared Function ParseSort(s As String) As Integer
        Dim v As Integer
        ' "3" gives 3; "전담" or "" gives Integer.MaxValue.
        If Integer.TryParse((s & "").Trim, v) Then Return v
        Return Integer.MaxValue
    End Function

    Private Shared Function Safe(arr() As String, i As Integer) As String
        ' Out-of-range indexes, a Nothing array or a Nothing cell all read as "".
        If arr Is Nothing OrElse i < 0 OrElse i >= arr.Length Then Return ""
        Return If(arr(i), "")
    End Function

    Private Shared Sub LogError(where As String, ex As Exception)
        Try
            Dim path = IO.Path.Combine(Application.StartupPath, "error.log")
            ' Appends one timestamped line to error.log in the startup folder; a failure to write
            ' the log is swallowed.
            IO.File.AppendAllText(path, DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " [RosterSheet." & where & "] " & ex.Message & Environment.NewLine)
        Catch
        End Try
    End Sub

End Class

''' <summary>
''' Holds a selected text and a list of items; nothing links the two.
''' </summary>
Public Class ComboState
    Public Property Text As String = ""

    Public ReadOnly Items As New List(Of String)
End Class

''' <summary>
''' Holds a text value and a visibility flag, with no behaviour.
''' </summary>
Public Class TextVisibility
    Public Property Text As String = ""

    Public Property Visible As Boolean = True
End Class

Public Module Form_Main
    ''' <summary>
    ''' Built when the module is first used, which loads the roster from the database through the
    ''' constructor.
    ''' </summary>
    Public ReadOnly Roster As New RosterSheet

    Public ReadOnly Tschoolsido As New TextVisibility
    Public ReadOnly CmbNum As New ComboState
    Public ReadOnly Tname As New TextVisibility
    Public ReadOnly tPass As New TextVisibility
    Property Visible As Boolean = True

    Public Sub Show()
    End Sub

    ' 학반(CmbNum)의 비밀번호가 서버에 있는지 보고, 있으면 저장해 둔 비밀번호를 tPass 에 채운다
    ' (Form_Sido.비번존재확인과 같은 확인). 사용권한 확인은 Form_Sido.사용권한확인이 한다.
    Public Sub 비번존재확인()
        학반아이디 = CmbNum.Text
        ' Zero shows a message; zero or a negative result clears the stored value named 적용년도 &
        ' 학반아이디. A positive result reads that value into tPass. Both paths use the same key, e.g.
        ' 적용년도 "Y" with id "3-2" gives "Y3-2".
        Dim 결과 As Integer = EzAccountClient.ExistsAt(시도명, 학교명, 학반아이디)
        If 결과 <= 0 Then
            If 결과 = 0 Then EduMsg.Show("비밀번호가 존재하지 않음")
            WriteData("Software\LanlenixInfo\LanlenixTogether", 적용년도 & 학반아이디, "")
        Else
            tPass.Text = ReadData("Software\LanlenixInfo\LanlenixTogether", 적용년도 & 학반아이디, "")
        End If
    End Sub

    Public Sub 비번확인하기(data As String)
    End Sub

End Module
