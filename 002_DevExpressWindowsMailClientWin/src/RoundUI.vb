Option Explicit On
Imports System.Drawing.Drawing2D

Public Module RoundUI
    ''' <summary>
    ''' 둥근 사각형 GraphicsPath 생성
    ''' </summary>
    Public Function RoundRect(ByVal w As Integer, ByVal h As Integer, ByVal radius As Integer) As GraphicsPath
        Dim path As New GraphicsPath()
        ' The diameter is clamped to the width and height and kept at least 1 for AddArc. Example:
        ' w=40, h=20, radius=15 gives d=30, then 20.
        Dim d As Integer = radius * 2
        If d > w Then d = w
        If d > h Then d = h
        If d < 1 Then d = 1

        ' Four quarter arcs, clockwise from the top-left corner; CloseFigure joins them with
        ' straight edges.
        path.AddArc(0, 0, d, d, 180, 90)
        path.AddArc(w - d, 0, d, d, 270, 90)
        path.AddArc(w - d, h - d, d, d, 0, 90)
        path.AddArc(0, h - d, d, d, 90, 90)
        path.CloseFigure()
        Return path
    End Function

    ''' <summary>
    ''' 단일 컨트롤을 원하는 라운드 반경으로 적용
    ''' </summary>
    Public Sub ApplyRound(ByVal ctrl As Control, ByVal radius As Integer)
        Try
            If ctrl Is Nothing Then Exit Sub
            ' Nothing and controls of 1 pixel or less are skipped; any error below is swallowed.
            If ctrl.Width <= 1 OrElse ctrl.Height <= 1 Then Exit Sub

            Dim r As Integer = radius
            ' Example: height 30 and radius 20 give r=15, so d=30 and the ends become full
            ' half-circles.
            If r > ctrl.Height \ 2 Then r = ctrl.Height \ 2
            If r < 1 Then r = 1

            ' The region is built from the current size, so it must be applied again after a
            ' resize; the old region is disposed only after the new one is assigned.
            Dim oldRegion As Region = ctrl.Region
            Using path As GraphicsPath = RoundRect(ctrl.Width, ctrl.Height, r)
                ctrl.Region = New Region(path)
            End Using
            If oldRegion IsNot Nothing Then oldRegion.Dispose()

            Dim btn As Button = TryCast(ctrl, Button)
            If btn IsNot Nothing Then btn.FlatStyle = FlatStyle.Flat
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' 여러 컨트롤에 동일한 반경으로 적용 (편의)
    ''' </summary>
    Public Sub ApplyRound(ByVal radius As Integer, ParamArray ctrls() As Control)
        ' Each control goes through the single-control overload, which returns quietly on errors,
        ' so one bad entry does not stop the rest.
        If ctrls Is Nothing Then Exit Sub
        For Each c As Control In ctrls
            ApplyRound(c, radius)
        Next
    End Sub

End Module
