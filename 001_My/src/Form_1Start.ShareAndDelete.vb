' Handles the start form's sharing checkbox and its delete button. Ticking the checkbox asks for
' confirmation, then stores the share flag and a date sixty days ahead, after which cancelling is
' allowed, in the registry. Unticking compares today with that stored date and refuses until it is
' reached. The delete button reads the text and id tag of the active grid row, checks that exactly
' one matching tb_ye record exists, deletes it, and removes a row from the grid.
Option Explicit On

Imports System.ComponentModel
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports System.Drawing.Printing
Imports System.Web.Script.Serialization
Imports System.Diagnostics.Eventing
Imports System.Windows.Forms.Control
Imports FarPoint.Win.Spread
Imports Microsoft.Web.WebView2.WinForms

Partial Public Class Form_1Start
    Inherits System.Windows.Forms.Form

    Private Sub CheckBox1_Click(sender As Object, e As EventArgs) Handles CheckBox1.Click

        If CheckBox1.Checked Then
            ' Only a True answer to the question box leads to the flag and the two registry values
            ' being written.
            If ShowQuestionBox("내예문관리", "나의예문(선별예문 및 완성형예문)을 quarivio 사용자와 공유합니다.", False) = True Then
                내예문공유여부 = True
                WriteRegKey("Software\LanlenixInfo\LanlenixTogether", "내예문공유여부", True)
                ' Storing the date as yyyyMMdd lets a plain ordinal string comparison order dates
                ' correctly, because equal-length digit strings compare like numbers.
                WriteRegKey("Software\LanlenixInfo\LanlenixTogether", "내예문공유취소가능날짜", Format(Now.AddDays(60), "yyyyMMdd"))
            Else
                ' Declining reverts the tick so the box matches the unchanged setting.
                CheckBox1.Checked = False
            End If
        Else
            ' A missing value falls back to an early default date, so unticking is then allowed at
            ' once.
            Dim 최소등록날짜 As String = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "내예문공유취소가능날짜", "20000101")
            ' A negative result means today comes before the stored date, so the box is ticked
            ' again and the method returns before anything is saved.
            If String.CompareOrdinal(Format(Now, "yyyyMMdd"), 최소등록날짜) < 0 Then
                CheckBox1.Checked = True
                ShowMessageBox("내예문관리", "공유 설정 후 60일이 지나야 공유를 취소할 수 있습니다.", True, "")
                Exit Sub
            End If
            내예문공유여부 = False
            ShowMessageBox("내예문관리", "나의예문(선별예문 및 완성형예문)을 quarivio 사용자와 공유하지 않습니다.", True, "")
            WriteRegKey("Software\LanlenixInfo\LanlenixTogether", "내예문공유여부", False)
        End If


    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click

        Dim sContinent As String
        Dim n As String
        Dim Ye As Class_YeApi = New Class_YeApi

        If Ye.Connect Then
            IsConnect = True
        Else
            IsConnect = False
            ShowMessageBox("투게더", "데이터베이스 연결실패", True, "")
        End If
        Ye.Close()

        ' The column 3 text and the column 0 Tag of row eRrow together identify the tb_ye record.
        sContinent = FpE.ActiveSheet.Cells(eRrow, 3).Text
        n = FpE.ActiveSheet.Cells(eRrow, 0).Tag

        ' An empty tag marks a row with no database id.
        If n = "" Then
            MsgBox("지울 수 없는 예문입니다.")
            Exit Sub
        End If

        ' Single quotes are doubled inside the literal, and Val gives 0 for non-numeric tag text.
        sql = "Select Count(id) From tb_ye Where fye = '" & Replace(sContinent, "'", "''") & "' And id = " & Val(n)
        Ye.Close()

        Totalcount = Ye.ExecuteCount(sql)
        ' Zero or several matches leave the table and the grid unchanged, with no message.
        If Totalcount = 1 Then
            sql = "Delete From tb_ye Where fye = '" & Replace(sContinent, "'", "''") & "' And id = " & Val(n)

            If Ye.Execute(sql) Then
                FpE.ActiveSheet.RemoveRows(eRrow1, 1)
            Else
                MsgBox("삭제실패")
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
        End If

        Ye.Exit()

    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged

    End Sub

    Private Sub Serch_KeyDown(sender As Object, e As KeyEventArgs) Handles Serch.KeyDown

        If e.KeyCode = Keys.Return Then

        End If

    End Sub

    Private Sub Label6_Click_1(sender As Object, e As EventArgs) Handles Label6.Click

        Form_Login.Visible = True
        Me.Close()


    End Sub

    Private Sub Form_1Start_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing

    End Sub

    Private Sub FpE_CellClick(sender As Object, e As CellClickEventArgs) Handles FpE.CellClick

    End Sub
End Class
