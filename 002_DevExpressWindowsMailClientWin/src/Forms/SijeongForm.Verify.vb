' Builds a plain-text check report of the class timetables and overwrites sijeong.log beside the
' executable with it. Each row in _줄 gets a summary line, its non-break entries from 하루(), and
' flags where one entry starts before the previous ends. Every row pair is then compared for
' periods 1–6 where equal period numbers run at non-overlapping times. Last, each weekday's
' special-room usage and judgement differences come from SijeongRoom.
Imports System.IO
Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Modules.Sijeong

Namespace Forms

Partial Public Class SijeongForm
    Inherits EduXtraForm

    ''' <summary>학급 시정표를 점검한 결과를 sijeong.log에 적습니다.</summary>
    Friend Sub 검증로그()
        Dim 글 As New StringBuilder
        글.AppendLine("=== 학급 시정표 " & Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & " ===")
        글.AppendLine("학급 " & _줄.Count & "개 · 시간축 " & 시각글(_시작분) & "~" & 시각글(_끝분))

        ' 줄별 — 하루를 스스로 사슬로 달려 본 결과와, 겹침이 있으면 적발.
        For Each c In _줄
            Dim k = c.하루()
            Dim 요약 = (c.학년 & "-" & c.반).PadRight(5) & " 수업" & c.수업분 & " 쉬는" & c.쉬는분 &
                (If(c.중간놀이분 > 0, " 놀이" & c.중간놀이분, "")) & " 최대" & c.최대교시 & "교시" &
                (If(c.물려받음, " (물려받음)", ""))
            글.AppendLine(요약)
            글.AppendLine("   " & String.Join(" · ", From x In k Where x.갈래 <> "쉬는" AndAlso x.갈래 <> "중간놀이" Select x.이름 & " " & x.시작글))
            For i = 1 To k.Count - 1
                ' Only adjacent entries are compared, e.g. one ending at 580 and the next starting
                ' at 575 is flagged.
                If k(i).시작 < k(i - 1).끝 Then
                    글.AppendLine("   ⚠ 겹침: " & k(i - 1).이름 & "(~" & k(i - 1).끝글 & ") ↔ " & k(i).이름 & "(" & k(i).시작글 & ")")
                End If
            Next
        Next

        ' 같은 교시 번호라도 실제 시각이 겹치지 않는 짝.
        글.AppendLine()
        글.AppendLine("── 같은 교시라도 시각이 다른 짝(특별실 헛경고가 사라지는 자리) ──")
        Dim 번호다른 = 0
        For i = 0 To _줄.Count - 1
            For j = i + 1 To _줄.Count - 1
                For k = 1 To 6
                    Dim A = _줄(i).교시시각(k), B = _줄(j).교시시각(k)
                    ' Pairs where either start is negative are skipped.
                    If A.Item1 < 0 OrElse B.Item1 < 0 Then Continue For
                    ' Counts only when starts differ and the spans don't overlap: (540,580) vs
                    ' (590,630) counts, (540,580) vs (550,590) doesn't.
                    If A.Item1 <> B.Item1 AndAlso (A.Item1 >= B.Item2 OrElse Not (B.Item1 < A.Item2)) Then
                        번호다른 += 1
                        ' Every pair is counted but only the first 12 are written.
                        If 번호다른 <= 12 Then 글.AppendLine("   " & _줄(i).학년 & "-" & _줄(i).반 & " " & k & "교시 " & 시각글(A.Item1) & "  vs  " & _줄(j).학년 & "-" & _줄(j).반 & " " & k & "교시 " & 시각글(B.Item1))
                    End If
                Next
            Next
        Next
        글.AppendLine("   모두 " & 번호다른 & "쌍")

        ' 특별실 — 교시 번호로 묶는 판정과, 같은 칸의 실제 시각이 다른 곳.
        글.AppendLine()
        글.AppendLine("── 특별실: 교시 번호 판정과 시각 판정이 다른 자리 ──")
        ' 요 0–4 maps to Monday–Friday through the substring below.
        For 요 = 0 To 4
            ' A failing day logs its exception message and the loop moves on.
            Try
                SijeongRoom.캐시비우기()
                Dim 어긋남 = SijeongRoom.판정차이(요, "")
                Dim 그날 = SijeongRoom.그날쓰임(요, "").Count
                글.AppendLine("  " & "월화수목금".Substring(요, 1) & "요일 — 특별실 쓰임 " & 그날 & "칸 · 판정이 달라지는 자리 " & 어긋남.Count & "곳")
                ' At most six differences per day are listed.
                For Each 가락 In 어긋남.Take(6)
                    글.AppendLine("     " & 가락)
                Next
            Catch ex As Exception
                글.AppendLine("  " & 요 & "요일 — 읽지 못함: " & ex.Message)
            End Try
        Next

        ' A failed write is silently ignored.
        Try
            File.WriteAllText(Path.Combine(Application.StartupPath, "sijeong.log"), 글.ToString(), Encoding.UTF8)
        Catch
        End Try
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

End Class
End Namespace
