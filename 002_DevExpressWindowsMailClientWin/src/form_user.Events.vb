' Handles the events of the form_user window: choosing and checking a school, checking the school
' password, registering or deleting a class ID in the N_PASS_NEW table through xData, and copying
' a selected user row into Form_Main. Handlers share state through the shared variables 시도명, 학교명,
' 학반아이디 and 투게더사용권한, and write confirmed choices to the registry through WriteData. The school
' name is stored without its trailing "초등학교" suffix. The suffix is appended again whenever the
' name is shown or used in a query. Failed school-password attempts are counted per trimmed school
' name by SchoolPassGate, while admin-candidate input is checked by AdminGuard_A_Memory instead.
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Forms

Partial Public Class form_user
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Registers 학반아이디 with an initial password only when no row with a nonempty KPASS exists for
    ''' the same 시도, school, 적용년도 and ID. Main form visibility and Close are requested first, so the
    ''' validation below works on the values copied into the boxes.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs)
        Form_Main.Visible = True
        Me.Close()
        ' Copies the shared selection into the boxes so that the following checks and the query
        ' use it.
        GradeCombo.Text = 시도명
        tschool.Text = 학교명

        ' InStr matches the suffix anywhere, but Mid always drops the last four characters. For
        ' example, "가나초등학교" (length 6) becomes Mid(…, 1, 2) = "가나".
        If InStr(학교명, "초등학교") > 0 Then
            학교명 = Mid(학교명, 1, Len(학교명) - 4)
        End If
        If GradeCombo.Text = "" Then
            ShowMessage("알림", "시도명이 입력되지 않았습니다.", "", True)
            Exit Sub
        End If

        If tschool.Text = "" Then
            ShowMessage("알림", "학교명이 입력되지 않았습니다.", "", True)
            Exit Sub
        End If
        ' The long suffix is dropped like above. The short form "초교" is dropped only when it is
        ' the last two characters: "가나초교" has Len 4, Mid from 3 gives "초교", and the result is
        ' "가나".
        If InStr(tschool.Text, "초등학교") > 0 Then
            tschool.Text = Mid(tschool.Text, 1, Len(tschool.Text) - 4)
        ElseIf InStr(tschool.Text, "초교") > 0 Then
            If Trim(Mid(tschool.Text, Len(tschool.Text) - 1)) = "초교" Then
                tschool.Text = Mid(tschool.Text, 1, Len(tschool.Text) - 2)
            End If
        End If

        ' Accepts only a first-two-character prefix of "1-" to "6-", "전-" or "비-". These are the
        ' prefixes dgvUser_SelectionChanged gives 학반아이디 for grade, 전담 and 비교과 rows.
        If Mid(name1.Text, 1, 2) = "1-" Or
            Mid(name1.Text, 1, 2) = "2-" Or
            Mid(name1.Text, 1, 2) = "3-" Or
            Mid(name1.Text, 1, 2) = "4-" Or
            Mid(name1.Text, 1, 2) = "5-" Or
            Mid(name1.Text, 1, 2) = "6-" Or
            Mid(name1.Text, 1, 2) = "전-" Or
            Mid(name1.Text, 1, 2) = "비-" Then
        Else
            ShowMessage("알림", "아이디를 바르게 입력하세요. ", "", True)
            Exit Sub
        End If

        ' Dburl is assigned immediately before each xData call in this file.
        Dburl = "http://passdb.example/"

        ' The count query doubles single quotes in the typed values, re-appends the suffix to
        ' KSCHOOL, and counts only rows whose KPASS is not empty.
        Dim GetCount As Integer = 0

        'DB에서 확인 후 없으면 
        GetCount = xData.ExecuteCount("Select Count(KID) From N_PASS_NEW Where KSIDO = '" & Replace(GradeCombo.Text, "'", "''") & "' and KSCHOOL = '" & Replace(tschool.Text, "'", "''") & "초등학교' And KYEAR = '" & 적용년도 & "' And KID = '" & Replace(학반아이디, "'", "''") & "' And KPASS <> '" & "'")
        ' Zero means the ID is free. Panel6 is shown, the password "123456" is saved, 학반아이디 is
        ' written to the registry, and the main form returns. Any other count leaves the form
        ' open.
        If GetCount = 0 Then
            Panel_Main.Visible = False
            Panel6.Visible = True
            비밀번호저장("123456")
            ShowMessage("알림", 학반아이디 & "아이디가 등록되었습니다." & vbCrLf & vbCrLf & "최초비밀번호는 '123456' 입니다.", "", True)
            WriteData("Software\LanlenixInfo\LanlenixTogether", "학반아이디", 학반아이디)

            Form_Main.Visible = True
            Me.Close()
        Else
            ShowMessage("알림", 학반아이디 & " 아이디는 이미 사용중입니다. ", "", True)
            Exit Sub
        End If

    End Sub

    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Reads a password from the registry under a value name made of 시도명, 학교명, "passtext_tc" and
    ''' 학반아이디. It only finds what was written on this machine for the same three values, and an
    ''' empty result means nothing was saved.
    ''' </summary>
    Private Sub Label14_Click(sender As System.Object, e As System.EventArgs) Handles Label14.Click
        ShowMessage("알림", "비밀번호를 설정한 컴퓨터에서만 찾기가 가능합니다. ", "", True)
        Dim awe As String = ReadData("Software\LanlenixInfo\LanlenixTogether", "" & 시도명 & 학교명 & "passtext_tc" & 학반아이디 & "", "")
        If awe = "" Then
            ShowMessage("알림", "저장된 투클 비밀번호가 없습니다.", "", True)
            Exit Sub
        End If


        ShowMessage("알림", awe & " 입니다.", "", True)

        ' After the password is shown, the shared selection and the Form_Main label are updated,
        ' but only when both boxes are filled.
        If GradeCombo.Text <> "" And tschool.Text <> "" Then
            시도명 = GradeCombo.Text
            학교명 = tschool.Text
            Form_Main.Tschoolsido.Text = 학교명 & "초등학교[" & 시도명 & "]"
        End If
    End Sub

    Private Sub Label16_Click(sender As System.Object, e As System.EventArgs)
        ' When 학교명 is exactly "투클", the panel switch is refused.
        If 학교명 = "투클" Then
            ShowMessage("알림", "학교등록후 아디디 등록 및 비번변경이 가능합니다.", "", True)
            Exit Sub
        End If

        Panel_Main.Visible = False
        Panel7.Visible = True

    End Sub

    ''' <summary>
    ''' Opens Form_PassFrm1 modelessly, then closes this form.
    ''' </summary>
    Private Sub Label15_Click(sender As System.Object, e As System.EventArgs) Handles Label15.Click
        Dim aa As New Form_PassFrm1
        aa.Show()
        Me.Close()

    End Sub

    Private Sub Label17_Click(sender As System.Object, e As System.EventArgs) Handles Label17.Click
        ' 비번존재확인 runs on Form_Main before it is shown again.
        Form_Main.비번존재확인()
        Form_Main.Visible = True
        Me.Close()
    End Sub

    Private Sub Label18_Click(sender As System.Object, e As System.EventArgs)
        ' Reveals Label20, which carries the delete action.
        Label20.Visible = True
    End Sub

    ''' <summary>
    ''' Deletes the row for name1.Text (not 학반아이디) in the current 시도, school and year. The delete
    ''' runs only if the same filter counts at least one row and the user confirms ShowQuestion. Its
    ''' WHERE clause repeats the count filter, so only rows with a nonempty KPASS are removed.
    ''' </summary>
    Private Sub Label20_Click(sender As System.Object, e As System.EventArgs) Handles Label20.Click


        Dburl = "http://passdb.example/"

        Dim GetCount As Integer = 0
        'DB에서 확인 후 없으면 
        GetCount = xData.ExecuteCount("Select Count(KID) From N_PASS_NEW Where KSIDO = '" & Replace(GradeCombo.Text, "'", "''") & "' and KSCHOOL = '" & Replace(tschool.Text, "'", "''") & "초등학교' And KYEAR = '" & 적용년도 & "' And KID = '" & Replace(name1.Text, "'", "''") & "' And KPASS <> '" & "'")

        If GetCount = 0 Then
            ShowMessage("알림", "저장된 투클 비밀번호가 없습니다.", "", True)
            Exit Sub
        Else
            If ShowQuestion("알림", "아이디와 비밀번호가 삭제됩니다.", "") Then
                ' xData is closed before Execute runs. The delete's return value is kept in the
                ' shared 결과.
                xData.Close()
                결과 = xData.Execute("delete From N_PASS_NEW Where KSIDO = '" & Replace(GradeCombo.Text, "'", "''") & "' and KSCHOOL = '" & Replace(tschool.Text, "'", "''") & "초등학교' And KYEAR = '" & 적용년도 & "' And KID = '" & Replace(name1.Text, "'", "''") & "' And KPASS <> '" & "'")
            End If
        End If

    End Sub

    Private Sub Label21_Click(sender As System.Object, e As System.EventArgs) Handles Label21.Click
    End Sub

    ''' <summary>
    ''' Confirms the school. It validates both boxes, normalizes the name, checks it against the
    ''' 시도's school list, then reads the permission letters to decide what to show and store before
    ''' returning to Form_Main.
    ''' </summary>
    Private Sub Button3_Click_1(sender As System.Object, e As System.EventArgs) Handles Button3.Click


        If GradeCombo.Text = "" Then
            ShowMessage("알림", "시도명이 입력되지 않았습니다.", "", True)
            ' Focus is moved to the empty box so the user can type immediately.
            GradeCombo.Focus()
            Exit Sub

        End If

        If tschool.Text = "" Then
            ShowMessage("알림", "학교명이 입력되지 않았습니다.", "", True)
            tschool.Focus()
            Exit Sub
        End If
        If InStr(tschool.Text, "초등학교") > 0 Then
            tschool.Text = Mid(tschool.Text, 1, Len(tschool.Text) - 4)
        ElseIf InStr(tschool.Text, "초교") > 0 Then
            If Trim(Mid(tschool.Text, Len(tschool.Text) - 1)) = "초교" Then
                tschool.Text = Mid(tschool.Text, 1, Len(tschool.Text) - 2)
            End If
        End If

        ' "재외한국" skips the school-list lookup entirely.
        If GradeCombo.Text = "재외한국" Then

        Else
            학교명검색하기()
            ' 학교명검색하기 is called first. After it, the typed name plus suffix must occur as a
            ' substring of 시도전체학교명.
            If InStr(시도전체학교명, tschool.Text & "초등학교") > 0 Then
            Else
                ShowMessage("알림", "학교명을 바르게 입력하세요.", "", True)
                Exit Sub
            End If
        End If

        ' 투게더사용권한 and 이지에듀사용학교 are read right after this call.
        Form_Sido.사용권한확인(GradeCombo.Text, tschool.Text)

        ' Any occurrence of C, T, A or E anywhere in 투게더사용권한 counts as permission.
        If InStr(투게더사용권한, "C") > 0 Or InStr(투게더사용권한, "T") > 0 Or
            InStr(투게더사용권한, "A") > 0 Or InStr(투게더사용권한, "E") > 0 Then
            ' For 이지에듀사용학교, the selection is stored and the handler exits at once.
            If 이지에듀사용학교 Then
                ShowMessage("알림", tschool.Text & "초등학교 [" & GradeCombo.Text & "]는 투클사용 가능합니다. ", "", True)
                시도명 = GradeCombo.Text
                학교명 = tschool.Text

                Form_Main.Tschoolsido.Text = 학교명 & "초등학교 [" & 시도명 & "]"
                Form_Main.Visible = True
                Me.Close()
                Exit Sub

            End If
            ' The message depends on finding the name, but the assignments after End If run either
            ' way. On this branch the shared selection always comes from the boxes.
            If InStr(시도전체학교명, tschool.Text) > 0 Then
                ShowMessage("알림", tschool.Text & "초등학교 [" & GradeCombo.Text & "]는 투클사용 가능합니다. ", "", True)
                시도명 = GradeCombo.Text
                학교명 = tschool.Text
            End If
            시도명 = GradeCombo.Text
            학교명 = tschool.Text
            ' Me.Close does not end the method. Control falls through to the lines after the outer
            ' End If, which set the same label and close again.
            Panel11.Visible = False
            Panel12.Visible = False
            Form_Main.Tschoolsido.Text = 학교명 & "초등학교 [" & 시도명 & "]"
            Form_Main.Visible = True
            Me.Close()


        Else
            투게더사용권한 = "C"
            ' Without a permission letter, 투게더사용권한 is set to "C". The selection changes only when
            ' the name is in the list.
            If InStr(시도전체학교명, tschool.Text) > 0 Then
                ShowMessage("알림", tschool.Text & "초등학교 [" & GradeCombo.Text & "]는 투클사용 가능합니다. ", "", True)
                시도명 = GradeCombo.Text
                학교명 = tschool.Text

                Panel11.Visible = False
                Panel12.Visible = False
            Else
                ' On a mismatch only a message is shown, and 시도명 and 학교명 keep their earlier
                ' values. Those earlier values are what the next lines display on Form_Main.
                ShowMessage("알림", tschool.Text & "초등학교 [" & GradeCombo.Text & "] 시도명과 학교명을 바르게 입력하세요. ", "", True)
            End If

        End If

        ' Every path that does not exit early ends here, showing the main form and closing this
        ' one.
        Form_Main.Tschoolsido.Text = 학교명 & "초등학교 [" & 시도명 & "]"

        Form_Main.Visible = True
        Me.Close()

    End Sub

    Private Sub LinkLabel2_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        ' Process.Start with a URL hands it to the shell, which opens it in the default browser.
        Process.Start("http://shop.example/goods_otherform_tc.php")
    End Sub

    ''' <summary>
    ''' Checks the school password. The lockout is checked first, then the admin path, then the
    ''' stored number. A match clears the failure state. An unregistered school enters temporary
    ''' mode, and any other mismatch adds one to the failure count.
    ''' </summary>
    Private Sub Button5_Click(sender As System.Object, e As System.EventArgs) Handles Button5.Click
        ' ── 0. 쿨다운 / 잠금 확인 ──────────────────────────────────────
        Dim key As String = Trim(tschool.Text)
        ' The key is the trimmed school name, so the lockout applies per school and not per 시도.
        Dim remainSec As Integer = SchoolPassGate.남은잠금초(key)
        ' Input recognized as an admin candidate bypasses the per-school lockout and goes to
        ' AdminGuard_A_Memory instead.
        If remainSec > 0 AndAlso Not AdminGuard_A_Memory.관리자후보(school_pass.Text) Then
            ' Minutes are rounded up. For example, remainSec 61 gives 61/60 ≈ 1.02, and
            ' Math.Ceiling turns that into 2.
            ShowMessage("알림",
                "학교 비밀번호를 " & SchoolPassGate.최대시도 & "번 넘게 틀려 잠겼습니다." & vbCrLf &
                CInt(Math.Ceiling(remainSec / 60)) & "분 뒤에 다시 시도해 주세요.", "", True)
            Exit Sub
        End If

        Dim bAdminOk As Boolean = False
        ' Only VerifyResult.Success sets bAdminOk. Locked or any other result exits without
        ' touching the SchoolPassGate counter.
        If AdminGuard_A_Memory.관리자후보(school_pass.Text) Then
            Select Case AdminGuard_A_Memory.VerifyWithLock(school_pass.Text)
                Case AdminGuard_A_Memory.VerifyResult.Success : bAdminOk = True
                Case AdminGuard_A_Memory.VerifyResult.Locked
                    EduMsg.Show($"잠금 상태입니다. {AdminGuard_A_Memory.GetLockRemainingSeconds()}초 후 재시도")
                    Exit Sub
                Case Else : EduMsg.Show("비밀번호가 올바르지 않습니다.") : Exit Sub
            End Select
        End If
        ' 학교비번 기존 경로(정답이거나 관리자) → 링크
        If 학교웹등록번호 = school_pass.Text Or bAdminOk Then
            ' A matching number or a passed admin check both count as success, and either one
            ' clears the school's failure count and lock.
            SchoolPassGate.성공지움(key)   ' 성공하면 실패횟수/잠금 초기화

            학교명 = tschool.Text
            시도명 = GradeCombo.Text
            ShowMessage("알림", "축하합니다! " & vbCrLf & vbCrLf & 학교명 & "초등학교(" & 시도명 & ") 인증 완료되었습니다.", "", True)

            ' Stores the school number under a value name made of 시도명, 학교명 and "투클학교비번", and
            ' stores the selection under fixed value names.
            WriteData("Software\LanlenixInfo\LanlenixTogether", 시도명 & 학교명 & "투클학교비번", 학교웹등록번호)
            WriteData("Software\LanlenixInfo\LanlenixTogether", "투클시도명", 시도명)
            WriteData("Software\LanlenixInfo\LanlenixTogether", "투클학교명", 학교명)
            lschool.Text = 학교명 & "초등학교 " & "[" & 시도명 & "]"
            Form_Main.Tschoolsido.Text = 학교명 & "초등학교 " & "[" & 시도명 & "]"
            ' Re-enables the ID and group inputs and brings back the main panel for the next step.
            name1.Enabled = True : GradeCombo.Enabled = True
            Panel12.Visible = False : Panel_Main.Visible = True
        Else
            ' ── 실패 처리 ──────────────────────────────────────────────
            ' "" = 미등록 학교 → 임시사용 모드 진입
            If 학교웹등록번호 = "" Then
                학교명 = tschool.Text
                시도명 = GradeCombo.Text
                ' An empty 학교웹등록번호 enters temporary mode. The selection is stored, but no school
                ' number is written and no failure is counted.
                ShowMessage("알림",
                    학교명 & "초등학교(" & 시도명 & ")는 아직 정식등록되지 않았습니다." & vbCrLf & vbCrLf &
                    "임시사용 모드로 이용합니다. (한글 출력 등 일부 기능이 제한됩니다.)" & vbCrLf &
                    "정식등록(학교 인증) 후 전체 기능을 사용하실 수 있습니다.", "", True)
                WriteData("Software\LanlenixInfo\LanlenixTogether", "투클시도명", 시도명)
                WriteData("Software\LanlenixInfo\LanlenixTogether", "투클학교명", 학교명)
                lschool.Text = 학교명 & "초등학교 " & "[" & 시도명 & "]"
                Form_Main.Tschoolsido.Text = 학교명 & "초등학교 " & "[" & 시도명 & "]"
                name1.Enabled = True : GradeCombo.Enabled = True
                Panel12.Visible = False : Panel_Main.Visible = True
            Else
                ' ── 비밀번호 틀림 → 실패 카운트 증가 ───────────────────
                Dim cnt As Integer = SchoolPassGate.실패더하기(key)
                ' 실패더하기 returns the new count. When it reaches 최대시도 the lock message is shown;
                ' otherwise the attempt is reported as, for example, "(2/최대시도)".
                If cnt >= SchoolPassGate.최대시도 Then
                    ShowMessage("알림",
                        tschool.Text & "초등학교 학교비밀번호를 " & SchoolPassGate.최대시도 & "번 틀려 " &
                        SchoolPassGate.잠금시간분 & "분 동안 잠급니다.", "", True)
                Else
                    ShowMessage("알림",
                        tschool.Text & "초등학교 학교비밀번호가 올바르지 않습니다. (" &
                        cnt & "/" & SchoolPassGate.최대시도 & ")" & vbCrLf & vbCrLf &
                        "다시 확인해 주세요.", "", True)
                End If
            End If
        End If
    End Sub


    Private Sub Label4_Click(sender As Object, e As EventArgs) Handles Label4.Click
        ' vbNullChar means no masking. The label text names the action the next click will take.
        If school_pass.PasswordChar = vbNullChar Then
            school_pass.PasswordChar = "*"
            Label4.Text = "비번 보이기"
        Else
            school_pass.PasswordChar = vbNullChar
            Label4.Text = "비번 감추기"
        End If


    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs)
        Panel11.Visible = True
    End Sub

    ''' <summary>
    ''' Restores the resting blue that Label17_MouseHover replaced.
    ''' </summary>
    Private Sub Label17_MouseLeave(sender As Object, e As EventArgs) Handles Label17.MouseLeave
        'MouseLeave
        Label17.BackColor = Color.FromArgb(41, 128, 185)
    End Sub


    Private Sub Label17_MouseHover(sender As Object, e As EventArgs) Handles Label17.MouseHover
        'MouseHover
        Label17.BackColor = Color.FromArgb(196, 43, 28)
    End Sub

    Private Sub Button6_MouseLeave(sender As Object, e As EventArgs)
        'MouseLeave
        Button6.BackgroundImage = Resource_UI.Schoollight
    End Sub
    Private Sub Label16_MouseLeave(sender As Object, e As EventArgs)
        Label6.Image = Resource_UI.LightButton
    End Sub



    ''' <summary>
    ''' Each hover/leave pair switches between the same two images, so leaving restores the resting
    ''' look.
    ''' </summary>
    Private Sub Button4_MouseHover(sender As Object, e As EventArgs) Handles Button4.MouseHover
        Button4.BackgroundImage = Resource_UI.DeepButton
    End Sub
    Private Sub Button4_MouseLeave(sender As Object, e As EventArgs) Handles Button4.MouseLeave
        Button4.BackgroundImage = Resource_UI.GreenButton
    End Sub
    Private Sub Label14_MouseHover(sender As Object, e As EventArgs) Handles Label14.MouseHover
        Label14.Image = Resource_UI.MiddleGreen
    End Sub
    Private Sub Label14_MouseLeave(sender As Object, e As EventArgs) Handles Label14.MouseLeave
        Label14.Image = Resource_UI.MiddleLight
    End Sub
    Private Sub Label1_MouseHover(sender As Object, e As EventArgs) Handles Label1.MouseHover
        Label1.Image = Resource_UI.MiddleGreen
    End Sub
    Private Sub Label1_MouseLeave(sender As Object, e As EventArgs) Handles Label1.MouseLeave
        Label1.Image = Resource_UI.MiddleLight
    End Sub
    Private Sub Label15_MouseHover(sender As Object, e As EventArgs) Handles Label15.MouseHover
        Label15.Image = Resource_UI.MiddleGreen
    End Sub
    Private Sub Label15_MouseLeave(sender As Object, e As EventArgs) Handles Label15.MouseLeave
        Label15.Image = Resource_UI.MiddleLight
    End Sub
    Private Sub Button5_MouseHover(sender As Object, e As EventArgs) Handles Button5.MouseHover
        Button5.BackgroundImage = Resource_UI.DeepButton
    End Sub
    Private Sub Button5_MouseLeave(sender As Object, e As EventArgs) Handles Button5.MouseLeave
        Button5.BackgroundImage = Resource_UI.GreenButton
    End Sub
    Private Sub Button3_MouseHover(sender As Object, e As EventArgs) Handles Button3.MouseHover
        Button3.BackgroundImage = Resource_UI.DeepButton
    End Sub
    Private Sub Button3_MouseLeave(sender As Object, e As EventArgs) Handles Button3.MouseLeave
        Button3.BackgroundImage = Resource_UI.GreenButton
    End Sub
    Private Sub LinkLabel2_MouseHover(sender As Object, e As EventArgs) Handles LinkLabel2.MouseHover
        LinkLabel2.BackgroundImage = Resource_UI.GreenButton
    End Sub
    Private Sub LinkLabel2_MouseLeave(sender As Object, e As EventArgs) Handles LinkLabel2.MouseLeave
        LinkLabel2.BackgroundImage = Resource_UI.LightButton
    End Sub

    Private Sub Panel_Title_MouseMove(sender As Object, e As MouseEventArgs) Handles Panel_Title.MouseMove
        ' Only a left-button drag on the title panel moves the window, via xDrag on this form's
        ' handle.
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            xDrag(Me.Handle)
        End If
    End Sub

    ''' <summary>
    ''' Opens SchoolClassForm modally and disposes it on return. 학년콤보정본으로 then reloads the combo so
    ''' it reflects edits made in the dialog. Exceptions end the handler without a message.
    ''' </summary>
    Private Sub lblRosterReg_Click(sender As Object, e As EventArgs) Handles lblRosterReg.Click
        ' 클래스 명단 등록 팝업 열기
        Try
            Using dlg As New DevExpress.WindowsMailClient.Win.Forms.SchoolClassForm()
                dlg.ShowDialog(Me)
            End Using
            ' 모달 닫힌 뒤 최신화
            학년콤보정본으로()

        Catch
        End Try

    End Sub

    Private Sub Label3_Click(sender As Object, e As EventArgs) Handles Label3.Click
        ' After the modal Form_Sido closes, the labels are filled from the shared 시도명 and 학교명 it
        ' may have changed.
        Using form As New Form_Sido
            form.ShowDialog(Me)
        End Using
        Try
            lsido.Text = 시도명
            lschool.Text = 학교명 & "초등학교"

        Catch
        End Try


    End Sub

    ''' <summary>
    ''' Fills the edit controls from the selected row's record, derives 학반아이디 and 이지에듀그룹명, and
    ''' writes the result into Form_Main.Roster and two data files. It returns early while
    ''' dgvLoading is set, when there is no current row, when the _id is empty, or when no record is
    ''' found.
    ''' </summary>
    Private Sub dgvUser_SelectionChanged(sender As Object, e As EventArgs) Handles dgvUser.SelectionChanged
        If dgvLoading Then Exit Sub
        If dgvUser.CurrentRow Is Nothing Then Exit Sub

        Dim id = SafeS(dgvUser.CurrentRow.Cells("_id").Value)  ' 학반아이디 = _id 컬럼
        If id = "" Then Exit Sub

        Dim d = LanleNixDb.Get학반ById(id)
        If d Is Nothing Then Exit Sub

        Dim gubun As String = SafeS(d("구분"))
        Dim grade As Integer = ToI(d("학년"))
        Dim ban As Integer = ToI(d("반"))
        Dim teacher As String = SafeS(d("교사명"))

        ' 전담/비교과
        If gubun = "전담" OrElse gubun = "비교과" Then
            '소속(창) 콤보
            GradeCombo.Text = gubun
            '반 콤보는 숨김
            Panel1.Visible = False
            '성명 텍스트
            Label5.Text = "  아이디"
            ' For 전담 and 비교과 rows the class controls are hidden, and name1 holds the teacher name,
            ' which also becomes the ID suffix.
            Tban.Visible = False
            tgroup.Visible = False
            Label6.Visible = False
            Label7.Visible = False
            Label12.Visible = False
            name1.Text = teacher
        Else
            '그룹 콤보 숨김
            tgroup.Visible = False
            '반 콤보는 보임
            Tban.Visible = True
            Panel1.Visible = True
            '성명 텍스트
            Label5.Text = "담임교사"
            '소속(창) 텍스트
            Label6.Visible = True
            ' Grade rows show the class and number fields. GradeCombo gets the grade number and
            ' Tban gets the class number.
            Label7.Visible = True
            Label7.Text = "반"
            Label12.Visible = False
            '소속(창) 콤보
            GradeCombo.Text = grade.ToString()
            '반 콤보
            Tban.Text = ban.ToString()
            '성명 텍스트
            name1.Text = teacher
        End If
        '변수 세팅
        현재학년 = GradeCombo.Text
        현재반 = If(gubun = "전담" OrElse gubun = "비교과", "", ban.ToString())
        현재이름 = name1.Text

        ' The ID is derived from the first character of 현재학년. Grade 3, class 2 gives "3-2" with
        ' group "3학년", and 전담 with teacher X gives "전-X". Any other first character leaves 학반아이디
        ' unchanged.
        If Microsoft.VisualBasic.Left(현재학년, 1) = "1" Or
                Microsoft.VisualBasic.Left(현재학년, 1) = "2" Or
                Microsoft.VisualBasic.Left(현재학년, 1) = "3" Or
                Microsoft.VisualBasic.Left(현재학년, 1) = "4" Or
                Microsoft.VisualBasic.Left(현재학년, 1) = "5" Or
                Microsoft.VisualBasic.Left(현재학년, 1) = "6" Then
            학반아이디 = 현재학년 & "-" & 현재반
            이지에듀그룹명 = Microsoft.VisualBasic.Left(학반아이디, 1) & "학년"
        ElseIf Microsoft.VisualBasic.Left(현재학년, 1) = "전" Then '전담
            학반아이디 = "전" & "-" & 현재이름
            이지에듀그룹명 = "전담"
        ElseIf Microsoft.VisualBasic.Left(현재학년, 1) = "비" Then '비교과
            학반아이디 = "비" & "-" & 현재이름
            이지에듀그룹명 = "비교과"
        ElseIf Microsoft.VisualBasic.Left(현재학년, 1) = "교" Then
            학반아이디 = 현재이름 & "[" & 현재반 & "]"
            이지에듀그룹명 = 현재반
        End If

        ' Builds the Roster label, for example "3학년2반". For 전담 it becomes "전담학년" followed by the
        ' name and "반".
        Dim aa As String = ""
        If GradeCombo.Text = "전담" Or GradeCombo.Text = "비교과" Then
            aa = GradeCombo.Text & "학년" & name1.Text & "반"
        Else
            aa = GradeCombo.Text & "학년" & Tban.Text & "반"
        End If
        ' For 교직원, Tban takes the tgroup text and the label becomes name followed by the group in
        ' brackets.
        If GradeCombo.Text = "교직원" Then
            Tban.Text = tgroup.Text
            aa = name1.Text & "[" & Tban.Text & "]"
        End If

        ' Roster columns 11 to 14 receive the label, the group or grade, the class or name, and
        ' the name, in that order.
        Form_Main.Roster.Col = 11 : Form_Main.Roster.Row = -1000
        Form_Main.Roster.Text = aa
        Form_Main.Roster.Col = 12 : Form_Main.Roster.Row = -1000
        Form_Main.Roster.Text = GradeCombo.Text
        If GradeCombo.Text = "전담" Or GradeCombo.Text = "비교과" Then
            Form_Main.Roster.Col = 13 : Form_Main.Roster.Row = -1000
            Form_Main.Roster.Text = name1.Text
        Else
            Form_Main.Roster.Col = 13 : Form_Main.Roster.Row = -1000
            Form_Main.Roster.Text = Tban.Text
        End If

        Form_Main.Roster.Col = 14 : Form_Main.Roster.Row = -1000
        Form_Main.Roster.Text = name1.Text

        Dim aaa As Boolean
        ' The Roster is saved to two files under the startup folder, with a different second
        ' argument for each. Pending UI messages are processed between the two saves.
        aaa = Form_Main.Roster.SaveToFile(Application.StartupPath & "\프로그램자료\lanlenix2.dat", False)

        Application.DoEvents()
        aaa = Form_Main.Roster.SaveToFile(Application.StartupPath & "\프로그램자료\학반.dat", True)

        ' Pushes the ID and name to Form_Main. Tname is shown for grade and 교 IDs, hidden for 전
        ' and 비, and left unchanged otherwise.
        Form_Main.CmbNum.Text = 학반아이디
        Form_Main.Tname.Text = name1.Text
        If Microsoft.VisualBasic.Left(현재학년, 1) = "1" Or
            Microsoft.VisualBasic.Left(현재학년, 1) = "2" Or
            Microsoft.VisualBasic.Left(현재학년, 1) = "3" Or
            Microsoft.VisualBasic.Left(현재학년, 1) = "4" Or
            Microsoft.VisualBasic.Left(현재학년, 1) = "5" Or
            Microsoft.VisualBasic.Left(현재학년, 1) = "6" Then
            Form_Main.Tname.Visible = True
        ElseIf Microsoft.VisualBasic.Left(현재학년, 1) = "전" Then
            Form_Main.Tname.Visible = False
        ElseIf Microsoft.VisualBasic.Left(현재학년, 1) = "비" Then
            Form_Main.Tname.Visible = False
        ElseIf Microsoft.VisualBasic.Left(현재학년, 1) = "교" Then
            Form_Main.Tname.Visible = True
        End If
    End Sub

    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles Label1.Click

        ' Changing the password requires the login-password option to be checked.
        If loginpass.Checked = False Then
            ShowMessage("알림", "로그인시 비번사용에 체크해주세요", "", True)
            Exit Sub
        End If

        비번변경출발 = "user"
        ' 비번변경출발 is set to "user" before Form_PassFrm2 opens. This form is hidden rather than
        ' closed.
        Dim a As New Form_PassFrm2
        a.Show()
        Me.Visible = False

    End Sub

End Class
