' Collects a title, memo and optional category and submits them as a request row to the table
' chosen at construction, through EduFileApi.Insert요청. The constructor fills the category combo
' with a placeholder entry followed by the supplied options and selects the placeholder. On
' register, the title is required, the placeholder maps to an empty category, and the user must
' confirm. Success closes the form with DialogResult.OK; failure shows an error and leaves the
' form open for another try.
Imports DevExpress.XtraEditors
Imports DevExpress.WindowsMailClient.Win.Forms
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils
Imports System
Imports System.Collections.Generic
Imports System.Windows.Forms

Namespace Forms
    Partial Public Class EduMaterialRequestForm
        Inherits EduXtraForm

        ''' <summary>
        ''' Table name passed unchanged to Insert요청; it is fixed for the form's lifetime.
        ''' </summary>
        Private ReadOnly _table As String

        Public Sub New()
            ' The parameterless constructor targets "FileA2" with seven fixed category options.
            Me.New("FileA2", New String() {"1학년", "2학년", "3학년", "4학년", "5학년", "6학년", "공통"})
        End Sub

        Public Sub New(ByVal table As String, ByVal 분류옵션 As IEnumerable(Of String))
            InitializeComponent()
            _table = table

            cboCat.Items.Add("부서명선택")
            For Each m As String In 분류옵션
                cboCat.Items.Add(m)
            Next
            ' Index 0 is the placeholder, so a form left untouched submits an empty category.
            cboCat.SelectedIndex = 0
        End Sub

        Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
            MyBase.OnHandleCreated(e)
            ' Any failure loading the icon is swallowed, so a missing icon never stops the form
            ' from showing.
            Try
                Me.Icon = EduAppIcon.앱아이콘(32)
            Catch
            End Try
        End Sub

        ' --------------------------------------------------
        ' 등록 -> 전국 자료실 요청글
        ' --------------------------------------------------
        Private Sub btnReg_Click(sender As Object, e As EventArgs) Handles btnReg.Click
            ' Trim makes a whitespace-only title count as empty.
            If txtTitle.Text.Trim() = "" Then
                EduMsg.Show("요청 제목을 입력하세요.", "알림",
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtTitle.Focus()
                Return
            End If

            Dim 분류 As String = CStr(cboCat.SelectedItem)
            ' The placeholder means no category was chosen, so it is stored as an empty string
            ' rather than as its own text.
            If 분류 = "부서명선택" Then 분류 = ""

            Dim r = EduMsg.Show("자료 요청글을 전국 자료실에 등록할까요?", "자료 요청 확인",
                                        MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If r <> DialogResult.Yes Then Return

            ' The date comes from the local clock as yyyy-MM-dd, and city and school come from
            ' AppSettings rather than from the form.
            Dim ok As Boolean = EduFileApi.Insert요청(_table, 분류, txtTitle.Text.Trim(), txtMemo.Text.Trim(),
                        AppSettings.gCity, AppSettings.gSchool, DateTime.Now.ToString("yyyy-MM-dd"))
            If ok Then
                EduMsg.Show("자료 요청이 등록되었습니다.", "완료",
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Setting DialogResult lets a caller using ShowDialog tell a successful
                ' registration from a plain close.
                Me.DialogResult = DialogResult.OK
                Me.Close()
            Else
                EduMsg.Show("요청 등록에 실패했습니다.", "오류",
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End Sub
    End Class
End Namespace
