' Stores the meal alarm's on flag, time mode, start and end times and pet flag as EasyEduDb
' settings, with flags kept as "1" or "0". Load falls back to the class defaults for missing keys
' or on error. Save normalizes the mode and both times before writing.
Namespace Modules.Today
Public Class MealAlarmSetting
    Public Property [on] As Boolean = True
    Public Property mode As String = "시정표"   ' "시정표" | "직접"
    Public Property start As String = ""        ' "HH:mm"
    Public Property [end] As String = ""        ' "HH:mm"
    Public Property pet As Boolean = True
End Class

Public Module MealAlarm

    Public Function Load() As MealAlarmSetting
        Dim s As New MealAlarmSetting()
        Try
            s.on = (Data.EasyEduDb.GetSetting("급식알림_켬", "1") <> "0")
            Dim md As String = Data.EasyEduDb.GetSetting("급식알림_시각모드", "시정표")
            ' Any stored mode other than "직접" is treated as "시정표".
            s.mode = If(md = "직접", "직접", "시정표")
            s.start = Data.EasyEduDb.GetSetting("급식알림_시작", "")
            s.end = Data.EasyEduDb.GetSetting("급식알림_끝", "")
            s.pet = (Data.EasyEduDb.GetSetting("급식알림_구름이", "1") <> "0")
        Catch
        End Try
        Return s
    End Function

    Public Sub Save(s As MealAlarmSetting)
        Try
            Data.EasyEduDb.SetSetting("급식알림_켬", If(s.on, "1", "0"))
            Data.EasyEduDb.SetSetting("급식알림_시각모드", If(s.mode = "직접", "직접", "시정표"))
            Data.EasyEduDb.SetSetting("급식알림_시작", 시각정리(s.start))
            Data.EasyEduDb.SetSetting("급식알림_끝", 시각정리(s.end))
            Data.EasyEduDb.SetSetting("급식알림_구름이", If(s.pet, "1", "0"))
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Keeps only the digits and pads three digits to four, so "9:05" becomes "09:05". Other
    ''' lengths, or an hour above 23 or a minute above 59 such as "2460", give "".
    ''' </summary>
    Public Function 시각정리(v As String) As String
        Dim raw As String = If(v, "")
        Dim d As String = New String(raw.Where(Function(c) Char.IsDigit(c)).ToArray())
        If d.Length = 3 Then d = "0" & d
        If d.Length <> 4 Then Return ""
        Dim hh As Integer = CInt(d.Substring(0, 2))
        Dim mm As Integer = CInt(d.Substring(2, 2))
        If hh > 23 OrElse mm > 59 Then Return ""
        Return hh.ToString("D2") & ":" & mm.ToString("D2")
    End Function

End Module
End Namespace
