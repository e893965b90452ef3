' Keeps a per-user timetable mode flag in the HKCU registry and per-class option values keyed by
' year, semester, grade and class. SyncFromSaved and SaveOption both end by rewriting the shared
' flag through Set기존형태, so Is기존형태 and ModeName reflect the class most recently loaded or saved.
' Listeners learn of a change only when a caller invokes NotifyModeChanged. FixedAccumUpTo counts
' fixed-period rows per subject code up to a cutoff date, then adds per-subject corrections that
' Load누계보정 and Save누계보정 keep in the settings table.
Imports Microsoft.Win32

Namespace Modules.Weekly
Public Module WeeklyMode

    Private Const REG As String = "Software\LanlenixInfo\LanlenixTogether"
    Private Const REG_FORM_ROOT As String = "Software\LanlenixInfo\LanlenixTogether\주간형태"
    ''' <summary>
    ''' A missing value falls back to "연간동일", and a registry error gives False, so the default mode
    ''' is the fixed one.
    ''' </summary>
    Public Function Is기존형태() As Boolean
        Try
            Dim v = TryCast(Registry.GetValue("HKEY_CURRENT_USER\" & REG, "주안형태", "연간동일"), String)
            Return v = "기존형태"
        Catch
            Return False
        End Try
    End Function

    Public Sub Set기존형태(ByVal 켜기 As Boolean)
        Try
            Registry.SetValue("HKEY_CURRENT_USER\" & REG, "주안형태",
                              If(켜기, "기존형태", "연간동일"))
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' The per-class value is treated as 3 or anything else: a missing key, a non-number or 4 all
    ''' turn the flag off, and that result is written back to the shared flag.
    ''' </summary>
    Public Function SyncFromSaved(ByVal 연도 As String, ByVal 학기 As String, ByVal 학년 As Integer, ByVal 반 As Integer) As Boolean
        Dim isOldForm As Boolean = False
        Try
            Dim key2026 As String = $"{REG_FORM_ROOT}\{연도}_{학기}_{학년}_{반}"
            Dim raw As Object =
            Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\" & key2026, "옵션", Nothing)
            Dim v As Integer = 0
            If raw IsNot Nothing AndAlso Integer.TryParse(raw.ToString(), v) Then
                isOldForm = (v = 3)
            End If
        Catch
        End Try
        Set기존형태(isOldForm)
        Return isOldForm
    End Function

    ''' <summary>
    ''' Stores 3 for 기존형태 and 4 otherwise, matching the test in SyncFromSaved.
    ''' </summary>
    Public Sub SaveOption(ByVal 연도 As String, ByVal 학기 As String,
                      ByVal 학년 As Integer, ByVal 반 As Integer,
                      ByVal 기존형태 As Boolean)
        Try
            Dim key2026 As String = $"{REG_FORM_ROOT}\{연도}_{학기}_{학년}_{반}"
            Microsoft.Win32.Registry.SetValue("HKEY_CURRENT_USER\" & key2026, "옵션",
            If(기존형태, 3, 4))
        Catch
        End Try
        Set기존형태(기존형태)
    End Sub
    Public Event 모드변경됨(ByVal origin As Object,
                          ByVal 연도 As String, ByVal 학기 As String,
                          ByVal 학년 As Integer, ByVal 반 As Integer)

    Public Sub NotifyModeChanged(ByVal origin As Object,
                                 ByVal 연도 As String, ByVal 학기 As String,
                                 ByVal 학년 As Integer, ByVal 반 As Integer)
        ' Exceptions thrown by handlers are swallowed, so they never reach the caller.
        Try
            RaiseEvent 모드변경됨(origin, 연도, 학기, 학년, 반)
        Catch
        End Try
    End Sub

    Public Function ModeName() As String
        Return If(Is기존형태(), "기존형태(한차시이동 가능)", "연간시간표와 동일(고정)")
    End Function

    ''' <summary>
    ''' If the cutoff cannot be parsed, endMdNum is 0 and no date filter applies. When the query
    ''' returns Nothing, the method returns before any corrections are added.
    ''' </summary>
    Public Function FixedAccumUpTo(ByVal 학년 As Integer, ByVal 학기 As String, ByVal 연도 As String,
                               ByVal endMd As String,
                               Optional ByVal 반 As Integer = -1) As Dictionary(Of String, Integer)
        Dim result As New Dictionary(Of String, Integer)()
        ' ★ endMd를 월일 정수로 변환 (1월·2월은 12월 뒤로 오도록 보정)
        Dim endMdNum As Integer = NormalizeMd(MdToInt(endMd))
        Try
            Dim dt As DataTable = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get교과고정시간(학년, 학기, 연도, 반)
            If dt Is Nothing Then Return result

            Dim occupied As New Dictionary(Of String, String)
            For Each r As DataRow In dt.Rows
                Dim 코드 As String = Convert.ToString(r("과목코드"))
                If String.IsNullOrEmpty(코드) Then Continue For
                ' ★ endMd 이후 날짜는 제외
                If endMdNum > 0 Then
                    Dim md As Integer = NormalizeMd(MdToInt(Convert.ToString(r("날짜"))))
                    ' Rows whose date cannot be parsed give 0 and are kept rather than excluded.
                    If md > 0 AndAlso md > endMdNum Then Continue For
                End If
                ' Keying by date and period counts each slot once. If rows repeat a slot, the last
                ' row's subject code wins.
                occupied(Convert.ToString(r("날짜")) & "|" & Convert.ToString(r("교시"))) = 코드
            Next
            For Each 코드 As String In occupied.Values
                result(코드) = If(result.ContainsKey(코드), result(코드) + 1, 1)
            Next
        Catch
        End Try
        ' 시수누계 수정(SisuNugeEditForm)에서 저장한 과목별 보정값을 더한다.
        For Each kv In Load누계보정(학년, 학기, 연도)
            ' Corrections can name subjects with no fixed rows. They are added onto 0, so a total
            ' can go negative.
            result(kv.Key) = If(result.ContainsKey(kv.Key), result(kv.Key), 0) + kv.Value
        Next
        Return result
    End Function

    Private Function 누계보정키(ByVal 학년 As Integer, ByVal 학기 As String, ByVal 연도 As String) As String
        Return "시수누계보정_" & 연도 & "_" & 학기 & "_" & 학년
    End Function

    ''' <summary>과목코드별 누계 보정값 ("국=2;수=-1" 형식으로 설정 테이블에 저장). 읽지 못하면 빈 사전.</summary>
    Public Function Load누계보정(ByVal 학년 As Integer, ByVal 학기 As String, ByVal 연도 As String) As Dictionary(Of String, Integer)
        Dim map As New Dictionary(Of String, Integer)()
        Try
            Dim raw As String = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.GetSetting(누계보정키(학년, 학기, 연도), "")
            ' Example: "국=2;수=-1" gives 국→2 and 수→-1. Parts without exactly one '=', with a blank
            ' key or with a zero or non-numeric value are skipped.
            For Each part In raw.Split(";"c)
                Dim kv = part.Split("="c)
                Dim n As Integer
                If kv.Length = 2 AndAlso kv(0).Trim() <> "" AndAlso Integer.TryParse(kv(1), n) AndAlso n <> 0 Then map(kv(0).Trim()) = n
            Next
        Catch
        End Try
        Return map
    End Function

    Public Sub Save누계보정(ByVal 학년 As Integer, ByVal 학기 As String, ByVal 연도 As String, ByVal 보정 As Dictionary(Of String, Integer))
        ' Zero entries are dropped, so an all-zero dictionary saves an empty string, which loads
        ' back as an empty map.
        DevExpress.WindowsMailClient.Win.Data.EasyEduDb.SetSetting(누계보정키(학년, 학기, 연도),
            String.Join(";", 보정.Where(Function(kv) kv.Value <> 0).Select(Function(kv) kv.Key & "=" & kv.Value)))
    End Sub
    ''' <summary>
    ''' Accepts "YYYY.MM.DD", "YYYY-MM-DD", "M-d" and "MM.DD". For example, "2025-03-05" and "3-5"
    ''' both give 305. Any parse failure or out-of-range part gives 0.
    ''' </summary>
    Private Function MdToInt(ByVal dateStr As String) As Integer
        Try
            Dim s As String = Trim(If(dateStr, ""))
            If s = "" Then Return 0
            Dim p() As String = s.Replace("-", ".").Split("."c)
            Dim mo As Integer, da As Integer
            If p.Length >= 3 AndAlso p(0).Length = 4 Then
                mo = CInt(p(1)) : da = CInt(p(2))          ' YYYY.MM.DD
            ElseIf p.Length >= 2 Then
                mo = CInt(p(0)) : da = CInt(p(1))          ' MM.DD / 고정시간 M-d 
            Else
                Return 0
            End If
            If mo < 1 OrElse mo > 12 OrElse da < 1 OrElse da > 31 Then Return 0
            Return mo * 100 + da
        Catch
            Return 0
        End Try
    End Function
    Private Function NormalizeMd(ByVal md As Integer) As Integer
        If md >= 100 AndAlso md < 300 Then Return md + 1300
        Return md
    End Function
    ''' <summary>
    ''' Maps the six listed weekday characters to 0 through 5. Any other text, including blank or
    ''' Nothing, gives -1.
    ''' </summary>
    Public Function DayNameToIndex(ByVal dayName As String) As Integer
        Select Case Trim(If(dayName, ""))
            Case "월" : Return 0
            Case "화" : Return 1
            Case "수" : Return 2
            Case "목" : Return 3
            Case "금" : Return 4
            Case "토" : Return 5
            Case Else : Return -1
        End Select
    End Function

End Module
End Namespace
