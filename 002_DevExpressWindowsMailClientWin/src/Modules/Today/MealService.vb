' Builds one day's meal for the configured school. It tries the EduApiClient server when that is
' enabled and NeisMealApi after it, then parses the menu with MealAllergy into dishes and allergen
' warnings. Results, including Nothing, are cached per school and date until ClearCache. LastError
' holds the reasons from the latest fetch.
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Modules.Today
Public Module MealService
    Private ReadOnly _cache As New Dictionary(Of String, TodayMeal)()
    Private _lastErr As String = ""
    Public ReadOnly Property LastError As String
        Get
            Return _lastErr
        End Get
    End Property

    ''' <summary>
    ''' With useCache False the cached entry is not read, but it is still overwritten.
    ''' </summary>
    Public Function Load(target As Date, Optional useCache As Boolean = True) As TodayMeal
        Dim ymd As String = target.ToString("yyyyMMdd")
        Dim key As String = AppSettings.gSchool & "|" & ymd
        SyncLock _cache
            If useCache AndAlso _cache.ContainsKey(key) Then Return _cache(key)
        End SyncLock

        _lastErr = ""
        Dim r As Dictionary(Of String, String) = Nothing
        Dim src As String = ""

        Try
            If EduApiClient.UseServerApi() Then
                r = EduApiClient.MealGet(If(AppSettings.gCity, ""), If(AppSettings.gSchool, ""), ymd)
                If r IsNot Nothing Then
                    ' A source of "나이스자동" is labelled "나이스(투게더)", any other non-empty source
                    ' "영양교사(투게더)", and an empty one "투게더".
                    src = If(r("source") = "나이스자동", "나이스(투게더)", If(r("source") <> "", "영양교사(투게더)", "투게더"))
                End If
            End If
        Catch ex As Exception
            _lastErr = "서버: " & ex.Message
        End Try

        ' Runs only when the server gave nothing. Its failure reasons are appended to any server
        ' error.
        If r Is Nothing Then
            Try
                Dim sc As String = NeisMealApi.학교코드(Nothing, Nothing)
                If sc = "" Then
                    _lastErr &= " 나이스 학교코드 못 정함(동명 학교 또는 미등록)"
                Else
                    r = NeisMealApi.하루급식(If(AppSettings.gCity, ""), sc, ymd)
                    If r IsNot Nothing Then src = "나이스"
                    If r Is Nothing Then _lastErr &= " 나이스에 그 날 급식 없음"
                End If
            Catch ex As Exception
                _lastErr &= " 나이스: " & ex.Message
            End Try
        End If

        Dim meal As TodayMeal = Nothing
        If r IsNot Nothing Then
            meal = FromMenuText(r("menu"), If(r.ContainsKey("kcal"), r("kcal"), ""), If(r.ContainsKey("origin"), r("origin"), ""), src, ymd)
        End If

        SyncLock _cache
            _cache(key) = meal
        End SyncLock
        Return meal
    End Function

    Public Function FromMenuText(menu As String, kcal As String, origin As String, source As String, ymd As String) As TodayMeal
        Dim meal As New TodayMeal()
        meal.date = ymd
        ' Strips "kcal" in either case and appends " Kcal", so "650.2 kcal" becomes "650.2 Kcal".
        meal.cal = If(kcal <> "", kcal.Replace("Kcal", "").Replace("kcal", "").Trim() & " Kcal", "")
        meal.origin = If(origin, "")
        meal.source = source

        Dim mealNums As New List(Of Integer)
        For Each item As String In MealAllergy.SplitMealItems(menu)
            Dim cleanName As String = ""
            Dim nums As List(Of Integer) = MealAllergy.ParseAllergens(item, cleanName)
            Dim dish As New TodayDish()
            ' The stripped name is used only when allergens were found. Dishes whose name ends up
            ' empty are dropped, but their allergens still enter mealNums.
            dish.name = MealAllergy.CleanMenuName(If(nums.Count > 0, cleanName, item))
            dish.allergens.AddRange(nums)
            For Each n In nums
                If Not mealNums.Contains(n) Then mealNums.Add(n)
            Next
            If dish.name <> "" Then meal.dishes.Add(dish)
        Next

        meal.watch = MealAllergy.GetWatchAllergens()
        meal.warnAllergens = MealAllergy.IntersectAllergens(meal.watch, mealNums)
        Return meal
    End Function

    Public Sub ClearCache()
        SyncLock _cache
            _cache.Clear()
        End SyncLock
    End Sub

End Module
End Namespace
