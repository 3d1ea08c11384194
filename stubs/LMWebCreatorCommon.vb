' Stand-in for the editor's common helpers (LMWebCreatorCommon): the mobile-site mode and the
' library paths, which come back with this machine's separator for Image.FromFile.
Namespace LMWebCreatorCommon

    Public Class CoreCtx
        Public Shared IsMobile As Boolean = False
    End Class

    Public Class PathUtilities
        Private Shared Function Machine(ByVal path As String) As String
            Return path.Replace("\", IO.Path.DirectorySeparatorChar).Replace("/", IO.Path.DirectorySeparatorChar)
        End Function

        Public Shared Function FileToAbsolutePath(ByVal basePath As String, ByVal relative As String) As String
            If relative = "" Then Return ""
            Return IO.Path.GetFullPath(IO.Path.Combine(Machine(basePath), Machine(relative)))
        End Function

        Public Shared Function FileToRelatifPath(ByVal basePath As String, ByVal absolute As String) As String
            Dim root As String = IO.Path.GetFullPath(Machine(basePath))
            Dim full As String = Machine(absolute)
            If full.StartsWith(root) Then Return full.Substring(root.Length)
            Return full
        End Function
    End Class

End Namespace
