Imports System.Reflection

<Assembly: AssemblyVersion("4.8.2023.7")> 
