' Handles the example-sentence panel of Form_1Start: 이지에듀조회 fills the FpE sheet with sample rows
' read through xData for the current grade, semester, subject and 대분류, and the user copies rows
' from FpE into the FpMy sheet by double-click or through Label18 and Label5. Buttons and link
' labels set the shared fields 대분류, 적용과목 and 적용과목2 and then call 조회 or 공유조회, and several also save
' 대분류 in the registry. Selection and leave-cell handlers store the current cell and selected block
' of each sheet in form fields (Rrow1, RROW2, eRrow1, eRrow2 and so on). The row insert, delete,
' clear and bulk copy commands read those fields, so they act on whatever those handlers last
' stored.
Imports System.Data.Odbc

Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.ServiceProcess
Imports System.Threading.Thread
Imports System.Data.OleDb

Imports MySql.Data.MySqlClient.MySqlConnection
Imports MySql.Data.MySqlClient
Imports Microsoft.Web.WebView2.Core
Imports System.Security.AccessControl
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win
Imports FarPoint.Win.Spread.CellType


Partial Public Class Form_1Start
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Rebuilds FpE from scratch in a fixed order: settle 검인정, blank every existing row, build a
    ''' lookup key from 대분류, grade, semester, subject and 검인정, then write each matching row into the
    ''' next free FpE row. Rows can be filtered by Serch and coloured by whether FpMy already holds
    ''' the text, and the method ends by updating Label15 and scrolling to the top.
    ''' </summary>
    Private Sub 이지에듀조회()


        sqlUrl = 서버("http://samples.example/")


        Dim myid As String



        ' 검인정 defaults to 국정; only grades above 2 with one of the listed subjects look it up in
        ' the gum table, and grades of 2 or below leave it empty.
        myid = ""
        검인정 = "국정"
        ' Val reads the leading digits of 내학년, so "3학년" gives 3 and passes while "2학년" gives 2 and
        ' clears 검인정; Mid(내학년, 1) is the whole string.
        If Val(Mid(내학년, 1)) > 2 Then
            If 적용과목 = "사회" Or 적용과목 = "수학" Or 적용과목 = "과학" Or 적용과목 = "체육" Or 적용과목 = "음악" Or 적용과목 = "미술" Or 적용과목 = "영어" Or 적용과목 = "실과" Then
                ' The key is region, school, first character of grade and first character of
                ' subject; for example 내학년 "5학년" and 적용과목 "수학" append "5" and "수" to 시도명 & 학교명.
                myid = 시도명 & 학교명 & Mid(내학년, 1, 1) & Mid(적용과목, 1, 1)
                xData.Close()
                ' Backslashes and single quotes in the key are doubled before it is placed inside
                ' the quoted literal.
                sql = "select gum from gum where myid = '" & Replace(Replace(myid, "\", "\\"), "'", "''") & "'"
                If xData.ExecuteRead(sql) Then
                    ' If several rows match, the last one read wins; if none match, 검인정 keeps 국정.
                    Do While xData.ReadNext
                        검인정 = xData.Read(0)
                    Loop
                End If
            Else
                검인정 = "국정"
            End If

        Else

            검인정 = ""

        End If


        Dim myyoung, mydan, mysang, myjung, myha As String

        ' Clearing covers only the rows the sheet has now, since RowCount is raised to 500
        ' afterwards. Column 4's colour is reset here, while column 3's colour is set per row when
        ' it is written.
        Dim maxcell As Integer = FpE.ActiveSheet.RowCount - 1

        For iRow = 0 To maxcell
            FpE.ActiveSheet.Cells(iRow, 0).Tag = ""
            FpE.ActiveSheet.Cells(iRow, 0).Text = ""
            FpE.ActiveSheet.Cells(iRow, 1).Text = ""
            FpE.ActiveSheet.Cells(iRow, 2).Text = ""
            FpE.ActiveSheet.Cells(iRow, 3).Text = ""
            FpE.ActiveSheet.Cells(iRow, 4).Text = ""
            FpE.ActiveSheet.Cells(iRow, 5).Text = ""
            FpE.ActiveSheet.Cells(iRow, 4).ForeColor = Color.Black

        Next
        ' A zero width on column 4 is treated as collapsed, and both text columns get fixed widths
        ' back.
        If FpE.ActiveSheet.GetColumnWidth(4) = 0 Then
            FpE.ActiveSheet.SetColumnWidth(3, 375)
            FpE.ActiveSheet.SetColumnWidth(4, 358)
        End If
        ' Column 2 is hidden on both sheets for 행동종합 and 창체 and shown for every other 대분류.
        If 대분류 = "행동종합" Or 대분류 = "창체" Then
            FpE.ActiveSheet.SetColumnVisible(2, False)
            FpMy.ActiveSheet.SetColumnVisible(2, False)
        Else
            FpE.ActiveSheet.SetColumnVisible(2, True)
            FpMy.ActiveSheet.SetColumnVisible(2, True)
        End If


        ' The yemun key depends on 대분류: 창체 and 행동종합 use only the subject, while other values add
        ' the first characters of grade and semester plus 검인정, which is empty for grades of 2 or
        ' below.
        If 대분류 = "창체" Then
            myid = "경기사랑해요창체" & 적용과목
        Else
            If 대분류 = "행동종합" Then
                myid = "경기사랑해요행동종합" & 적용과목
            Else
                myid = "경기사랑해요" & Mid(내학년, 1, 1) & Mid(적용학기, 1, 1) & 적용과목 & 검인정
            End If
        End If


        sql = "select young, dan, sang, jung, ha from yemun where myid = '" & Replace(Replace(myid, "\", "\\"), "'", "''") & "' order by num"


        xData.Close()

        ' Rows are written at the counter 번호입력, which starts at 0, so results are listed
        ' contiguously and column 0 shows the 1-based position.
        FpE.ActiveSheet.RowCount = 500
        If xData.ExecuteRead(sql) Then
            Dim 번호입력 = 0

            Do While xData.ReadNext
                myyoung = xData.Read(0)
                mydan = xData.Read(1)
                mysang = xData.Read(2)
                myjung = xData.Read(3)
                myha = xData.Read(4)

                ' 예문존재 marks where the row's text already exists in FpMy: "1" if not found, "3" if
                ' an FpMy column 3 equals the 상 text, "4" if it equals the 중 text. The scan stops
                ' at the first FpMy row whose columns 3 and 4 are both empty, so rows below that
                ' gap are not checked.
                Dim 예문존재 = "1"
                For ii = 0 To FpMy.ActiveSheet.RowCount - 1
                    If FpMy.ActiveSheet.Cells(ii, 3).Text = mysang Then
                        예문존재 = "3"
                        Exit For
                    ElseIf FpMy.ActiveSheet.Cells(ii, 3).Text = myjung Then
                        예문존재 = "4"
                        Exit For
                    ElseIf FpMy.ActiveSheet.Cells(ii, 3).Text = "" And FpMy.ActiveSheet.Cells(ii, 4).Text = "" Then
                        Exit For
                    End If
                Next

                ' When Serch has text, a row is listed only if the trimmed search text occurs in
                ' its 상 or 중 text, compared case-sensitively by InStr's binary mode; when Serch is
                ' empty, every row is listed.
                If 예문존재 = "1" Then
                    If Trim(Serch.Text) <> "" Then
                        If (InStr(mysang, Trim(Serch.Text), CompareMethod.Binary) > 0 Or InStr(myjung, Trim(Serch.Text), CompareMethod.Binary) > 0) Then
                            FpE.ActiveSheet.Cells(번호입력, 0).Tag = ""
                            FpE.ActiveSheet.Cells(번호입력, 0).Text = 번호입력 + 1
                            FpE.ActiveSheet.Cells(번호입력, 1).Text = myyoung
                            FpE.ActiveSheet.Cells(번호입력, 2).Text = mydan
                            FpE.ActiveSheet.Cells(번호입력, 3).Text = mysang
                            FpE.ActiveSheet.Cells(번호입력, 3).ForeColor = Color.Black
                            FpE.ActiveSheet.Cells(번호입력, 4).Text = myjung
                            ' Row height follows the wrapped content plus 10.
                            FpE.ActiveSheet.Rows(번호입력).Height = FpE.ActiveSheet.Rows(번호입력).GetPreferredHeight() + 10
                            번호입력 += 1
                        End If
                    Else
                        FpE.ActiveSheet.Cells(번호입력, 0).Tag = ""
                        FpE.ActiveSheet.Cells(번호입력, 0).Text = 번호입력 + 1
                        FpE.ActiveSheet.Cells(번호입력, 1).Text = myyoung
                        FpE.ActiveSheet.Cells(번호입력, 2).Text = mydan
                        FpE.ActiveSheet.Cells(번호입력, 3).Text = mysang
                        FpE.ActiveSheet.Cells(번호입력, 3).ForeColor = Color.Black
                        FpE.ActiveSheet.Cells(번호입력, 4).Text = myjung
                        FpE.ActiveSheet.Rows(번호입력).Height = FpE.ActiveSheet.Rows(번호입력).GetPreferredHeight() + 10
                        번호입력 += 1
                    End If


                ElseIf Val(예문존재) = 3 Or Val(예문존재) = 4 Then
                    ' Same listing as above, but the value 3 or 4 is used directly as the column
                    ' index, so the matching cell (3 for 상, 4 for 중) is painted RoyalBlue to show
                    ' that it is already in FpMy.
                    If Trim(Serch.Text) <> "" Then
                        If (InStr(mysang, Trim(Serch.Text), CompareMethod.Binary) > 0 Or InStr(myjung, Trim(Serch.Text), CompareMethod.Binary) > 0) Then
                            FpE.ActiveSheet.Cells(번호입력, 0).Tag = ""
                            FpE.ActiveSheet.Cells(번호입력, 0).Text = 번호입력 + 1
                            FpE.ActiveSheet.Cells(번호입력, 1).Text = myyoung
                            FpE.ActiveSheet.Cells(번호입력, 2).Text = mydan
                            FpE.ActiveSheet.Cells(번호입력, 3).Text = mysang
                            FpE.ActiveSheet.Cells(번호입력, CInt(Val(예문존재))).ForeColor = Color.RoyalBlue
                            FpE.ActiveSheet.Cells(번호입력, 4).Text = myjung
                            FpE.ActiveSheet.Rows(번호입력).Height = FpE.ActiveSheet.Rows(번호입력).GetPreferredHeight() + 10
                            번호입력 += 1
                        End If
                    Else
                        FpE.ActiveSheet.Cells(번호입력, 0).Tag = ""
                        FpE.ActiveSheet.Cells(번호입력, 0).Text = 번호입력 + 1
                        FpE.ActiveSheet.Cells(번호입력, 1).Text = myyoung
                        FpE.ActiveSheet.Cells(번호입력, 2).Text = mydan
                        FpE.ActiveSheet.Cells(번호입력, 3).Text = mysang
                        FpE.ActiveSheet.Cells(번호입력, CInt(Val(예문존재))).ForeColor = Color.RoyalBlue
                        FpE.ActiveSheet.Cells(번호입력, 4).Text = myjung
                        FpE.ActiveSheet.Rows(번호입력).Height = FpE.ActiveSheet.Rows(번호입력).GetPreferredHeight() + 10
                        번호입력 += 1
                    End If

                End If

            Loop
        Else
            ' A failed read leaves FpE blank, with 500 rows.
            MsgBox("조회실패")
        End If

        ' The label shows 검인정 in parentheses only for 교과 with a non-empty 검인정; otherwise the
        ' subject is parenthesized.
        If 검인정 = "" Or 대분류 <> "교과" Then
            Label15.Text = "이지에듀샘플예문 " & 내학년 & " " & 적용학기 & " (" & 적용과목 & ")"
        Else
            Label15.Text = "이지에듀샘플예문 " & 내학년 & " " & 적용학기 & "_" & 적용과목 & "(" & 검인정 & ")"
        End If


        ' Returns the view to the first cell so that a new result list starts at the top.
        FpE.ActiveSheet.SetActiveCell(0, 0)
        FpE.ShowCell(0, 0, FpE.ActiveSheet.ActiveRowIndex, FpE.ActiveSheet.ActiveColumnIndex, VerticalPosition.Center, HorizontalPosition.Center)


    End Sub




    ''' <summary>
    ''' Changes are ignored until 폼로드완료 is True, so filling the combo during load triggers no query.
    ''' After that, the grade is stored, 과목표시 runs, and then 조회 runs.
    ''' </summary>
    Private Sub ComboBox1_TextChanged(sender As Object, e As EventArgs) Handles ComboBox1.TextChanged
        If 폼로드완료 = True Then
            내학년 = ComboBox1.Text

            과목표시()
            조회()


        End If
    End Sub
    ''' <summary>
    ''' A semester change re-queries without running 과목표시, unlike a grade change.
    ''' </summary>
    Private Sub ComboBox2_TextChanged(sender As Object, e As EventArgs) Handles ComboBox2.TextChanged
        If 폼로드완료 = True Then


            적용학기 = ComboBox2.Text
            조회()

        End If
    End Sub
    ''' <summary>
    ''' Switches to 창체, runs 과목표시 and saves the choice in the registry value 내예문대분류, without running
    ''' a query.
    ''' </summary>
    Private Sub Label3_Click(sender As Object, e As EventArgs)
        대분류 = "창체"
        과목표시()
        WriteRegKey("Software\LanlenixInfo\LanlenixTogether", "내예문대분류", 대분류)
    End Sub
    Private Sub Label4_Click(sender As Object, e As EventArgs)
        대분류 = "행동종합"
        과목표시()
        WriteRegKey("Software\LanlenixInfo\LanlenixTogether", "내예문대분류", 대분류)
    End Sub
    ''' <summary>
    ''' Switches to 교과, calls the k1 link handler directly with no sender or event data, then saves
    ''' 대분류.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        대분류 = "교과"

        과목표시()
        k1_LinkClicked(Nothing, Nothing)
        WriteRegKey("Software\LanlenixInfo\LanlenixTogether", "내예문대분류", 대분류)
    End Sub

    ''' <summary>
    ''' 적용과목 and 적용과목2 are assigned after 과목표시, so 조회 runs with 자율(자치) and 선별 regardless of what
    ''' 과목표시 does; 대분류 is saved only after the query.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        대분류 = "창체"
        과목표시()
        적용과목 = "자율(자치)"
        적용과목2 = "선별"
        조회()
        WriteRegKey("Software\LanlenixInfo\LanlenixTogether", "내예문대분류", 대분류)
    End Sub
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        대분류 = "행동종합"
        과목표시()
        ' 적용과목행 keeps the last 행동종합 subject; when it is empty, it starts at 교과(국어).
        If 적용과목행 = "" Then
            적용과목행 = "교과(국어)"
        End If
        적용과목 = 적용과목행


        적용과목2 = "선별"
        조회()
        WriteRegKey("Software\LanlenixInfo\LanlenixTogether", "내예문대분류", 대분류)
    End Sub

    ''' <summary>
    ''' Records the first selected range of FpMy: Rrow1 and RROW hold its top row, Ccol1 and CCOL
    ''' its left column, and RROW2 and CCOL2 its inclusive bottom and right edges. A range from row
    ''' 4 spanning 3 rows gives RROW2 = 4 + 3 − 1 = 6. Any exception is swallowed and the previous
    ''' values stay.
    ''' </summary>
    Private Sub fpMy_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles FpMy.SelectionChanged

        Try

            Dim range As CellRange = e.View.Sheets(0).GetSelection(0)

            Rrow1 = range.Row
            Ccol1 = range.Column

            RROW = range.Row
            CCOL = range.Column
            CCOL2 = range.ColumnCount + CCOL - 1
            RROW2 = range.RowCount + RROW - 1
        Catch
        End Try

    End Sub
    ''' <summary>
    ''' Moving the active cell resets only Rrow1 and Ccol1 to the new cell; RROW2 and the other
    ''' block fields keep the last selection.
    ''' </summary>
    Private Sub fpMy_LeaveCell(sender As Object, e As LeaveCellEventArgs) Handles FpMy.LeaveCell

        Rrow1 = e.NewRow
        Ccol1 = e.NewColumn

    End Sub
    ''' <summary>
    ''' Same bookkeeping for FpE in the e-prefixed fields, which Label18_Click reads to decide which
    ''' FpE rows to copy.
    ''' </summary>
    Private Sub fpe_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles FpE.SelectionChanged

        Try
            Dim range As CellRange = e.View.Sheets(0).GetSelection(0)

            eRrow1 = range.Row
            eCcol1 = range.Column

            eRrow = range.Row
            eCcol = range.Column
            eCcol2 = range.ColumnCount + eCcol - 1
            eRrow2 = range.RowCount + eRrow - 1
        Catch
        End Try

    End Sub
    Private Sub fpe_LeaveCell(sender As Object, e As LeaveCellEventArgs) Handles FpE.LeaveCell

        eRrow1 = e.NewRow
        eCcol1 = e.NewColumn
    End Sub
    ''' <summary>
    ''' Inserts one blank row at Rrow1, pushing the current row down, with a fixed height of 45.
    ''' </summary>
    Private Sub Button21_Click(sender As Object, e As EventArgs) Handles Button21.Click
        FpMy.ActiveSheet.AddRows(Rrow1, 1)
        FpMy.ActiveSheet.Rows(Rrow1).Height = 45


    End Sub
    ''' <summary>
    ''' Inserts below the current row, at Rrow1 + 1.
    ''' </summary>
    Private Sub Button20_Click(sender As Object, e As EventArgs) Handles Button20.Click
        FpMy.ActiveSheet.AddRows(Rrow1 + 1, 1)
        FpMy.ActiveSheet.Rows(Rrow1 + 1).Height = 45

    End Sub
    ''' <summary>
    ''' Removes rows Rrow1 through RROW2 inclusive; with Rrow1 = 2 and RROW2 = 5, that is 5 − 2 + 1
    ''' = 4 rows.
    ''' </summary>
    Private Sub Button22_Click(sender As Object, e As EventArgs) Handles Button22.Click
        FpMy.ActiveSheet.RemoveRows(Rrow1, RROW2 - Rrow1 + 1)

    End Sub


    ''' <summary>
    ''' Copies one FpE row into the first blank FpMy row when column 3 or 4 is double-clicked. The
    ''' clicked cell's text is the key: if any FpMy column 3 already equals it, a message is shown
    ''' and nothing is copied.
    ''' </summary>
    Private Sub fpe_CellDoubleClick(sender As Object, e As CellClickEventArgs) Handles FpE.CellDoubleClick

        Dim maxrow As Integer
        Dim maxcell As Integer

        Dim 문자

        문자 = ""
        Dim 문자1 = ""
        maxrow = FpMy.ActiveSheet.RowCount - 1
        maxcell = 0


        If e.Column = 3 Or e.Column = 4 Then
        Else
            Exit Sub
        End If
        문자1 = FpE.ActiveSheet.Cells(e.Row, e.Column).Text

        If 문자1 = "" Then
            Exit Sub
        End If

        ' A row counts as blank when columns 1 to 3 together trim to empty. The duplicate check
        ' runs before the blank test, so rows up to and including the first blank one are
        ' compared.
        For maxcell = 0 To maxrow
            If 문자1 = FpMy.ActiveSheet.Cells(maxcell, 3).Text Then
                ShowMessageBox("투게더", "동일한 예문이 이미 있습니다.", True, "")
                Exit Sub
            End If
            문자 = FpMy.ActiveSheet.Cells(maxcell, 1).Text
            문자 = 문자 & FpMy.ActiveSheet.Cells(maxcell, 2).Text
            문자 = 문자 & FpMy.ActiveSheet.Cells(maxcell, 3).Text
            ' If no row is blank, maxcell ends one past the last row, and a row is appended for
            ' it before the writes below.
            If Trim(문자) = "" Then
                Exit For
            End If
        Next
        If maxcell > maxrow Then FpMy.ActiveSheet.RowCount = maxcell + 1
        Try

            ' Whichever of columns 3 or 4 was clicked, its text goes into FpMy column 3; columns
            ' 1, 2, 4 and 5 come from the same FpE row.
            FpMy.ActiveSheet.Cells(maxcell, 1).Text = FpE.ActiveSheet.Cells(e.Row, 1).Text
            FpMy.ActiveSheet.Cells(maxcell, 2).Text = FpE.ActiveSheet.Cells(e.Row, 2).Text
            FpMy.ActiveSheet.Cells(maxcell, 3).Text = 문자1
            FpMy.ActiveSheet.Cells(maxcell, 4).Text = FpE.ActiveSheet.Cells(e.Row, 4).Text
            FpMy.ActiveSheet.Cells(maxcell, 5).Text = FpE.ActiveSheet.Cells(e.Row, 5).Text

            FpMy.ActiveSheet.SetActiveCell(maxcell, 1)
            ' Selects columns 1 to 4 of the new row and scrolls it into the middle of the view.
            FpMy.ActiveSheet.AddSelection(maxcell, 1, 1, 4)
            FpMy.ShowCell(0, 0, FpMy.ActiveSheet.ActiveRowIndex, FpMy.ActiveSheet.ActiveColumnIndex, VerticalPosition.Center, HorizontalPosition.Center)

            FpMy.ActiveSheet.Rows(maxcell).Height = FpMy.ActiveSheet.Rows(maxcell).GetPreferredHeight() + 10
        Catch
        End Try

    End Sub
    Private Sub Label14_Click(sender As Object, e As EventArgs)

        ' Opens Form_2start modally, with this form as owner.
        Form_2start.ShowDialog(Me)


    End Sub
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click

        If Panel8.Visible = True Then

            Panel8.Visible = False
        Else
            Panel8.Visible = True
        End If

    End Sub
    ''' <summary>
    ''' The point is the mouse-up position relative to Button19, and it is passed together with
    ''' Button19 to hs.Show.
    ''' </summary>
    Private Sub Button19_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Button19.MouseUp
        Dim pt = New Point()

        pt.X = e.X
        pt.Y = e.Y

        hs.Show(Button19, pt)


    End Sub

    ''' <summary>
    ''' Fetching shared rows requires the user's consent to share their own rows. When 내예문공유여부 is
    ''' False, the user is asked; on yes, the flag is saved to the registry and set in memory, and
    ''' CheckBox1 is checked and disabled. On no, the handler returns without querying. s20, s30 and
    ''' s40 repeat this gate with different values of 샘플예문종류 and 적용과목2.
    ''' </summary>
    Private Sub s10_Click(sender As Object, e As EventArgs) Handles S10.Click
        If 내예문공유여부 = False Then
            If ShowQuestionBox("내예문관리", "공유예문을 다운 받으면 내 예문도 quarivio 사용자와 공유됩니다. (선별예문 및 완성형예문)", False) = True Then
                WriteRegKey("Software\LanlenixInfo\LanlenixTogether", "내예문공유여부", True)
                내예문공유여부 = True
                CheckBox1.Checked = True
                CheckBox1.Enabled = False
            Else
                Exit Sub
            End If

        End If

        ' 샘플예문종류 and 적용과목2 are set before 공유조회 is called, under a wait cursor that is restored
        ' when it returns.
        Me.Cursor = Cursors.WaitCursor
        샘플예문종류 = "공유예문"
        적용과목2 = "선별"
        공유조회()
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub s20_Click(sender As Object, e As EventArgs) Handles S20.Click
        If 내예문공유여부 = False Then
            If ShowQuestionBox("내예문관리", "공유예문을 다운 받으면 내 예문도 quarivio 사용자와 공유됩니다. (선별예문 및 완성형예문)", False) = True Then
                WriteRegKey("Software\LanlenixInfo\LanlenixTogether", "내예문공유여부", True)
                내예문공유여부 = True
                CheckBox1.Checked = True
                CheckBox1.Enabled = False
            Else
                Exit Sub
            End If

        End If


        Me.Cursor = Cursors.WaitCursor
        샘플예문종류 = "동학년공유예문"
        적용과목2 = "선별"
        공유조회()
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub s30_Click(sender As Object, e As EventArgs) Handles S30.Click

        If 내예문공유여부 = False Then
            If ShowQuestionBox("내예문관리", "공유예문을 다운 받으면 내 예문도 quarivio 사용자와 공유됩니다. (선별예문 및 완성형예문)", False) = True Then
                WriteRegKey("Software\LanlenixInfo\LanlenixTogether", "내예문공유여부", True)
                내예문공유여부 = True
                CheckBox1.Checked = True
                CheckBox1.Enabled = False
            Else
                Exit Sub
            End If

        End If


        ' This handler and s40 use 적용과목2 완성, while s10 and s20 use 선별.
        Me.Cursor = Cursors.WaitCursor
        샘플예문종류 = "나의완성형예문"
        적용과목2 = "완성"
        공유조회()
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub s40_Click(sender As Object, e As EventArgs) Handles s40.Click
        If 내예문공유여부 = False Then
            If ShowQuestionBox("내예문관리", "공유예문을 다운 받으면 내 예문도 quarivio 사용자와 공유됩니다. (선별예문 및 완성형예문)", False) = True Then
                WriteRegKey("Software\LanlenixInfo\LanlenixTogether", "내예문공유여부", True)
                내예문공유여부 = True
                CheckBox1.Checked = True
                CheckBox1.Enabled = False
            Else
                Exit Sub
            End If

        End If


        Me.Cursor = Cursors.WaitCursor
        샘플예문종류 = "전체완성형예문"
        적용과목2 = "완성"
        공유조회()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs 이지에듀조회 rather than 공유조회, with no consent prompt.
    ''' </summary>
    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click

        Me.Cursor = Cursors.WaitCursor
        샘플예문종류 = "quarivio"
        적용과목2 = "선별"
        이지에듀조회()
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' With a block selected, Delete clears the text of every cell in the rectangle RROW..RROW2 by
    ''' CCOL..CCOL2 stored by fpMy_SelectionChanged; rows are kept, not removed.
    ''' </summary>
    Private Sub fpMy_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles FpMy.KeyDown


        If FpMy.ActiveSheet.IsBlockSelected = True Then
            If e.KeyCode = Keys.Delete Then


                For ii = RROW To RROW2
                    For jj = CCOL To CCOL2
                        FpMy.ActiveSheet.Cells(ii, jj).Text = ""
                    Next
                Next

            End If

        End If
    End Sub


    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged

    End Sub

    Private Sub LinkLabel19_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles C3.LinkClicked

    End Sub

    Private Sub kPanel_Paint(sender As Object, e As PaintEventArgs) Handles kPanel.Paint

    End Sub
    ''' <summary>
    ''' sender is read late-bound, so the clicked link's text becomes the subject and 조회 runs with
    ''' 선별.
    ''' </summary>
    Private Sub h1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles h1.LinkClicked, h2.LinkClicked, h3.LinkClicked, h4.LinkClicked, h5.LinkClicked, h6.LinkClicked, h7.LinkClicked, h8.LinkClicked, h9.LinkClicked, h10.LinkClicked
        적용과목 = sender.text
        적용과목2 = "선별"
        조회()
    End Sub
    Private Sub J1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles J1.LinkClicked, J2.LinkClicked, J3.LinkClicked, J4.LinkClicked, J5.LinkClicked, J6.LinkClicked, J7.LinkClicked, J8.LinkClicked, J9.LinkClicked, J10.LinkClicked, J11.LinkClicked, J12.LinkClicked, J13.LinkClicked, J14.LinkClicked
        적용과목 = sender.text
        적용과목2 = "선별"
        조회()
    End Sub
    ''' <summary>
    ''' C3 is also handled by LinkLabel19_LinkClicked, which does nothing, so only this handler has
    ''' an effect.
    ''' </summary>
    Private Sub C1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles C1.LinkClicked, C2.LinkClicked, C3.LinkClicked, C4.LinkClicked, C5.LinkClicked
        적용과목 = sender.text
        적용과목2 = "선별"

        조회()
    End Sub

    Private Sub updatetext_Click(sender As Object, e As EventArgs) Handles updatetext.Click

    End Sub

    ''' <summary>
    ''' Unlike s20, this path neither asks for consent nor sets 적용과목2, so 공유조회 sees whatever 적용과목2
    ''' was last set to.
    ''' </summary>
    Private Sub Button2_Click_1(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Cursor = Cursors.WaitCursor
        샘플예문종류 = "동학년공유예문"
        공유조회()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Bulk copy: finds the first FpMy row whose columns 1 to 4 are all empty. It then walks FpE
    ''' rows eRrow1 to eRrow2 and appends each one whose column 3 text is not already in FpMy column
    ''' 3, filling consecutive rows from that point.
    ''' </summary>
    Private Sub Label18_Click(sender As Object, e As EventArgs) Handles Label18.Click

        Dim maxcell As Integer
        Dim myrow As Integer

        Dim 문자

        문자 = ""
        maxcell = FpMy.ActiveSheet.RowCount - 1
        For myrow = 0 To maxcell
            문자 = FpMy.ActiveSheet.Cells(myrow, 1).Text
            문자 = 문자 & FpMy.ActiveSheet.Cells(myrow, 2).Text
            문자 = 문자 & FpMy.ActiveSheet.Cells(myrow, 3).Text
            문자 = 문자 & FpMy.ActiveSheet.Cells(myrow, 4).Text
            If Trim(문자) = "" Then
                Exit For
            End If
        Next

        Dim dd As Integer
        ' dd is the next row to write; myrow stays as the start so the new block can be selected
        ' afterwards.
        dd = myrow
        Try
            For i = eRrow1 To eRrow2
                Dim 문자1 = ""
                Dim 동일예문 = ""
                문자1 = FpE.ActiveSheet.Cells(i, 3).Text
                ' The duplicate scan stops at the first blank row, which moves down as rows are
                ' appended, so later FpE rows are also checked against rows copied earlier in this
                ' loop.
                For ii = 0 To FpMy.ActiveSheet.RowCount - 1
                    If 문자1 = FpMy.ActiveSheet.Cells(ii, 3).Text Then
                        동일예문 = "동일예문"
                        Exit For
                    End If
                    문자 = ""
                    문자 = FpMy.ActiveSheet.Cells(ii, 1).Text
                    문자 = 문자 & FpMy.ActiveSheet.Cells(ii, 2).Text
                    문자 = 문자 & FpMy.ActiveSheet.Cells(ii, 3).Text
                    문자 = 문자 & FpMy.ActiveSheet.Cells(ii, 4).Text
                    If Trim(문자) = "" Then
                        Exit For
                    End If
                Next
                If 동일예문 = "" Then
                    FpMy.ActiveSheet.Cells(dd, 1).Text = FpE.ActiveSheet.Cells(i, 1).Text
                    FpMy.ActiveSheet.Cells(dd, 2).Text = FpE.ActiveSheet.Cells(i, 2).Text
                    FpMy.ActiveSheet.Cells(dd, 3).Text = FpE.ActiveSheet.Cells(i, 3).Text
                    FpMy.ActiveSheet.Cells(dd, 4).Text = FpE.ActiveSheet.Cells(i, 4).Text
                    FpMy.ActiveSheet.Cells(dd, 5).Text = FpE.ActiveSheet.Cells(i, 5).Text
                    FpMy.ActiveSheet.Rows(dd).Height = FpMy.ActiveSheet.Rows(dd).GetPreferredHeight() + 10
                    dd = dd + 1
                End If
            Next
            ' With myrow = 10 and three rows copied, dd ends at 13: the active cell is (12, 1),
            ' and rows 10 to 12, columns 1 to 4, are selected.
            FpMy.ActiveSheet.SetActiveCell(dd - 1, 1)
            FpMy.ActiveSheet.AddSelection(myrow, 1, dd - myrow, 4)
            FpMy.ShowCell(0, 0, FpMy.ActiveSheet.ActiveRowIndex, FpMy.ActiveSheet.ActiveColumnIndex, VerticalPosition.Center, HorizontalPosition.Center)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Performs the same action as Label18.
    ''' </summary>
    Private Sub Label5_Click(sender As Object, e As EventArgs) Handles Label5.Click

        Label18_Click(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Sorts both sheets by the same column so the two lists share one order: column 3 for 예문순, 2
    ''' for 단원명, 1 for 영역순. 예문정렬 returns before touching the active cell; any other text skips
    ''' sorting but still moves FpMy to row 0, column 3.
    ''' </summary>
    Private Sub ComboBox3_TextChanged(sender As Object, e As EventArgs) Handles ComboBox3.TextChanged

        Select Case ComboBox3.Text
            Case "예문순"
                FpMy.ActiveSheet.SortRows(3, True, True)
                FpE.ActiveSheet.SortRows(3, True, True)
            Case "단원명"
                FpMy.ActiveSheet.SortRows(2, True, True)
                FpE.ActiveSheet.SortRows(2, True, True)
            Case "영역순"
                FpMy.ActiveSheet.SortRows(1, True, True)
                FpE.ActiveSheet.SortRows(1, True, True)
            Case "예문정렬"
                Exit Sub

        End Select

        Try

            FpMy.ActiveSheet.SetActiveCell(0, 3)
            FpMy.ShowCell(0, 0, FpMy.ActiveSheet.ActiveRowIndex, FpMy.ActiveSheet.ActiveColumnIndex, VerticalPosition.Center, HorizontalPosition.Center)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub Button19_Click(sender As Object, e As EventArgs) Handles Button19.Click

    End Sub

    ''' <summary>
    ''' 저장 receives E when sharing is enabled and M otherwise.
    ''' </summary>
    Private Sub Button7_Click_1(sender As Object, e As EventArgs) Handles Button7.Click

        If 내예문공유여부 = True Then
            저장("E")
        Else
            저장("M")
        End If
    End Sub


End Class
