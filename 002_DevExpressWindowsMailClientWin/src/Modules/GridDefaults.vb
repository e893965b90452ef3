' Applies shared presets to a FarPoint spread: edit modes, read-only protection, vertical centring
' and default row height. Each entry point returns at once on a null control and swallows any
' exception, so settings applied before a failure stay in place. Apart from the edit-mode flags,
' only the active sheet is touched.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Namespace Modules
Public Module GridDefaults

    ''' <summary>
    ''' 편집 가능한 그리드 기본 설정
    ''' </summary>
    Public Sub ApplyEditableDefaults(fp As FpSpread)
        If fp Is Nothing Then Return
        Try
            ' Typed input replaces the existing cell text instead of being added to it.
            fp.EditModeReplace = True
            fp.EditModePermanent = False
            ' Shared centring runs after the edit flags, so a failure there leaves those flags
            ' set.
            ApplyVerticalCenter(fp)
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' 읽기전용 그리드 기본 설정
    ''' </summary>
    Public Sub ApplyReadOnlyDefaults(fp As FpSpread)
        If fp Is Nothing Then Return
        Try
            fp.EditModePermanent = False

            Dim sheet = fp.ActiveSheet
            If sheet IsNot Nothing Then
                ' Protection plus ReadOnly operation mode stops cell changes. A control without an
                ' active sheet still gets the edit-mode and alignment settings.
                sheet.Protect = True
                sheet.OperationMode = OperationMode.ReadOnly
            End If

            ApplyVerticalCenter(fp)
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' 셀 세로 가운데 정렬
    ''' </summary>
    Public Sub ApplyVerticalCenter(fp As FpSpread)
        If fp Is Nothing Then Return
        Try
            Dim sheet = fp.ActiveSheet
            If sheet Is Nothing Then Return
            sheet.DefaultStyle.VerticalAlignment = CellVerticalAlignment.Center
            ' Sheets whose column header has zero rows skip header styling. The Sisupyo templates
            ' build their sheets that way.
            If sheet.ColumnHeader IsNot Nothing AndAlso sheet.ColumnHeader.RowCount > 0 Then
                sheet.ColumnHeader.DefaultStyle.VerticalAlignment = CellVerticalAlignment.Center
            End If
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' 기본 행높이 설정
    ''' </summary>
    Public Sub ApplyDefaultRowHeight(fp As FpSpread, Optional height As Integer = 32)
        If fp Is Nothing Then Return
        Try
            Dim sheet = fp.ActiveSheet
            If sheet IsNot Nothing Then
                ' Height comes from the optional parameter, 32 when the caller omits it.
                sheet.Rows.Default.Height = height
            End If
        Catch

        End Try
    End Sub

End Module
End Namespace
