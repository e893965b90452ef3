' Lets the user choose a year and one uploaded identity, then replaces the current database
' contents with that identity's old personal data held on the server. The list button asks
' PersonalVb6Download for the identities uploaded for the chosen year and fills the identity
' combo, preferring the one matching the logged-in grade and class. The run button confirms,
' copies the database file to a backup folder, downloads only the selected identity into the
' downloader's temp folder and hands that folder to ImportVb6DataService. Every step reports
' through AppendLog, which hands the text to the UI thread.
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils
Imports System.IO
Namespace Forms
'==============================================================================
' Vb6PersonalForm — 옛 VB6 개인자료 가져오기
'   [연도]+[가져올 신분]을 골라, 서버에 올라간 VB6 개인자료
'   업로드를 내려받아 새 DB에 넣는다.
'==============================================================================
Public Class Vb6PersonalForm
    ' 목록조회에서 파악된 업로드 identity
    Private identities As List(Of String) = New List(Of String)

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub Vb6PersonalForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' When opened with an owner, the form takes the owner's exact position and size.
        If Me.Owner IsNot Nothing Then Me.Bounds = Me.Owner.Bounds
        cboYear.Items.Clear()
        ' Each item is the year, a space and a label; SelectedYear depends on that first space to
        ' recover the year.
        cboYear.Items.Add(AppSettings.gYear & " (올해)")
        cboYear.Items.Add((AppSettings.gYearInt - 1) & " (작년)")
        cboYear.SelectedIndex = 0
        lblSchool.Text = AppSettings.gCity & " · " & AppSettings.gSchool & " — 서버의 개인자료 업로드를 가져옵니다"
    End Sub

    ' 선택 콤보의 연도값만 추출한다 — 로그인한 현재 연도(AppSettings.gYear)와 무관하게,
    ' 사용자가 고른 콤보값이 곧 다운로드/복원 연도다.
    Private Function SelectedYear() As String
        Dim s As String = (If(cboYear.SelectedItem, "")).ToString()
        Dim sp As Integer = s.IndexOf(" "c)
        ' E.g. "2023 (작년)" gives a space at 4 and returns "2023"; with nothing selected the string
        ' is empty, IndexOf gives -1, and gYear is used.
        Return If(sp > 0, s.Substring(0, sp), AppSettings.gYear)
    End Function

    Private Sub AppendLog(msg As String)
        If txtLog.InvokeRequired Then
            ' On a worker thread the call reposts itself to the UI thread without waiting, so text
            ' is only ever appended on the UI thread.
            txtLog.BeginInvoke(New UiCallback(Sub() AppendLog(msg)))
            Return
        End If
        txtLog.AppendText(msg & Environment.NewLine)
    End Sub

    ' 업로드 목록조회 — 서버에 실제 올라간 신분 목록을 읽어 콤보에 채운다
    Private Sub OnListClick(sender As Object, e As EventArgs) Handles btnList.Click
        ' Disabled while listing; the Finally re-enables it even after the early Return below.
        btnList.Enabled = False
        Try
            txtLog.Clear()
            Dim rpt As New PersonalVb6Download(SelectedYear(), "", "")
            Dim why As String = ""
            ' When CanRun fails it fills why with the reason, and the previous identity list is
            ' left untouched.
            If Not rpt.CanRun(why) Then
                AppendLog(why)
                Return
            End If
            AddHandler rpt.LogMessage, AddressOf AppendLog
            identities = rpt.ListIdentities()
            cboIdentity.Items.Clear()
            For Each k In identities
                cboIdentity.Items.Add(k)
            Next
            If identities.Count > 0 Then
                '  우리 학년반과 같은 identity를 기본 선택
                Dim myKey As String = AppSettings.gHaknyun.ToString() & AppSettings.gBan.ToString()
                Dim idx As Integer = identities.IndexOf(myKey)
                cboIdentity.SelectedIndex = If(idx >= 0, idx, 0)
                AppendLog("업로드 신분 " & identities.Count & "건: " & String.Join(", ", identities))
            Else
                AppendLog(SelectedYear() & "년 개인자료 업로드가 서버에 없습니다. VB6에서 [개인자료 업로드]를 먼저 실행하세요.")
            End If
        Finally
            btnList.Enabled = True
        End Try
    End Sub

    ' 실행: 다운로드 + 가져오기 — 고른 identity 1개만 다운로드 후 DB 가져오기
    Private Sub OnRunClick(sender As Object, e As EventArgs) Handles btnRun.Click
        Dim key As String = (If(cboIdentity.SelectedItem, "")).ToString()
        If key = "" Then
            EduMsg.Show("먼저 [업로드 목록조회]로 신분을 선택하세요.", "VB6 개인자료 가져오기", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        '  전담(학년 0) 가져오기는 환경변수 EASYEDU_ALLOW_JEONDAM=1 을 명시해야 진행
        If PersonalVb6Download.GradeOfKey(key) = 0 AndAlso Environment.GetEnvironmentVariable("EASYEDU_ALLOW_JEONDAM") <> "1" Then
            EduMsg.Show("전담 자료는 새버전에서 전담교사 배당 → 전담 기본시간표로 새로 작성하세요." & vbCrLf &
                        "옛 버전 전담 자료는 [옛자료 보기]로 참고 조회할 수 있습니다.", "VB6 개인자료 가져오기",
                        MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        '  덮어씌워지는 DB 안내 후 진행
        Dim ans As DialogResult = EduMsg.Show("[" & key & "] 자리에 옛 프로그램에 올려둔 자료로 바꿉니다." & vbCrLf &
                        "지금 자료는 자동으로 보관해 둡니다. 계속할까요?", "VB6 개인자료 가져오기",
                        MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
        ' Any answer other than OK returns before the backup, download or import starts.
        If ans <> DialogResult.OK Then Return

        btnRun.Enabled = False
        Try
            txtLog.Clear()

            '  DB 백업: VB6 개인자료 가져오기 전. 실패해도 가져오기는 진행한다
            BackupDb()

            Dim downloader As New PersonalVb6Download(SelectedYear(), "", "")
            AddHandler downloader.LogMessage, AddressOf AppendLog

            '  ☆ 2단계: 다운로드 — 고른 신분 1개만
            downloader.PrepareTemp()
            AppendLog("── 다운로드 시작: " & key & " (" & SelectedYear() & ") ──")
            ' The class passed is the logged-in gBan, not one parsed from the selected key.
            downloader.DownAll(key, AppSettings.gBan)
            ' Processes queued messages so the log lines posted so far are shown before the import
            ' begins.
            Application.DoEvents()
            AppendLog("다운로드 완료 — 받음 " & downloader.Downloaded & " / 없음 " & downloader.Missing)

            '  ☆ 3단계: DB 가져오기
            AppendLog("── DB 가져오기 시작 ──")
            ' The import reads the files DownAll just placed in TempFolder, so it must follow the
            ' download; the year again comes from the combo.
            Dim imp As New ImportVb6DataService(downloader.TempFolder, SelectedYear(), 0)
            AddHandler imp.LogMessage, AddressOf AppendLog
            imp.RunImportAllCategories()
            If PersonalVb6Download.GradeOfKey(key) = 0 Then   ' 전담: 전담 시간표도 가져온다
                ' A leading two-character "전담" prefix is removed before the key is passed on.
                imp.ImportJeondamTimetables(If(key.StartsWith("전담"), key.Substring(2), key))
            End If
            AppendLog("── 완료 — 폼(010·020·030·060·100·115·120·130)에서 확인하세요 ──")
        Catch ex As Exception
            AppendLog("오류: " & ex.Message)
        Finally
            btnRun.Enabled = True
        End Try
    End Sub

    ' DB 백업: 가져오기 전에 현재 DB 파일을 DB백업 폴더로 복사
    Private Sub BackupDb()
        Try
            Dim dbPath As String = EasyEduDb.DbPath
            ' With no path or no file on disk, nothing is copied and nothing is logged.
            If dbPath = "" OrElse Not File.Exists(dbPath) Then Return
            Dim backupDir As String = Path.Combine(Path.GetDirectoryName(dbPath), "DB백업")
            Directory.CreateDirectory(backupDir)
            ' The timestamp stops at minutes, so two runs within one minute share a name and the
            ' second copy overwrites the first.
            Dim bakPath As String = Path.Combine(backupDir, Path.GetFileNameWithoutExtension(dbPath) & "_" & DateTime.Now.ToString("yyyyMMdd_HHmm") & "_VB6가져오기전.db")
            File.Copy(dbPath, bakPath, True)
            AppendLog("DB 백업: " & bakPath)
        Catch ex As Exception
            '  백업 실패는 로그만 남기고 가져오기를 막지 않는다
            AppendLog("DB 백업 실패(계속 진행): " & ex.Message)
        End Try
    End Sub

End Class
End Namespace
