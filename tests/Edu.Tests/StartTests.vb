Imports DevExpress.WindowsMailClient.Win
Imports DevExpress.WindowsMailClient.Win.Forms

Public Class StartTests
    <Fact>
    Public Sub StartKey_OpensTheFormItNames_AndUnknownKeysFallBackToStartForm()
        EduEnv.Init()
        Dim cases As New Dictionary(Of String, Type) From {
            {"home", GetType(HomeForm)}, {"today", GetType(TodayClassForm)}, {"tukmain", GetType(TukMainForm)},
            {"weekly", GetType(WeeklyPlanForm)}, {"weeklyhoriz", GetType(WeeklyHorizForm)},
            {"weeklysubject", GetType(WeeklySubjectForm)}, {"weeklyjeondam", GetType(WeeklyJeondamForm)},
            {"siganpyo", GetType(YearTimetableForm)},
            {"edumaterial", GetType(EduMaterialForm)}, {"workmaterial", GetType(EduWorkMaterialForm)},
            {"nonsense", GetType(StartForm)}}
        For Each kv In cases
            Using f As Form = Program.시작폼(kv.Key)
                Assert.IsType(kv.Value, f)
            End Using
        Next
    End Sub
End Class
