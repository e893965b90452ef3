Namespace Modules.Today

    ''' <summary>
    ''' Name defaults to an empty string, and the allergen list starts empty, so a new dish has no
    ''' codes until some are added.
    ''' </summary>
    Public Class TodayDish
        ''' <summary>급식 메뉴 이름 (예: "백미밥")</summary>
        Public Property name As String = ""
        ''' <summary>해당 메뉴의 알레르기 성분 코드 목록</summary>
        Public Property allergens As New List(Of Integer)()
    End Class

    ''' <summary>
    ''' Date and calories are kept as plain strings, so a calorie value like "870.3 Kcal" must be
    ''' parsed before any arithmetic. Type defaults to lunch when not set. All lists start empty,
    ''' never Nothing.
    ''' </summary>
    Public Class TodayMeal
        ''' <summary>날짜 (예: "2026-02-24")</summary>
        Public Property [date] As String = ""
        ''' <summary>식사 종류 ("중식" 또는 "석식")</summary>
        Public Property [type] As String = "중식"
        ''' <summary>급식 메뉴 목록</summary>
        Public Property dishes As New List(Of TodayDish)()
        ''' <summary>열량 정보 (예: "870.3 Kcal")</summary>
        Public Property cal As String = ""
        ''' <summary>원산지 정보 문자열</summary>
        Public Property origin As String = ""
        ''' <summary>데이터 출처</summary>
        Public Property source As String = ""
        ''' <summary>경고 대상 알레르기 코드 목록</summary>
        Public Property warnAllergens As New List(Of Integer)()
        ''' <summary>관심 등록한 알레르기/식재료 코드 목록</summary>
        Public Property watch As New List(Of Integer)()
    End Class

    ''' <summary>
    ''' Meal and mealAlarm start as Nothing, so callers must check them before use. The lists start
    ''' empty rather than Nothing. A week of 0 means no week is set, and a nowPeriod of 0 means
    ''' outside class time.
    ''' </summary>
    Public Class TodayClass
        ''' <summary>급식 정보 (없으면 Nothing)</summary>
        Public Property meal As TodayMeal = Nothing
        ''' <summary>날짜 (예: "2026-02-24")</summary>
        Public Property [date] As String = ""
        ''' <summary>요일 (예: "화요일")</summary>
        Public Property weekday As String = ""
        ''' <summary>학사 주차 (없으면 0)</summary>
        Public Property week As Integer = 0
        ''' <summary>학기 번호 ("1" 또는 "2")</summary>
        Public Property semester As String = ""
        ''' <summary>연도 및 학기 정보 (예: "2026년 1학기")</summary>
        Public Property year As String = ""
        ''' <summary>학교명</summary>
        Public Property school As String = ""
        ''' <summary>시도교육청 코드</summary>
        Public Property sido As String = ""
        ''' <summary>학급 코드 (예: "112-3")</summary>
        Public Property classId As String = ""
        ''' <summary>담임교사 성명</summary>
        Public Property teacher As String = ""
        ''' <summary>전담교과 여부</summary>
        Public Property isJeondam As Boolean = False
        ''' <summary>공휴일 여부</summary>
        Public Property isHoliday As Boolean = False
        ''' <summary>공휴일 명칭</summary>
        Public Property holidayName As String = ""
        ''' <summary>주말 여부</summary>
        Public Property isWeekend As Boolean = False
        ''' <summary>현재 교시 (0이면 수업 외 시간)</summary>
        Public Property nowPeriod As Integer = 0
        ''' <summary>급식 배식 시간</summary>
        Public Property lunchTime As String = ""
        ''' <summary>급식 알림 설정</summary>
        Public Property mealAlarm As MealAlarmSetting = Nothing
        ''' <summary>시뮬레이션 시간</summary>
        Public Property simNow As String = ""
        ''' <summary>오늘 이벤트 목록 (일정, 뉴스 등)</summary>
        Public Property events As New List(Of TodayEvent)()
        ''' <summary>교시 시간 목록</summary>
        Public Property periods As New List(Of TodayPeriod)()
        ''' <summary>전달 메시지</summary>
        Public Property message As String = ""
    End Class


End Namespace
