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

''' <summary>Drives the screens as a user would, from inside the dialogs' own message loops.</summary>
Public Module Screens
    ''' <summary>Runs act once a window other than the given ones is shown and active.</summary>
    Public Sub WhenActive(ByVal act As Action(Of Form), ByVal ParamArray others() As Form)
        Dim timer As New Timer With {.Interval = 100}
        Dim ticks As Integer = 0
        AddHandler timer.Tick, Sub()
                                   Dim f As Form = Form.ActiveForm
                                   ticks += 1
                                   If ticks = 100 Then
                                       ' Nothing became active in 10 s: close the dialogs so that the test fails, not hangs.
                                       timer.Stop()
                                       For Each open As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                           If Array.IndexOf(others, open) < 0 Then open.Close()
                                       Next
                                   End If
                                   If f Is Nothing OrElse Array.IndexOf(others, f) >= 0 OrElse ticks >= 100 Then Return
                                   timer.Stop()
                                   act(f)
                               End Sub
        timer.Start()
    End Sub

    Public Function Find(ByVal parent As Control, ByVal name As String) As Object
        Return parent.Controls.Find(name, True)(0)
    End Function

    ''' <summary>Lets the message loop run for a while, as time passes for a user.</summary>
    Public Sub Wait(ByVal ms As Integer)
        Dim until As Date = Now.AddMilliseconds(ms)
        Do While Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>The texts a message box was shown with, and closes it.</summary>
    Public Function CloseMessageBox(ByVal f As Form) As String
        Dim texts As String = f.Text
        For Each field In f.GetType().GetFields(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            If field.FieldType Is GetType(String) Then texts &= "|" & CStr(field.GetValue(f))
        Next
        f.Close()
        Return texts
    End Function
End Module

''' <summary>A host window whose Video tab is the element's, as the editor shows it.</summary>
Public Class TabHost
    Public Window As New Form With {.Size = New Size(700, 400)}
    Public Tab As BrisaRo.TabVideo
    Public Changes As Integer = 0

    Public Sub New(ByVal s As Site)
        KernelManageObject.CLMManageObject.m_tabelems.Clear()
        Dim page As New TabPage("Video")
        Dim tabs As New TabControl With {.Dock = DockStyle.Fill}
        tabs.TabPages.Add(page)
        Window.Controls.Add(tabs)
        s.Video.ShowTabElement(page)
        Tab = page.Controls(0)
        AddHandler s.Kernel.PropertyChanged, Sub(name) Changes += 1
        Window.Show()
        Wait(300)
    End Sub

    Public Sub Click(ByVal button As String)
        CType(Find(Tab, button), Button).PerformClick()
    End Sub
End Class
