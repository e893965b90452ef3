Imports Microsoft.Win32

Namespace Modules.Weekly

''' <summary>
''' 주간계획 화면 ↔ 수업내용 화면 간 공유 영역 — 분류 슬롯 설정 영속화.
''' 레지스트리에 저장하여 앱 재시작 후에도 유지한다.
''' </summary>
Public Module WeeklyContentShare
    ' 분류 슬롯 순서·표시·오프셋을 앱 단위로 공유
    Private Const KEY As String = "HKEY_CURRENT_USER\Software\LanlenixInfo\LanlenixTogether\WeeklyHoriz"
    Public Const MAX_SLOTS As Integer = 10
    ' ── 분류 슬롯 순서 ──
    Public Function LoadSlots() As String()
        Try
            Dim s = TryCast(Registry.GetValue(KEY, "FooterSlots", ""), String)
            If Not String.IsNullOrEmpty(s) Then
                ' Entries are trimmed, blanks and "(없음)" are dropped, and at most ten are kept,
                ' e.g. "A, ,(없음),B" loads as A and B.
                Dim v = s.Split(","c).Where(Function(p) Not String.IsNullOrWhiteSpace(p) AndAlso p.Trim() <> "(없음)").Select(Function(p) p.Trim()).Take(MAX_SLOTS).ToArray()
                If v.Length >= 1 Then Return v
            End If
        Catch
        End Try
        ' 기본 분류 목록의 사본 반환
        Return FooterCategory.분류10.ToArray()
    End Function

    Public Sub SaveSlots(slots As String())
        Try
            ' Names are joined with commas, so a slot name containing a comma splits apart on
            ' load.
            Registry.SetValue(KEY, "FooterSlots", String.Join(",", slots))
        Catch
        End Try
    End Sub

    ' ── 슬롯 표시/숨김 (저장값이 없으면 기본 슬롯만 표시, 레지스트리에 "0"으로 숨김 저장) ──
    Public Function SlotVisible(name As String) As Boolean
        Try
            Dim sv = TryCast(Registry.GetValue(KEY, "FooterShow_" & name, Nothing), String)
            ' Any stored value other than "0" shows the slot. A missing value falls back to the
            ' defaults below.
            If Not String.IsNullOrEmpty(sv) Then Return sv <> "0"
        Catch
        End Try
        Select Case name
            Case "지혜의 글", "기념일", "가정통신", "시수누계" : Return True
            Case Else : Return False
        End Select
    End Function
    Public Sub SaveSlotVisible(name As String, visible As Boolean)
        Try : Registry.SetValue(KEY, "FooterShow_" & name, If(visible, "1", "0")) : Catch : End Try
    End Sub

    Public Function GetOffset(cat As String) As Integer
        Try
            ' Offsets are stored as "name:offset" pairs, e.g. "기념일:3" gives 3. The first match
            ' wins, and a missing or unparsable entry gives 0.
            Dim s = TryCast(Registry.GetValue(KEY, "FooterOffsets", ""), String)
            If String.IsNullOrEmpty(s) Then Return 0
            For Each pair In s.Split(","c)
                Dim p = pair.Split(":"c)
                Dim n As Integer
                If p.Length = 2 AndAlso p(0) = cat AndAlso Integer.TryParse(p(1), n) Then Return n
            Next
        Catch
        End Try
        Return 0
    End Function
End Module

End Namespace
