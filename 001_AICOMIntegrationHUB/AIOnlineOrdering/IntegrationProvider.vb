Imports System.IO
Imports System.Reflection

''' <summary>Finds and loads the provider assemblies in the program's folder.</summary>
Public Class IntegrationProvider

    Public Class IntegrationAssembly
        Public Property AssemblyName As String
        Public Property FactoryName As String
        Public Property Description As String
    End Class

    Private Shared ReadOnly Property Folder As String
        Get
            Return AppDomain.CurrentDomain.BaseDirectory
        End Get
    End Property

    ''' <summary>
    ''' Loads the DLL named assemblyName plus ".dll" from Folder (for example "X" loads X.dll
    ''' there), finds factoryName by full type name and builds the integration from that factory. A
    ''' missing type throws because of the True argument, and a type that does not implement
    ''' IIntegrationFactory fails the DirectCast.
    ''' </summary>
    Public Shared Function getIntegration(ByVal assemblyName As String, ByVal factoryName As String, ByVal request As SettingsRequest) As Integration
        Dim asm As Assembly = Assembly.LoadFrom(Path.Combine(Folder, assemblyName & ".dll"))
        Dim factoryType As Type = asm.GetType(factoryName, True)
        Dim factory = DirectCast(Activator.CreateInstance(factoryType), IIntegrationFactory)
        Return factory.CreateIntegration(request)
    End Function

    ''' <summary>Every factory class of every assembly in the folder that references this framework.</summary>
    Public Shared Function GetAvailableIntegrations() As List(Of IntegrationAssembly)
        Dim found As New List(Of IntegrationAssembly)
        ' Only assemblies that reference this assembly by this simple name are searched, so
        ' unrelated DLLs in the folder are skipped before their types are read.
        Dim framework As String = GetType(IntegrationProvider).Assembly.GetName().Name
        For Each file As String In Directory.GetFiles(Folder, "*.dll")
            Dim asm As Assembly
            Try
                asm = Assembly.LoadFrom(file)
            Catch ex As BadImageFormatException
                ' Native or non-.NET files in the folder fail to load with this exception and are
                ' passed over; any other load error ends the whole search.
                Continue For
            End Try
            If Not asm.GetReferencedAssemblies().Any(Function(r) r.Name = framework) Then Continue For
            For Each t As Type In asm.GetExportedTypes()
                If t.IsClass AndAlso Not t.IsAbstract AndAlso GetType(IIntegrationFactory).IsAssignableFrom(t) Then
                    ' Each factory class is instantiated here just to read its Description, so it
                    ' needs a public parameterless constructor; one that throws stops the search
                    ' for all the rest.
                    Dim factory = DirectCast(Activator.CreateInstance(t), IIntegrationFactory)
                    ' One entry per factory class, so an assembly exporting two factories gives
                    ' two entries with the same AssemblyName.
                    found.Add(New IntegrationAssembly With {.AssemblyName = asm.GetName().Name, .FactoryName = t.FullName, .Description = factory.Description})
                End If
            Next
        Next
        Return found
    End Function
End Class
