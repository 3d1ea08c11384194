Imports BrisaRo

''' <summary>
''' Tests the HTML written by ExportHTMLLayoutObjectPre for element "v1" under each player.
''' ExportedClip makes a fresh site whose element points at a file under "in", sets the player flag
''' and returns the exported HTML. It passes the new Site back through the ByRef argument so the
''' test can check the copy made under web\videos. Exported paths are relative and lower-case
''' ("./videos/..."), whatever folder the source came from. Web addresses are written unchanged and
''' never copied.
''' </summary>
Public Class ExportTests

    ''' <summary>
    ''' s is ByRef because the caller has no Site yet; it receives the one made here.
    ''' </summary>
    Private Function ExportedClip(ByVal flag As Integer, ByVal name As String, ByRef s As Site) As String
        s = New Site()
        s.Video.m_filename = s.MakeFile("in\" & name)
        s.Video.m_technologieflag = flag
        Return s.Export()
    End Function

    <Fact>
    Public Sub FlashExportWritesTheObjectsAndCopiesTheVideo()
        Dim s As Site = Nothing
        Dim html As String = ExportedClip(OBJFlv.TechnoFlashVideo, "clip.flv", s)
        ' The Flash object loads lmplayer.swf with the clip as its file query and autostart true,
        ' the element's default.
        Assert.Contains("<object ID='v1Inner' type='application/x-shockwave-flash' data='./lmplayer.swf?file=videos/clip.flv&autostart=true'", html)
        Assert.Contains("classid='clsid:d27cdb6e-ae6d-11cf-96b8-444553540000'", html)
        Assert.Contains("<param name=""quality"" value=""High"">", html)
        Assert.Contains("<embed name='v1Embed' src='./videos/clip.flv' width='300' height='250' autostart='true' loop='false'></embed>", html)
        Assert.True(File.Exists(Path.Combine(s.Folder, "web", "videos", "clip.flv")))
    End Sub

    <Fact>
    Public Sub WindowsMediaExportWritesTheObjectsAndCopiesTheVideo()
        Dim s As Site = Nothing
        Dim html As String = ExportedClip(OBJFlv.TechnoWindowsMediaPlayer, "clip.wmv", s)
        Assert.Contains("<object ID='v1Inner' type='application/x-ms-wmp'", html)
        Assert.Contains("<param name='src' value='./videos/clip.wmv'>", html)
        Assert.Contains("classid='CLSID:6BF52A52-394A-11D3-B153-00C04F79FAA6'", html)
        Assert.Contains("<param name='url' value='./videos/clip.wmv'>", html)
        Assert.True(File.Exists(Path.Combine(s.Folder, "web", "videos", "clip.wmv")))
    End Sub

    <Fact>
    Public Sub QuickTimeExportWritesBothObjectsWithTheSettings()
        Dim s As Site = Nothing
        Dim html As String = ExportedClip(OBJFlv.TechnoQuicktime, "clip.mov", s)
        Assert.Contains("<object ID='v1Inner' type='video/quicktime' data='./videos/clip.mov'", html)
        Assert.Contains("<object ID='v1Inner' classid='clsid:02BF25D5-8C17-4B23-BC80-D3488ABDDC6B' codebase='http://www.apple.com/qtactivex/qtplugin.cab'", html)
        For Each param As String In New String() {"src' value='./videos/clip.mov", "autoplay' value='true", "controller' value='true", "loop' value='false"}
            ' Splitting on a tag gives one piece more than it has occurrences. A count of 2 means
            ' each parameter is written once in each of the two QuickTime objects.
            Assert.Equal(2, html.Split(New String() {"<param name='" & param & "'>"}, StringSplitOptions.None).Length - 1)
        Next
        Assert.Contains("<embed name='v1Embed' src='./videos/clip.mov'", html)
        ' The export is wrapped in a div carrying the element's id; the inner objects use id plus
        ' "Inner".
        Assert.StartsWith("<div id='v1'>", html)
        Assert.True(File.Exists(Path.Combine(s.Folder, "web", "videos", "clip.mov")))
    End Sub

    <Fact>
    Public Sub Html5ExportListsEachSiblingFormatThatExists()
        Dim s As New Site()
        s.MakeFile("in\clip.webm")
        s.Video.m_filename = s.MakeFile("in\clip.mp4")
        s.Video.m_technologieflag = OBJFlv.TechnoHTML5Video
        s.Video.m_loop = True
        Dim html As String = s.Export()
        ' controls comes from the default control bar, autoplay from the default autostart and
        ' loop from m_loop.
        Assert.Contains("<video id='v1Inner' width='300' height='250' controls autoplay loop>", html)
        Assert.Contains("<source src='./videos/clip.mp4' type='video/mp4'>", html)
        Assert.Contains("<source src='./videos/clip.webm' type='video/webm'>", html)
        ' No ogg sibling was made, so none is listed: only siblings that exist get a source line.
        Assert.DoesNotContain("ogg", html)
        Assert.True(File.Exists(Path.Combine(s.Folder, "web", "videos", "clip.webm")))
    End Sub

    <Fact>
    Public Sub WebAddressIsExportedAsItStandsAndNotCopied()
        Dim s As New Site()
        s.Video.m_filename = "http://example.org/clip.mp4"
        s.Video.m_technologieflag = OBJFlv.TechnoHTML5Video
        s.Video.m_controlbar = False
        Dim html As String = s.Export()
        ' With the control bar off, controls is dropped from the video tag.
        Assert.Contains("<video id='v1Inner' width='300' height='250' autoplay>", html)
        Assert.Contains("<source src='http://example.org/clip.mp4' type='video/mp4'>", html)
        ' The flag is left as HTML5; the Flash export below follows the player object set here,
        ' and the control bar setting appears as controlbar=false in the player query.
        s.Video.CreateTechnologieObject(OBJFlv.TechnoFlashVideo)
        Assert.Contains("data='./lmplayer.swf?file=http://example.org/clip.mp4&autostart=true&controlbar=false'", s.Export())
        Assert.False(Directory.Exists(Path.Combine(s.Folder, "web")))
    End Sub

    <Fact>
    Public Sub EmptyFileNameExportsNothing()
        Dim s As New Site()
        ' With no file name, both the HTML and the script export write nothing at all.
        Assert.Equal("", s.Export())
        Assert.Equal("", s.Written(Sub(fio) s.Video.ExportToDHTML(fio, "v1", "'v1'")))
    End Sub
End Class
