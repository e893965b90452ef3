Imports DevExpress.WindowsMailClient.Win
#Region "#schedulerdemodata"
Imports System.ComponentModel

Namespace Global.DevExpress.XtraScheduler.Demos.DemoData
	''' <summary>
	''' A location item: numeric Id plus display Caption.
	''' </summary>
	Public Class LocationData
		Public Property Id As Integer

		Public Property Caption As String
	End Class

	''' <summary>
	''' Typed BindingList, which notifies bound controls when items change.
	''' </summary>
	Public Class LocationDataBindingList
		Inherits BindingList(Of LocationData)
	End Class
End Namespace
#End Region ' #schedulerdemodata
