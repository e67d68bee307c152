Namespace RennovexId
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProfileFilterEditor
End Class
End Namespace
