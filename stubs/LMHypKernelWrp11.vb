' Stand-in for the editor's kernel wrapper (LMHypKernelWrp11): the project's folders and paths,
' the copy and import of files, the undo count and the notice of a changed property.
Namespace LMHypKernelWrp11

    Public Class CLMKernel
        Public ScnPath As String
        Public WebPath As String
        Public PageFilename As String = ""
        Public UndoCount As Integer = 0
        Public Event PropertyChanged(ByVal objectname As String)
        Private Const RegKeyBase As String = "Software\BrisaRoHost\"

        ''' <summary>site: the project folder; the export goes to its web\ folder.</summary>
        Public Sub New(ByVal site As String)
            ScnPath = IO.Path.GetFullPath(site).Replace("/", "\").TrimEnd("\"c) & "\"
            WebPath = ScnPath & "web\"
            Microsoft.Win32.Registry.CurrentUser.CreateSubKey(RegKeyBase & "Environnement").Close()
        End Sub

        Public Sub GetRegKeyBase(ByRef keyBase As String)
            keyBase = RegKeyBase
        End Sub

        Public Sub GetAppliactionLanguage(ByRef language As String)
            language = "en-US"
        End Sub

        Public Sub GetApplicationData(ByVal name As String, ByRef value As String)
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(RegKeyBase)
                value = CStr(key.GetValue(name, ""))
            End Using
        End Sub

        ''' <summary>A web address ("/"), a rooted path or an empty name stands as it is.</summary>
        Public Function FileToAbsolutePath(ByVal filename As String) As String
            If filename = "" Or filename.IndexOf("/") >= 0 Or filename.StartsWith("\") Then Return filename
            Return ScnPath & filename
        End Function

        Public Function FileToRelatifPath(ByVal filename As String) As String
            If filename.StartsWith(ScnPath, StringComparison.OrdinalIgnoreCase) Then Return filename.Substring(ScnPath.Length)
            Return filename
        End Function

        Public Function FileToRelatifPathWeb(ByVal filename As String) As String
            If filename.StartsWith(WebPath, StringComparison.OrdinalIgnoreCase) Then
                Return "./" & filename.Substring(WebPath.Length).Replace("\", "/")
            End If
            Return filename
        End Function

        ''' <summary>0: src is missing, 1: dest is up to date, 2: dest must be copied.</summary>
        Public Function GetExportName(ByVal src As String, ByRef dest As String) As Integer
            dest = WebPath & "videos\" & New IO.FileInfo(src).Name
            If Not IO.File.Exists(src) Then Return 0
            If IO.File.Exists(dest) AndAlso IO.File.GetLastWriteTime(dest) >= IO.File.GetLastWriteTime(src) Then Return 1
            Return 2
        End Function

        Public Sub FCopyCheckDate(ByVal src As String, ByVal dest As String)
            If IO.File.Exists(dest) AndAlso IO.File.GetLastWriteTime(dest) >= IO.File.GetLastWriteTime(src) Then Return
            IO.File.Copy(src, dest, True)
        End Sub

        Public Sub CheckFile(ByVal filename As String, ByVal a As Integer, ByVal b As Integer, ByVal page As String, ByVal objectname As String, ByVal message As String)
            If Not IO.File.Exists(filename) Then Console.Error.WriteLine(message & ": " & filename & " (" & objectname & ", page " & page & ")")
        End Sub

        Public Function GetCurrentPageFilename() As String
            Return PageFilename
        End Function

        Public Sub ImportFileToProject(ByVal filename As String, ByVal folder As String)
            If Not IO.File.Exists(filename) Then Return
            Dim dest As String = ScnPath & folder & "\" & New IO.FileInfo(filename).Name
            IO.Directory.CreateDirectory(ScnPath & folder)
            If Not String.Equals(IO.Path.GetFullPath(filename), IO.Path.GetFullPath(dest), StringComparison.OrdinalIgnoreCase) Then IO.File.Copy(filename, dest, True)
        End Sub

        Public Sub PushUndoModifyObject(ByVal obj As CLMObject, ByVal flag As Boolean)
            UndoCount += 1
        End Sub

        Public Sub ReflectPropertyChange(ByVal objectname As String)
            RaiseEvent PropertyChanged(objectname)
        End Sub
    End Class

    Public Class CLMObject
        Private m_kernel As CLMKernel
        Public w As Integer
        Public h As Integer
        Public floating As Integer
        Public margin_top As Integer
        Public margin_bottom As Integer
        Public margin_left As Integer
        Public margin_right As Integer
        Public IsFullWidth As Boolean
        Public objectname As String
        Public dllname As String

        Public Sub New(ByVal kernel As CLMKernel, ByVal name As String, ByVal dll As String)
            m_kernel = kernel
            objectname = name
            dllname = dll
        End Sub

        Public Sub GetKernel(ByRef kernel As CLMKernel)
            kernel = m_kernel
        End Sub
    End Class

    Public Class CLMGeneObject
    End Class

End Namespace
