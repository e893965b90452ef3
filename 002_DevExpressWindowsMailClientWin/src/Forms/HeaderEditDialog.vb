' Modal dialog that edits the weekly-guide header for one grade, class and school year: school
' name, teacher name, approval format and a header picture. The constructor builds every control
' first, including thumbnails read from the 머리그림 folder, and only then loads the stored row, so a
' restored picture can be highlighted among PictureBoxes that already exist. Clicking a thumbnail
' stores its file name in selectedPic and repaints the highlight. Save writes the trimmed texts,
' ApprovalFormat and selectedPic through EasyEduDb.Save주안머리글 and closes with OK, and the read-only
' properties expose the values to the caller.
Imports System.Windows.Forms
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils
Imports System.IO

Namespace Forms

    ''' <summary>
    ''' 주간학습안내 머리글 편집 다이얼로그
    ''' 학교명, 담임이름, 결재형식, 머리그림을 수정하여 DB에 저장합니다.
    ''' </summary>
    Public Class HeaderEditDialog
        Inherits EduXtraForm

        ''' <summary>
        ''' Grade, class and school year that identify which header row is loaded and saved; they
        ''' are fixed for the dialog's lifetime.
        ''' </summary>
        Private ReadOnly thak As Integer
        Private ReadOnly tban As Integer
        Private ReadOnly tyear As String

        ' UI 컨트롤들
        Private lblSchool As Label
        Private txtSchool As TextBox
        Private lblTeacher As Label
        Private txtTeacher As TextBox
        Private lblFormat As Label
        Private cboFormat As ComboBox
        Private btnOk As DevExpress.XtraEditors.SimpleButton
        Private btnCancel As DevExpress.XtraEditors.SimpleButton

        ''' <summary>머리그림 썸네일 그리드(FlowLayoutPanel)</summary>
        Private flowPics As FlowLayoutPanel
        ''' <summary>현재 선택된 머리그림 파일명(확장자 제외)</summary>
        Private selectedPic As String = ""
        ''' <summary>
        ''' Every thumbnail LoadThumbnails creates, kept here so HighlightSelected can walk them
        ''' without searching flowPics.Controls.
        ''' </summary>
        Private ReadOnly picBoxes As New List(Of PictureBox)

        ''' <summary>
        ''' Each getter falls back to an empty string, or to 담임 for the format, when its control has
        ''' not been created, instead of dereferencing Nothing.
        ''' </summary>
        Public ReadOnly Property SchoolName As String
            Get
                Return If(txtSchool IsNot Nothing, txtSchool.Text, "")
            End Get
        End Property

        Public ReadOnly Property TeacherName As String
            Get
                Return If(txtTeacher IsNot Nothing, txtTeacher.Text, "")
            End Get
        End Property

        Public ReadOnly Property ApprovalFormat As String
            Get
                ' BuildUi and LoadFromDb both set an index on this DropDownList, so the 담임
                ' fallback is reached only if the combo is missing or its selection is cleared.
                Return If(cboFormat IsNot Nothing AndAlso cboFormat.SelectedItem IsNot Nothing,
                          cboFormat.SelectedItem.ToString(), "담임")
            End Get
        End Property

        ''' <summary>선택된 머리그림 파일명(확장자 제외). 빈 문자열이면 미선택.</summary>
        Public ReadOnly Property SelectedPicture As String
            Get
                Return selectedPic
            End Get
        End Property

        ''' <summary>
        ''' 생성자
        ''' </summary>
        ''' <param name="haknyun">학년</param>
        ''' <param name="ban">반</param>
        ''' <param name="year">학년도</param>
        Public Sub New(haknyun As Integer, ban As Integer, year As String)
            thak = haknyun
            tban = ban
            tyear = year

            ' BuildUi must run first, because LoadFromDb writes into the text boxes and combo and
            ' calls HighlightSelected over picBoxes, which LoadThumbnails fills during BuildUi.
            BuildUi()
            LoadFromDb()
        End Sub

        ''' <summary>
        ''' UI 컨트롤 생성
        ''' </summary>
        Private Sub BuildUi()
            Me.Text = "머리글 편집  (" & thak & "학년 " & AppSettings.반라벨(tban) & ")"
            Me.Font = New Font("맑은 고딕", 9)
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.StartPosition = FormStartPosition.CenterParent
            Me.ClientSize = New Size(760, 565)
            Me.BackColor = Color.White

            ' 학교명
            lblSchool = New Label() With {
                .Text = "학교명",
                .Font = New Font("맑은 고딕", 9, FontStyle.Bold),
                .Location = New Point(20, 25),
                .Size = New Size(80, 24),
                .TextAlign = ContentAlignment.MiddleLeft
            }
            txtSchool = New TextBox() With {
                .Location = New Point(110, 22),
                .Size = New Size(300, 26),
                .Font = New Font("맑은 고딕", 10)
            }

            ' 담임이름
            lblTeacher = New Label() With {
                .Text = "담임 이름",
                .Font = New Font("맑은 고딕", 9, FontStyle.Bold),
                .Location = New Point(20, 65),
                .Size = New Size(80, 24),
                .TextAlign = ContentAlignment.MiddleLeft
            }
            txtTeacher = New TextBox() With {
                .Location = New Point(110, 62),
                .Size = New Size(300, 26),
                .Font = New Font("맑은 고딕", 10)
            }

            ' 결재형식
            lblFormat = New Label() With {
                .Text = "결재란 형식",
                .Font = New Font("맑은 고딕", 9, FontStyle.Bold),
                .Location = New Point(20, 105),
                .Size = New Size(80, 24),
                .TextAlign = ContentAlignment.MiddleLeft
            }
            cboFormat = New ComboBox() With {
                .Location = New Point(110, 102),
                .Size = New Size(300, 26),
                .Font = New Font("맑은 고딕", 10),
                .DropDownStyle = ComboBoxStyle.DropDownList
            }
            ' LoadFromDb matches these three entries by exact text. Index 1, "담임 + 교감", is the
            ' default whenever no stored value matches.
            cboFormat.Items.AddRange(New Object() {"담임", "담임 + 교감", "담임 + 교감 + 교장"})
            cboFormat.SelectedIndex = 1

            ' ── 머리그림 선택 ──
            Dim lblPic As New Label() With {
                .Text = "머리그림 선택 (주간학습안내 상단)",
                .Font = New Font("맑은 고딕", 9, FontStyle.Bold),
                .Location = New Point(20, 148),
                .Size = New Size(360, 24),
                .TextAlign = ContentAlignment.MiddleLeft
            }

            flowPics = New FlowLayoutPanel() With {
                .Location = New Point(20, 175),
                .Size = New Size(720, 325),
                .AutoScroll = True,
                .BorderStyle = BorderStyle.FixedSingle,
                .BackColor = Color.FromArgb(248, 250, 253),
                .Padding = New Padding(6)
            }

            ' Thumbnails are created here, before the constructor calls LoadFromDb, so a restored
            ' selection has boxes to highlight.
            LoadThumbnails()

            ' OK 버튼
            btnOk = New DevExpress.XtraEditors.SimpleButton() With {
                .Text = "저장",
                .Location = New Point(540, 515),
                .Size = New Size(90, 36)
            }
            btnOk.Appearance.Font = New Font("맑은 고딕", 10, FontStyle.Bold)
            AddHandler btnOk.Click, AddressOf OnOkClick

            ' 취소 버튼
            btnCancel = New DevExpress.XtraEditors.SimpleButton() With {
                .Text = "취소",
                .Location = New Point(640, 515),
                .Size = New Size(90, 36)
            }
            btnCancel.Appearance.Font = New Font("맑은 고딕", 10)
            ' Sets Cancel explicitly before closing. Escape reaches this same handler through
            ' CancelButton.
            AddHandler btnCancel.Click, Sub()
                                            Me.DialogResult = DialogResult.Cancel
                                            Me.Close()
                                        End Sub

            ' 컨트롤 추가
            Me.Controls.AddRange(New Control() {
                lblSchool, txtSchool,
                lblTeacher, txtTeacher,
                lblFormat, cboFormat,
                lblPic, flowPics,
                btnOk, btnCancel
            })

            ' Pressing Enter in a text box therefore runs OnOkClick and saves.
            Me.AcceptButton = btnOk
            Me.CancelButton = btnCancel
        End Sub

        ''' <summary>
        ''' 머리그림 폴더에서 bmp 파일을 읽어 PictureBox 썸네일 그리드에 로드
        ''' </summary>
        Private Sub LoadThumbnails()
            Try
                Dim folderPath As String = Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "머리그림")
                ' A missing folder leaves the grid empty, and the selection can then only come
                ' from the stored value.
                If Not Directory.Exists(folderPath) Then Return

                ' One ToolTip serves every thumbnail and shows its file name.
                Dim toolTip As New ToolTip()
                Dim files = Directory.GetFiles(folderPath, "*.bmp")
                For Each filePath In files
                    Dim fileName As String = Path.GetFileNameWithoutExtension(filePath)

                    ' Tag holds the file name without its extension. HighlightSelected compares
                    ' this value, and it is also what gets saved as selectedPic.
                    Dim pb As New PictureBox() With {
                        .Size = New Size(104, 74),
                        .SizeMode = PictureBoxSizeMode.Zoom,
                        .Margin = New Padding(4),
                        .BackColor = Color.White,
                        .Cursor = Cursors.Hand,
                        .Tag = fileName
                    }
                    ' An unreadable file is skipped silently, but its box is still added: blank,
                    ' yet clickable.
                    Try
                        ' The image is copied into a new Bitmap so the stream and file can be
                        ' closed. An image from Image.FromStream otherwise needs its stream kept
                        ' open.
                        Using fs As New FileStream(filePath, FileMode.Open, FileAccess.Read)
                            Using img As Image = Image.FromStream(fs)
                                pb.Image = New Bitmap(img)
                            End Using
                        End Using
                    Catch
                    End Try

                    toolTip.SetToolTip(pb, fileName)
                    AddHandler pb.Click, AddressOf OnThumbClick
                    flowPics.Controls.Add(pb)
                    picBoxes.Add(pb)
                Next
            Catch ex As Exception
                ' A failure while listing the folder ends loading, and any boxes already added
                ' stay in the grid.
                Debug.WriteLine("LoadThumbnails 오류: " & ex.Message)
            End Try
        End Sub

        ''' <summary>썸네일 클릭 시 해당 머리그림을 선택</summary>
        Private Sub OnThumbClick(sender As Object, e As EventArgs)
            Dim pb As PictureBox = TryCast(sender, PictureBox)
            If pb Is Nothing OrElse pb.Tag Is Nothing Then Return
            ' Clicking the thumbnail that is already selected keeps it selected, so the choice
            ' cannot be cleared here.
            selectedPic = pb.Tag.ToString()
            HighlightSelected()
        End Sub

        ''' <summary>선택된 머리그림 썸네일을 강조 표시</summary>
        Private Sub HighlightSelected()
            For Each pb In picBoxes
                ' A selectedPic that matches no box, whether empty or a stored name absent from
                ' the folder, highlights nothing but is still saved back unchanged.
                If pb.Tag IsNot Nothing AndAlso pb.Tag.ToString() = selectedPic Then
                    pb.BackColor = Color.FromArgb(47, 111, 180)
                    ' The padding shrinks the zoomed image inside the box, so the blue background
                    ' shows as a 3-pixel frame.
                    pb.Padding = New Padding(3)
                Else
                    pb.BackColor = Color.White
                    pb.Padding = New Padding(0)
                End If
            Next
        End Sub

        ''' <summary>
        ''' DB에서 저장된 값 로드
        ''' </summary>
        Private Sub LoadFromDb()
            Try
                Dim row As DataRow = EasyEduDb.Get주안머리글(thak, tban, tyear)
                If row IsNot Nothing Then
                    ' A null column comes back as DBNull, not Nothing, so the If fallback is
                    ' skipped. DBNull.ToString() still yields an empty string.
                    txtSchool.Text = If(row("학교명"), "").ToString()
                    txtTeacher.Text = If(row("담임이름"), "").ToString()

                    Dim fmt As String = If(row("결재형식"), "").ToString()
                    Dim idx As Integer = cboFormat.Items.IndexOf(fmt)
                    ' Example: an empty stored format gives IndexOf -1, so the combo falls back to
                    ' index 1.
                    cboFormat.SelectedIndex = If(idx >= 0, idx, 1)

                    ' 머리그림 복원
                    Try
                        ' The column is checked first, so a row without 머리그림 leaves selectedPic
                        ' empty instead of throwing.
                        If row.Table.Columns.Contains("머리그림") Then
                            selectedPic = If(row("머리그림"), "").ToString()
                            HighlightSelected()
                        End If
                    Catch
                    End Try
                    ' Return skips the defaults below. They apply only when no row exists or
                    ' reading it throws, and in the second case they overwrite fields already
                    ' filled.
                    Return
                End If
            Catch ex As Exception
                Debug.WriteLine("HeaderEditDialog Load 오류: " & ex.Message)
            End Try

            ' 기본값 설정
            txtSchool.Text = If(AppSettings.gSchool, "")
            txtTeacher.Text = If(AppSettings.gTeacher, "")
            cboFormat.SelectedIndex = 1
        End Sub

        ''' <summary>
        ''' OK 버튼 클릭 시 DB에 저장
        ''' </summary>
        Private Sub OnOkClick(sender As Object, e As EventArgs)
            Try
                ' The texts are trimmed before saving. selectedPic may be empty, which means no
                ' picture was chosen.
                EasyEduDb.Save주안머리글(thak, tban, tyear,
                                      txtSchool.Text.Trim(),
                                      txtTeacher.Text.Trim(),
                                      ApprovalFormat,
                                      selectedPic)
                Me.DialogResult = DialogResult.OK
                Me.Close()
            Catch ex As Exception
                ' On failure the dialog stays open with the inputs intact, so the user can retry
                ' or cancel.
                EduMsg.Show("저장 실패: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

    End Class

End Namespace
