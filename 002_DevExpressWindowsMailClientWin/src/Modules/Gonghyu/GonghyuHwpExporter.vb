' Turns a list of string-array rows into a styled HTML table, writes it to a temp file, has the
' Hangul word processor open that HTML through COM automation, and saves the result as an HWP file
' plus a best-effort PDF under the base path. Two exporters follow that path: one for holidays,
' which filters rows, sorts them by normalised date and counts weekday holidays per semester, and
' one for class rosters, which filters rows and counts filled cells. In each, Export calls
' HasData, then BuildHtml (which uses Esc), then InitHwp, which stores the COM object in the hwp
' field that the rest of Export uses. When the viewer is requested, the live COM object is handed
' to an HwpViewerForm; otherwise it is quit before Export returns.
Imports System.IO
Imports System.Linq
Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Forms

Namespace Modules.Gonghyu

    ''' <summary>
    ''' 공휴일 목록 한글(HWP) 출력 전담 클래스.
    ''' </summary>
    Public Class GonghyuHwpExporter

        ''' <summary>
        ''' Column captions; BuildHtml indexes its widths array by the same positions, so both must
        ''' keep the same count (five).
        ''' </summary>
        Private Shared ReadOnly HEADERS As String() = {
            "순", "날 짜", "요일", "휴 일 명", "비 고"
        }

        ''' <summary>
        ''' Root folder under which both the temp HTML folder and the final HWP/PDF folder are
        ''' created.
        ''' </summary>
        Private ReadOnly basePath As String
        ''' <summary>
        ''' Inserted as given into the document title and the saved file name.
        ''' </summary>
        Private ReadOnly tyear As String
        Private ReadOnly schoolName As String
        Private ReadOnly sido As String
        ''' <summary>
        ''' Set by InitHwp and used by Export; cleared to Nothing once ownership passes to the
        ''' viewer so the Finally block does not quit it.
        ''' </summary>
        Private hwp As HwpObjectLib.IHwpObject

        Public Sub New(basePath As String, tyear As String, schoolName As String, sido As String)
            Me.basePath = basePath
            Me.tyear = tyear
            Me.schoolName = schoolName
            Me.sido = sido
        End Sub

        '''' 공휴일 행을 정리/정렬 후 HTML 문서를 만들고 한글로 저장합니다.
        Public Function Export(rows As List(Of String()), Optional showViewer As Boolean = True) As String
            ' If output is not permitted, returns an empty path with no message, before any file
            ' or COM work.
            Dim wasUnlocked = AppSettings.한글출력허용()
            If Not wasUnlocked Then Return ""

            ' Rows without a date in column 0 and a name in column 2 are dropped; a null list is
            ' treated as empty.
            Dim valid As New List(Of String())
            If rows IsNot Nothing Then
                For Each r In rows
                    If HasData(r) Then valid.Add(r)
                Next
            End If

            ' Empty result: warns only in interactive mode and returns "", the same value callers
            ' receive on every failure.
            If valid.Count = 0 Then
                If showViewer Then EduMsg.Show("출력할 공휴일 자료가 없어요.", "공휴일 목록",
                                         MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return ""
            End If
            ' Sorting on the normalised "yyyy.MM.dd" form makes ordinal string order match
            ' calendar order, so "2024-3-1" and "2024.03.01" sort as the same day; unparseable
            ' dates are compared by their raw text.
            valid.Sort(Function(a, b) String.Compare(NormDate(a(0)), NormDate(b(0)), StringComparison.Ordinal))
            Dim outPath = ""
            Try
                ' The wait form is shown only in interactive mode; every exit below closes it
                ' inside its own Try, so any error from closing is swallowed.
                If showViewer Then DevExpress.XtraSplashScreen.SplashScreenManager.ShowDefaultWaitForm(
                    "한글 만드는 중...", "공휴일 목록을 만들고 있어요.")

                Dim html = BuildHtml(valid)

                ' The HTML is a throwaway input for Hangul's HTML import; its name is stamped to
                ' the second and it is written with a UTF-8 byte order mark so the Korean text
                ' decodes correctly alongside the meta charset.
                Dim tempFolder = System.IO.Path.Combine(basePath, "프로그램자료", "Temp")
                If Not System.IO.Directory.Exists(tempFolder) Then
                    System.IO.Directory.CreateDirectory(tempFolder)
                End If
                outPath = System.IO.Path.Combine(tempFolder,
                    "공휴일목록_" & System.DateTime.Now.ToString("yyyyMMdd_HHmmss") & ".html")
                System.IO.File.WriteAllText(outPath, html, New UTF8Encoding(True))

                ' InitHwp has already closed the wait form and reported the problem when the COM
                ' object cannot be created.
                If Not InitHwp(showViewer) Then Return ""
                ' Returning inside the Try still runs the Finally block, which quits the Hangul
                ' instance created just above.
                If Not hwp.Open(outPath, "HTML", "") Then
                    Try
                        DevExpress.XtraSplashScreen.SplashScreenManager.CloseDefaultWaitForm()
                    Catch
                    End Try
                    If showViewer Then EduMsg.Show("한글 문서 만들기에 실패했어요.", "공휴일 목록",
                                             MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return ""
                End If

                ' The document window is hidden while saving; an error reaching the window
                ' collection is ignored.
                Try : hwp.XHwpWindows.Item(0).Visible = False : Catch : End Try

                Dim outputFolder = Path.Combine(basePath, "한글출력자료")
                If Not Directory.Exists(outputFolder) Then Directory.CreateDirectory(outputFolder)
                Dim ts = System.DateTime.Now.ToString("yyyy-MM-dd-HHmmss")
                Dim savePath = System.IO.Path.Combine(outputFolder,
                    String.Format("{0}학년도 공휴일 목록({1}).hwp", tyear, ts))
                ' The HWP save is required and an exception here goes to the Catch; the PDF copy
                ' beside it is optional and its failure is ignored.
                hwp.SaveAs(savePath, "HWP", "")
                Try : hwp.SaveAs(savePath.Replace(".hwp", ".pdf"), "PDF", "") : Catch : End Try

                Try : DevExpress.XtraSplashScreen.SplashScreenManager.CloseDefaultWaitForm() : Catch : End Try

                ' The viewer takes over the live Hangul instance; clearing hwp afterwards keeps
                ' Finally from quitting the document the user is looking at. If any viewer step
                ' throws, hwp is still set and Finally quits it.
                If showViewer Then
                    Try
                        Try : hwp.XHwpWindows.Item(0).Visible = True : Catch : End Try
                        Dim viewer As New HwpViewerForm()
                        viewer.InitHwp(hwp)
                        viewer.OpenFile(savePath)
                        viewer.Show()
                        hwp = Nothing
                    Catch
                    End Try
                End If

                ' The saved HWP path is returned even when the viewer could not be shown.
                Return savePath

            Catch ex As System.Exception
                ' Any unexpected error closes the wait form, shows the exception text in
                ' interactive mode and returns "".
                Try : DevExpress.XtraSplashScreen.SplashScreenManager.CloseDefaultWaitForm() : Catch : End Try
                If showViewer Then EduMsg.Show("한글 만들기 중 문제가 생겼어요." & vbCrLf & ex.Message,
                    "공휴일 목록", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return ""
            Finally
                ' Runs on every exit, including the early returns, so an instance not handed to
                ' the viewer is quit here.
                Try
                    If hwp IsNot Nothing Then hwp.Quit()
                Catch
                End Try
                hwp = Nothing
            End Try
        End Function

        ''' <summary>
        ''' Needs at least three columns, with a non-blank date (0) and holiday name (2); the
        ''' weekday (1) and note (3) may be blank or absent.
        ''' </summary>
        Private Shared Function HasData(r As String()) As Boolean
            If r Is Nothing OrElse r.Length < 3 Then Return False
            Return Not String.IsNullOrWhiteSpace(r(0)) AndAlso Not String.IsNullOrWhiteSpace(r(2))
        End Function

        ''' <summary>
        ''' Returns "yyyy.MM.dd" for a parseable date, e.g. "2024/5/5" becomes "2024.05.05";
        ''' otherwise the original text, with Nothing turned into "".
        ''' </summary>
        Private Shared Function NormDate(s As String) As String
            Dim dt As System.DateTime = Nothing
            If TryParseDate(s, dt) Then Return dt.ToString("yyyy.MM.dd")
            Return If(s, "")
        End Function

        ''' <summary>
        ''' Accepts "-", "/" or "." as separators after trimming, reads the first three parts as
        ''' year, month and day and ignores any extra parts; years outside 2000–2099 are rejected.
        ''' An impossible date such as month 13 makes the DateTime constructor throw, which is
        ''' caught and reported as False with result left at MinValue.
        ''' </summary>
        Private Shared Function TryParseDate(dateStr As String, ByRef result As System.DateTime) As Boolean
            result = System.DateTime.MinValue
            If String.IsNullOrWhiteSpace(dateStr) Then Return False
            dateStr = dateStr.Trim().Replace("-", ".").Replace("/", ".")
            Dim parts = dateStr.Split("."c)
            If parts.Length < 3 Then Return False
            Dim y, m, d As Integer
            If Integer.TryParse(parts(0), y) AndAlso Integer.TryParse(parts(1), m) AndAlso Integer.TryParse(parts(2), d) Then
                If y < 2000 OrElse y > 2099 Then Return False
                Try
                    result = New System.DateTime(y, m, d)
                    Return True
                Catch
                End Try
            End If
            Return False
        End Function

        ''' <summary>
        ''' Only rows whose date parses are counted; weekend dates are skipped, months March through
        ''' August count toward the first semester and every other month toward the second. For
        ''' example a Monday in May adds one to cntFirst, a Sunday in May adds nothing, and a
        ''' Thursday in October adds one to cntSecond.
        ''' </summary>
        Private Function BuildHtml(dataRows As List(Of String())) As String
            Dim cntFirst As Integer = 0, cntSecond As Integer = 0
            For Each row In dataRows
                Dim dt As System.DateTime = Nothing
                If TryParseDate(row(0), dt) Then
                    If dt.DayOfWeek = System.DayOfWeek.Saturday OrElse dt.DayOfWeek = System.DayOfWeek.Sunday Then Continue For
                    If dt.Month >= 3 AndAlso dt.Month <= 8 Then cntFirst += 1 Else cntSecond += 1
                End If
            Next

            Dim sb As New StringBuilder()
            sb.AppendLine("<html><head><meta charset=""utf-8""></head>")
            sb.AppendLine("<body style=""font-family:'맑은 고딕';"">")

            sb.AppendLine("<p style=""text-align:center;font-size:20pt;font-weight:bold;margin-bottom:6pt;"">" & Esc(tyear) & "학년도 공휴일 목록</p>")

            ' Region and school name share the left cell; the day counts from the loop above go in
            ' the right cell with nowrap so the summary stays on one line.
            Dim 학교 = Esc(sido) & "  " & Esc(schoolName)
            Dim 일수 = "1학기 " & cntFirst & "일 · 2학기 " & cntSecond & "일 · 모두 " & (cntFirst + cntSecond) & "일"
            sb.AppendLine("<table width=""100%"" style=""border:none;margin-bottom:6pt;""><tr>")
            sb.AppendLine("<td style=""border:none;text-align:left;font-size:12pt;""><span style=""color:#2980b9;"">" & 학교 & "</span></td>")
            sb.AppendLine("<td style=""border:none;text-align:right;font-size:11pt;white-space:nowrap;""><span style=""color:#555555;"">" & 일수 & "</span></td>")
            sb.AppendLine("</tr></table>")

            sb.AppendLine("<table width=""100%"" border=""1"" cellspacing=""0"" cellpadding=""10"" style=""border-collapse:collapse;font-size:11pt;line-height:180%;"">")
            ' Percent widths line up with HEADERS by index and add up to 100%.
            Dim widths = {"6%", "18%", "8%", "30%", "38%"}

            sb.Append("<tr height=""44"">")
            For i = 0 To HEADERS.Length - 1
                sb.Append("<td width=""" & widths(i) & """ height=""44"" style=""background-color:#2980b9;text-align:center;border:1px solid #2471a3;white-space:nowrap;padding:10px 4px;""><span style=""color:#ffffff;"">" & Esc(HEADERS(i)) & "</span></td>")
            Next
            sb.AppendLine("</tr>")

            ' idx is the printed sequence number after sorting, not a value from the input; even
            ' rows get the light tint so rows alternate.
            Dim idx As Integer = 0
            For Each row In dataRows
                idx += 1
                Dim bg = If(idx Mod 2 = 0, "#f7fafc", "#ffffff")
                ' The note column is optional; a short row or a Nothing note prints as a blank
                ' cell.
                Dim note As String = If(row.Length > 3, If(row(3), ""), "")
                sb.Append("<tr height=""42"">")
                sb.Append(Cell(idx.ToString(), "#eef3fa", "center"))
                ' The date column shows the normalised form, while the weekday in column 1 is
                ' printed as supplied, not recomputed from the date.
                sb.Append(Cell(NormDate(row(0)), bg, "center"))
                sb.Append(Cell(row(1), bg, "center", "#d9333f"))
                sb.Append(Cell(row(2), bg, "center", "#1a4f7a"))
                ' Only the note cell turns nowrap off, so long remarks wrap instead of widening
                ' the table.
                sb.Append(Cell(note, bg, "left", "", False))
                sb.AppendLine("</tr>")
            Next

            sb.AppendLine("</table>")
            sb.AppendLine("<p style=""font-size:9pt;margin-top:8pt;""><span style=""color:#888888;"">※ 휴일수는 토·일과 겹치는 날을 뺀 숫자입니다. 비고란의 설명은 주간학습안내에 그대로 기재됩니다.</span></p>")
            ' The print stamp is the current time when the HTML is built.
            sb.AppendLine("<p style=""font-size:9pt;text-align:right;""><span style=""color:#888888;"">출력일: " & System.DateTime.Now.ToString("yyyy-MM-dd HH:mm") & "</span></p>")

            sb.AppendLine("</body></html>")
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' Escapes the value, replaces an empty result with &amp;nbsp; so the cell keeps its border
        ''' and height, and wraps it in a coloured span only when a colour is given.
        ''' </summary>
        Private Shared Function Cell(val As String, bg As String, align As String,
                                     Optional color As String = "",
                                     Optional nowrap As Boolean = True) As String
            Dim content = Esc(val)
            If content = "" Then content = "&nbsp;"
            If color <> "" Then content = "<span style=""color:" & color & ";"">" & content & "</span>"
            Dim nw = If(nowrap, "white-space:nowrap;", "")
            Return "<td height=""42"" style=""text-align:" & align & ";border:1px solid #c9d4e0;background-color:" & bg & ";" & nw & "padding:11px 6px;"">" & content & "</td>"
        End Function

        ''' <summary>
        ''' "&amp;" is replaced first so the entities produced by the later replacements are not
        ''' escaped again; quotes are left alone because every result here lands in element text,
        ''' not in an attribute.
        ''' </summary>
        Private Shared Function Esc(s As String) As String
            If s Is Nothing Then Return ""
            Return s.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
        End Function

        ' ─── 한글(HWP) 인스턴스 초기화 ───
        Private Function InitHwp(showViewer As Boolean) As Boolean
            ' CreateObject fails when the Hangul COM server is not registered; the wait form is
            ' closed and the error shown before returning False, so Export can return "" at once.
            Try
                hwp = CType(CreateObject("HWPFrame.HwpObject"), HwpObjectLib.IHwpObject)
            Catch ex As System.Exception
                Try : DevExpress.XtraSplashScreen.SplashScreenManager.CloseDefaultWaitForm() : Catch : End Try
                If showViewer Then EduMsg.Show("한글(HWP) 프로그램을 찾을 수 없어요." & vbCrLf & ex.Message,
                    "공휴일 목록", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try
            ' Both setup calls are optional: their errors are ignored and creation still counts as
            ' success.
            Try : hwp.RegisterModule("FilePathCheckDLL", "FilePathCheckerModuleExample") : Catch : End Try
            Try : hwp.SetMessageBoxMode(&H10) : Catch : End Try
            Return True
        End Function

    End Class
End Namespace

Namespace Modules.SchoolClass
    ''' <summary>
    ''' 학반편성표 한글(HWP) 출력 전담 클래스.
    ''' </summary>
    Public Class SchoolClassHwpExporter

        ''' <summary>
        ''' Column captions; column 0 is replaced by the sequence number, columns 1–6 are per-grade
        ''' cells, and 7 and 8 get their own tints. The widths array in BuildHtml must have the same
        ''' count (nine).
        ''' </summary>
        Private Shared ReadOnly HEADERS As String() = {
            "순", "1학년", "2학년", "3학년", "4학년", "5학년", "6학년", "전담아이디", "비교과"
        }

        Private ReadOnly basePath As String
        Private ReadOnly tyear As String
        Private ReadOnly schoolName As String
        Private ReadOnly sido As String
        ''' <summary>
        ''' Same role as in the holiday exporter, but here Export quits and clears it explicitly on
        ''' each path because there is no Finally block.
        ''' </summary>
        Private hwp As HwpObjectLib.IHwpObject


        Public Sub New(basePath As String, tyear As String, schoolName As String, sido As String)
            Me.basePath = basePath
            Me.tyear = tyear
            Me.schoolName = schoolName
            Me.sido = sido
        End Sub

        ''' <summary>
        ''' Ignores column 0 and keeps a row if any of columns 1–8 that exist is non-blank; the
        ''' Math.Min bound lets short rows pass without an index error, and a one-element row checks
        ''' nothing and is dropped.
        ''' </summary>
        Private Shared Function HasData(r As String()) As Boolean
            If r Is Nothing Then Return False
            For j As Integer = 1 To Math.Min(8, r.Length - 1)
                If Not String.IsNullOrWhiteSpace(r(j)) Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' 한글 문서를 생성하고 저장 경로를 반환합니다. 실패 시 빈 문자열.
        ''' </summary>
        Public Function Export(rows As List(Of String()), Optional showViewer As Boolean = True) As String
            ' 유효 데이터 필터
            Dim valid As New List(Of String())
            ' Rows are kept in input order; nothing is sorted.
            If rows IsNot Nothing Then
                For Each r In rows
                    If HasData(r) Then valid.Add(r)
                Next
            End If

            If valid.Count = 0 Then
                If showViewer Then DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("출력할 학반 데이터가 없어요.", "학반 편성표", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return ""
            End If

            Dim outPath = ""
            Try
                If showViewer Then DevExpress.XtraSplashScreen.SplashScreenManager.ShowDefaultWaitForm("한글 만드는 중...", "학반 편성표를 만들고 있어요.")

                Dim html = BuildHtml(valid)

                Dim tempFolder = System.IO.Path.Combine(basePath, "프로그램자료", "Temp")
                If Not System.IO.Directory.Exists(tempFolder) Then System.IO.Directory.CreateDirectory(tempFolder)
                outPath = System.IO.Path.Combine(tempFolder, "학반편성표_" & System.DateTime.Now.ToString("yyyyMMdd_HHmmss") & ".html")
                System.IO.File.WriteAllText(outPath, html, New System.Text.UTF8Encoding(True))

                If Not InitHwp(showViewer) Then Return ""

                ' Without a Finally block, this early exit quits the Hangul instance and clears
                ' the field itself.
                If Not hwp.Open(outPath, "HTML", "") Then
                    Try : DevExpress.XtraSplashScreen.SplashScreenManager.CloseDefaultWaitForm() : Catch : End Try
                    If showViewer Then DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("한글 문서 만들기에 실패했어요.", "학반 편성표", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Try : hwp.Quit() : Catch : End Try
                    hwp = Nothing
                    Return ""
                End If

                Try : hwp.XHwpWindows.Item(0).Visible = False : Catch : End Try

                Dim outputFolder = System.IO.Path.Combine(basePath, "한글출력자료")
                If Not System.IO.Directory.Exists(outputFolder) Then System.IO.Directory.CreateDirectory(outputFolder)
                Dim ts = System.DateTime.Now.ToString("yyyy-MM-dd-HHmmss")
                Dim savePath = System.IO.Path.Combine(outputFolder, String.Format("{0}학년도 학반편성표({1}).hwp", tyear, ts))
                hwp.SaveAs(savePath, "HWP", "")
                ' As in the holiday exporter, the HWP save is mandatory and the PDF copy is best
                ' effort.
                Try : hwp.SaveAs(savePath.Replace(".hwp", ".pdf"), "PDF", "") : Catch : End Try

                Try : DevExpress.XtraSplashScreen.SplashScreenManager.CloseDefaultWaitForm() : Catch : End Try

                ' In interactive mode the instance goes to the viewer and is quit only if viewer
                ' setup throws; otherwise it is quit right away. Either way the field is cleared
                ' before the path is returned.
                If showViewer Then
                    Try
                        Try : hwp.XHwpWindows.Item(0).Visible = True : Catch : End Try
                        Dim viewer As New DevExpress.WindowsMailClient.Win.Forms.HwpViewerForm()
                        viewer.InitHwp(hwp)
                        viewer.OpenFile(savePath)
                        viewer.Show()
                    Catch
                        Try : hwp.Quit() : Catch : End Try
                    End Try
                Else
                    Try : hwp.Quit() : Catch : End Try
                End If
                hwp = Nothing
                Return savePath

            Catch ex As System.Exception
                Try : DevExpress.XtraSplashScreen.SplashScreenManager.CloseDefaultWaitForm() : Catch : End Try
                If showViewer Then DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("한글 만들기 중 문제가 생겼어요." & vbCrLf & ex.Message, "학반 편성표", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' hwp may still be Nothing if the error happened before InitHwp; the surrounding
                ' Try absorbs the resulting exception.
                Try : hwp.Quit() : Catch : End Try
                hwp = Nothing
                Return ""
            End Try
        End Function


        ''' <summary>학반편성표 한글용 HTML 생성</summary>
        Private Function BuildHtml(dataRows As List(Of String())) As String
            ' 통계 계산
            Dim totalClass As Integer = 0, totalAreaTeacher As Integer = 0, totalNonAcademic As Integer = 0
            ' totalClass counts each non-blank cell in columns 1–6 over all rows, while columns 7
            ' and 8 each add one per non-blank row; the j < row.Length guards let short rows count
            ' only what they have. For example rows ["1","1-1","2-1","","","","","A",""] and
            ' ["2","1-2","","","","","","",""] give 3 classes, 1 for column 7 and 0 for column 8.
            For Each row In dataRows
                For j As Integer = 1 To 6
                    If j < row.Length AndAlso Not String.IsNullOrWhiteSpace(row(j)) Then totalClass += 1
                Next
                If 7 < row.Length AndAlso Not String.IsNullOrWhiteSpace(row(7)) Then totalAreaTeacher += 1
                If 8 < row.Length AndAlso Not String.IsNullOrWhiteSpace(row(8)) Then totalNonAcademic += 1
            Next

            Dim sb As New System.Text.StringBuilder()
            sb.AppendLine("<html><head><meta charset=""utf-8""></head>")
            sb.AppendLine("<body style=""font-family:'맑은 고딕';"">")

            ' 제목
            sb.AppendLine("<p style=""text-align:center;font-size:20pt;font-weight:bold;margin-bottom:6pt;"">" & Esc(tyear) & "학년도 학교 학반 편성표</p>")

            ' 학교·통계 (왼쪽 학교명, 오른쪽 요약)
            Dim 학교 = Esc(sido) & "  " & Esc(schoolName)
            ' The summary puts the class total first, with the column 7 and column 8 counts in
            ' parentheses.
            Dim 학반수 = "총 " & totalClass & "학급 (전담 " & totalAreaTeacher & "명, 비교과 " & totalNonAcademic & "명)"
            sb.AppendLine("<table width=""100%"" style=""border:none;margin-bottom:6pt;""><tr>")
            sb.AppendLine("<td style=""border:none;text-align:left;font-size:12pt;color:#2980b9;font-weight:bold;"">" & 학교 & "</td>")
            sb.AppendLine("<td style=""border:none;text-align:right;font-size:11pt;color:#555555;"">" & 학반수 & "</td>")
            sb.AppendLine("</tr></table>")

            ' 본문 테이블
            sb.AppendLine("<table width=""100%"" border=""1"" cellspacing=""0"" cellpadding=""10"" style=""border-collapse:collapse;font-size:11pt;line-height:180%;"">")
            Dim widths = {"5%", "10.5%", "10.5%", "10.5%", "10.5%", "10.5%", "10.5%", "18%", "14%"}

            ' 헤더 행
            sb.Append("<tr height=""44"">")
            For i = 0 To HEADERS.Length - 1
                sb.Append("<td width=""" & widths(i) & """ height=""44"" style=""background-color:#2980b9;color:#ffffff;font-weight:bold;text-align:center;border:1px solid #2471a3;white-space:nowrap;padding:10px 4px;"">" & Esc(HEADERS(i)) & "</td>")
            Next
            sb.AppendLine("</tr>")

            ' 데이터 행
            Dim idx As Integer = 0
            For Each row In dataRows
                idx += 1
                ' Odd rows are white and even rows tinted; columns 0, 7 and 8 override that with
                ' fixed tints.
                Dim bg = If(idx Mod 2 = 0, "#f7fafc", "#ffffff")
                sb.Append("<tr height=""42"">")
                For j = 0 To HEADERS.Length - 1
                    ' Missing trailing columns or Nothing values print as blank cells.
                    Dim val = If(j < row.Length, If(row(j), ""), "")
                    Dim fb As String
                    Select Case j
                        Case 0 : fb = "#eef3fa"
                        Case 7 : fb = "#ebf5eb"
                        Case 8 : fb = "#cae4a2"
                        Case Else : fb = bg
                    End Select
                    ' Column 0 always shows the running number, so any number in the input row is
                    ' ignored; other cells are escaped, and an empty value becomes &nbsp; to keep
                    ' the cell's border.
                    Dim content = If(j = 0, idx.ToString(), Esc(val))
                    If content = "" Then content = "&nbsp;"
                    sb.Append("<td height=""42"" style=""text-align:center;border:1px solid #c9d4e0;background-color:" & fb & ";white-space:nowrap;padding:11px 4px;"">" & content & "</td>")
                Next
                sb.AppendLine("</tr>")
            Next

            ' 안내
            sb.AppendLine("</table>")
            sb.AppendLine("<p style=""font-size:9pt;color:#888888;margin-top:8pt;"">※ 등록된 학반만 상호 연동되며 전체 통계에 포함됩니다.</p>")
            sb.AppendLine("<p style=""font-size:9pt;color:#888888;text-align:right;"">출력일: " & System.DateTime.Now.ToString("yyyy-MM-dd HH:mm") & "</p>")

            sb.AppendLine("</body></html>")
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' Same escaping as the holiday exporter: "&amp;" first so the later entities stay intact.
        ''' </summary>
        Private Shared Function Esc(s As String) As String
            If s Is Nothing Then Return ""
            Return s.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
        End Function

        ''' <summary>
        ''' Same creation steps and failure handling as the holiday exporter, with this exporter's
        ''' message title.
        ''' </summary>
        Private Function InitHwp(showViewer As Boolean) As Boolean
            Try
                hwp = CType(CreateObject("HWPFrame.HwpObject"), HwpObjectLib.IHwpObject)
            Catch ex As System.Exception
                Try : DevExpress.XtraSplashScreen.SplashScreenManager.CloseDefaultWaitForm() : Catch : End Try
                If showViewer Then DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("한글(HWP) 프로그램을 찾을 수 없어요." & vbCrLf & ex.Message, "학반 편성표", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try
            Try : hwp.RegisterModule("FilePathCheckDLL", "FilePathCheckerModuleExample") : Catch : End Try
            Try : hwp.SetMessageBoxMode(&H10) : Catch : End Try
            Return True
        End Function

    End Class

End Namespace
