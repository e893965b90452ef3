Partial Class Form_녹색스케줄
    Inherits System.Windows.Forms.Form

    Private WithEvents Fp_A01 As FarPoint.Win.Spread.FpSpread
    Private WithEvents Fp_B01 As FarPoint.Win.Spread.FpSpread
    Private WithEvents Fp_C01 As FarPoint.Win.Spread.FpSpread
    Private WithEvents FpSpread1 As FarPoint.Win.Spread.FpSpread
End Class
