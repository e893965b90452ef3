' This form previews the academic-schedule output page in WebView2, and from it the user can
' export the current tab as HWPX or DOCX, toggle to a weekly class-days table, or upload the page
' for a shareable link. Load picks or builds the HTML path and navigates to it with an optional
' hash such as #f3 that selects a tab. The export buttons read the page's hash, map it through
' TagMap to a template tag, try the direct document builders, and otherwise fall back to a
' HaksaForm. EnsureSource may create that HaksaForm as a hidden form, which FormClosed later
' closes. The toggle and the link button both depend on htmlPath, which Load sets.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.IO
Imports System.Collections.Generic
Imports System.Threading
Imports System.Drawing
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
    Partial Public Class HaksaOutputForm
        Inherits EduXtraForm

        ' HaksaOutputForm.vb — 학사일정 통합 출력
        ' ─ 브라우저는 학사일정_출력양식.html 하나.
        '   이 HTML 이 곧 출력물이므로 화면과 변환 산출물이 한 몸이다.

        Private sourceForm As HaksaForm
        ''' <summary>
        ''' This is True only when EnsureSource created the snapshot form itself, so a HaksaForm
        ''' supplied by the caller is never closed by this form.
        ''' </summary>
        Private ownsSource As Boolean = False
        ''' <summary>
        ''' Load fills this in; it stays empty if no HTML could be produced, and OnWebLink checks
        ''' for that.
        ''' </summary>
        Private htmlPath As String = ""
        ''' <summary>
        ''' Only the file-and-title constructor sets this; when it is non-empty, Load shows that
        ''' file instead of building the schedule page.
        ''' </summary>
        Private customHtml As String = ""
        Private initialForm As String = "" ' 메뉴에서 연 양식 탭(f1~f6)
        Private susilsuMode As Boolean = False ' 수업일수 주별: 화면 전환. 화면으로 보는 표라 한글 양식이 없다

        ''' <summary>
        ''' Keys are the page's tab hashes. f5 is missing on purpose in effect: GetCurrentTagAsync
        ''' turns it into an empty tag, and any other unknown key falls back to 학사일정1_2, the same
        ''' tag as f1.
        ''' </summary>
        Private Shared ReadOnly TagMap As New Dictionary(Of String, String) From {
            {"f1", "학사일정1_2"}, {"f11", "학사일정1_1"}, {"f2", "학사일정2"}, {"f3", "학사일정3"}, {"f4", "학사일정4-4"}, {"f6", "학사일정6"}
        }

        Public Sub New()
            ' Passing Nothing leaves no source, so the first export that needs the fallback makes
            ' EnsureSource build a hidden HaksaForm.
            Me.New(CType(Nothing, HaksaForm))
        End Sub

        Public Sub New(ByVal source As HaksaForm)
            InitializeComponent()
            sourceForm = source
            ' Styling runs once the form is shown, and errors are swallowed per button so one
            ' failure does not stop the others.
            AddHandler Me.Shown, Sub()
                                     For Each btn As Button In New Button() {btnHwpOpen, btnDocx, btnWebLink}
                                         Try
                                             EasyEduDesign.ApplyPremiumButton(btn, btn.BackColor, 10, btn.ForeColor)
                                         Catch
                                         End Try
                                     Next
                                 End Sub
        End Sub

        ''' <summary>
        ''' Unlike the source constructor, this one attaches no Shown styling and hides the HWP and
        ''' DOCX buttons. If the class-days button is clicked here, the user gets the not-found
        ''' message because sourceForm is Nothing.
        ''' </summary>
        Public Sub New(ByVal htmlFile As String, ByVal title As String)
            InitializeComponent()
            customHtml = If(htmlFile, "")
            Me.Text = If(title, "미리보기")
            Try
                lblTitle.Text = If(title, "미리보기")
                btnHwpOpen.Visible = False : btnDocx.Visible = False
            Catch
            End Try
        End Sub

        Public Sub New(ByVal source As HaksaForm, ByVal formCode As String)
            ' The source constructor runs first, then initialForm is stored; Load and the toggle
            ' later append it as a hash, for example "#f4".
            Me.New(source) : initialForm = If(formCode, "")
        End Sub

        Private Sub OnSusilsuClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSusilsu.Click
            Try
                If webView Is Nothing OrElse webView.CoreWebView2 Is Nothing Then Return
                ' Switching back rebuilds the URL from htmlPath and initialForm, so it returns to
                ' the menu's tab, not to whichever tab was open before the toggle.
                If susilsuMode Then
                    Dim t = New Uri(htmlPath).AbsoluteUri
                    If initialForm <> "" Then t &= "#" & initialForm
                    webView.CoreWebView2.Navigate(t)
                    btnSusilsu.Text = "수업일수 주별"
                    btnHwpOpen.Visible = True : btnDocx.Visible = True
                    susilsuMode = False
                Else
                    Dim hf As HaksaForm = sourceForm
                    If hf Is Nothing Then
                        EduMsg.Show("학사일정 자료를 찾을 수 없습니다.", "수업일수 주별", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information) : Return
                    End If
                    ' An empty path means the source form had no class-days data to render.
                    Dim suPath = hf.BuildSusilsuHtml()
                    If suPath = "" Then
                        EduMsg.Show("보여줄 수업일수 자료가 없습니다. 학사일정을 먼저 입력해 주세요.", "수업일수 주별", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information) : Return
                    End If
                    webView.CoreWebView2.Navigate(New Uri(suPath).AbsoluteUri)
                    btnSusilsu.Text = "◀ 출력 양식"
                    btnHwpOpen.Visible = False : btnDocx.Visible = False
                    susilsuMode = True
                End If
            Catch ex As Exception
                EduMsg.Show("화면을 바꾸지 못했습니다: " & ex.Message, "수업일수 주별", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            End Try
        End Sub

        ' [수업일수 주별]은 한글 양식이 없다. 한글로 뽑으려는 순간 양식1~6을 고르라고 안내한다
        Private Function BlockIfNoTemplate(ByVal tag As String) As Boolean
            ' Only an f5 hash yields an empty tag, so every other tab passes straight through.
            If tag <> "" Then Return False
            EduMsg.Show("[수업일수 주별]은 화면으로 보는 표라 한글 양식이 없습니다." & vbCrLf &
                        "한글로 뽑으려면 위 메뉴에서 양식1 ~ 양식6 중 하나를 골라 주세요.",
                        "한글 변환", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
            Return True
        End Function

        ' 한글 변환 자료를 돌려준다. 화면에서 지운 뒤라면 다시 만들고 주인으로 표시한다
        Private Function EnsureSource() As HaksaForm
            ' A live source is reused. If there is none, a HaksaForm is shown off-screen at
            ' (-10000, -10000) with no taskbar entry, and the UI thread pumps messages around a
            ' 1200 ms sleep before the form is returned.
            If sourceForm IsNot Nothing AndAlso Not sourceForm.IsDisposed Then Return sourceForm
            Dim snapshotForm As New HaksaForm()
            snapshotForm.StartPosition = FormStartPosition.Manual
            snapshotForm.Location = New Point(-10000, -10000)
            snapshotForm.ShowInTaskbar = False
            snapshotForm.Show()
            Application.DoEvents()
            Thread.Sleep(1200)
            Application.DoEvents()
            ' Keeping the form here lets later exports reuse it, and ownsSource makes FormClosed
            ' close it.
            sourceForm = snapshotForm
            ownsSource = True
            Return snapshotForm
        End Function

        ' [방식 B] 조판된 '출력물'을 만들어 한글(HWPX)로 바로 내보낸다.
        Private Function TryMethodB(ByVal tag As String, ByVal docx As Boolean) As Boolean
            ' The grade is read from the global gHaknyun, and each builder receives it along with
            ' Nothing.
            Dim gr As Integer = gHaknyun
            Dim doc As Modules.Output.Hwpx문서 = Nothing
            Dim sTitle As String = ""
            Try
                Select Case tag
                    ' Three tags share the list document. 학사일정1_2, which f1 maps to, is not
                    ' listed, so it reaches Case Else, returns False, and the caller uses
                    ' HaksaForm's own export.
                    Case "학사일정1_1", "학사일정1_1.hwp", "학사일정3"
                        doc = Modules.Output.HaksaIlramDoc.BuildDoc(gr, Nothing) : sTitle = "연간 학사일정 및 학교 행사 일람표"
                    Case "학사일정2"
                        doc = Modules.Output.HaksaSummaryDoc.BuildDoc(gr, Nothing) : sTitle = "주요 학사일정 요약"
                    Case "학사일정4-4"
                        doc = Modules.Output.HaksaStatDoc.BuildDoc(gr, Nothing) : sTitle = "주요 학사일정(수업일수 통계)"
                    Case "학사일정6"
                        doc = Modules.Output.HaksaCalendarDoc.BuildDoc(gr, Nothing) : sTitle = "달력형 학사일정"
                    Case Else
                        Return False
                End Select
            Catch
                Return False
            End Try
            ' Returning False on any failure, whether building or writing, sends the caller to the
            ' HaksaForm fallback.
            If doc Is Nothing Then Return False
            Try
                Dim dir = Path.Combine(AppSettings.GetBasePath(), "한글출력자료")
                If Not Directory.Exists(dir) Then Directory.CreateDirectory(dir)
                ' For grade 2 on the summary tag, this gives "2학년 주요 학사일정 요약(yyyy-MM-dd-HHmmss)".
                ' The timestamp goes down to seconds, so repeated exports make new files instead
                ' of overwriting old ones.
                Dim sName = gr & "학년 " & sTitle & "(" & DateTime.Now.ToString("yyyy-MM-dd-HHmmss") & ")"
                If docx Then
                    Dim dx = Modules.Output.DocxWriter.Write(doc, Path.Combine(dir, sName & ".docx"))
                    If dx = "" Then Return False
                    ' Explorer opens with the new file selected; a launch failure is ignored
                    ' because the file is already written.
                    Try : Process.Start("explorer.exe", "/select,""" & dx & """") : Catch : End Try
                Else
                    Dim hwpx = Modules.Output.HwpxWriter.Write(doc, Path.Combine(dir, sName & ".hwpx"))
                    If hwpx = "" Then Return False
                    ' Shell execution opens the .hwpx with whatever program is associated with
                    ' that extension.
                    Try : Process.Start(New ProcessStartInfo(hwpx) With {.UseShellExecute = True}) : Catch : End Try
                End If
                Return True
            Catch
                Return False
            End Try
        End Function

        ' 링크 만들기 — 서버에 올리고 주소를 클립보드에 둔다. 미리보기를 띄우고 있는 이 양식과 파일이 같다.
        Private Sub OnWebLink(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnWebLink.Click
            ' The upload sends the same HTML file the preview shows, so it must exist on disk.
            If htmlPath = "" OrElse Not IO.File.Exists(htmlPath) Then
                EduMsg.Show(Me, "미리보기를 먼저 만들어야 합니다.", Me.Text) : Return
            End If
            btnWebLink.Enabled = False : Me.Cursor = Cursors.WaitCursor
            Dim url As String = "", err As String = ""
            Try
                Try
                    ' EduBusy runs the lambda, and its outcome comes back only through the
                    ' captured url and err variables.
                    EduBusy.Run(Me, "링크 만들기", Sub(cx)
                                                     cx.[Step]("웹에 올리고 있습니다…", 0, 0)

                                                     ' Item1 is the upload target and Item2 is the
                                                     ' address handed to the user; Nothing means the
                                                     ' server gave no slot.
                                                     Dim urls = EduApiClient.GetOutputPageUrls(gCity, gSchool, gYear, "haksa", gHaknyun, 0)
                                                     If urls Is Nothing Then err = "서버에서 올릴 자리를 받지 못했습니다." : Return
                                                     Dim html = IO.File.ReadAllText(htmlPath, System.Text.Encoding.UTF8)
                                                     If EduApiClient.UploadWeeklyHtml(urls.Item1, html) Then
                                                         url = urls.Item2
                                                     Else
                                                         err = EduApiClient.LastWeeklyUploadError
                                                         If err = "" Then err = "올리지 못했습니다."
                                                     End If
                                                 End Sub, False)
                Catch ex As Exception
                    err = ex.Message
                End Try
            Finally
                Me.Cursor = Cursors.Default : btnWebLink.Enabled = True
            End Try
            ' An empty url covers every failure path, and err holds the server, upload, or
            ' exception text.
            If url = "" Then EduMsg.Show(Me, "링크를 만들지 못했습니다." & vbCrLf & err, Me.Text) : Return
            Dim shown As String = url
            Try
                ' The decoded form is copied only if it has no spaces; otherwise the escaped URL
                ' is kept, so a pasted link does not break at a space.
                Dim dec = Uri.UnescapeDataString(url)
                If Not dec.Contains(" ") Then shown = dec
            Catch
            End Try
            Try : Clipboard.SetText(shown) : Catch : End Try
            Dim ans = EduMsg.Show(Me, "링크를 만들었습니다 — 주소 복사됨. 지금 열어 볼까요?" & vbCrLf & shown, Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Information)
            If ans = DialogResult.Yes Then
                Try : Process.Start(shown) : Catch : End Try
            End If
        End Sub

        Private Sub HaksaOutputForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
            ' The source is closed only if this form created it and it is still alive.
            If ownsSource AndAlso sourceForm IsNot Nothing AndAlso Not sourceForm.IsDisposed Then
                Try : sourceForm.Close() : Catch : End Try
            End If
        End Sub

        ' 출력양식(학사일정_출력양식.html)을 WebView2 로 연다.
        ' 이 HTML 이 곧 출력물이다 — 브라우저에서 본 그대로가 출력된다.

        Private Async Sub HaksaOutputForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ' 운영툴(부모)이 마우스로 크기를 바꿨어도 시트는 그 가로·세로 전체를 쓴다
            If Me.Owner IsNot Nothing Then Me.Bounds = Me.Owner.Bounds

            ' HaksaHtmlBuilder returns an empty string when the template file is missing, which
            ' the next check reports.
            htmlPath = If(customHtml <> "", customHtml,
                          Modules.Haksa.HaksaHtmlBuilder.Build(AppSettings.GetBasePath(), gHaknyun))
            If htmlPath = "" Then
                EduMsg.Show("미리보기 양식 파일(프로그램자료\학사일정_출력양식.html)을 찾을 수 없습니다.", "학사일정 출력",
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If

            Try
                ' The WebView2 user-data folder sits under the temp directory with a fixed name.
                Dim env = Await Microsoft.Web.WebView2.Core.CoreWebView2Environment.CreateAsync(Nothing,
                              Path.Combine(Path.GetTempPath(), "EasyEduWebView2"), Nothing)
                Await webView.EnsureCoreWebView2Async(env)

                Dim url As String = New Uri(htmlPath).AbsoluteUri
                If initialForm <> "" Then url &= "#" & initialForm
                webView.CoreWebView2.Navigate(url)

            Catch ex As Exception
                ' Any failure in creating WebView2 or navigating falls back to the default
                ' browser, and the label reports that.
                Try : Process.Start(htmlPath) : Catch : End Try
                lblTitle.Text = "미리보기를 기본 브라우저로 열었습니다 (WebView2 미설치)"
            End Try
        End Sub

        ' 지금 화면의 탭 태그를 알아낸다. 미리보기가 아직 뜨지 않았으면 먼저 켜진 탭(f1).
        Private Async Function GetCurrentTagAsync() As Task(Of String)
            Dim fk As String = "f1"
            Try
                If webView.CoreWebView2 IsNot Nothing Then
                    ' ExecuteScriptAsync returns JSON, so the hash comes back quoted. For example,
                    ' "\"#f3\"" loses its quotes and "#" to become f3, which maps to 학사일정3. An
                    ' empty hash keeps f1.
                    Dim h As String = Await webView.ExecuteScriptAsync("location.hash")
                    h = (If(h, "")).Trim(""""c).TrimStart("#"c).Trim()
                    If h <> "" Then fk = h
                End If
            Catch
            End Try
            If TagMap.ContainsKey(fk) Then Return TagMap(fk)
            If fk = "f5" Then Return ""
            Return "학사일정1_2"
        End Function

        ' [방식 B] 미리보기와 무관하게 조판만 다시 만들어 한글로 내보낸다.
        Private Async Sub OnHwpOpenClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHwpOpen.Click
            ' When HWP output is not allowed, the click does nothing at all.
            If Not AppSettings.한글출력허용() Then Return
            Dim tag = Await GetCurrentTagAsync()
            If BlockIfNoTemplate(tag) Then Return
            btnHwpOpen.Enabled = False
            Try
                ' The HaksaForm export is used only when the direct builder path fails or the tag
                ' is unhandled, such as 학사일정1_2.
                If Not TryMethodB(tag, False) Then
                    EnsureSource().ExportHwp(tag)
                End If
            Finally
                btnHwpOpen.Enabled = True
            End Try
        End Sub

        ' [방식 B] DOCX 저장도 조판물 기반.
        Private Async Sub OnDocxClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDocx.Click
            If Not AppSettings.한글출력허용() Then Return
            Dim tag = Await GetCurrentTagAsync()
            If BlockIfNoTemplate(tag) Then Return
            btnDocx.Enabled = False
            Try
                If Not TryMethodB(tag, True) Then
                    ' An empty destination from ExportDocx is treated as failure, and the user is
                    ' warned to check that HWP is installed.
                    Dim dest = EnsureSource().ExportDocx(tag)
                    If dest <> "" Then
                        Try : Process.Start("explorer.exe", "/select,""" & dest & """") : Catch : End Try
                    Else
                        EduMsg.Show("DOCX 저장에 실패했습니다. 한글(HWP) 설치 여부를 확인해 주세요.",
                                    "DOCX 저장", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                End If
            Finally
                btnDocx.Enabled = True
            End Try
        End Sub
    End Class
End Namespace
