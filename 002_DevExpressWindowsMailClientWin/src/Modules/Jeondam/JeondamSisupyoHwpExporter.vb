' Fills a semester timetable form in the Hangul word processor through late-bound COM automation,
' once for each semester, and joins the two results into one timestamped HWP file. Export drives
' the flow: it builds both semesters' data and picks one template sized for the larger semester.
' It fills that template into two temp files, then reopens the first, adds a page break, inserts
' the second and saves. The region helpers all act through the single hwp field on whatever
' document is open, so they only work between InitHwp and QuitHwp.
Imports System.IO

Namespace Modules.Jeondam
    ''' <summary>담당 시수 자료를 '전담 시수표'에 기입한 2개의 HWP(1·2학기)를
    ''' 한 파일로 이어붙여 [자료폴더]/한글출력자료/에 저장하는 내장 엔진.
    ''' 한 자료에 2학기치를 함께 담아 사용자가 두 파일을 이어붙이는 단계를
    ''' 생략한다.
    ''' </summary>
    Public Class JeondamSisupyoHwpExporter
        Private ReadOnly basePath As String       ' [자료폴더]
        Private ReadOnly teacherName As String
        Private ReadOnly tyear As String
        Private hwp As Object                     ' HwpObject (COM, Action 방식)

        Public Sub New(basePath As String, teacherName As String, tyear As String)
            Me.basePath = basePath
            Me.teacherName = teacherName
            Me.tyear = tyear
        End Sub

        ''' <summary>1·2학기 자료를 기입해 하나의 HWP로 저장. 성공 시 저장된 절대경로, 실패 시 오류 문자열.</summary>
        Public Function Export() As String
            Dim half1 = JeondamSisupyoBuilder.Build(teacherName, "1학기", tyear)
            Dim half2 = JeondamSisupyoBuilder.Build(teacherName, "2학기", tyear)
            ' Export stops only when both semesters are empty; one empty semester next to a filled
            ' one still gets a page with blank headers.
            If half1.SlotCount = 0 AndAlso half2.SlotCount = 0 Then Return "담당 자료가 없습니다."

            ' One template serves both semesters, so it is sized for the larger slot count; for
            ' example, 4 slots in the first semester and 12 in the second give 12, which selects
            ' 시수표전담4.ssh.
            Dim maxSlots = Math.Max(half1.SlotCount, half2.SlotCount)
            Dim templatePath = SelectTemplate(maxSlots)
            If Not File.Exists(templatePath) Then Return "양식 없음: " & templatePath

            ' 한글 조작용 임시 저장 폴더
            Dim tempDir = Path.Combine(basePath, "프로그램자료", "Temp")
            If Not Directory.Exists(tempDir) Then Directory.CreateDirectory(tempDir)
            Dim f1 = Path.Combine(tempDir, "1학기전담시수표.hwp")
            Dim f2 = Path.Combine(tempDir, "2학기전담시수표.hwp")

            ' Every Return inside this Try still passes through Finally, so the automation
            ' instance is shut down on each early failure as well as on success.
            Try
                If Not InitHwp() Then Return "한글 프로그램을 열 수 없습니다."

                ' 1. 양식 열고 1학기 기입 → 1학기전담시수표.hwp
                If Not OpenTemplate(templatePath) Then Return "양식을 열 수 없습니다: " & templatePath
                ' The template is reopened for the second semester because FillSemester writes
                ' into the open document and deletes rows from it before it is saved to f1.
                FillSemester(half1, "1학기")
                SaveAs(f1)

                ' 2. 양식 다시 열고 2학기 기입 → 2학기전담시수표.hwp
                If Not OpenTemplate(templatePath) Then Return "양식을 열 수 없습니다(2학기)."
                FillSemester(half2, "2학기")
                SaveAs(f2)

                ' 3. 1학기 문서에 2학기 문서 삽입 후 저장
                If Not OpenFile(f1) Then Return "1학기 파일을 열 수 없습니다."
                ' The page break at the end of the first semester puts the second semester on a
                ' new page before InsertFile adds it at the cursor.
                MoveDocEndAndBreakPage()
                InsertFile(f2)

                Dim outDir = Path.Combine(basePath, "한글출력자료")
                If Not Directory.Exists(outDir) Then Directory.CreateDirectory(outDir)
                ' A timestamp down to the second gives each run its own output name, so earlier
                ' exports in the folder keep their files.
                Dim ts = DateTime.Now.ToString("yyyy-MM-dd-HHmmss")
                Dim outPath = Path.Combine(outDir, $"{teacherName} 전담 시수표({ts}).hwp")
                SaveAs(outPath)
                Return outPath
            Catch ex As Exception
                Return "출력 오류: " & ex.Message
            Finally
                Try : QuitHwp() : Catch : End Try
            End Try
        End Function

        ''' <summary>담당 시수 과목 수에 따라 6~20과목 양식 선택.</summary>
        Private Function SelectTemplate(slotCount As Integer) As String
            Dim templateFile As String
            ' Slot-count bands: 0–5 gives template 2, 6–10 gives 3, 11–15 gives 4, 16–20 gives 5,
            ' and anything above 20 gives 6; for example, 11 slots picks 시수표전담4.ssh.
            If slotCount < 6 Then
                templateFile = "시수표전담2.ssh"
            ElseIf slotCount < 11 Then
                templateFile = "시수표전담3.ssh"
            ElseIf slotCount < 16 Then
                templateFile = "시수표전담4.ssh"
            ElseIf slotCount < 21 Then
                templateFile = "시수표전담5.ssh"
            Else
                templateFile = "시수표전담6.ssh"   ' 20초과
            End If
            Return Path.Combine(basePath, "프로그램자료", templateFile)
        End Function

        ''' <summary>현재 열린 활성 문서에 한 학기치(r) 데이터를 기입.</summary>
        Private Sub FillSemester(r As JeondamSisupyoBuilder.Result, hakkiLabel As String)
            ' 과 헤더 F1~F30
            For i = 0 To 29
                ' All 30 header fields, 과1 to 과30, are written on every call, so headers past
                ' r.Slots.Count get blank text instead of whatever the template held.
                Dim cap = If(i < r.Slots.Count, r.Slots(i).Caption, "")
                PutField("과" & (i + 1), cap)
            Next

            ' 월~합계 행
            For rIdx = 0 To r.Rows.Count - 1
                Dim row As JeondamSisupyoBuilder.Row = r.Rows(rIdx)
                ' Field names join a two-digit row number and a two-digit column: row index 0
                ' gives prefix 01, so its Month goes to 0100 and its Bigo to 0133.
                Dim rn = (rIdx + 1).ToString("D2")
                PutField(rn & "00", row.Month)
                PutField(rn & "01", row.WeekNo)
                PutField(rn & "02", row.Period)
                PutField(rn & "03", row.Days)
                PutField(rn & "04", row.Holidays)
                PutField(rn & "05", row.Attend)
                PutField(rn & "06", row.EventDays)
                For s = 0 To r.Slots.Count - 1
                    ' Slot s writes column s+7, so the first slot lands in 0107 for row 01; a
                    ' missing or short Counts array reads as 0, and zeros are written blank.
                    Dim val = If(row.Counts IsNot Nothing AndAlso s < row.Counts.Length, row.Counts(s), 0)
                    PutField(rn & (s + 7).ToString("D2"), If(val > 0, val.ToString(), ""))
                Next
                PutField(rn & "32", If(row.Total > 0, row.Total.ToString(), ""))
                PutField(rn & "33", row.Bigo)
            Next

            ' 헤더 표기 (연도/학기/학교/성명)
            PutField("년학기", $"{tyear}학년도 {hakkiLabel}")
            PutField("학반이름", $"{If(AppSettings.gSchool, "")}  전담교사 : {teacherName}")

            ' 빈 행 삭제 (자료 월 하단부터)
            For n = r.Rows.Count To 26
                Dim rn = (n + 1).ToString("D2")
                Try
                    If FieldExist(rn & "02") AndAlso GetField(rn & "02").Trim() = "" Then
                        ' The cursor is moved into the row before TableDeleteRow runs; any failure
                        ' just leaves that row in place.
                        MoveToField(rn & "01") : RunAction("TableDeleteRow")
                    End If
                Catch : End Try
            Next

            ' 커서를 첫 행 첫 셀로 (다음 열기 시 처음 화면 보이도록)
            Try : MoveToField("0102") : Catch : End Try
        End Sub

