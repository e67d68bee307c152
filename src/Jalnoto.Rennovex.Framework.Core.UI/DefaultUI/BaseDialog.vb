Namespace DefaultUI
''' <summary>
''' Class that provides basic UI that is most possible can be used on as basic form for 
''' application/plugin/framework.
''' </summary>
''' <remarks>All UI for application/plugin/framework must be derived from this class</remarks>

Public Class BaseDialog
End Class
End Namespace
