' Stores the weekly-report document settings per user in the registry and reads them back. Load
' and Save use the same KEY path and value names. DocStyle packs the eight toggles into one
' comma-separated string of short-name:1/0 pairs, while title, subtitle and theme are separate
' string values. Both methods swallow every exception, so Load falls back to defaults and Save
' fails silently.
Imports Microsoft.Win32

Namespace Modules.Output

''' <summary>
''' 주간보고 문서 양식 설정 — 사용자 전역 저장
''' 저장 위치: HKEY_CURRENT_USER\Software\LanlenixInfo\LanlenixTogether\WeeklyHoriz
'''   DocStyle  : 쪽수:1,차시:1,... (1/0 토글)
'''   DocTitle  : 문서 제목
'''   DocSub    : 문서 부제
''' </summary>
Public Module WeeklyDocStyle

    Private Const KEY As String = "HKEY_CURRENT_USER\Software\LanlenixInfo\LanlenixTogether\WeeklyHoriz"

    ''' <summary>
    ''' 문서 양식 값 (토글 + 제목/부제 + 테마)
    ''' </summary>
    Public Class 값
        Public 쪽수 As Boolean = True
        Public 차시 As Boolean = True
        Public 비고 As Boolean = True
        Public 특별콘텐츠 As Boolean = True
        Public 기념일 As Boolean = True
        Public 가정통신 As Boolean = True
        Public 시수계 As Boolean = True
        Public 큰글자 As Boolean = False
        Public 제목 As String = ""
        Public 부제 As String = ""
        Public 테마 As String = ""   ' 테마명 (빈 문자열 = 미지정)
    End Class

    ''' <summary>
    ''' 레지스트리에서 문서 양식 로드
    ''' </summary>
    Public Function Load() As 값
        Dim v As New 값
        Try
            ' GetValue returns the default only when the value is missing under an existing key. A
            ' missing key or a non-string value becomes Nothing after TryCast, which the check
            ' below treats as no stored flags.
            Dim ds As String = TryCast(Registry.GetValue(KEY, "DocStyle", ""), String)
            If Not String.IsNullOrEmpty(ds) Then
                For Each pair In ds.Split(","c)
                    Dim kv = pair.Split(":"c)
                    If kv.Length <> 2 Then Continue For
                    ' Any text other than exactly 0 counts as on, so "큰글:1" and "큰글:x" both set
                    ' 큰글자 True. Pairs without exactly one colon, and unknown names, leave the
                    ' defaults in place.
                    Dim on_ As Boolean = (kv(1) <> "0")
                    Select Case kv(0)
                        Case "쪽수" : v.쪽수 = on_
                        Case "차시" : v.차시 = on_
                        Case "비고" : v.비고 = on_
                        Case "특콘" : v.특별콘텐츠 = on_
                        Case "기념" : v.기념일 = on_
                        Case "가정" : v.가정통신 = on_
                        Case "시수" : v.시수계 = on_
                        Case "큰글" : v.큰글자 = on_
                    End Select
                Next
            End If
            ' Concatenating with an empty string turns a Nothing from TryCast into an empty
            ' string.
            v.제목 = TryCast(Registry.GetValue(KEY, "DocTitle", ""), String) & ""
            v.부제 = TryCast(Registry.GetValue(KEY, "DocSub", ""), String) & ""
            v.테마 = TryCast(Registry.GetValue(KEY, "DocTheme", ""), String) & ""
        Catch
        End Try
        Return v
    End Function

    ''' <summary>
    ''' 레지스트리에 문서 양식 저장
    ''' </summary>
    Public Sub Save(ByVal v As 값)
        If v Is Nothing Then Exit Sub
        Try
            Dim b As XSelector(Of Boolean, String) =
                Function(x As Boolean) If(x, "1", "0")
            ' These short names must match the Select Case labels in Load.
            Registry.SetValue(KEY, "DocStyle", String.Join(",",
                {"쪽수:" + b(v.쪽수),
                 "차시:" + b(v.차시),
                 "비고:" + b(v.비고),
                 "특콘:" + b(v.특별콘텐츠),
                 "기념:" + b(v.기념일),
                 "가정:" + b(v.가정통신),
                 "시수:" + b(v.시수계),
                 "큰글:" + b(v.큰글자)}))
            ' If substitutes an empty string for Nothing, because SetValue does not accept a null
            ' value.
            Registry.SetValue(KEY, "DocTitle", If(v.제목, ""))
            Registry.SetValue(KEY, "DocSub", If(v.부제, ""))
            Registry.SetValue(KEY, "DocTheme", If(v.테마, ""))
        Catch
        End Try
    End Sub

End Module

End Namespace
