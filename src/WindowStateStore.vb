''' <summary>
''' Keeps a dialog's size, place and maximised state under the kernel's registry key base, one
''' subkey per form. With nothing stored the designer's size and place stay.
''' </summary>
Module WindowStateStore
    Public Sub Load(ByVal f As Form, ByVal kernel As LMHypKernelWrp11.CLMKernel)
        Dim keyBase As String
        kernel.GetRegKeyBase(keyBase)
        Using regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(keyBase & f.Name)
            If regKey Is Nothing Then Exit Sub
            f.StartPosition = FormStartPosition.Manual
            f.Bounds = New Rectangle(regKey.GetValue("Left"), regKey.GetValue("Top"), regKey.GetValue("Width"), regKey.GetValue("Height"))
            If regKey.GetValue("Maximized") = 1 Then f.WindowState = FormWindowState.Maximized
        End Using
    End Sub

    Public Sub Save(ByVal f As Form, ByVal kernel As LMHypKernelWrp11.CLMKernel)
        ' SizeChanged comes already while InitializeComponent runs, before the kernel is set.
        If kernel Is Nothing Or f.WindowState = FormWindowState.Minimized Then Exit Sub
        Dim keyBase As String
        kernel.GetRegKeyBase(keyBase)
        Using regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(keyBase & f.Name)
            regKey.SetValue("Maximized", -CInt(f.WindowState = FormWindowState.Maximized))
            If f.WindowState = FormWindowState.Maximized Then Exit Sub
            regKey.SetValue("Left", f.Left)
            regKey.SetValue("Top", f.Top)
            regKey.SetValue("Width", f.Width)
            regKey.SetValue("Height", f.Height)
        End Using
    End Sub
End Module
