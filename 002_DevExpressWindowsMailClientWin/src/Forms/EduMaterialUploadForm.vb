' Collects local files into a list view, uploads each one into a single remote folder for the
' entry while a progress window is shown, and then records the entry as a table row through
' EduFileApi. Files come in by drag and drop, a multi-select open dialog or a folder browser, and
' every path ends up in AddFile, which skips paths already listed and keeps the full path in the
' item's Tag. The register button reads those Tags in list order and renames clashing file names.
' It uploads until one upload returns False or the progress window reports cancel, and it writes
' the row only when every upload has succeeded. The table name is fixed at construction and is
' used both for folder numbering and for the insert.
Imports System.IO
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Public Class EduMaterialUploadForm
    Inherits EduXtraForm

    ''' <summary>
    ''' Set once by the constructor and passed to both EduFileApi.새폴더번호 and EduFileApi.Insert자료, so
    ''' the folder number and the row refer to the same table.
    ''' </summary>
    Private ReadOnly _table As String   ' 이거 받아 놓으면 이후 업로드까지 연결-

    ' ===== 생성자 =====
    Public Sub New()
        ' With no arguments the form uses table "FileA2" and seven category options, so cboCat
        ' starts on "1학년".
        MyClass.New("FileA2", {"1학년", "2학년", "3학년", "4학년", "5학년", "6학년", "공통"})
    End Sub

    Public Sub New(table As String, 분류옵션 As IEnumerable(Of String))
        InitializeComponent()
        _table = table
        For Each s As String In 분류옵션
            cboCat.Items.Add(s)
        Next
        ' Preselecting the first option means the category check in btnReg_Click fails only when
        ' the option list was empty.
        If cboCat.Items.Count > 0 Then cboCat.SelectedIndex = 0
    End Sub

    ' ===== 폼 아이콘 (전 프로그램 동일) =====
    Protected Overrides Sub OnHandleCreated(e As EventArgs)
        MyBase.OnHandleCreated(e)
        ' Any failure while building the icon is swallowed, and the form keeps whatever icon it
        ' had.
        Try
            Me.Icon = EduAppIcon.앱아이콘(32)
        Catch
        End Try
    End Sub

    ' ===== 드래그 / 불러오기 / 탐색기 =====
    Private Sub AddPath(p As String)
        ' Errors are swallowed here, so one bad path does not stop the other dropped paths. A path
        ' that is neither a folder nor a file is ignored.
        Try
            If Directory.Exists(p) Then
                ' Recurses into all subfolders. A subfolder that cannot be read is skipped, and
                ' files from the other folders are still listed.
                For Each f As String In 하위파일목록(p)
                    AddFile(f)
                Next
            ElseIf File.Exists(p) Then
                AddFile(p)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Depth-first: the files of dir come first, then each subfolder's files. If dir's files cannot
    ''' be read, its subfolders are still searched, and the reverse also holds.
    ''' </summary>
    Private Shared Function 하위파일목록(dir As String) As List(Of String)
        Dim result As New List(Of String)
        Try
            result.AddRange(Directory.GetFiles(dir))
        Catch
        End Try
        Try
            For Each d As String In Directory.GetDirectories(dir)
                result.AddRange(하위파일목록(d))
            Next
        Catch
        End Try
        Return result
    End Function

    Private Sub AddFile(f As String)
        Try
            ' The full paths are compared ignoring case, so the same file added by two routes gets
            ' only one row.
            For Each it As ListViewItem In lvFiles.Items
                If String.Equals(CStr(it.Tag), f, StringComparison.OrdinalIgnoreCase) Then Return
            Next
            Dim fi As New FileInfo(f)
            Dim item As New ListViewItem(fi.Name)
            item.Tag = f
            ' 파일 목록에 실제 파일 크기 열로도 표시
            item.SubItems.Add(KB(fi.Length))
            lvFiles.Items.Add(item)
            lblDropHint.Visible = (lvFiles.Items.Count = 0)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Division is floating-point. For example, 1536 bytes gives 1536/1024 = "1.5 KB", and
    ''' 3,145,728 bytes reaches the 1024*1024 threshold and gives "3.0 MB".
    ''' </summary>
    Private Shared Function KB(bytes As Long) As String
        If bytes >= 1024L * 1024 Then Return (bytes / 1024 / 1024).ToString("0.0") & " MB"
        Return (bytes / 1024).ToString("0.0") & " KB"
    End Function

    Private Sub lvFiles_DragEnter(sender As Object, e As DragEventArgs) Handles lvFiles.DragEnter
        ' Without a FileDrop payload the Effect stays None, so the drop is refused.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then e.Effect = DragDropEffects.Copy
    End Sub

    Private Sub lvFiles_DragDrop(sender As Object, e As DragEventArgs) Handles lvFiles.DragDrop
        Try
            For Each p As String In CType(e.Data.GetData(DataFormats.FileDrop), String())
                AddPath(p)
            Next
        Catch
        End Try
    End Sub

    Private Sub btnLoad_Click(sender As Object, e As EventArgs) Handles btnLoad.Click
        Using dlg As New OpenFileDialog()
            dlg.Multiselect = True
            dlg.Title = "업로드할 파일 선택"
            ' Files picked here go straight to AddFile, because no folder expansion is needed.
            If dlg.ShowDialog(Me) = DialogResult.OK Then
                For Each f As String In dlg.FileNames
                    AddFile(f)
                Next
            End If
        End Using
    End Sub

    Private Sub btnExplorer_Click(sender As Object, e As EventArgs) Handles btnExplorer.Click
        Using dlg As New FolderBrowserDialog()
            dlg.Description = "업로드할 폴더 선택"
            If dlg.ShowDialog(Me) = DialogResult.OK Then AddPath(dlg.SelectedPath)
        End Using
    End Sub

    ' ===== 등록: 업로드 재사용 + EduTransferProgressForm 진행창 =====
    Private Sub btnReg_Click(sender As Object, e As EventArgs) Handles btnReg.Click
        If lvFiles.Items.Count = 0 Then
            EduMsg.Show("등록할 파일을 추가하세요. (드래그 또는 불러오기)", "알림", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        If txtTitle.Text.Trim() = "" Then
            EduMsg.Show("제목을 입력하세요.", "알림", MessageBoxButtons.OK, MessageBoxIcon.Information)
            txtTitle.Focus()
            Return
        End If
        If cboCat.SelectedItem Is Nothing Then
            EduMsg.Show("분류를 선택하세요.", "알림", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        ' ★ 전국 공개 확인 (개인정보 포함 여부 확인)
        If EduMsg.Show("이 자료는 전국 모든 학교에 즉시 공개됩니다." & vbCrLf &
                       "개인정보가 포함되어 있지 않은지 확인하셨나요? 등록할까요?",
                       "자료 등록 확인", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) <> DialogResult.Yes Then Return

        Dim city As String = AppSettings.gCity
        Dim school As String = AppSettings.gSchool
        Dim 오늘 As String = Date.Now.ToString("yyyy-MM-dd")
        ' The folder number is requested once per registration, so all files of this entry share
        ' one remote folder.
        Dim 새폴더 As String = EduFileApi.새폴더번호(_table, Date.Now.ToString("yyyyMMddHHmmss"))
        Dim 학년 As String = If(_table = "FileA2", "", "")
        Dim 분류 As String = CStr(cboCat.SelectedItem)
        Dim 원본목록 As New List(Of String)
        Dim 총크기 As Long = 0
        Dim ok As Boolean = True

        Dim 취소됨 As Boolean = False
        Dim prg As New EduTransferProgressForm(True)

        Try
            prg.Show(Me)
            prg.Refresh()
            Dim idx As Integer = 0
            ' Tracks the names already used in this batch, ignoring case. Two files named a.txt
            ' from different folders become "a.txt" and "a (2).txt", and a third becomes "a
            ' (3).txt".
            Dim 사용이름 As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            For Each it As ListViewItem In lvFiles.Items
                idx += 1
                Dim src = CStr(it.Tag)
                Dim name = Path.GetFileName(src)
                Dim 번호 As Integer = 1
                While Not 사용이름.Add(name)
                    번호 += 1
                    name = Path.GetFileNameWithoutExtension(src) & " (" & 번호 & ")" & Path.GetExtension(src)
                End While
                ' The remote path is city\school\새폴더\name, using the AppSettings values read
                ' above.
                Dim dst = city & "\" & school & "\" & 새폴더 & "\" & name

                ' 업로드: 재시도 + 취소 여부 확인 (전송중 확인)
                ok = EduFileUploader.UploadFileWithRetry(
                        src, dst, 3, 700,
                        Sub(sent, len) prg.보고(name, idx, lvFiles.Items.Count, sent, len),
                        Function() prg.취소됨)
                ' A False result stops the loop; files sent before it stay uploaded, but no row is
                ' written.
                If Not ok Then Exit For

                원본목록.Add(name)
                ' If reading the size fails, that file is only left out of 총크기; its upload still
                ' counts.
                Try
                    총크기 += New FileInfo(src).Length
                Catch
                End Try
            Next
            취소됨 = prg.취소됨
        Finally
            ' Runs even if an upload throws, so the progress window never stays open.
            prg.Close()
            prg.Dispose()
        End Try

        ' Cancel is checked before ok, so a cancel that also ended the loop early shows the cancel
        ' message instead of the failure message.
        If 취소됨 Then
            EduMsg.Show("올리기를 취소했습니다.", "안내", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        If Not ok Then
            EduMsg.Show("파일 업로드에 실패했습니다. 네트워크 상태를 확인하세요.", "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        ' ====== DB 등록 ======
        Dim 크기표시 As String = KB(총크기)
        Dim 주목 As String = If(chkNotice.Checked, "공지", "")

        ' Reached only when every upload returned True, so the list count equals the number of
        ' files uploaded. The names are joined in upload order after renaming; for example, 총크기 of
        ' 2,621,440 bytes is stored as "2.5 MB".
        Dim 성공 As Boolean = EduFileApi.Insert자료(
            _table, 분류, txtTitle.Text.Trim(),
            새폴더, lvFiles.Items.Count.ToString(),
            String.Join(",", 원본목록), 크기표시,
            학년, txtMemo.Text.Trim(),
            city, school, 오늘, 주목)

        If 성공 Then
            EduMsg.Show("자료가 등록되었습니다.", "완료", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Else
            ' The form stays open with the list intact. Pressing register again calls 새폴더번호 again
            ' and uploads every file once more.
            EduMsg.Show("파일은 업로드됐으나 목록 등록(DB)에 실패했습니다.", "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

End Class
End Namespace
