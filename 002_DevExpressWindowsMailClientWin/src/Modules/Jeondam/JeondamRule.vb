Namespace Modules.Jeondam
    Public Module JeondamRule
        Public Const 목표시간 As Integer = 20
        Public Const 밴드 As Integer = 2
        Public Const 상한 As Integer = 25
        Public ReadOnly Property 하한 As Integer
            Get
                Return 목표시간 - 밴드
            End Get
        End Property

        Public Function 판정(시간 As Integer) As 시수판정
            ' Checks run in a fixed order: the upper limit is tested before the band top because
            ' any value over 25 is also over 22. Zero or negative hours count as short.
            If 시간 <= 0 Then Return 시수판정.모자람
            If 시간 > 상한 Then Return 시수판정.넘침
            If 시간 > (목표시간 + 밴드) Then Return 시수판정.많음
            ' With target 20 and band 2, 18–22 fits, 23–25 is high, over 25 is over the limit, and
            ' below 18 is short.
            If 시간 < 하한 Then Return 시수판정.모자람
            Return 시수판정.잘맞음
        End Function

        Public Function 판정색(시간 As Integer) As System.Drawing.Color
            Select Case 판정(시간)
                Case 시수판정.넘침
                    Return System.Drawing.Color.FromArgb(&HC0, &H39, &H2B)
                Case 시수판정.많음
                    Return System.Drawing.Color.FromArgb(&HC8, &H78, &H14)
                Case 시수판정.모자람
                    Return System.Drawing.Color.FromArgb(&H2F, &H6F, &HB4)
                Case Else
                    Return System.Drawing.Color.FromArgb(&H15, &H73, &H47)
            End Select
        End Function

        Public Function 판정말(시간 As Integer) As String
            Select Case 판정(시간)
                Case 시수판정.넘침
                    Return String.Format("{0}시간 — 상한 {1}시간을 {2}시간 넘습니다", 시간, 상한, 시간 - 상한)
                Case 시수판정.많음
                    Return String.Format("{0}시간 — 목표 {1}시간보다 많습니다(상한 {2})", 시간, 목표시간, 상한)
                Case 시수판정.모자람
                    ' The shortfall is target minus hours, so 15 gives 5. Zero or negative input
                    ' also lands here, so -3 reports 23.
                    Return String.Format("{0}시간 — 목표 {1}시간에 {2}시간 모자랍니다", 시간, 목표시간, 목표시간 - 시간)
                Case Else
                    Return String.Format("{0}시간 — 목표({1}±{2})에 잘 맞습니다", 시간, 목표시간, 밴드)
            End Select
        End Function

        ''' <summary>학급수 → 적정 전담수. 전체 35학급 이상이면 3학년 이상 학급 수로, 미만이면 전체 학급 수로 산정.</summary>
        Public Function 적정전담수(학급수맵 As Dictionary(Of Integer, Integer)) As Integer
            Dim 총 As Integer = 전체학급수(학급수맵)
            ' The 35 threshold is tested on the total for grades 1–6, but above it only grades 3–6
            ' are counted. For example, 36 classes with 28 in grades 3–6 gives 7.
            If 총 >= 35 Then Return 이상교전담수(고학년학급수(학급수맵))
            Return 미만교전담수(총)
        End Function

        ''' <summary>[35학급 이상] 3학년 이상 학급 수에 따른 적정 전담교사 수.</summary>
        ''' <param name="고학년학급수">3학년 이상 학급 총수</param>
        ''' <returns>권장 적정 전담교사 수</returns>
        Public Function 이상교전담수(고학년학급수 As Integer) As Integer
            Dim s = 고학년학급수
            ' Each step covers about four classes after the first two ranges. Any count of 53 or
            ' more gives 14, and negative counts give 0.
            Return If(s <= 2, 0,
                   If(s >= 3 AndAlso s <= 4, 1,
                   If(s >= 5 AndAlso s <= 8, 2,
                   If(s >= 9 AndAlso s <= 12, 3,
                   If(s >= 13 AndAlso s <= 16, 4,
                   If(s >= 17 AndAlso s <= 20, 5,
                   If(s >= 21 AndAlso s <= 24, 6,
                   If(s >= 25 AndAlso s <= 28, 7,
                   If(s >= 29 AndAlso s <= 32, 8,
                   If(s >= 33 AndAlso s <= 36, 9,
                   If(s >= 37 AndAlso s <= 40, 10,
                   If(s >= 41 AndAlso s <= 44, 11,
                   If(s >= 45 AndAlso s <= 48, 12,
                   If(s >= 49 AndAlso s <= 52, 13,
                   14))))))))))))))
        End Function

        ''' <summary>[35학급 미만] 전체 학급 수에 따른 적정 전담교사 수.</summary>
        ''' <param name="전체학급수">1학년~6학년 학급 총수</param>
        ''' <returns>권장 적정 전담교사 수</returns>
        Public Function 미만교전담수(전체학급수 As Integer) As Integer
            Dim a = 전체학급수
            ' Any count of 29 or more gives 6. Through 적정전담수, only totals below 35 reach this
            ' function.
            Return If(a <= 2, 0,
                   If(a >= 3 AndAlso a <= 6, 1,
                   If(a >= 7 AndAlso a <= 11, 2,
                   If(a >= 12 AndAlso a <= 17, 3,
                   If(a >= 18 AndAlso a <= 23, 4,
                   If(a >= 24 AndAlso a <= 28, 5,
                   6))))))
        End Function

        ''' <summary>학급 맵의 총 학급 수. Nothing/빈 맵이면 0.</summary>
        Public Function 전체학급수(학급수맵 As Dictionary(Of Integer, Integer)) As Integer
            If 학급수맵 Is Nothing Then Return 0
            Dim 총 As Integer = 0
            For n = 1 To 6
                ' Only keys 1 to 6 are read, and negative class counts are treated as 0.
                If 학급수맵.ContainsKey(n) Then 총 += Math.Max(0, 학급수맵(n))
            Next
            Return 총
        End Function

        ''' <summary>(전체 학급수 × 0.22 + 0.7)을 사사오입(AwayFromZero)한 값, 최소 1. 학급 0개 이하면 0.</summary>
        ''' <param name="전체학급수">전체 학급수</param>
        ''' <returns>전국 실측 전담수</returns>
        Public Function 전국실측전담수(전체학급수 As Integer) As Integer
            If 전체학급수 <= 0 Then Return 0
            ' For 10 classes, 2.2 + 0.7 = 2.9, which rounds to 3. For 30 classes, 7.3 rounds to 7.
            Return Math.Max(1, CInt(Math.Round(0.22 * 전체학급수 + 0.7, MidpointRounding.AwayFromZero)))
        End Function

        ''' <summary>학급 맵의 3학년 이상 학급 수. Dictionary가 Nothing/빈 맵이면 0.</summary>
        ''' <param name="학급수맵">학년 → 학급 수</param>
        ''' <returns>3학년 이상 학급 총수</returns>
        Public Function 고학년학급수(학급수맵 As Dictionary(Of Integer, Integer)) As Integer
            If 학급수맵 Is Nothing Then Return 0
            Dim s As Integer = 0
            For n = 3 To 6
                If 학급수맵.ContainsKey(n) Then s += Math.Max(0, 학급수맵(n))
            Next
            Return s
        End Function

        ''' <summary>'학급 수 · 지금 N명 — 알맞은 인원 M명' + 과부족 말. 지금 인원이 0 이하면 과부족 말은 붙이지 않음.</summary>
        ''' <param name="학급수맵">학년 → 학급 수</param>
        ''' <param name="지금인원">현재 전담 인원 수</param>
        ''' <returns>표시할 말</returns>
        Public Function 인원권장말(학급수맵 As Dictionary(Of Integer, Integer), 지금인원 As Integer) As String
            Dim s = 고학년학급수(학급수맵)
            Dim H As Integer = 0
            If 학급수맵 IsNot Nothing Then
                ' This repeats the 전체학급수 total, so H always equals that value.
                For n = 1 To 6
                    If 학급수맵.ContainsKey(n) Then H += Math.Max(0, 학급수맵(n))
                Next
            End If
            Dim A As Integer = 적정전담수(학급수맵)
            Dim t = String.Format("{0}학급(3~6학년 {1}학급) · 지금 {2}명", H, s, Math.Max(0, 지금인원)) +
                String.Format("  —  알맞은 인원 {0}명", A)
            ' The displayed count is clamped to 0, but a count of zero or below skips the
            ' over/short text entirely.
            If 지금인원 <= 0 Then Return t
            Return If(지금인원 = A, t & "  (맞습니다)",
                   If(지금인원 > A, t & String.Format("  ({0}명 많습니다)", 지금인원 - A),
                   t & String.Format("  ({0}명 모자랍니다)", A - 지금인원)))
        End Function

        ''' <summary>인원 적정도 색: 부족(모자람)=파랑, 초과(과함)=빨강, 적정=녹색.</summary>
        ''' <param name="학급수맵">학년 → 학급 수</param>
        ''' <param name="지금인원">현재 전담 인원 수</param>
        ''' <returns>판정 색</returns>
        Public Function 인원색(학급수맵 As Dictionary(Of Integer, Integer), 지금인원 As Integer) As Color
            Dim A As Integer = 적정전담수(학급수맵)
            ' Unlike 인원권장말, there is no early return here, so a count of 0 against a nonzero
            ' recommendation shows blue.
            Return If(지금인원 < A, Color.FromArgb(&H2F, &H6F, &HB4),
                   If(지금인원 > A, Color.FromArgb(&HC0, &H39, &H2B), Color.FromArgb(&H15, &H73, &H47)))
        End Function

        ''' <summary>과목 코드 1자 + 학년 → 그 학년 한 주 전담 몫 시수. 매핑이 없거나 규정 밖이면 -1.
        '''  영=(3-4)2/(5-6)3, 과=(3-4)2/(5-6)3, 체=(1-2)1/(3-6)2, 음=(3-6)2, 도=(3-6)1, 실=(5-6)2, 통=(1-2)1.</summary>
        ''' <param name="과목코드">과목 코드</param>
        ''' <param name="학년">학년</param>
        ''' <returns>시수 (없으면 -1)</returns>
        Public Function 전담몫시수(과목코드 As String, 학년 As Integer) As Integer
            Dim t = (If(과목코드, "")).Trim()
            If t = "" OrElse 학년 < 1 OrElse 학년 > 6 Then Return -1
            ' 12, 34 and 56 are labels for grade pairs, not quantities.
            Dim 학년대 = If(학년 <= 2, 12, If(학년 <= 4, 34, 56))
            Select Case t
                Case "영"
                    Select Case 학년대
                        Case 12
                            Return -1
                        Case 34
                            Return 2
                        Case Else
                            Return 3
                    End Select
                Case "과"
                    Select Case 학년대
                        Case 12
                            Return -1
                        Case 34
                            Return 2
                        Case Else
                            Return 3
                    End Select
                Case "체"
                    Return If(학년대 = 12, 1, 2)
                Case "음"
                    Return If(학년대 = 12, -1, 2)
                Case "도"
                    Return If(학년대 = 12, -1, 1)
                Case "실"
                    Return If(학년대 = 56, 2, -1)
                Case "통"
                    Return If(학년대 = 12, 1, -1)
            End Select
            ' Codes not matched after trimming return -1.
            Return -1
        End Function

        Public Enum 시수판정
            모자람 = 0
            잘맞음 = 1
            많음 = 2
            넘침 = 3
        End Enum
    End Module
End Namespace
