Imports DevExpress.WindowsMailClient.Win
Imports DevExpress.WindowsMailClient.Win.Forms

''' <summary>
''' Checks two start-up paths. The first test initialises the environment once, then asks
''' Program.시작폼 for a form for each key in a key-to-type table and asserts the form's type,
''' disposing each form after the check; "nonsense" is the key that must fall back to StartForm. The
''' second test shows the splash and closes it at once. It then reads the private static _thread
''' field by reflection and waits up to ten seconds for that thread to end.
''' </summary>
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

    <Fact>
    Public Sub Splash_ClosedBeforeItsWindowIsUp_StillCloses()
        ' a start without arguments shows the splash, and StartForm closes it once loaded, here before the window exists
        SplashScreen.ShowSplash()
        SplashScreen.CloseSplash()
        Dim 줄 = CType(GetType(SplashScreen).GetField("_thread", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing), Threading.Thread)
        Assert.True(줄.Join(10000))   ' well before its 40 s safety timer
    End Sub
End Class
