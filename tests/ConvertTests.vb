Imports BrisaRo

Public Class ConvertTests

    Private Function MakeClip(ByVal s As Site) As String
        Dim clip As String = Path.Combine(s.Folder, "in", "clip.avi")
        Directory.CreateDirectory(Path.GetDirectoryName(clip))
        Using ffmpeg As Process = Process.Start("ffmpeg", "-loglevel error -f lavfi -i testsrc=duration=1:size=64x48:rate=5 -y " & clip)
            ffmpeg.WaitForExit()
        End Using
        Return s.Kernel.ScnPath & "in\clip.avi"
    End Function

    <Fact>
    Public Sub ConvertWritesTheFlvIntoVideosAndTheElementUsesIt()
        Dim s As New Site()
        Dim notice As New FormDYKMustConvert(s.Kernel)
        notice.DontShow = True
        s.Video.ConvertToVideoFlash("")
        Assert.Equal("", s.Video.m_filename)
        s.Video.ConvertToVideoFlash(MakeClip(s))
        Assert.Equal(s.Kernel.ScnPath & "Videos\clip.flv", s.Video.m_filename)
        Assert.True(New FileInfo(Path.Combine(s.Folder, "Videos", "clip.flv")).Length > 0)
    End Sub

    <Fact>
    Public Sub CancelOnTheNoticeStopsAndItsChoiceIsKept()
        Dim s As New Site()
        Dim clip As String = MakeClip(s)
        Dim notice As New FormDYKMustConvert(s.Kernel)
        notice.DontShow = False
        Dim owner As New Form()
        owner.Show()
        WhenActive(Sub(f)
                       Find(f, "chkDontShow").Checked = True
                       Find(f, "ButCancel").PerformClick()
                   End Sub, owner)
        s.Video.ConvertToVideoFlash(clip)
        Assert.Equal("", s.Video.m_filename)
        Assert.False(File.Exists(Path.Combine(s.Folder, "Videos", "clip.flv")))
        Assert.True(New FormDYKMustConvert(s.Kernel).DontShow)
        owner.Close()
    End Sub
End Class
