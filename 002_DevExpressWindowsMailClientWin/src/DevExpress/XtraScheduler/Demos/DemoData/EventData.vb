Namespace Global.DevExpress.XtraScheduler.Demos.DemoData
	''' <summary>
	''' 일정 한 건 — EventBindingList 의 항목. 이 클래스의 멤버를 읽는 코드가 없어 멤버를 두지 않는다.
	''' </summary>
	Public Class EventData
	End Class
End Namespace
