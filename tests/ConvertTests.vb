Imports BrisaRo

''' <summary>
''' Tests converting a clip to a Flash video through the element, with the convert notice's "don't
''' show again" choice kept in the current user's registry. The constructor reads that choice from a
''' key named after the kernel's registry base. Dispose writes it back, or deletes it when there was
''' none, so each test may set the notice as it likes. MakeClip runs ffmpeg to make a real clip in
''' the site folder and returns it in the kernel's path form. The cancel test arms WhenActive before
''' the conversion, so the notice's check box and Cancel are clicked on the window that becomes
''' active during that call.
''' </summary>
Public Class ConvertTests
    Implements IDisposable
    Private ReadOnly s As New Site()
    Private ReadOnly keyName As String
    ''' <summary>
    ''' Nothing when the value was absent, which makes Dispose delete the value rather than write
    ''' Nothing.
    ''' </summary>
    Private ReadOnly found As Object
    Private Const Choice As String = "NePasAfficherInfoMsgConvertFLV"

    ''' <summary>
    ''' The notice's choice as the tests found it, put back when they are done. The key is opened
    ''' each time: under Mono, the notice closing its own key spoils any other open key to it.
    ''' </summary>
    Public Sub New()
        Dim keyBase As String = ""
        s.Kernel.GetRegKeyBase(keyBase)
        keyName = keyBase & "Environnement"
        Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(keyName)
            found = key.GetValue(Choice)
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Opened writable (True), because Dispose changes the value; the constructor only reads
        ' it.
        Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(keyName, True)
            If found Is Nothing Then
                ' False: no exception when a test left the value absent.
                key.DeleteValue(Choice, False)
            Else
                key.SetValue(Choice, found)
            End If
        End Using
    End Sub

    Private Function MakeClip() As String
        Dim clip As String = Path.Combine(s.Folder, "in", "clip.avi")
        Directory.CreateDirectory(Path.GetDirectoryName(clip))
        ' lavfi's testsrc source at 5 frames a second for 1 second gives a 64x48 clip of 5 frames;
        ' -y overwrites a clip left by an earlier call.
        Using ffmpeg As Process = Process.Start("ffmpeg", "-loglevel error -f lavfi -i testsrc=duration=1:size=64x48:rate=5 -y " & clip)
            ffmpeg.WaitForExit()
        End Using
        ' Returned as ScnPath plus a backslash name, the form the element is given elsewhere, not
        ' the machine path the file was written to.
        Return s.Kernel.ScnPath & "in\clip.avi"
    End Function

    <Fact>
    Public Sub ConvertWritesTheFlvIntoVideosAndTheElementUsesIt()
        Dim notice As New FormDYKMustConvert(s.Kernel)
        notice.DontShow = True
        ' An empty name converts nothing and leaves the element's file name empty.
        s.Video.ConvertToVideoFlash("")
        Assert.Equal("", s.Video.m_filename)
        s.Video.ConvertToVideoFlash(MakeClip())
        ' The output lands in the site's Videos folder with the extension changed to .flv.
        Assert.Equal(s.Kernel.ScnPath & "Videos\clip.flv", s.Video.m_filename)
        Assert.True(New FileInfo(Path.Combine(s.Folder, "Videos", "clip.flv")).Length > 0)
    End Sub

    <Fact>
    Public Sub CancelOnTheNoticeStopsAndItsChoiceIsKept()
        Dim clip As String = MakeClip()
        Dim notice As New FormDYKMustConvert(s.Kernel)
        notice.DontShow = False
        ' The owner is passed to WhenActive so its own activation is ignored and only the notice
        ' is acted on.
        Dim owner As New Form()
        owner.Show()
        WhenActive(Sub(f)
                       Find(f, "chkDontShow").Checked = True
                       Find(f, "ButCancel").PerformClick()
                   End Sub, owner)
        s.Video.ConvertToVideoFlash(clip)
        Assert.Equal("", s.Video.m_filename)
        Assert.False(File.Exists(Path.Combine(s.Folder, "Videos", "clip.flv")))
        ' A new notice reads the choice back, so the check box must have been stored even though
        ' the conversion was cancelled.
        Assert.True(New FormDYKMustConvert(s.Kernel).DontShow)
        owner.Close()
    End Sub
End Class
