' Lets the user choose a shared document style from a list loaded in the background, and returns
' that style's text to the caller through PickedStyle with an OK dialog result. On load, a
' placeholder row is shown while a worker thread calls EduApiClient.ListDocStyle. The results are
' then passed to the UI thread, where each row's Tag holds a key into _styles. Apply, or a
' double-click on a row, looks up that key and closes the form.
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Public Class DocStyleImportForm
    Inherits EduXtraForm

    ''' <summary>사용자가 고른 양식</summary>
    Public Property PickedStyle As String = ""

    ''' <summary>
    ''' Maps each style's Num, as text, to its style content. It is filled on the UI thread and read
    ''' by btnApply_Click, and a repeated Num overwrites the earlier entry.
    ''' </summary>
    Private ReadOnly _styles As New Dictionary(Of String, String)

    Private Sub DocStyleImportForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            EasyEduDesign.ApplyHeaderGradient(panHeader)
            EasyEduDesign.ApplyPremiumButton(btnApply, Color.FromArgb(41, 128, 185), 8, Nothing)
            RoundUI.ApplyRound(btnClose, 8)
        Catch
        End Try

        ' Placeholder and status rows carry no Tag, so Apply rejects them.
        lvList.Items.Add(New ListViewItem(New String() {"불러오는 중…", "", ""}))

        Task.Run(
            Sub()
                Dim err As String = ""
                Dim list = EduApiClient.ListDocStyle(err)
                Try
                    ' BeginInvoke runs the list update on the UI thread, and the empty Catch
                    ' discards the error raised if the form's handle no longer exists.
                    BeginInvoke(
                        Sub()
                            lvList.Items.Clear()
                            If list Is Nothing Then
                                lvList.Items.Add(New ListViewItem(New String() {"목록을 불러오지 못했습니다. " & err, "", ""}))
                            ElseIf list.Count = 0 Then
                                lvList.Items.Add(New ListViewItem(New String() {"아직 공유된 양식이 없습니다.", "", ""}))
                            Else
                                For Each it In list
                                    Dim key = it.Num.ToString()
                                    _styles(key) = it.Style
                                    Dim lvi = New ListViewItem(New String() {it.Name, it.School, it.Date})
                                    lvi.Tag = key
                                    lvList.Items.Add(lvi)
                                Next
                            End If
                        End Sub)
                Catch
                End Try
            End Sub)
    End Sub

    Private Sub btnApply_Click(sender As Object, e As EventArgs) Handles btnApply.Click
        If lvList.SelectedItems.Count = 0 OrElse lvList.SelectedItems(0).Tag Is Nothing Then
            EduMsg.Show("가져올 양식을 골라 주세요.", "공유 양식", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        Dim key = lvList.SelectedItems(0).Tag.ToString()
        ' If the key is missing, PickedStyle keeps its previous value, but the dialog still
        ' returns OK.
        If _styles.ContainsKey(key) Then PickedStyle = _styles(key)
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub lvList_DoubleClick(sender As Object, e As EventArgs) Handles lvList.DoubleClick
        ' A double-click reuses the Apply path, so the same selection checks apply.
        btnApply_Click(Nothing, EventArgs.Empty)
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Close()
    End Sub
End Class
End Namespace
