' Stand-in for the editor's control library (LMUtilRes11): the path box is a plain text box.
Namespace LMUtilRes11

    Public Class LMPathBox
        Inherits TextBox
    End Class

    Public Class MessagesModel
    End Class

End Namespace
