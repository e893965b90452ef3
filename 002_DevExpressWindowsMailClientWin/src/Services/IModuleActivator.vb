Namespace Services
    ''' <summary>모듈 이름(루트 네임스페이스 아래 형식 이름)으로 모듈 개체를 만든다 — ModuleActivator 가 구현.</summary>
    Friend Interface IModuleActivator
        Function CreateModule(ByVal moduleTypeName As String) As Object
        Function CreateModule(ByVal moduleTypeName As String, ByVal viewModel As Object) As Object
    End Interface
End Namespace
