Imports System.Reflection

<Assembly: AssemblyTitle("Visual Scribe Standard Data Types and Templates")> 
<Assembly: ExtensionKeyProcessor(1, "ElmeLia.lic")> 
