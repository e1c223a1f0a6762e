Imports System.Reflection

<Assembly: AssemblyVersion("1.1.1.125")>
