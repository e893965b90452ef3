Namespace Forms

''' <summary>
''' 보결 계획 — 날짜와 빠지는 선생님(학반 아이디)을 고르고, 교시마다 과목·보결 선생님·수당·비고를 적어
''' 학교 서버(특별실/전담 서버의 보결 자료: EduApiClient.TukBo*)에 불러오기·저장·지우기 한다.
''' </summary>
Public Class BogyeolForm
    Inherits EduXtraForm

    ''' <summary>
    ''' The date chosen here is turned into DateKey, which every load, save and delete call uses as
    ''' the plan's key.
    ''' </summary>
    Private ReadOnly dtp As New DateTimePicker() With {.Format = DateTimePickerFormat.Short, .Location = New Point(60, 12), .Width = 120}
    ''' <summary>
    ''' The combo box stays editable, so its trimmed Text is sent as the absent teacher's ID even
    ''' when it was typed and not picked from the list.
    ''' </summary>
    Private ReadOnly cmbTeacher As New ComboBox() With {.Location = New Point(270, 12), .Width = 150}
    ''' <summary>
    ''' AllowUserToAddRows leaves an empty new row at the bottom, and SavePlan skips it.
    ''' </summary>
    Private ReadOnly grid As New DataGridView() With {.Location = New Point(12, 48), .AllowUserToAddRows = True, .RowHeadersWidth = 30,
        .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right}
    Private ReadOnly lblState As New Label() With {.AutoSize = True, .Anchor = AnchorStyles.Bottom Or AnchorStyles.Left}

    Public Sub New()
        Text = "보결 계획"
        ClientSize = New Size(720, 500)
        StartPosition = FormStartPosition.CenterScreen
        Font = New Font("맑은 고딕", 9.5F)
        grid.Size = New Size(696, 396)
        lblState.Location = New Point(12, 464)
        ' Each column's name equals its header, and SavePlan reads cells by these names, so
        ' renaming a column breaks saving.
        For Each c In {"교시", "과목", "보결 선생님", "수당", "비고"}
            grid.Columns.Add(c, c)
        Next
        grid.Columns("교시").Width = 60
        grid.Columns("비고").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        ' If the class list cannot be read, the error is swallowed and the combo box starts empty,
        ' but an ID can still be typed.
        Try
            For Each r As DataRow In Data.EasyEduDb.Get학반목록().Rows
                cmbTeacher.Items.Add(Convert.ToString(r("아이디")))
            Next
        Catch
        End Try
        ' The current user's ID is the default absent teacher.
        cmbTeacher.Text = AppSettings.MyId()
        ' The buttons sit 96 px apart and are 90 px wide, which leaves a 6 px gap between them on
        ' the bottom row.
        AddButton("불러오기", 420, Sub() LoadPlan())
        AddButton("저장", 516, Sub() SavePlan())
        AddButton("지우기", 612, Sub() DeletePlan())
        Controls.AddRange(New Control() {New Label() With {.Text = "날짜", .Location = New Point(14, 16), .AutoSize = True}, dtp,
                                         New Label() With {.Text = "빠지는 선생님", .Location = New Point(186, 16), .AutoSize = True}, cmbTeacher, grid, lblState})
    End Sub

    Private Sub AddButton(text As String, x As Integer, click As Action)
        Dim b As New Button() With {.Text = text, .Size = New Size(90, 32), .Location = New Point(x, 456),
                                    .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}
        AddHandler b.Click, Sub() click()
        Controls.Add(b)
    End Sub

    Private ReadOnly Property Sido As String
        Get
            ' A missing city is sent as an empty string, not Nothing.
            Return If(AppSettings.gCity, "")
        End Get
    End Property

    Private ReadOnly Property School As String
        Get
            Dim s As String = If(AppSettings.gSchool, "")
            ' The suffix is added only when it is missing, so "X" becomes "X초등학교". An empty name
            ' stays empty.
            If s <> "" AndAlso Not s.EndsWith("초등학교") Then s &= "초등학교"
            Return s
        End Get
    End Property

    Private ReadOnly Property DateKey As String
        Get
            ' The key is a four-digit year, two-digit month and two-digit day joined by dashes.
            Return dtp.Value.ToString("yyyy-MM-dd")
        End Get
    End Property

    Private Sub LoadPlan()
        ' The grid is cleared first, so a failed read leaves it empty.
        grid.Rows.Clear()
        Dim rows = Services.EduApiClient.TukBoLoad(Sido, School, AppSettings.gYear, DateKey, cmbTeacher.Text.Trim())
        ' Nothing means the read failed. An empty list is a success and shows 0건.
        If rows Is Nothing Then
            lblState.Text = "서버에서 보결 계획을 읽지 못했습니다."
            Return
        End If
        ' 저장할 때 교시를 sort 로도 넣으므로, 읽은 sort 가 교시다.
        For Each r In rows
            grid.Rows.Add(r("sort"), r("sub"), r("myids"), r("pay"), r("bigo"))
        Next
        lblState.Text = DateKey & " " & cmbTeacher.Text & " — " & rows.Count & "건"
    End Sub

    Private Sub SavePlan()
        ' EndEdit commits the cell being edited, so its value is included when the rows are read.
        grid.EndEdit()
        Dim rows As New List(Of Dictionary(Of String, String))
        For Each row As DataGridViewRow In grid.Rows
            If row.IsNewRow Then Continue For
            Dim t As String = Convert.ToString(row.Cells("교시").Value).Trim()
            ' A row with a blank 교시 is dropped, even when its other cells are filled.
            If t = "" Then Continue For
            ' 교시 goes into both sort and time, and LoadPlan reads it back from sort.
            rows.Add(New Dictionary(Of String, String) From {
                {"sort", t}, {"time", t}, {"sub", Convert.ToString(row.Cells("과목").Value).Trim()},
                {"myids", Convert.ToString(row.Cells("보결 선생님").Value).Trim()},
                {"pay", Convert.ToString(row.Cells("수당").Value).Trim()}, {"bigo", Convert.ToString(row.Cells("비고").Value).Trim()}})
        Next
        ' The weekday is sent as a short Korean day name. The writer is the current user, and the
        ' absent teacher comes from the combo box. A negative result means failure, and any other
        ' value is the saved count.
        Dim n As Integer = Services.EduApiClient.TukBoSave(Sido, School, AppSettings.gYear, AppSettings.gHakki, DateKey,
                                                           dtp.Value.ToString("ddd", New Globalization.CultureInfo("ko-KR")),
                                                           cmbTeacher.Text.Trim(), AppSettings.MyId(), rows)
        lblState.Text = If(n < 0, "저장하지 못했습니다. 인터넷 연결을 확인해 주세요.", DateKey & " 보결 " & n & "건 저장")
    End Sub

    Private Sub DeletePlan()
        ' Any answer other than Yes cancels the delete.
        If Utils.EduMsg.Show(DateKey & " " & cmbTeacher.Text & " 보결 계획을 지울까요?", "보결 계획",
                             MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return
        ' ok is a nullable Boolean. Nothing means the server was not reached, False means it
        ' refused, and True means the plan was deleted. The grid is cleared only on True.
        Dim ok = Services.EduApiClient.TukBoDelete(Sido, School, AppSettings.gYear, DateKey, cmbTeacher.Text.Trim())
        If ok.GetValueOrDefault() Then grid.Rows.Clear()
        lblState.Text = If(ok Is Nothing, "서버에 닿지 못했습니다.", If(ok.Value, "지웠습니다.", "서버가 지우지 않았습니다."))
    End Sub
End Class

End Namespace
