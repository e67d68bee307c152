' Nests a private model class in the editor form that adds nothing to its base model.
Namespace RennovexId
Partial Public Class ProfileFilterEditor
    Inherits Core.UI.DefaultUI.BaseForm

#Region " Empty Model class "

    Private Class EmptyModel
        Inherits Core.UI.Model.BaseModel

    End Class

#End Region

End Class
End Namespace
