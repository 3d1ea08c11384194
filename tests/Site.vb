Imports LMHypKernelWrp11

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>A site folder of its own, with a kernel and one video element on it.</summary>
Public Class Site
    Public Folder As String
    Public Kernel As CLMKernel
    Public Obj As CLMObject
    Public Video As BrisaRo.OBJFlv

    Public Sub New(Optional ByVal mobile As Boolean = False)
        Folder = Path.Combine(Path.GetTempPath(), "brisaro-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
        LMWebCreatorCommon.CoreCtx.IsMobile = mobile
        Kernel = New CLMKernel(Folder)
        Video = New BrisaRo.OBJFlv()
        Obj = New CLMObject(Kernel, "video1", "BrisaRo")
        Video.GetDefaultWH(Obj.w, Obj.h)
        Video.Init(Obj)
    End Sub

    ''' <summary>Makes a file under the site folder; returns it in the kernel's backslash form.</summary>
    Public Function MakeFile(ByVal name As String) As String
        Dim full As String = Path.Combine(Folder, name.Replace("\", "/"))
        Directory.CreateDirectory(Path.GetDirectoryName(full))
        File.WriteAllText(full, name)
        Return Kernel.ScnPath & name
    End Function

    Public Function Machine(ByVal kernelPath As String) As String
        Return kernelPath.Replace("\", "/")
    End Function

    ''' <summary>Runs one of the element's writers on a new file and returns what it wrote.</summary>
    Public Function Written(ByVal write As Action(Of KernFileIO.KernFileIO)) As String
        Dim name As String = Path.Combine(Folder, Guid.NewGuid().ToString("N") & ".txt")
        Dim fio As New KernFileIO.KernFileIO(name, True)
        write(fio)
        fio.Close()
        Return File.ReadAllText(name)
    End Function

    Public Function Export() As String
        Return Written(Sub(fio) Video.ExportHTMLLayoutObjectPre(fio, "", "", "", "v1", 0))
    End Function
End Class
