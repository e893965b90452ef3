Imports System.IO
Imports System.Text

Namespace Modules
    ''' <summary>
    ''' 날짜 학년도 보정 (학년행사 전용).
    '''  - 문제: 행사·일정을 3월에 만들어 두면 3월은 ‘새 학년도’인데, 2월·1월을
    '''          ‘지난 학년도(작년)’로 잘못 계산하던 오류.
    '''  - 해결: 3월 이후 날짜는 학년도를 그대로, 1·2월은 ‘다음 해’ → 학년도 + 1.
    '''          예) 학년도 2026일 때 3~12월 → 그대로 / 1·2월 → 2027.
    '''  - 적용 범위: 쓰기(저장)·읽기(표시) 양쪽 — 화면에 잘못된 날짜가 보이지도,
    '''    잘못 저장되지도 않게 학년행사 생성·조회·저장 경로에 건다.
    '''  - 로그: hangsa_yearfix.log 한 줄씩 남겨 확인.
    ''' </summary>
    Public Module HangsaDate

        ''' <summary>1·2월 → 학년도+1, 3월 이후 → 학년도 (학년도는 인자 또는 AppSettings.gYear)</summary>
        Public Function 학년도보정(ByVal d As Date, Optional ByVal 학년도 As Integer = 0) As Date
            If 학년도 <= 0 Then Integer.TryParse(AppSettings.gYear & "", 학년도)
            If 학년도 <= 0 Then Return d
            Dim 목표년 As Integer = If(d.Month <= 2, 학년도 + 1, 학년도)
            If d.Year = 목표년 Then Return d          ' 이미 맞음
            Try
                Return New Date(목표년, d.Month, Math.Min(d.Day, Date.DaysInMonth(목표년, d.Month)), d.Hour, d.Minute, d.Second)
            Catch
                Return d
            End Try
        End Function

        ''' <summary>yyyy-MM-dd 를 받아 보정된 yyyy-MM-dd 문자열로.</summary>
        Public Function 학년도보정글(ByVal v As String, Optional ByVal 학년도 As Integer = 0, Optional ByVal 어디 As String = "") As String
            Dim s As String = If(v, "").Trim()
            If s = "" Then Return s
            Dim d As Date
            If Not Date.TryParse(s.Replace(".", "-").Replace("/", "-"), d) Then Return s
            Dim n As Date = 학년도보정(d, 학년도)
            If n.Date <> d.Date Then 로그(어디, s, n)
            Return n.ToString("yyyy-MM-dd")
        End Function

        ''' <summary>표의 ‘날짜’ 열에서 학년도가 어긋난 날짜만 보정된 글로 고침.</summary>
        Public Sub 표날짜보정(ByVal dt As DataTable, Optional ByVal 열 As String = "날짜", Optional ByVal 어디 As String = "")
            Try
                If dt Is Nothing OrElse Not dt.Columns.Contains(열) Then Exit Sub
                For Each r As DataRow In dt.Rows
                    Dim v = Convert.ToString(r(열))
                    Dim n = 학년도보정글(v, 0, 어디)
                    If n <> v AndAlso v.Trim() <> "" Then
                        Dim d As Date : If Date.TryParse(v.Replace(".", "-").Replace("/", "-"), d) AndAlso d.Date <> 학년도보정(d, 0).Date Then r(열) = n
                    End If
                Next
            Catch
            End Try
        End Sub

        Private Sub 로그(ByVal 어디 As String, ByVal 원문 As String, ByVal 보정 As Date)
            Try
                Dim p As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "hangsa_yearfix.log")
                Dim line As String = Date.Now.ToString("yyyy-MM-dd HH:mm:ss") &
                                     "  [" & 어디 & "] " & 원문 & " → " & 보정.ToString("yyyy-MM-dd") &
                                     " (학년도 " & AppSettings.gYear & ")" & vbCrLf
                File.AppendAllText(p, line, Encoding.UTF8)
            Catch
            End Try
        End Sub

    End Module
End Namespace
