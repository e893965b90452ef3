Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Forms

Partial Public Class form_user
	Inherits System.Windows.Forms.Form

	'Windows Form 디자이너에 필요합니다.

	''' <summary>서버의 학반 명부(정본)가 비어 있고 아직 안 띄웠으면 전체 학반 폼을 '한 번' 띄운다.
	''' </summary>
	Private Sub 정본없으면띄우기()
		' Guard so the missing-roster prompt appears at most once per form instance.
		If _정본띄움 Then Return
		Try
			Dim ids = RosterLocalSync.서버명부아이디()
			' Only an empty list means the roster is missing; a Nothing result is not treated as
			' missing.
			If ids Is Nothing OrElse ids.Count > 0 Then Return
			' Set before the message and dialog, so an exception later in this block still
			' prevents a repeat.
			_정본띄움 = True
			Module_App.ShowMessage("학교 명부 없음",
				"우리 학교의 학반 명부(정본)가 아직 서버에 없습니다." & vbCrLf &
				"전체 학반 설정 화면을 먼저 열어 드립니다. 학년·반·전담·비교과를 넣고 저장해 주세요.", "", True)
			Using f As New SchoolClassForm()
				f.ShowDialog(Me)
			End Using
			학년콤보정본으로()
		Catch
		End Try
	End Sub

	''' <summary>학년 콤보를 정본 학반 명부 기준으로 채운다.
	''' 숫자 학년은 1부터 6까지, 그 뒤에 전담·비교과.</summary>
	Private Sub 학년콤보정본으로()
		Try
			Dim ids = RosterLocalSync.서버명부아이디()
			If ids Is Nothing OrElse ids.Count = 0 Then Return

			Dim 학반목록 As New List(Of String)
			' Looks up the key built from a header prefix such as "3-" or "전-".
			Dim 있음 = Function(해더키 As String) ids.Any(Function(x) x.StartsWith(RosterLocalSync.키생성(해더키)))
			Dim 현재 As String
			For 학 As Integer = 1 To 6
				If 있음(학 & "-") Then 학반목록.Add(학.ToString())
			Next
			If 있음("전-") Then 학반목록.Add("전담")
			If 있음("비-") Then 학반목록.Add("비교과")

			현재 = If(GradeCombo.Text, "").Trim()
			' Keeps a typed grade that is absent from the roster, so the user's entry is not lost.
			If 현재 <> "" AndAlso Not 학반목록.Contains(현재) Then 학반목록.Add(현재)

			GradeCombo.Items.Clear()
			GradeCombo.Items.AddRange(학반목록.ToArray())
			' Restored after Items.Clear, which can reset the text.
			If 현재 <> "" Then GradeCombo.Text = 현재
		Catch
		End Try
	End Sub

	Private Function OnlyDigits(t As String) As String
		Dim sb As New System.Text.StringBuilder()
		For Each ch As Char In (If(t, ""))
			If Char.IsDigit(ch) Then sb.Append(ch)
		Next
		Return sb.ToString()
	End Function

	Private Sub 명부콤보숨김()
		cmbRosterName.Visible = False
		name1.Visible = True
	End Sub

	''' <summary>
	'''  콤보에서 선택되면 이름칸으로 전달
	''' </summary>
	Private Sub cmbRosterName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbRosterName.SelectedIndexChanged
		Dim idx = cmbRosterName.SelectedIndex
		' SelectedIndex is -1 when nothing is selected; the name field is left unchanged then.
		If idx < 0 Then Return

		name1.Text = cmbRosterName.Text
	End Sub

	Private Sub name1_keyDown(sender As Object, e As KeyEventArgs) Handles name1.KeyDown
		If (e.KeyCode = Keys.Enter) Then  ' 엔터키 
			' The handler is called with Nothing for both sender and e.
			Button6_Click_1(Nothing, Nothing)
		End If
	End Sub

	'폼이 Dispose를 재정의하여 구성 요소 목록을 정리합니다.
	<System.Diagnostics.DebuggerNonUserCode()>
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		Try
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

End Class
