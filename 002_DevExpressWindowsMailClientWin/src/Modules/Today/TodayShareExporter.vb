Imports System.IO
Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Modules.Today
Public Module TodayShareExporter

    Public Function BuildStandaloneHtml(tc As TodayClass, Optional parent As Boolean = True) As String
        Dim templatePath As String = Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "웹양식", "오늘수업.html")
        If Not File.Exists(templatePath) Then Return ""

        Dim html As String = File.ReadAllText(templatePath, Encoding.UTF8)
        Dim json As String = TodayClassService.ToJson(tc, False)
        ' Escaping "</" as "<\/" stops a "</script>" inside the data from closing the tag early,
        ' and JSON still reads "\/" as "/".
        json = json.Replace("</", "<\/")

        Dim payload As String = "{""type"":""data"",""mode"":""page"",""parent"":" & If(parent, "true", "false") & ",""today"":" & json & "}"
        Dim script As String = "<script id=""today-data"" type=""application/json"">" & payload & "</script>"

        ' The script goes just before "</head>". A template without that tag gets the script
        ' appended at the end.
        Dim idx As Integer = html.IndexOf("</head>", StringComparison.OrdinalIgnoreCase)
        If idx < 0 Then Return html & script
        Return html.Substring(0, idx) & script & vbLf & html.Substring(idx)
    End Function

    Public Function Publish(tc As TodayClass, ByRef lastError As String) As String
        lastError = ""
        Try
            Dim school As String = (If(AppSettings.gSchool, "")).Trim()
            Dim city As String = (If(AppSettings.gCity, "")).Trim()
            ' An empty school or "quarivio" blocks publishing.
            If school = "" OrElse school = "quarivio" Then
                lastError = "학교 등록 후 사용할 수 있습니다."
                Return ""
            End If
            Dim html As String = BuildStandaloneHtml(tc, True)
            If html = "" Then
                lastError = "오늘 수업 화면 양식이 없습니다."
                Return ""
            End If
            Dim kind As String = "today"
            Dim grade As Integer = AppSettings.gHaknyun
            Dim cls As Integer = AppSettings.gBan
            ' For isJeondam, the page kind carries the teacher name and grade and class are sent
            ' as 0.
            If tc.isJeondam Then
                kind = "today-" & (If(AppSettings.gTeacher, "")).Trim()
                grade = 0
                cls = 0
            End If
            Dim urls As Tuple(Of String, String) =
                EduApiClient.GetOutputPageUrls(city, school, AppSettings.gYear, kind, grade, cls)
            If urls Is Nothing Then
                lastError = "서버 연결에 실패했습니다. 잠시 후 다시 시도해 주세요."
                Return ""
            End If
            ' Item1 is the upload target, and Item2 is the address returned to the caller.
            If Not EduApiClient.UploadWeeklyHtml(urls.Item1, html) Then
                lastError = "웹페이지 올리기에 실패했습니다. " & EduApiClient.LastWeeklyUploadError
                Return ""
            End If
            Return urls.Item2
        Catch ex As Exception
            lastError = ex.Message
            Return ""
        End Try
    End Function

End Module
End Namespace
