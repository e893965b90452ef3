' Nested helper classes hold the state that form event handlers need: a timer, an overlay panel, a
' target control, a radius or a tag value, each paired with a method the handler calls. Timer
' ticks either remove a message overlay or run one automatic draft for a grade. Mouse, click and
' resize handlers forward to button clicks, colour changes or rounded-region updates on the owning
' form. ButtonColorHandler reads its restore colour from a RoundRegionApplier, so the two are set
' up as a pair.
Imports System.IO
Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Modules.Sisubaedang

Namespace Forms
Partial Public Class SiganpyoAdjustForm
    Inherits EduXtraForm

    Friend NotInheritable Class OverlayRemover
        Public FadeTimer As System.Windows.Forms.Timer
        Public Overlay As System.Windows.Forms.Panel
        Public Owner As SiganpyoAdjustForm

        Friend Sub OnTimerTick(sender As Object, e As EventArgs)
            RemoveOverlay()
        End Sub

        Friend Sub RemoveOverlay()
            ' The timer is stopped and disposed before the panel is removed, so no further tick
            ' can remove the panel a second time.
            FadeTimer.Stop()
            FadeTimer.Dispose()

            ' 메시지 패널 삭제
            Owner.Controls.Remove(Overlay)
            Overlay.Dispose()
        End Sub
    End Class

    Friend NotInheritable Class AutoDraftRunner
        Public StepTimer As System.Windows.Forms.Timer
        Public Grade As Integer
        Public OwnerForm As SiganpyoAdjustForm

        Friend Sub OnTimerTick(sender As Object, e As EventArgs)
            RunAutoDraft()
        End Sub

        Friend Sub RunAutoDraft()
            ' Stopping first makes the timer fire only once, even though the draft work below may
            ' take longer than the interval.
            StepTimer.Stop()
            Dim log As New StringBuilder()
            Try
                Try
                    ' isLoading stays true only while the grade is selected; the Finally resets it
                    ' even if SelectGrade throws.
                    OwnerForm.isLoading = True
                    OwnerForm.SelectGrade(CStr(Grade), False)
                Finally
                    OwnerForm.isLoading = False
                End Try
                log.AppendLine(OwnerForm.그리드모습("① 자동 짜기 전(" & CStr(Grade) & "학년 보기)"))
                Dim drafts As List(Of SisuAutoDraft.안) = SisuAutoDraft.Build3(Grade, New List(Of String)(New String() {"국어"}))
                If drafts Is Nothing OrElse drafts.Count = 0 Then
                    log.AppendLine("안을 못 만들었다 — 여기서 멈춘다")
                Else
                    ' With two or more drafts, the second (index 1) is applied; with exactly one,
                    ' that one is applied.
                    Dim chosen As SisuAutoDraft.안 = drafts(If(drafts.Count > 1, 1, 0))
                    log.AppendLine("고른 안 : " & chosen.이름)
                    OwnerForm.Apply자동배분(Grade, chosen)
                    log.AppendLine(OwnerForm.그리드모습("② 자동 짜기 뒤"))
                End If
            Catch ex As Exception
                log.AppendLine("예외: " & ex.ToString())
            End Try
            Try
                ' The log is written with a UTF-8 byte order mark, and a failure to write it is
                ' ignored.
                File.WriteAllText(Path.Combine(Application.StartupPath, "autodraft.log"), log.ToString(), New UTF8Encoding(True))
            Catch ex As Exception
            End Try
        End Sub
    End Class

    Friend NotInheritable Class ClickInvoker
        Public Target As Control

        ''' <summary>
        ''' A Nothing argument leaves Target as Nothing, so a later click does nothing.
        ''' </summary>
        Public Sub New(other As ClickInvoker)
            If other IsNot Nothing Then
                Target = other.Target
            End If
        End Sub

        Friend Sub OnClick(sender As Object, e As EventArgs)
            PerformTargetClick()
        End Sub

        Friend Sub PerformTargetClick()
            ' Only DevExpress buttons and WinForms buttons are clicked; any other control type is
            ' ignored.
            If TypeOf Target Is DevExpress.XtraEditors.BaseButton Then
                DirectCast(Target, DevExpress.XtraEditors.BaseButton).PerformClick()
            ElseIf TypeOf Target Is System.Windows.Forms.Button Then
                DirectCast(Target, System.Windows.Forms.Button).PerformClick()
            End If
        End Sub
    End Class

    Friend NotInheritable Class ButtonColorHandler
        Public Button As System.Windows.Forms.Button
        Public ColorState As RoundRegionApplier

        Friend Sub OnMouseEnter(sender As Object, e As EventArgs)
            HighlightButton()
        End Sub

        Friend Sub HighlightButton()
            Button.ForeColor = Color.White
        End Sub

        Friend Sub OnMouseLeave(sender As Object, e As EventArgs)
            ResetButtonColor()
        End Sub

        Friend Sub ResetButtonColor()
            ' The colour comes from the paired RoundRegionApplier, so ColorState must be set
            ' before the mouse first leaves the button.
            Button.ForeColor = ColorState.RestoreColor
        End Sub
    End Class

    Friend NotInheritable Class RoundRegionApplier
        Public RestoreColor As Color
        Public Target As Control
        Public Radius As Integer
        Public OwnerForm As SiganpyoAdjustForm

        Friend Sub OnResize(sender As Object, e As EventArgs)
            ApplyRegion()
        End Sub

        Friend Sub ApplyRegion()
            OwnerForm.ApplyRoundRegion(Target, Radius)
        End Sub
    End Class

    Friend NotInheritable Class ButtonTagMatcher
        Public TagValue As String

        Friend Function MatchesTag(b As System.Windows.Forms.Button) As Boolean
            ' The button's Tag is converted with CStr and compared to TagValue, so this can serve
            ' as a predicate when searching buttons.
            Return CStr(b.Tag) = TagValue
        End Function
    End Class

    Friend NotInheritable Class BasicSettingContext
        Public PromiseForm As GradePromiseForm
        Public ParentForm As SiganpyoAdjustForm

        Friend Sub CenterPromiseForm()
            ' The offsets use integer division and are clamped at zero: a 400-wide dialog over an
            ' 800-wide form at Left 100 lands at 300, while a dialog wider than the form aligns
            ' with the form's left edge.
            PromiseForm.Location = New Point(ParentForm.Left + Math.Max(0, (ParentForm.Width - PromiseForm.Width) \ 2), ParentForm.Top + Math.Max(0, (ParentForm.Height - PromiseForm.Height) \ 2))
        End Sub
    End Class
End Class
End Namespace
