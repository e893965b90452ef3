' Defines a calendar record with an identifier, caption and parent identifier, plus BindingList
' subclasses that give calendars and EventData items change notifications for data binding.
Imports DevExpress.WindowsMailClient.Win
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations

Namespace Global.DevExpress.XtraScheduler.Demos.DemoData
	Public Class Calendar
		Public Property Id() As Integer
		Public Property Caption() As String
		Public Property ParentId() As Integer
	End Class

	Public Class CalendarBindingList
		Inherits BindingList(Of Calendar)
	End Class

	Public Class EventBindingList
		Inherits BindingList(Of EventData)
	End Class
End Namespace
