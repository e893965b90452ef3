Imports System.IO
Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Forms
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Modules.RelatedArea

    ''' <summary>
    ''' 관련영역 한글(HWP) 출력 — 편집 자료(차시별 관련영역 표)와 영역별 시수표.
    ''' 표는 HTML 로 만들어 한글에서 열고 [basePath]\한글출력자료 에 HWP(+PDF)로 저장한다.
    ''' </summary>
    Public Class RelatedAreaHwpExporter

        ''' <summary>편집 자료 한 줄 (관련영역 편집 화면의 보이는 행)</summary>
        Public Class EditRow
            ''' <summary>
            ''' All fields start as empty strings. Each one is copied into a table cell unchanged,
            ''' and Esc escapes it later.
            ''' </summary>
            Public 학기 As String = "", 출처 As String = "", 날짜 As String = "", 교과명 As String = ""
            Public 단원명 As String = "", 차시 As String = "", 학습주제 As String = ""
            Public 관련영역1 As String = "", 관련영역2 As String = "", 관련영역3 As String = "", 시수 As String = ""
            Public 성취기준 As String = "", 학습활동 As String = "", 대단원 As String = "", 쪽수 As String = "", 비고 As String = ""
        End Class

        Private ReadOnly basePath As String
        Private ReadOnly thak As Integer
        Private ReadOnly tyear As String
        Private ReadOnly schoolName As String
        ''' <summary>
        ''' The COM object is held only while SaveAsHwp runs. It is either handed to the viewer or
        ''' quit and cleared in Finally.
        ''' </summary>
        Private hwp As HwpObjectLib.IHwpObject

        Public Sub New(basePath As String, thak As Integer, tyear As String, schoolName As String)
            ' A Nothing school name becomes "", so the subtitle line still builds.
            Me.basePath = basePath : Me.thak = thak : Me.tyear = tyear : Me.schoolName = If(schoolName, "")
        End Sub

        ''' <summary>편집 자료 — 보이는 행을 표로. 학습활동·성취기준 열은 체크된 때만.</summary>
        Public Function ExportEditDocument(subject As String, area As String, rows As List(Of EditRow),
                                           withActivity As Boolean, withAchievement As Boolean) As String
            ' When there are no rows, the user is told and "" is returned before any HTML or
            ' Hangul work starts.
            If rows Is Nothing OrElse rows.Count = 0 Then
                EduMsg.Show("출력할 차시가 없습니다.", "관련영역 편집자료", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return ""
            End If
            ' The optional columns go between 학습주제 and 관련영역1, in the same order the cells are
            ' added below. Headers and body must be built under the same flags, or the columns
            ' shift.
            Dim heads As New List(Of String) From {"순", "학기", "날짜", "교과", "단원명", "차시", "학습주제"}
            If withActivity Then heads.Add("학습활동")
            If withAchievement Then heads.Add("성취기준")
            heads.AddRange({"관련영역1", "관련영역2", "관련영역3", "비고"})
            Dim body As New List(Of String())
            For i As Integer = 0 To rows.Count - 1
                Dim r = rows(i)
                ' "순" is the row's 1-based position in the list as it is passed in, not a stored
                ' value.
                Dim cells As New List(Of String) From {(i + 1).ToString(), r.학기, r.날짜, r.교과명, r.단원명, r.차시, r.학습주제}
                If withActivity Then cells.Add(r.학습활동)
                If withAchievement Then cells.Add(r.성취기준)
                cells.AddRange({r.관련영역1, r.관련영역2, r.관련영역3, r.비고})
                body.Add(cells.ToArray())
            Next
            ' A Nothing subject or area is shown as 전과목 or 전체보기. For example, grade 4 with no
            ' subject and area "A" gives "4학년 · 전과목 · A".
            Dim sub1 As String = thak & "학년 · " & If(subject, "전과목") & " · " & If(area, "전체보기")
            Return SaveAsHwp(BuildHtml(tyear & "학년도 관련영역 편집 자료", sub1, heads.ToArray(), body), "관련영역 편집자료")
        End Function

        ''' <summary>영역별 시수표 — 계획·1학기·2학기·합계·비고 (RelatedAreaService.GetStatusSummary).</summary>
        Public Function ExportSisuTable() As String
            ' The header texts are also used as column names when reading each DataRow below, so
            ' the summary table must have a column for every header.
            Dim dt As DataTable = RelatedAreaService.GetStatusSummary(thak)
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then
                EduMsg.Show("관련영역 목록이 비어 있습니다.", "관련영역 시수표", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return ""
            End If
            Dim heads As String() = {"부호", "영역명", "계획", "1학기", "2학기", "합계", "비고"}
            Dim body As New List(Of String())
            For Each r As DataRow In dt.Rows
                body.Add(heads.Select(Function(h) Convert.ToString(r(h))).ToArray())
            Next
            Return SaveAsHwp(BuildHtml(tyear & "학년도 관련영역 시수 현황", thak & "학년", heads, body), "관련영역 시수표")
        End Function

        Private Function BuildHtml(title As String, subTitle As String, heads As String(), body As List(Of String())) As String
            Dim sb As New StringBuilder()
            ' The charset meta tag and the UTF-8 BOM written in SaveAsHwp both declare the
            ' encoding of the Korean text to Hangul.
            sb.AppendLine("<html><head><meta charset=""utf-8""></head><body style=""font-family:'맑은 고딕';"">")
            sb.AppendLine("<p style=""text-align:center;font-size:18pt;font-weight:bold;"">" & Esc(title) & "</p>")
            sb.AppendLine("<p style=""font-size:11pt;"">" & Esc(schoolName) & "  ·  " & Esc(subTitle) & "</p>")
            sb.AppendLine("<table width=""100%"" border=""1"" cellspacing=""0"" cellpadding=""4"" style=""border-collapse:collapse;font-size:9pt;"">")
            sb.Append("<tr>")
            For Each h In heads
                sb.Append("<td style=""background-color:#2f6fb4;text-align:center;""><span style=""color:#ffffff;"">" & Esc(h) & "</span></td>")
            Next
            sb.AppendLine("</tr>")
            For Each cells In body
                sb.Append("<tr>")
                For Each c In cells
                    ' A cell that escapes to an empty string is written as &nbsp;, so it still has
                    ' content.
                    sb.Append("<td>" & If(Esc(c) = "", "&nbsp;", Esc(c)) & "</td>")
                Next
                sb.AppendLine("</tr>")
            Next
            sb.AppendLine("</table>")
            sb.AppendLine("<p style=""font-size:8pt;text-align:right;"">출력일: " & DateTime.Now.ToString("yyyy-MM-dd HH:mm") & "</p>")
            sb.AppendLine("</body></html>")
            Return sb.ToString()
        End Function

        ' HTML 을 한글로 열어 HWP·PDF 로 저장하고 뷰어에 띄운다. 저장 경로를 돌려준다.
        Private Function SaveAsHwp(html As String, docName As String) As String
            ' When Hangul output is not allowed, the function returns "" before any file is
            ' written.
            If Not AppSettings.한글출력허용() Then Return ""
            Try
                ' The HTML goes to a temporary folder under 프로그램자료. The name has a timestamp to
                ' the second, so separate exports use separate files.
                Dim tempFolder = Path.Combine(basePath, "프로그램자료", "Temp")
                Directory.CreateDirectory(tempFolder)
                Dim htmlPath = Path.Combine(tempFolder, docName & "_" & DateTime.Now.ToString("yyyyMMdd_HHmmss") & ".html")
                File.WriteAllText(htmlPath, html, New UTF8Encoding(True))
                ' The object is created late-bound and kept in the field, so the Finally block can
                ' reach it on every path.
                hwp = CType(CreateObject("HWPFrame.HwpObject"), HwpObjectLib.IHwpObject)
                Try : hwp.RegisterModule("FilePathCheckDLL", "FilePathCheckerModuleExample") : Catch : End Try
                Try : hwp.SetMessageBoxMode(&H10) : Catch : End Try
                ' The temporary file is opened as HTML. If that fails, an error is shown and the
                ' Finally block quits the object.
                If Not hwp.Open(htmlPath, "HTML", "") Then
                    EduMsg.Show("한글 문서 만들기에 실패했어요.", docName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return ""
                End If
                Dim outFolder = Path.Combine(basePath, "한글출력자료")
                Directory.CreateDirectory(outFolder)
                ' The saved name has the form "<year>학년도 <grade>학년
                ' <docName>(yyyy-MM-dd-HHmmss).hwp" inside 한글출력자료.
                Dim savePath = Path.Combine(outFolder, String.Format("{0}학년도 {1}학년 {2}({3}).hwp", tyear, thak, docName, DateTime.Now.ToString("yyyy-MM-dd-HHmmss")))
                hwp.SaveAs(savePath, "HWP", "")
                ' The PDF copy is best effort; a failure there does not stop the HWP result.
                Try : hwp.SaveAs(Path.ChangeExtension(savePath, ".pdf"), "PDF", "") : Catch : End Try
                Try
                    ' After a successful handoff, the viewer keeps using the object. Clearing hwp
                    ' stops Finally from quitting it. If the viewer fails, hwp is still set and
                    ' Finally quits it.
                    Dim viewer As New HwpViewerForm()
                    viewer.InitHwp(hwp)
                    viewer.OpenFile(savePath)
                    viewer.Show()
                    hwp = Nothing
                Catch
                End Try
                Return savePath
            Catch ex As Exception
                EduMsg.Show("한글 만들기 중 문제가 생겼어요." & vbCrLf & ex.Message, docName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return ""
            Finally
                Try
                    ' The object is quit whenever it was not handed off, including after a failed
                    ' Open or an exception.
                    If hwp IsNot Nothing Then hwp.Quit()
                Catch
                End Try
                hwp = Nothing
            End Try
        End Function

        ''' <summary>
        ''' Nothing gives "". &amp; is replaced first so the entities added later stay intact, and
        ''' LF becomes &lt;br&gt;.
        ''' </summary>
        Private Shared Function Esc(s As String) As String
            If s Is Nothing Then Return ""
            Return s.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace(vbLf, "<br>")
        End Function

    End Class
End Namespace
