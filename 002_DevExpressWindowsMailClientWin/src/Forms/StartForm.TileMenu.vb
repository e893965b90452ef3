' Parameterless wrappers for the tile menu: four pass a TileItemSize to SetTileSize, two act on
' the tile in the shared rightTile field, and three forward to the add-custom routines.
Imports DevExpress.XtraEditors

Namespace Forms
    Partial Public Class StartForm
        Inherits EduXtraForm

#Region "설정"


        Private Sub SetSmallTileSize()
            SetTileSize(TileItemSize.Small)
        End Sub

        Private Sub SetWideTileSize()
            ' Passes Medium; SetMediumTileSize passes Large and SetLargeTileSize passes Wide.
            SetTileSize(TileItemSize.Medium)
        End Sub

        Private Sub SetMediumTileSize()
            SetTileSize(TileItemSize.Large)  ' 사이즈 변경 관리 서브

        End Sub

        Private Sub SetLargeTileSize()
            SetTileSize(TileItemSize.Wide)
        End Sub

        Private Sub DeleteRightClickedTile()
            ' Acts on whatever rightTile holds when called, so it must be assigned first.
            DeleteCustomProgram(rightTile)
        End Sub

        Private Sub HideRightClickedTile()
            HideTile(rightTile)
        End Sub

        Private Sub RequestAddCustomExe()
            AddCustomExe()
        End Sub

        Private Sub RequestAddCustomWebsite()
            AddCustomWebsite()
        End Sub

        Private Sub RequestAddCustomFolder()
            AddCustomFolder()
        End Sub


#End Region


    End Class
End Namespace
