<Assembly: ExtensionKeyProcessor(2, "DalnoRex.lic")> 
' DatabaseData checks its licence through this module's KeyValid.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("FENVEVIK.VisualScribe.Extensions.DatabaseData")> 
