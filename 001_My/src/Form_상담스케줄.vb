''' <summary>
''' Declares a class visible only within its assembly, with no members here.
''' </summary>
Friend Class Form_상담스케줄

End Class
