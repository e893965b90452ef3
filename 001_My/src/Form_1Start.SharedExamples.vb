' Part of the form class that fills the FpE sheet with sample sentences from the tb_ye table and
' handles the links and buttons that choose a subject or year before a lookup runs. 공유조회 reads the
' form-level 샘플예문종류, 대분류 and 중분류창체 state to pick a title, a filter code and an fsub2 value. It
' counts the matching rows, sizes and clears the grid, then lists one row per distinct sentence,
' marking sentences already present in FpMy. The link handlers write 적용과목, 중분류창체 and 적용과목2 before
' calling 조회, and the year buttons write 적용년도 or 과거년도 before their lookup, so those fields must be
' set first. SqlText escapes every value placed inside the SQL literals.
Partial Public Class Form_1Start
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds and runs a count query and a listing query over tb_ye for the sample kind in 샘플예문종류,
    ''' then writes the rows into FpE, colouring rows whose sentence is already in FpMy. 적용과목 may be
    ''' replaced for the two completed kinds and is put back near the end.
    ''' </summary>
    Private Sub 공유조회()
        ' Holds the subject as it was on entry, so the completed-kind branches can replace 적용과목
        ' for the title and query and then restore it.
        Dim i원래과목 As String
        i원래과목 = 적용과목
        Me.Cursor = Cursors.WaitCursor
        ' Filter code for the kind. "E" adds fhak2 = 'E'. "D" adds fhak2 = 'D' plus region and
        ' school. "M" and "" both fall to the per-kind branches below.
        Dim i학년 As String = ""
        ' Same-grade sharing narrows to the user's own region and school through the "D" branches
        ' and keeps fsub2 = "선별".
        If 샘플예문종류 = "동학년공유예문" Then
            Label15.Text = "동학년공유예문 ( " & 내학년 & " " & 적용학기 & " " & 적용과목 & " )"
            i학년 = "D"
            적용과목2 = "선별"
        ElseIf 샘플예문종류 = "나의완성형예문" Then
            ' For the completed kinds the subject is swapped to the top-level category, or to the
            ' chosen 창체 sub-area, because completed sentences are stored under that name rather
            ' than under the clicked subject.
            If 대분류 = "행동종합" Then
                적용과목 = "행동종합"
            ElseIf 대분류 = "창체" Then
                적용과목 = 중분류창체
            End If
            Label15.Text = "나의 완성형예문 ( " & 내학년 & " " & 적용학기 & " " & 적용과목 & " )"
            적용과목2 = "완성"
            i학년 = "M"
        ElseIf 샘플예문종류 = "전체완성형예문" Then
            i원래과목 = 적용과목
            If 대분류 = "행동종합" Then
                적용과목 = "행동종합"
            ElseIf 대분류 = "창체" Then
                적용과목 = 중분류창체
            End If
            Label15.Text = "완성형예문 ( " & 내학년 & " " & 적용학기 & " " & 적용과목 & " )"
            적용과목2 = "완성"
        Else
            ' Any kind not named above, including "공유예문", is treated as the general shared set
            ' with code "E".
            Label15.Text = "quarivio 공유예문 ( " & 내학년 & " " & 적용학기 & " " & 적용과목 & " )"
            적용과목2 = "선별"
            i학년 = "E"
        End If

        Dim ydata As New Class_YeApi
        ' The connection result is only recorded in IsConnect and reported with a message box. The
        ' method carries on to the queries either way.
        If ydata.Connect = True Then
            IsConnect = True
        Else
            IsConnect = False
            ShowMessageBox("투게더", "데이터베이스 연결실패", True, "")
        End If
        ' The count query matches on the trimmed search text. The listing query later uses i검색원문,
        ' the text as typed, so leading or trailing spaces take part in the listing match only.
        Dim i검색어 As String = SqlText(Trim(Serch.Text))
        Dim i검색원문 As String = SqlText(Serch.Text)
        Dim q학년 As String = SqlText(내학년)
        Dim q학기 As String = SqlText(적용학기)
        Dim q과목 As String = SqlText(적용과목)
        Dim q과목2 As String = SqlText(적용과목2)
        Dim q시도 As String = SqlText(시도명)
        Dim q학교 As String = SqlText(학교명)
        Dim q메일 As String = SqlText(내메일)
        ' Count queries. These mirror the listing queries below, with the same WHERE clauses for
        ' each kind, but they count raw rows without grouping.
        If Serch.Text.Trim <> "" Then
            If i학년 = "E" Then
                sql = "Select Count(fsun) From tb_ye Where fshare = '1' And fhak = '" & q학년 & "' And fhak2 = '" & i학년 & "' And fhaki = '" & q학기 & "' And fsub = '" & q과목 & "' And fsub2 = '" & q과목2 & "' And ( Fye like '%" & i검색어 & "%' or  Fye2 like '%" & i검색어 & "%') order by lastdate desc"
            ElseIf i학년 = "D" Then
                sql = "Select Count(fsun) From tb_ye Where fshare = '1' And fsido = '" & q시도 & "' and fschool = '" & q학교 & "' and fhak = '" & q학년 & "' And fhak2 = '" & i학년 & "' And fhaki = '" & q학기 & "' And fsub = '" & q과목 & "' And fsub2 = '" & q과목2 & "' And ( Fye like '%" & i검색어 & "%' or  Fye2 like '%" & i검색어 & "%') order by lastdate desc"
            Else
                If 샘플예문종류 = "나의완성형예문" Then
                    sql = "Select Count(fsun) From tb_ye Where fshare = '1' And fmail = '" & q메일 & "' And fhak = '" & q학년 & "' And fhaki = '" & q학기 & "' And fsub = '" & q과목 & "' And fsub2 = '" & q과목2 & "' And ( Fye like '%" & i검색어 & "%' or  Fye2 like '%" & i검색어 & "%') order by lastdate desc"
                ElseIf 샘플예문종류 = "전체완성형예문" Then
                    sql = "Select Count(fsun) From tb_ye Where fshare = '1' And fhak = '" & q학년 & "' And fhaki = '" & q학기 & "' And fsub = '" & q과목 & "' And fsub2 = '" & q과목2 & "' And ( Fye like '%" & i검색어 & "%' or  Fye2 like '%" & i검색어 & "%') order by lastdate desc"
                ElseIf 샘플예문종류 = "공유예문" Then
                    sql = "Select Count(fsun) From tb_ye Where fshare = '1' And fhak = '" & q학년 & "' And fhaki = '" & q학기 & "' And fsub = '" & q과목 & "' And fsub2 = '" & q과목2 & "' And ( Fye like '%" & i검색어 & "%' or  Fye2 like '%" & i검색어 & "%') order by lastdate desc"
                End If
            End If
        Else
            If i학년 = "E" Then
                sql = "Select Count(fsun) From tb_ye Where fshare = '1' And fhak = '" & q학년 & "' And fhak2 = '" & i학년 & "' And fhaki = '" & q학기 & "' And fsub = '" & q과목 & "' And fsub2 = '" & q과목2 & "'  order by lastdate desc"
            ElseIf i학년 = "D" Then
                sql = "Select Count(fsun) From tb_ye Where fshare = '1' And fsido = '" & q시도 & "' and fschool = '" & q학교 & "' and fhak = '" & q학년 & "' And fhak2 = '" & i학년 & "' And fhaki = '" & q학기 & "' And fsub = '" & q과목 & "' And fsub2 = '" & q과목2 & "'  order by lastdate desc"
            Else
                If 샘플예문종류 = "나의완성형예문" Then
                    sql = "Select Count(fsun) From tb_ye Where fshare = '1' And fmail = '" & q메일 & "' And fhak = '" & q학년 & "' And fhaki = '" & q학기 & "' And fsub = '" & q과목 & "' And fsub2 = '" & q과목2 & "' order by lastdate desc"
                ElseIf 샘플예문종류 = "전체완성형예문" Then
                    sql = "Select Count(fsun) From tb_ye Where fshare = '1' And fhak = '" & q학년 & "' And fhaki = '" & q학기 & "' And fsub = '" & q과목 & "' And fsub2 = '" & q과목2 & "' order by lastdate desc"
                ElseIf 샘플예문종류 = "공유예문" Then
                    sql = "Select Count(fsun) From tb_ye Where fshare = '1' And fhak = '" & q학년 & "' And fhaki = '" & q학기 & "' And fsub = '" & q과목 & "' And fsub2 = '" & q과목2 & "' order by lastdate desc"
                End If
            End If
        End If
        ydata.Close()

        ' Totalcount counts ungrouped rows, so it can be larger than the number of distinct
        ' sentences the listing returns. Rows left over stay blank.
        Totalcount = ydata.ExecuteCount(sql)

        ' With zero matches the sheet keeps its current row count, and the loop below only blanks
        ' those rows. Otherwise 20 spare rows are added. For example, 35 matches give 55 rows.
        If Totalcount = 0 Then
        Else
            FpE.ActiveSheet.RowCount = Totalcount + 20
        End If

        ' Clears the text, tag and colour of every row so nothing from an earlier lookup survives
        ' where fewer rows are written this time.
        For i = 0 To FpE.ActiveSheet.RowCount - 1
            FpE.ActiveSheet.Cells(i, 0).Tag = ""
            FpE.ActiveSheet.Cells(i, 0).Text = ""  '말풍선
            FpE.ActiveSheet.Cells(i, 1).Text = ""   '학년
            FpE.ActiveSheet.Cells(i, 2).Text = ""   '단원
            FpE.ActiveSheet.Cells(i, 3).Text = ""    '첫줄
            FpE.ActiveSheet.Cells(i, 4).Text = ""  '마지막칸
            FpE.ActiveSheet.Cells(i, 5).Text = ""
            FpE.ActiveSheet.Cells(i, 3).ForeColor = Color.Black
            FpE.ActiveSheet.Cells(i, 4).ForeColor = Color.Black
        Next

        '조회파트
        If Serch.Text.Trim <> "" Then
            If i학년 = "E" Then
                sql = "Select id, fsun, fyoung, fdan, fye, fye2, fsido, fschool, fhak, lastdate, count(*) as fye From tb_ye Where fshare = '1' And fhak = '" & q학년 & "' And fhak2 = '" & i학년 & "' And fhaki = '" & q학기 & "' And fsub = '" & q과목 & "' And fsub2 = '" & q과목2 & "' And ( Fye like '%" & i검색원문 & "%' or  Fye2 like '%" & i검색원문 & "%') group by fye order by lastdate desc"
            ElseIf i학년 = "D" Then
                sql = "Select id, fsun, fyoung, fdan, fye, fye2, fsido, fschool, fhak, lastdate, count(*) as fye From tb_ye Where fshare = '1' And fsido = '" & q시도 & "' and fschool = '" & q학교 & "' and fhak = '" & q학년 & "' And fhak2 = '" & i학년 & "' And fhaki = '" & q학기 & "' And fsub = '" & q과목 & "' And fsub2 = '" & q과목2 & "' And ( Fye like '%" & i검색원문 & "%' or  Fye2 like '%" & i검색원문 & "%') group by fye order by lastdate desc"
            Else
                If 샘플예문종류 = "나의완성형예문" Then
                    sql = "Select id, fsun, fyoung, fdan, fye, fye2, fsido, fschool, fhak, lastdate, count(*) as fye From tb_ye Where fshare = '1' And fmail = '" & q메일 & "' And fhak = '" & q학년 & "' And fhaki = '" & q학기 & "' And fsub = '" & q과목 & "' And fsub2 = '" & q과목2 & "' And ( Fye like '%" & i검색원문 & "%' or  Fye2 like '%" & i검색원문 & "%') group by fye order by lastdate desc"
                ElseIf 샘플예문종류 = "전체완성형예문" Then
                    sql = "Select id, fsun, fyoung, fdan, fye, fye2, fsido, fschool, fhak, lastdate, count(*) as fye From tb_ye Where fshare = '1' And fhak = '" & q학년 & "' And fhaki = '" & q학기 & "' And fsub = '" & q과목 & "' And fsub2 = '" & q과목2 & "' And ( Fye like '%" & i검색원문 & "%' or  Fye2 like '%" & i검색원문 & "%') group by fye order by lastdate desc"
                ElseIf 샘플예문종류 = "공유예문" Then
                    sql = "Select id, fsun, fyoung, fdan, fye, fye2, fsido, fschool, fhak, lastdate, count(*) as fye From tb_ye Where fshare = '1' And fhak = '" & q학년 & "' And fhaki = '" & q학기 & "' And fsub = '" & q과목 & "' And fsub2 = '" & q과목2 & "' And ( Fye like '%" & i검색원문 & "%' or  Fye2 like '%" & i검색원문 & "%') group by fye order by lastdate desc"
                End If
            End If
        Else
            If i학년 = "E" Then
                sql = "Select id, fsun, fyoung, fdan, fye, fye2, fsido, fschool, fhak, lastdate, count(*) as fye From tb_ye Where fshare = '1' And fhak = '" & q학년 & "' And fhak2 = '" & i학년 & "' And fhaki = '" & q학기 & "' And fsub = '" & q과목 & "' And fsub2 = '" & q과목2 & "' group by fye order by lastdate desc"
            ElseIf i학년 = "D" Then
                sql = "Select id, fsun, fyoung, fdan, fye, fye2, fsido, fschool, fhak, lastdate, count(*) as fye From tb_ye Where fshare = '1' And fsido = '" & q시도 & "' and fschool = '" & q학교 & "' and fhak = '" & q학년 & "' And fhak2 = '" & i학년 & "' And fhaki = '" & q학기 & "' And fsub = '" & q과목 & "' And fsub2 = '" & q과목2 & "' group by fye order by lastdate desc"
            Else
                If 샘플예문종류 = "나의완성형예문" Then
                    sql = "Select id, fsun, fyoung, fdan, fye, fye2, fsido, fschool, fhak, lastdate, count(*) as fye From tb_ye Where fshare = '1' And fmail = '" & q메일 & "' And fhak = '" & q학년 & "' And fhaki = '" & q학기 & "' And fsub = '" & q과목 & "' And fsub2 = '" & q과목2 & "' group by fye order by lastdate desc"
                ElseIf 샘플예문종류 = "전체완성형예문" Then
                    sql = "Select id, fsun, fyoung, fdan, fye, fye2, fsido, fschool, fhak, lastdate, count(*) as fye From tb_ye Where fshare = '1' And fhak = '" & q학년 & "' And fhaki = '" & q학기 & "' And fsub = '" & q과목 & "' And fsub2 = '" & q과목2 & "' group by fye order by lastdate desc"
                ElseIf 샘플예문종류 = "공유예문" Then
                    sql = "Select id, fsun, fyoung, fdan, fye, fye2, fsido, fschool, fhak, lastdate, count(*) as fye From tb_ye Where fshare = '1' And fhak = '" & q학년 & "' And fhaki = '" & q학기 & "' And fsub = '" & q과목 & "' And fsub2 = '" & q과목2 & "' group by fye order by lastdate desc"
                End If
            End If
        End If
        ' Completed kinds show one sentence column. Column 3 takes the full 733 width and column 4
        ' is hidden at width 0. Other kinds split that width between the two text columns (375 +
        ' 358).
        If 샘플예문종류 = "나의완성형예문" Or 샘플예문종류 = "전체완성형예문" Then
            FpE.ActiveSheet.SetColumnWidth(3, 733)
            FpE.ActiveSheet.SetColumnWidth(4, 0)
            적용과목 = i원래과목
        Else
            FpE.ActiveSheet.SetColumnWidth(3, 375)
            FpE.ActiveSheet.SetColumnWidth(4, 358)
        End If
        ydata.Close()

        ' Field indexes used below follow the SELECT list: 0 id, 2 fyoung, 3 fdan, 4 fye, 5 fye2,
        ' 10 the group count.
        If ydata.ExecuteRead(sql) Then '결과값이 있으면 True, 없으면 False
            ' cnt is the next FpE row to fill. It advances only when a row is written, so skipped
            ' results leave no gap.
            Dim cnt As Integer = 0
            Do While (ydata.ReadNext)
                ' "1" means the sentence was not found in FpMy. "0" means it was, and the row is
                ' then shown in blue.
                Dim ilook = "1"
                Dim i첫줄 As String = ""
                i첫줄 = ydata.Read(4)

                '넣은거는 표시
                Dim irow = FpMy.ActiveSheet.RowCount - 1
                ' Scans FpMy column 3 for the same sentence. It stops at the first row where
                ' columns 3 and 4 are both empty, which is taken as the end of FpMy's filled rows.
                For x = 0 To irow
                    If FpMy.ActiveSheet.Cells(x, 3).Text = i첫줄 Then
                        ilook = "0"
                        Exit For
                    Else
                        ' With an empty i첫줄, an FpMy row whose column 3 is empty but column 4 is
                        ' filled counts as a match. That result then goes to the blue branch, not
                        ' the skip.
                        If FpMy.ActiveSheet.Cells(x, 3).Text = "" And FpMy.ActiveSheet.Cells(x, 4).Text = "" Then
                            Exit For
                        End If
                    End If
                Next x

                ' New sentences get a number in column 0 equal to their grid position (cnt + 1).
                ' Results whose sentence is blank and not found are dropped.
                If ilook = "1" And Trim(i첫줄) <> "" Then
                    FpE.ActiveSheet.Cells(cnt, 0).Tag = ydata.Read(0)
                    FpE.ActiveSheet.Cells(cnt, 0).Text = cnt + 1  '말풍선
                    FpE.ActiveSheet.Cells(cnt, 1).Text = ydata.Read(2)    '학년
                    FpE.ActiveSheet.Cells(cnt, 2).Text = ydata.Read(3)    '단원
                    FpE.ActiveSheet.Cells(cnt, 3).Text = i첫줄    '첫줄
                    FpE.ActiveSheet.Cells(cnt, 3).ForeColor = Color.Black
                    FpE.ActiveSheet.Cells(cnt, 4).Text = ydata.Read(5)  '마지막칸
                    ' Height is taken from the preferred height only after the text is set, so
                    ' wrapped sentences fit, plus 10 for spacing.
                    FpE.ActiveSheet.Rows(cnt).Height = FpE.ActiveSheet.Rows(cnt).GetPreferredHeight() + 10
                    FpE.ActiveSheet.Cells(cnt, 5).Text = ydata.Read(10)
                    cnt += 1
                ElseIf ilook = "0" Then
                    FpE.ActiveSheet.Cells(cnt, 0).Tag = ydata.Read(0)
                    FpE.ActiveSheet.Cells(cnt, 1).Text = ydata.Read(2)    '학년
                    FpE.ActiveSheet.Cells(cnt, 2).Text = ydata.Read(3)    '단원
                    FpE.ActiveSheet.Cells(cnt, 3).Text = i첫줄    '첫줄
                    FpE.ActiveSheet.Cells(cnt, 3).ForeColor = Color.RoyalBlue
                    FpE.ActiveSheet.Cells(cnt, 4).Text = ydata.Read(5) '마지막칸
                    FpE.ActiveSheet.Rows(cnt).Height = FpE.ActiveSheet.Rows(cnt).GetPreferredHeight() + 10
                    FpE.ActiveSheet.Cells(cnt, 5).Text = ydata.Read(10)
                    cnt += 1
                End If
            Loop
        Else
            '결과값이 없을때 처리
            MsgBox("조회실패")
        End If

        ' Makes cell (0, 0) active and scrolls it to the top-left so each new lookup starts at the
        ' first row.
        FpE.ActiveSheet.SetActiveCell(0, 0)
        FpE.ShowCell(0, 0, FpE.ActiveSheet.ActiveRowIndex, FpE.ActiveSheet.ActiveColumnIndex, FarPoint.Win.Spread.VerticalPosition.Top, FarPoint.Win.Spread.HorizontalPosition.Left)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Sets the subject from the link text. For 창체 or 행동종합 it then replaces 적용과목 with the first
    ''' sub-item, so 조회 runs on that item, not on the link text.
    ''' </summary>
    Private Sub k1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles k1.LinkClicked
        적용과목 = k1.Text
        If 대분류 = "창체" Then
            cPanel.Visible = True
            중분류창체 = "자율"
            ' 중분류창체 is assigned just above, so only the "자율" branch runs here. It labels and shows
            ' all five C controls.
            If 중분류창체 = "자율" Then
                C1.Visible = True
                C1.Text = "자율(자치)"
                C2.Visible = True
                C2.Text = "자율(적응)"
                C3.Visible = True
                C3.Text = "자율(행사)"
                C4.Visible = True
                C4.Text = "자율(창의주제)"
                C5.Visible = True
                C5.Text = "자율(안전)"
            ElseIf 중분류창체 = "동아리" Then
                C1.Visible = True
                C1.Text = "동아리(예술체육)"
                C2.Visible = True
                C2.Text = "동아리(학술문화)"
                C3.Visible = True
                C3.Text = "동아리(실습노작)"
                C4.Visible = True
                C4.Text = "동아리(공통)"
                C5.Visible = True
                C5.Text = "봉사"
            ElseIf 중분류창체 = "진로" Then
                C1.Visible = True
                C1.Text = "진로(자기이해)"
                C2.Visible = True
                C2.Text = "진로(탬색및설계)"
                C3.Visible = False
                C4.Visible = False
                C5.Visible = False
            End If
            적용과목 = C1.Text

        ElseIf 대분류 = "행동종합" Then
            중분류행동 = "행동교과"
            ' 중분류행동 was just set to "행동교과", so this handler shows hPanel, hides JPanel and takes
            ' h1's text as the subject.
            If 중분류행동 = "행동교과" Then
                hPanel.Visible = True
                JPanel.Visible = False
                적용과목 = h1.Text
            Else
                hPanel.Visible = True
                JPanel.Visible = False
                적용과목 = J1.Text
            End If
        End If
        적용과목2 = "선별"
        조회()
    End Sub

    Private Sub k2_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles k2.LinkClicked
        적용과목 = k2.Text
        ' Same flow as k1_LinkClicked, but it fixes the 창체 sub-area at "동아리" and the 행동 sub-area
        ' at "인성".
        If 대분류 = "창체" Then
            중분류창체 = "동아리"
            cPanel.Visible = True
            If 중분류창체 = "자율" Then
                C1.Visible = True
                C1.Text = "자율(자치)"
                C2.Visible = True
                C2.Text = "자율(적응)"
                C3.Visible = True
                C3.Text = "자율(행사)"
                C4.Visible = True
                C4.Text = "자율(창의주제)"
                C5.Visible = True
                C5.Text = "자율(안전)"
            ElseIf 중분류창체 = "동아리" Then
                C1.Visible = True
                C1.Text = "동아리(예술체육)"
                C2.Visible = True
                C2.Text = "동아리(학술문화)"
                C3.Visible = True
                C3.Text = "동아리(실습노작)"
                C4.Visible = True
                C4.Text = "동아리(공통)"
                C5.Visible = True
                C5.Text = "봉사"
            ElseIf 중분류창체 = "진로" Then
                C1.Visible = True
                C1.Text = "진로(자기이해)"
                C2.Visible = True
                C2.Text = "진로(탬색및설계)"
                C3.Visible = False
                C4.Visible = False
                C5.Visible = False
            End If
            적용과목 = C1.Text
        ElseIf 대분류 = "행동종합" Then
            중분류행동 = "인성"
            ' Because 중분류행동 is "인성", the Else branch runs. JPanel is shown in place of hPanel and
            ' J1's text becomes the subject.
            If 중분류행동 = "행동교과" Then
                hPanel.Visible = True
                JPanel.Visible = False
                적용과목 = h1.Text
            Else
                hPanel.Visible = False
                JPanel.Visible = True
                적용과목 = J1.Text
            End If
        End If
        적용과목2 = "선별"
        조회()
    End Sub

    Private Sub k3_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles k3.LinkClicked
        적용과목 = k3.Text
        ' Fixes the 창체 sub-area at "진로", which shows only C1 and C2 and hides C3 to C5. There is
        ' no 행동종합 branch here, so in that category the subject stays k3's text.
        If 대분류 = "창체" Then
            cPanel.Visible = True
            중분류창체 = "진로"
            If 중분류창체 = "자율" Then
                C1.Visible = True
                C1.Text = "자율(자치)"
                C2.Visible = True
                C2.Text = "자율(적응)"
                C3.Visible = True
                C3.Text = "자율(행사)"
                C4.Visible = True
                C4.Text = "자율(창의주제)"
                C5.Visible = True
                C5.Text = "자율(안전)"
            ElseIf 중분류창체 = "동아리" Then
                C1.Visible = True
                C1.Text = "동아리(예술체육)"
                C2.Visible = True
                C2.Text = "동아리(학술문화)"
                C3.Visible = True
                C3.Text = "동아리(실습노작)"
                C4.Visible = True
                C4.Text = "동아리(공통)"
                C5.Visible = True
                C5.Text = "봉사"
            ElseIf 중분류창체 = "진로" Then
                C1.Visible = True
                C1.Text = "진로(자기이해)"
                C2.Visible = True
                C2.Text = "진로(탬색및설계)"
                C3.Visible = False
                C4.Visible = False
                C5.Visible = False
            End If
            적용과목 = C1.Text
        End If

        적용과목2 = "선별"
        조회()

    End Sub

    ''' <summary>
    ''' k4 through k10 only set the subject to their own text and the filter to "선별", then run 조회
    ''' with no sub-area handling.
    ''' </summary>
    Private Sub k4_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles k4.LinkClicked
        적용과목 = k4.Text
        적용과목2 = "선별"
        조회()
    End Sub

    Private Sub k5_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles k5.LinkClicked

        적용과목 = k5.Text
        적용과목2 = "선별"
        조회()
    End Sub

    Private Sub k6_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles k6.LinkClicked
        적용과목 = k6.Text
        적용과목2 = "선별"
        조회()
    End Sub

    Private Sub k7_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles k7.LinkClicked
        적용과목 = k7.Text
        적용과목2 = "선별"
        조회()
    End Sub

    Private Sub k8_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles k8.LinkClicked
        적용과목 = k8.Text
        적용과목2 = "선별"
        조회()
    End Sub

    Private Sub k9_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles k9.LinkClicked

        적용과목 = k9.Text
        적용과목2 = "선별"
        조회()
    End Sub

    Private Sub k10_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles k10.LinkClicked
        적용과목 = k10.Text
        적용과목2 = "선별"
        조회()
    End Sub

    ''' <summary>
    ''' Takes the first four characters of the caption as the working year before running 조회. A
    ''' shorter caption yields whatever characters it has.
    ''' </summary>
    Private Sub B_11_Click(sender As Object, e As EventArgs) Handles B_11.Click
        적용년도 = Mid(B_11.Text, 1, 4)
        조회()
    End Sub

    ''' <summary>
    ''' B_12 through B_16 each take the first four characters of their caption as 과거년도, then run
    ''' 과거내자료조회 for that year.
    ''' </summary>
    Private Sub B_12_Click(sender As Object, e As EventArgs) Handles B_12.Click
        과거년도 = Mid(B_12.Text, 1, 4)
        과거내자료조회()
    End Sub

    Private Sub B_13_Click(sender As Object, e As EventArgs) Handles B_13.Click
        과거년도 = Mid(B_13.Text, 1, 4)
        과거내자료조회()
    End Sub

    Private Sub B_14_Click(sender As Object, e As EventArgs) Handles B_14.Click
        과거년도 = Mid(B_14.Text, 1, 4)
        과거내자료조회()
    End Sub

    Private Sub B_15_Click(sender As Object, e As EventArgs) Handles B_15.Click
        과거년도 = Mid(B_15.Text, 1, 4)
        과거내자료조회()
    End Sub

    Private Sub B_16_Click(sender As Object, e As EventArgs) Handles B_16.Click
        과거년도 = Mid(B_16.Text, 1, 4)
        과거내자료조회()
    End Sub

    ''' <summary>
    ''' Turns any value into text and escapes it with MySqlHelper.EscapeString so it can sit between
    ''' the single quotes of the SQL strings. Convert.ToString turns Nothing into an empty string,
    ''' so a missing value becomes an empty filter value.
    ''' </summary>
    Private Shared Function SqlText(value As Object) As String
        Return MySql.Data.MySqlClient.MySqlHelper.EscapeString(Convert.ToString(value))
    End Function

End Class
