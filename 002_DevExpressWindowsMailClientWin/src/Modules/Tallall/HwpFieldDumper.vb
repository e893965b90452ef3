' Starts the Hangul (HWP) automation object from its ProgID, opens each listed form under
' basePath\프로그램자료, and writes a text report of each form's field names. All calls are late-bound
' through InvokeMember on one instance that every file shares, and that instance is quit in the
' Finally block once it has been created. A failure on one file is written into that file's
' section and the loop moves to the next file. An error outside the per-file handling ends the
' loop, but the text gathered so far is still returned.
Imports System.IO
Imports System.Text

Namespace Modules.Tallall

    ''' <summary>
    ''' 한글(HWP) 양식 파일을 열어 필드 이름을 덤프.
    ''' 진도표 양식 필드 이름 매칭 오류 진단용.
    ''' </summary>
    Public Module HwpFieldDumper

        ''' <summary>
        ''' Form file names, reported in this order; each gets its own section even when the file is
        ''' missing.
        ''' </summary>
        Private ReadOnly Targets() As String = {
            "과목별진도표.ssh",
            "과목별진도표12.ssh",
            "과목별진도표성취.ssh",
            "과목창체진도표.ssh",
            "과목창체진도표12.ssh",
            "통합진도표.ssh",
            "통합진도표성취12.ssh",
            "시수표전담2.ssh",
            "시수표전담3.ssh"}

        Public Function Run(basePath As String) As String
            Dim sb As New StringBuilder()
            sb.AppendLine("=== HWP 양식 필드 목록 ===")

            Dim hwp As Object = Nothing
            Try
                Dim t As Type = Type.GetTypeFromProgID("HWPFrame.HwpObject")
                ' When the ProgID is not registered, only this message is returned instead of a
                ' report; Finally still runs, but hwp is Nothing, so Quit is skipped.
                If t Is Nothing Then Return "한글 프로그램(HWPFrame.HwpObject)을 찾을 수 없습니다."
                hwp = Activator.CreateInstance(t)
                Try
                    ' A failure to register the module is ignored, so the forms are still opened.
                    hwp.GetType().InvokeMember("RegisterModule",
                        Reflection.BindingFlags.InvokeMethod, Nothing, hwp,
                        New Object() {"FilePathCheckDLL", "FilePathCheckerModuleExample"})
                Catch
                End Try

                For Each target As String In Targets
                    Dim fp As String = Path.Combine(basePath, "프로그램자료", target)
                    sb.AppendLine()
                    sb.AppendLine("── " & target)
                    If Not File.Exists(fp) Then
                        sb.AppendLine("   (파일 없음)")
                        Continue For
                    End If
                    Try
                        ' The Open result goes through CBool; False writes "(열기 실패)" and skips
                        ' that file.
                        Dim opened As Boolean = CBool(hwp.GetType().InvokeMember("Open",
                            Reflection.BindingFlags.InvokeMethod, Nothing, hwp,
                            New Object() {fp, "HWP", "versionwarning:false"}))
                        If Not opened Then
                            sb.AppendLine("   (열기 실패)")
                            Continue For
                        End If

                        Dim rawStr As String = ""
                        Try
                            rawStr = CStr(hwp.GetType().InvokeMember("GetFieldList",
                                Reflection.BindingFlags.InvokeMethod, Nothing, hwp,
                                New Object() {0, 0}))
                        Catch ex As Exception
                            sb.AppendLine("   GetFieldList 오류: " & ex.Message)
                            Continue For
                        End Try

                        ' The raw list is split on Chr(2), CR, LF and commas, and empty pieces are
                        ' dropped; Trim and Distinct then remove repeats, so "제목,001과목,제목" gives 2
                        ' fields.
                        Dim arr As String() = (If(rawStr, "")).Split(New Char() {Chr(2), vbCr(0), vbLf(0), ","c},
                                                         StringSplitOptions.RemoveEmptyEntries)
                        Dim fields As List(Of String) = arr.Select(Function(x) x.Trim()).Where(Function(x) x <> "").Distinct().ToList()
                        sb.AppendLine($"   필드 {fields.Count}개")
                        ' 첫 행 매칭에 쓰일 머리글 후보 — "001"/"01"/"제목"/"년학기"/"학반이름"/"학년반"/"학교이름"/"과1"
                        Dim header As List(Of String) = fields.Where(Function(f)
                                                      Return f.StartsWith("001") OrElse f.StartsWith("01") OrElse
                                                             f = "제목" OrElse f = "년학기" OrElse
                                                             f = "학반이름" OrElse f = "학년반" OrElse
                                                             f = "학교이름" OrElse f.StartsWith("과1")
                                                  End Function).ToList()
                        sb.AppendLine("   첫 행·머리글: " & String.Join(", ", header))
                        ' Only the first 60 names are printed here, while the count line above
                        ' gives the full total.
                        sb.AppendLine("   전체(앞 60): " & String.Join(", ", fields.Take(60)))
                    Catch ex As Exception
                        sb.AppendLine("   오류: " & ex.Message)
                    End Try
                Next
            Catch ex As Exception
                sb.AppendLine("전체 오류: " & ex.Message)
            Finally
                ' Errors from Quit are swallowed so that the report is still returned.
                Try
                    If hwp IsNot Nothing Then
                        hwp.GetType().InvokeMember("Quit",
                            Reflection.BindingFlags.InvokeMethod, Nothing, hwp, Nothing)
                    End If
                Catch
                End Try
            End Try

            Return sb.ToString()
        End Function

    End Module

End Namespace