#Region "한글 COM Automation (Action 방식)"

        Private Function InitHwp() As Boolean
            Try
                ' CreateObject throws when the HWP automation object is not registered, and that
                ' returns False.
                hwp = CreateObject("HWPFrame.HwpObject", "")
                Try
                    ' Any exception from registering the module is ignored, and creation still
                    ' counts as success.
                    hwp.GetType().InvokeMember("RegisterModule", Reflection.BindingFlags.InvokeMethod,
                                               Nothing, hwp, {"FilePathCheckDLL", "FilePathCheckerModuleExample"})
                Catch : End Try
                Return True
            Catch
                Return False
            End Try
        End Function

        Private Function OpenTemplate(path As String) As Boolean
            Try
                Return CBool(hwp.GetType().InvokeMember("Open", Reflection.BindingFlags.InvokeMethod,
                                                       Nothing, hwp, {path, "HWP", "versionwarning:false"}))
            Catch : Return False : End Try
        End Function

        Private Function OpenFile(path As String) As Boolean
            Return OpenTemplate(path)
        End Function

        Private Sub PutField(name As String, value As String)
            Try
                ' Null or empty values are sent as a single space, so the call always passes
                ' non-empty text.
                Dim v = If(String.IsNullOrEmpty(value), " ", value)
                hwp.GetType().InvokeMember("PutFieldText", Reflection.BindingFlags.InvokeMethod, Nothing, hwp, {name, v})
            Catch : End Try
        End Sub

        Private Function GetField(name As String) As String
            Try
                Return CStr(hwp.GetType().InvokeMember("GetFieldText", Reflection.BindingFlags.InvokeMethod, Nothing, hwp, {name}))
            Catch : Return "" : End Try
        End Function

        Private Function FieldExist(name As String) As Boolean
            Try
                Return CInt(hwp.GetType().InvokeMember("FieldExist", Reflection.BindingFlags.InvokeMethod, Nothing, hwp, {name})) = 1
            Catch : Return False : End Try
        End Function

        Private Sub MoveToField(name As String)
            Try
                hwp.GetType().InvokeMember("MoveToField", Reflection.BindingFlags.InvokeMethod, Nothing, hwp,
                                           {name, False, True, False})
            Catch : End Try
        End Sub

        Private Sub RunAction(actionName As String)
            Try
                Dim act = hwp.GetType().InvokeMember("CreateAction", Reflection.BindingFlags.InvokeMethod, Nothing, hwp, {actionName})
                act.GetType().InvokeMember("Run", Reflection.BindingFlags.InvokeMethod, Nothing, act, Nothing)
            Catch : End Try
        End Sub

        Private Sub MoveDocEndAndBreakPage()
            RunAction("MoveDocEnd")
            RunAction("BreakPage")
        End Sub

        ' 열려 있는 문서 끝에 다른 파일 내용 삽입
        Private Sub InsertFile(path As String)
            Try
                Dim hpAction = hwp.GetType().InvokeMember("HParameterSet", Reflection.BindingFlags.GetProperty, Nothing, hwp, Nothing)
                Dim hpInst = hpAction.GetType().InvokeMember("HInsertFile", Reflection.BindingFlags.GetProperty, Nothing, hpAction, Nothing)
                Dim act = hwp.GetType().InvokeMember("HAction", Reflection.BindingFlags.GetProperty, Nothing, hwp, Nothing)
                Dim hs = hpInst.GetType().InvokeMember("HSet", Reflection.BindingFlags.GetProperty, Nothing, hpInst, Nothing)
                ' GetDefault loads the InsertFile defaults into hs first; the filename and Keep
                ' properties set after it override those defaults before Execute runs with the
                ' same set.
                act.GetType().InvokeMember("GetDefault", Reflection.BindingFlags.InvokeMethod, Nothing, act, {"InsertFile", hs})
                hpInst.GetType().InvokeMember("filename", Reflection.BindingFlags.SetProperty, Nothing, hpInst, {path})
                hpInst.GetType().InvokeMember("KeepSection", Reflection.BindingFlags.SetProperty, Nothing, hpInst, {1})
                hpInst.GetType().InvokeMember("KeepCharshape", Reflection.BindingFlags.SetProperty, Nothing, hpInst, {1})
                hpInst.GetType().InvokeMember("KeepParashape", Reflection.BindingFlags.SetProperty, Nothing, hpInst, {1})
                act.GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, act, {"InsertFile", hs})
            Catch : End Try
        End Sub

        Private Sub SaveAs(path As String)
            Try
                hwp.GetType().InvokeMember("SaveAs", Reflection.BindingFlags.InvokeMethod, Nothing, hwp, {path, "HWP", ""})
            Catch : End Try
        End Sub

        Private Sub QuitHwp()
            ' Quit is attempted even if hwp was never created, and its exception is ignored; the
            ' field is cleared either way, so a later InitHwp starts fresh.
            Try : hwp.GetType().InvokeMember("Quit", Reflection.BindingFlags.InvokeMethod, Nothing, hwp, Nothing) : Catch : End Try
            hwp = Nothing
        End Sub

#End Region
    End Class
End Namespace
