''' <summary>
''' What the about box shows: the release date and version of this build of the assembly.
''' </summary>
Module Variables

    ''' <summary>The day this assembly was built, from its BuildDate metadata.</summary>
    Public ReadOnly dApp As String = GetType(Variables).Assembly.GetCustomAttributes(Of AssemblyMetadataAttribute)() _
        .First(Function(a) a.Key = "BuildDate").Value

    ''' <summary>The assembly's version, 1.1.0.</summary>
    Public ReadOnly vApp As String = GetType(Variables).Assembly.GetName().Version.ToString(3)

End Module
