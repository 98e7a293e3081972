Imports System.Reflection

<Assembly: AssemblyTitle("ShapesVB")>
<Assembly: AssemblyVersion("1.0.0.0")>
