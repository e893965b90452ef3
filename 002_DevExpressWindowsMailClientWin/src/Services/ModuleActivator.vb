' Creates module objects by type name, resolving each name inside one assembly and root namespace
' fixed at construction.
Namespace Services
    Friend Class ModuleActivator
        Implements IModuleActivator
        Private moduleAssembly As Reflection.Assembly
        Private rootNamespace As String

        Public Sub New(ByVal moduleAssembly As Reflection.Assembly, ByVal rootNamespace As String)
            Me.moduleAssembly = moduleAssembly
            Me.rootNamespace = rootNamespace
        End Sub

        Public Function CreateModule(ByVal moduleTypeName As String) As Object Implements IModuleActivator.CreateModule
            ' The full name is the root namespace plus the short name, e.g. "App.Modules" and
            ' "Mail" give "App.Modules.Mail".
            Dim moduleType As Type = DevExpress.Data.Internal.SafeTypeResolver.GetKnownType(moduleAssembly, rootNamespace & "." & moduleTypeName, False, Nothing)
            ' Needs a public parameterless constructor on the resolved type.
            Return Activator.CreateInstance(moduleType)
        End Function

        Public Function CreateModule(ByVal moduleTypeName As String, ByVal viewModel As Object) As Object Implements IModuleActivator.CreateModule
            Dim moduleType As Type = DevExpress.Data.Internal.SafeTypeResolver.GetKnownType(moduleAssembly, rootNamespace & "." & moduleTypeName, False, Nothing)
            ' The view model is the only constructor argument, so the type needs a matching
            ' one-parameter constructor.
            Return Activator.CreateInstance(moduleType, viewModel)
        End Function

    End Class
End Namespace
