' Registers, updates and deletes a user entry in the main form's Roster spreadsheet, then saves
' the sheet to two data files and rebuilds the main form's CmbNum list. Button6 runs lenerror,
' which reports failure only through ExtFlag. For 전담/비교과 it also takes the name from the roster
' combo and applies the 명부게이트통과 roster check before it writes a row. Button7 deletes either by the
' stored 학반아이디 through EasyEduDb or by matching a roster row. The GradeCombo drop-down switches
' the input controls and fills either the roster-name combo or the class combo from the server.
' The handlers share 학반아이디, 현재학년, 현재반, 현재이름, 이지에듀그룹명, ExtFlag and _반콤보서버경고.
Imports FarPoint.Win.Spread
Imports System.Text.Encodings.Web
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports FarPoint.Win
Imports DevExpress.WindowsMailClient.Win.Services

Partial Public Class form_user
    Inherits System.Windows.Forms.Form

    ' ── 명부 게이트: 전담/비교과 저장 전 학교명부 확인 ──────────────────────────
    ' 명부 확인 완료(또는 건너뜀) 시 True 반환
    Private Function 명부게이트통과() As Boolean
        ' The category is trimmed here, but Button6 compares the untrimmed GradeCombo text, so a
        ' padded value skips this check.
        Dim 구분 = Trim(GradeCombo.Text)
        If 구분 <> "전담" AndAlso 구분 <> "비교과" Then Return True  ' 전담/비교과 아니면 통과
        Try
            ' The roster is looked up by region, school, year and category; no roster, or an empty
            ' one, means there is nothing to enforce.
            Dim roster = JeondamRosterSync.GetRosterOf(시도명, 학교명, 적용년도, 구분)
            If roster Is Nothing OrElse roster.Count = 0 Then
                Return True   ' 명부 없으면 그냥 통과
            End If
            Dim nm = Trim(name1.Text)
            Dim pfx = If(구분 = "전담", "전-", "비-")
            ' Repeated prefixes are stripped; Substring(2) removes exactly the two-character
            ' prefix, so "전-전-홍" becomes "홍" before the lookup.
            While nm.StartsWith(pfx)
                nm = nm.Substring(2).Trim()
            End While
            ' The name must match a roster entry exactly once the prefixes are stripped.
            If roster.Contains(nm) Then Return True
            ShowMessage("알림", 구분 & " '" & nm & "'은(는) 학교 명부에 없습니다." & vbCrLf & "교무·연구 담당 선생님이 전체 학반 설정에서 먼저 등록해 주세요.", "", True)
            Return False
        Catch
            ' Any exception from the lookup lets the save go ahead instead of blocking it.
            Return True  ' 오류 시 통과
        End Try
    End Function

    Private Sub Button6_Click_1(sender As Object, e As EventArgs) Handles Button6.Click
        Dim 학문 As String
        ' ExtFlag is cleared first because lenerror only ever raises it on a failed rule.
        ExtFlag = 0
        lenerror()
        If ExtFlag = 1 Then
            Application.DoEvents()
            Exit Sub
        End If
        ' 전담/비교과: 명부 드롭다운에서 선택한 이름 사용
        If (GradeCombo.Text = "전담" OrElse GradeCombo.Text = "비교과") AndAlso cmbRosterName.Visible Then
            If cmbRosterName.SelectedIndex < 0 Then
                ShowMessage("알림", "학교 명부에서 " & GradeCombo.Text & " 이름을 선택해 주십시오.", "", True)
                Exit Sub
            End If
            name1.Text = cmbRosterName.Text
        End If
        ' For 전담/비교과 the class field takes the teacher's name, so the key becomes e.g. "전담학년홍반".
        ' Mid(...,3) drops the first two characters whenever either prefix appears in the name.
        If Tban.Text = "전담" Or GradeCombo.Text = "전담" Or Tban.Text = "비교과" Or GradeCombo.Text = "비교과" Then
            If InStr(name1.Text, "전-") > 0 OrElse InStr(name1.Text, "비-") > 0 Then
                name1.Text = Mid(name1.Text, 3)
            End If
            Tban.Text = name1.Text
        End If

        ' 명부 게이트: 전담/비교과 저장 전 학교명부에 있는지 확인
        If Not 명부게이트통과() Then Exit Sub

        학문 = GradeCombo.Text & "학년" & Tban.Text & "반"
        ' The default key is grade+"학년"+class+"반", e.g. "3" and "2" give "3학년2반". For 교직원 the
        ' class field takes the group, giving e.g. "홍[행정]".
        If GradeCombo.Text = "교직원" Then
            Tban.Text = tgroup.Text
            학문 = name1.Text & "[" & Tban.Text & "]"
        End If

        Dim LRET As Boolean, LRET2 As Boolean
        Dim i As Integer
        ' Only rows 1–99 are scanned. The first row whose column 1 equals the key is updated, or
        ' else the first blank row gets the new user; with neither found, nothing is written.
        For i = 1 To 99
            Form_Main.Roster.Row = i           '행 
            Form_Main.Roster.Col = 1         '열 
            Imsi = Form_Main.Roster.Text
            If Imsi = 학문 Then
                ' Declining the overwrite still exits the loop, so no blank row is filled with a
                ' duplicate.
                If ShowQuestion("알림", "이미 등록된 사용자입니다. 수정하시겠습니까?", "") = True Then
                    Form_Main.Roster.SetText(1, i, 학문)
                    Form_Main.Roster.SetText(2, i, GradeCombo.Text)
                    Form_Main.Roster.SetText(3, i, Tban.Text)
                    Form_Main.Roster.SetText(4, i, name1.Text)
                    ' Columns 11–14 receive the same four values as columns 1–4, each with Row set
                    ' to -1000 before the Text assignment.
                    Form_Main.Roster.Col = 11
                    Form_Main.Roster.Row = -1000
                    Form_Main.Roster.Text = 학문
                    Form_Main.Roster.Col = 12
                    Form_Main.Roster.Row = -1000
                    Form_Main.Roster.Text = GradeCombo.Text
                    Form_Main.Roster.Col = 13
                    Form_Main.Roster.Row = -1000
                    Form_Main.Roster.Text = Tban.Text
                    Form_Main.Roster.Col = 14
                    Form_Main.Roster.Row = -1000
                    Form_Main.Roster.Text = name1.Text
                    ' The sheet is sorted ascending on column 1 over every row and column before
                    ' both files are written.
                    Form_Main.Roster.SortKey(1) = 1
                    Form_Main.Roster.SortKeyOrder(1) = 1
                    LRET = Form_Main.Roster.Sort(1, 1, Form_Main.Roster.MaxCols, Form_Main.Roster.MaxRows, 0, 1, 1)
                    Form_Main.Roster.SaveToFile(Application.StartupPath & "\프로그램자료\easyedu2.dat", False)
                    Application.DoEvents()
                    Form_Main.Roster.SaveToFile(Application.StartupPath & "\프로그램자료\학반.dat", True)
                    Application.DoEvents()
                End If
                Exit For
            ElseIf Imsi = "" Then
                ' A blank key cell marks the end of the used rows, so the new user is written
                ' there.
                Form_Main.Roster.SetText(1, i, 학문)
                Form_Main.Roster.SetText(2, i, GradeCombo.Text)
                Form_Main.Roster.SetText(3, i, Tban.Text)
                Form_Main.Roster.SetText(4, i, name1.Text)
                Form_Main.Roster.Col = 11
                Form_Main.Roster.Row = -1000
                Form_Main.Roster.Text = 학문
                Form_Main.Roster.Col = 12
                Form_Main.Roster.Row = -1000
                Form_Main.Roster.Text = GradeCombo.Text
                Form_Main.Roster.Col = 13
                Form_Main.Roster.Row = -1000
                Form_Main.Roster.Text = Tban.Text
                Form_Main.Roster.Col = 14
                Form_Main.Roster.Row = -1000
                Form_Main.Roster.Text = name1.Text
                Form_Main.Roster.SortKey(1) = 1
                Form_Main.Roster.SortKeyOrder(1) = 1
                LRET2 = Form_Main.Roster.Sort(1, 1, Form_Main.Roster.MaxCols, Form_Main.Roster.MaxRows, 0, 1, 1)
                Form_Main.Roster.SaveToFile(Application.StartupPath & "\프로그램자료\easyedu2.dat", False)
                Application.DoEvents()
                Form_Main.Roster.SaveToFile(Application.StartupPath & "\프로그램자료\학반.dat", True)
                Application.DoEvents()
                현재학년 = GradeCombo.Text
                현재반 = Tban.Text
                현재이름 = name1.Text
                ' The first character of the grade picks the ID format: "1"–"6" gives "3-2" with
                ' group "3학년"; "전"/"비" give "전-이름"/"비-이름"; "교" gives "이름[그룹]" with the group as
                ' group name.
                If Strings.Left(현재학년, 1) = "1" Or Strings.Left(현재학년, 1) = "2" Or Strings.Left(현재학년, 1) = "3" Or Strings.Left(현재학년, 1) = "4" Or Strings.Left(현재학년, 1) = "5" Or Strings.Left(현재학년, 1) = "6" Then
                    학반아이디 = 현재학년 & "-" & 현재반
                    이지에듀그룹명 = Strings.Left(학반아이디, 1) & "학년"
                ElseIf Strings.Left(현재학년, 1) = "전" Then
                    학반아이디 = "전-" & 현재이름
                    이지에듀그룹명 = "전담"
                ElseIf Strings.Left(현재학년, 1) = "비" Then
                    학반아이디 = "비-" & 현재이름
                    이지에듀그룹명 = "비교과"
                ElseIf Strings.Left(현재학년, 1) = "교" Then
                    학반아이디 = 현재이름 & "[" & 현재반 & "]"
                    이지에듀그룹명 = 현재반
                End If
                Form_Main.CmbNum.Items.Add(학반아이디)

                Form_Main.Tname.Text = 현재이름

                Exit For
            End If
        Next

        Dim F2, F3 As String
        Dim F4 As String
        Dim F5 As String
        Dim F6 As String

        Dim 행 As Integer

        ' The list is cleared and rebuilt below from the sorted sheet, so it follows the saved row
        ' order.
        Form_Main.CmbNum.Items.Clear()
        Dim i2 As Integer
        행 = Form_Main.Roster.MaxRows

        ' Each used row also fills the 학년/반/이름 arrays at zero-based index i2-1, so row 1 goes to
        ' index 0.
        For i2 = 1 To 행
            F2 = ""
            F3 = ""
            F4 = ""
            F5 = ""
            F6 = ""
            Form_Main.Roster.Col = 1
            Form_Main.Roster.Row = i2
            F2 = Form_Main.Roster.Text
            ' Listing stops at the first empty key cell, so any rows after a gap are not listed.
            If Trim(F2) = "" Then
                Exit For
            End If
            Form_Main.Roster.Col = 2
            Form_Main.Roster.Row = i2
            F3 = Form_Main.Roster.Text

            Form_Main.Roster.Col = 3
            Form_Main.Roster.Row = i2
            F4 = Form_Main.Roster.Text

            Form_Main.Roster.Col = 4
            Form_Main.Roster.Row = i2
            F5 = Form_Main.Roster.Text

            Form_Main.Roster.Col = 5
            Form_Main.Roster.Row = i2
            학문 = Form_Main.Roster.Text

            학년(i2 - 1) = F3
            반(i2 - 1) = F4
            이름(i2 - 1) = F5
            현재학년 = F3
            현재반 = F4
            현재이름 = F5
            학반아이디 = 현재학년 & "-" & 현재반
            With Form_Main.CmbNum
                ' The "전" and "교" tests read 학반아이디, which was set to grade+"-"+class just above,
                ' so its first character is the grade's first character and the result matches
                ' testing the grade.
                If Strings.Left(현재학년, 1) = "1" Or Strings.Left(현재학년, 1) = "2" Or Strings.Left(현재학년, 1) = "3" Or Strings.Left(현재학년, 1) = "4" Or Strings.Left(현재학년, 1) = "5" Or Strings.Left(현재학년, 1) = "6" Then
                    학반아이디 = 현재학년 & "-" & 현재반
                    이지에듀그룹명 = Strings.Left(학반아이디, 1) & "학년"
                ElseIf Strings.Left(학반아이디, 1) = "전" Then
                    학반아이디 = "전-" & 현재이름
                    이지에듀그룹명 = "전담"
                ElseIf Strings.Left(현재학년, 1) = "비" Then
                    학반아이디 = "비-" & 현재이름
                    이지에듀그룹명 = "비교과"
                ElseIf Strings.Left(학반아이디, 1) = "교" Then
                    학반아이디 = 현재이름 & "[" & 현재반 & "]"
                    이지에듀그룹명 = 현재반
                End If
                ' Every listed row adds an entry; when no branch matches, 학반아이디 keeps the
                ' grade-class form.
                .Items.Add(학반아이디)
            End With
        Next i2

        Application.DoEvents()
        fppload()



        현재학년 = GradeCombo.Text
        현재반 = Tban.Text
        현재이름 = name1.Text
        ' The ID is recomputed from the form inputs so that CmbNum shows the entered user, even
        ' when the overwrite was declined.
        If Strings.Left(현재학년, 1) = "1" Or Strings.Left(현재학년, 1) = "2" Or Strings.Left(현재학년, 1) = "3" Or Strings.Left(현재학년, 1) = "4" Or Strings.Left(현재학년, 1) = "5" Or Strings.Left(현재학년, 1) = "6" Then
            학반아이디 = 현재학년 & "-" & 현재반
            이지에듀그룹명 = Strings.Left(학반아이디, 1) & "학년"
        ElseIf Strings.Left(현재학년, 1) = "전" Then
            학반아이디 = "전-" & 현재이름
            이지에듀그룹명 = "전담"
        ElseIf Strings.Left(현재학년, 1) = "비" Then
            학반아이디 = "비-" & 현재이름
            이지에듀그룹명 = "비교과"
        ElseIf Strings.Left(현재학년, 1) = "교" Then
            학반아이디 = 현재이름 & "[" & 현재반 & "]"
            이지에듀그룹명 = 현재반
        End If

        Form_Main.CmbNum.Text = 학반아이디

        ' The name box is shown for numbered grades and staff and hidden for 전담/비교과; any other
        ' first character leaves it unchanged.
        If Strings.Left(현재학년, 1) = "1" Or Strings.Left(현재학년, 1) = "2" Or Strings.Left(현재학년, 1) = "3" Or Strings.Left(현재학년, 1) = "4" Or Strings.Left(현재학년, 1) = "5" Or Strings.Left(현재학년, 1) = "6" Then
            Form_Main.Tname.Visible = True
        ElseIf Strings.Left(현재학년, 1) = "전" Then
            Form_Main.Tname.Visible = False
        ElseIf Strings.Left(현재학년, 1) = "비" Then
            Form_Main.Tname.Visible = False
        ElseIf Strings.Left(현재학년, 1) = "교" Then
            Form_Main.Tname.Visible = True
        End If
        ' 비번존재확인 runs after CmbNum is set, and then fppload runs a second time.
        Form_Main.비번존재확인()
        fppload()
        Application.DoEvents()
    End Sub


    ''' <summary>
    ''' Checks the inputs in order and stops at the first failure, showing a message and setting
    ''' ExtFlag to 1. Rules: grade required; 교직원 needs a group; 전담/비교과 skip the class check; other
    ''' grades need a class of 1–6 characters; every case needs a name of 1–8 characters, with Len
    ''' counting characters, so eight Hangul syllables pass.
    ''' </summary>
    Public Sub lenerror()
        If Len(GradeCombo.Text) = 0 Then
            ShowMessage("알림", "학년이 입력되지 않았습니다." & vbCrLf & vbCrLf &
                                        "학년을 입력하여 주십시오.", "", True)
            GradeCombo.Focus()
            ExtFlag = 1
        Else

            If GradeCombo.Text = "교직원" Then
                If Len(tgroup.Text) = 0 Then
                    ShowMessage("알림", "그룹명이 입력되지 않았습니다." & vbCrLf & vbCrLf &
                                        "그룹명을 선택하여 주십시오.", "", True)
                    tgroup.Focus()
                    ExtFlag = 1
                    Exit Sub
                End If
            ElseIf GradeCombo.Text = "전담" OrElse GradeCombo.Text = "비교과" Then '전담 비교과 반번호 생략

            Else
                If Len(Tban.Text) > 6 Then
                    ShowMessage("알림", "반이 잘못 입력되었습니다." & vbCrLf & vbCrLf &
                                        "다시 입력 해주세요.", "", True)
                    ExtFlag = 1
                    Exit Sub
                End If
                If Len(Tban.Text) = 0 Then
                    ShowMessage("알림", "반이 입력되지 않았습니다." & vbCrLf &
                                        "반을 입력하여 주십시오.", "", True)
                    ExtFlag = 1
                    Exit Sub
                End If
            End If

            If Len(name1.Text) > 8 Then
                ShowMessage("알림", "이름(아이디)이 잘못되었습니다." & vbCrLf &
                                           "8자이내로 입력하여 주십시오.", "", True)
                ExtFlag = 1
                Exit Sub
            End If
            If Len(name1.Text) = 0 Then
                ShowMessage("알림", "이름(아이디)이 입력되지 않았습니다." & vbCrLf &
                                           "이름(아이디)을 입력하여 주십시오.", "", True)
                ExtFlag = 1
            Else
                ' ExtFlag is set back to 0 only when every check passes; Button6 clears it
                ' beforehand as well.
                ExtFlag = 0
            End If
        End If
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        Dim F2, F3, F4 As String
        Dim F5 As String
        Dim F6 As String
        Dim K, 행 As Integer
        ' With a selected ID, deletion goes through the database by ID and the roster row loop
        ' below is skipped.
        If Trim(학반아이디) <> "" Then
            If ShowQuestion("알림", "'" & 학반아이디 & "' 사용자를 삭제하시겠습니까?", "") = False Then
                Exit Sub
            End If
            Try
                ' Exceptions from the database delete and from the list removal are swallowed, so
                ' the state and input reset still run.
                DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Delete학반ById(학반아이디)
            Catch

            End Try
            Try
                Form_Main.CmbNum.Items.Remove(학반아이디)
            Catch

            End Try
            학반아이디 = ""
            현재학년 = ""
            현재반 = ""
            현재이름 = ""
            ' The sheet is loaded from an empty path and then redisplayed through fppload.
            Form_Main.Roster.LoadFromFile("")
            fppload()
            GradeCombo.Text = ""
            Tban.Text = ""
            name1.Text = ""
            Exit Sub
        End If
        행 = Form_Main.Roster.MaxRows

        ' Without a selected ID, the first row whose columns 2–4 all match the current grade,
        ' class and name is removed and both files are resaved.
        For K = 1 To 행
            F2 = ""
            F3 = ""
            F4 = ""
            F5 = ""
            F6 = ""
            Form_Main.Roster.Col = 1
            Form_Main.Roster.Row = K
            F2 = Form_Main.Roster.Text
            If Trim(F2) = "" Then
                Exit For
            End If
            Form_Main.Roster.Col = 2
            Form_Main.Roster.Row = K
            F3 = Form_Main.Roster.Text
            Form_Main.Roster.Col = 3
            Form_Main.Roster.Row = K
            F4 = Form_Main.Roster.Text
            Form_Main.Roster.Col = 4
            Form_Main.Roster.Row = K
            F5 = Form_Main.Roster.Text
            Form_Main.Roster.Col = 5
            Form_Main.Roster.Row = K
            F6 = Form_Main.Roster.Text

            If 현재학년 = F3 And 현재반 = F4 And 현재이름 = F5 Then
                Form_Main.Roster.Row = K
                Form_Main.Roster.Action = 0
                Form_Main.CmbNum.Items.Remove(학반아이디)
                학반아이디 = ""
                현재학년 = ""
                현재반 = ""
                현재이름 = ""
                Form_Main.Roster.SaveToFile(Application.StartupPath & "\프로그램자료\easyedu2.dat", False)
                Application.DoEvents()
                Form_Main.Roster.SaveToFile(Application.StartupPath & "\프로그램자료\학반.dat", True)
                Application.DoEvents()
                Exit For
            End If
        Next
        ' The sheet is redisplayed and the inputs are cleared whether or not a row was removed.
        fppload()
        GradeCombo.Text = ""
        Tban.Text = ""
        name1.Text = ""
    End Sub

    ' ── 명부 콤보 표시/숨김 ───────────────────────────────────────────────────
    ' 전담/비교과 선택 시: 명부에서 선생님 목록을 가져와 콤보에 채움
    Private Sub 명부콤보표시(구분 As String)
        Try
            Dim roster = JeondamRosterSync.GetRosterOf(시도명, 학교명, 적용년도, 구분)
            ' The combo is emptied before the roster check, so an earlier category's names never
            ' stay listed.
            cmbRosterName.Items.Clear()
            ' With no roster the combo is hidden and name1 stays in use, so Button6 keeps the
            ' typed name.
            If roster Is Nothing OrElse roster.Count = 0 Then
                명부콤보숨김()
                Return
            End If
            For Each nm In roster
                cmbRosterName.Items.Add(nm)
            Next
            ' 기존 이름 자동 선택
            Dim cur = Trim(name1.Text)
            ' The existing name is preselected only on an exact match; otherwise SelectedIndex
            ' stays -1 and Button6 asks the user to pick.
            If cur <> "" AndAlso cmbRosterName.Items.Contains(cur) Then
                cmbRosterName.SelectedItem = cur
            End If
            cmbRosterName.Visible = True
            cmbRosterName.BringToFront()
            ' name1 is hidden while the combo is in use, and Button6 copies the combo's text back
            ' into it.
            name1.Visible = False
        Catch
            명부콤보숨김()
        End Try
    End Sub

    ' 선택한 학년 구분에 따라 입력 항목 표시를 바꾼다.
    Private Sub thak_DropDownClosed(sender As Object, e As EventArgs) Handles GradeCombo.DropDownClosed
        ' 전담/비교과 need no class, so the class panel and labels are hidden and the name field is
        ' labelled as an ID.
        If GradeCombo.Text = "전담" OrElse GradeCombo.Text = "비교과" Then
            Panel1.Visible = False
            Label6.Visible = False
            Label7.Visible = False
            Label7.Text = "반"
            Label5.Text = "  아이디"
            ' ── 명부 콤보 표시 ──────────────────────────────────────────
            명부콤보표시(GradeCombo.Text)
        Else
            ' Staff use the group selector in place of the class field, and the class list is not
            ' filled.
            If GradeCombo.Text = "교직원" Then
                Tban.Visible = False
                tgroup.Visible = True
                Label6.Visible = False
                Label7.Visible = False
                Label7.Text = "그룹"
                Panel1.Visible = True

            Else
                ' Numbered grades restore the class input and hide the roster combo before the
                ' class list is filled.
                Label6.Visible = True
                Panel1.Visible = True
                Label7.Visible = True
                Label7.Text = "반"
                Tban.Visible = True
                tgroup.Visible = False
                Label5.Text = "담임교사"
                명부콤보숨김()
                ' ── 반 콤보 자동 채우기 ────────────────────────────────
                반콤보채우기(GradeCombo.Text)
            End If
        End If
    End Sub

    ' 서버의 학년-반 데이터에서 해당 학년의 반 목록을 가져와 tban 콤보에 채운다.
    Private Sub 반콤보채우기(학년글 As String)
        Try
            ' The user's current class is kept so it can be restored after the list is refilled.
            Dim 이전선택 As String = Trim(Tban.Text)
            Dim 학년숫자 As Integer = 0
            ' TryParse leaves 0 when the digits cannot be parsed, and the server lookup below then
            ' does not run.
            Integer.TryParse(OnlyDigits(학년글), 학년숫자)

            Tban.Items.Clear()

            Dim 반목록설정가능 As Boolean = False
            Dim 서버데이터로드성공 As Boolean = False

            If 학년숫자 >= 1 AndAlso 학년숫자 <= 6 Then
                Try
                    Dim school As String = If(AppSettings.gSchool, "").Trim()
                    ' The school name is given the "초등학교" suffix if it lacks it, e.g. "X" becomes
                    ' "X초등학교".
                    If school <> "" AndAlso Not school.EndsWith("초등학교") Then school &= "초등학교"
                    Dim dataList = EduApiClient.GradeClassLoad(If(AppSettings.gCity, ""), school)
                    ' A Nothing result counts as a failure and is retried once after one second,
                    ' which blocks the UI thread for that second.
                    If dataList Is Nothing Then
                        ' 첫 조회 실패 시 1회 재시도
                        Threading.Thread.Sleep(1000)
                        dataList = EduApiClient.GradeClassLoad(If(AppSettings.gCity, ""), school)
                    End If

                    If dataList IsNot Nothing Then
                        서버데이터로드성공 = True
                        For Each item In dataList
                            Dim itemGrade As String = If(item.ContainsKey("grade"), item("grade"), "").Trim()
                            ' Items must have a grade of exactly e.g. "3학년"; class values are
                            ' reduced to their digits, and blanks and repeats are skipped.
                            If itemGrade = 학년숫자 & "학년" Then
                                Dim classNum As String = If(item.ContainsKey("class"), item("class"), "").Trim()
                                Dim numOnly As String = OnlyDigits(classNum)
                                If numOnly <> "" AndAlso Not Tban.Items.Contains(numOnly) Then
                                    Tban.Items.Add(numOnly)
                                End If
                            End If
                        Next
                        반목록설정가능 = Tban.Items.Count > 0
                    End If
                Catch
                End Try
            End If

            ' A single flag covers both warnings, so at most one message appears per form
            ' instance. When the settings are present and the server still gave nothing, the flag
            ' is set without any message.
            If Not 반목록설정가능 Then
                If 서버데이터로드성공 Then
                    ' 서버 응답은 있었으나 해당 학년 반 없음 — 명부 설정 경고 (1회)
                    If Not _반콤보서버경고 Then
                        _반콤보서버경고 = True
                        ShowMessage("알림",
                            "학교 명부(전체학반설정)에 " & 학년숫자 & "학년 반이 없습니다." & vbCrLf &
                            "교무·연구 담당 선생님이 학년초 설정 → 전체학반설정에서 반을 넣어 주세요." & vbCrLf &
                            "지금은 반 번호를 직접 입력할 수 있습니다.", "", True)
                    End If
                Else
                    ' 서버 자체 미조회 — 시도 미설정 안내 (1회)
                    If Not _반콤보서버경고 Then
                        _반콤보서버경고 = True
                        Dim noSettings As Boolean = If(AppSettings.gSchool, "").Trim() = "" OrElse If(AppSettings.gCity, "").Trim() = ""
                        If noSettings Then
                            ShowMessage("알림", "시도·학교가 아직 정해지지 않았습니다. 학교 등록을 먼저 하시거나, 반 번호를 직접 입력해 주세요.", "", True)
                        End If
                    End If
                End If
            End If

            Try
                ' With a class list the combo accepts only listed classes; without one, free
                ' typing is allowed.
                Tban.DropDownStyle = If(반목록설정가능, ComboBoxStyle.DropDownList, ComboBoxStyle.DropDown)
            Catch
            End Try

            ' A previous class missing from a new list is dropped, so with "7" and a list of
            ' "1","2" the field shows "1".
            If 반목록설정가능 AndAlso 이전선택 <> "" AndAlso Not Tban.Items.Contains(이전선택) Then
                이전선택 = ""
            End If
            Tban.Text = If(이전선택 <> "", 이전선택, If(Tban.Items.Count > 0, Tban.Items(0).ToString(), ""))
        Catch
        End Try
    End Sub

End Class
