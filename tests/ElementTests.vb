Imports BrisaRo

''' <summary>
''' Tests of the video element, each on a fresh Site with its own temporary folder, kernel and
''' element. They cover the defaults on desktop and mobile, the save and load round trip of the
''' page's text lines, and the import of the file and its HTML5 siblings before saving. Drawing,
''' script and CSS export, copying, the dropped-file filter, the property grid and the host tabs are
''' checked as well. Files are written with MakeFile, which returns kernel paths. Page text is
''' captured with Written and read back through a KernFileIO opened on a plain file.
''' </summary>
Public Class ElementTests

    <Fact>
    Public Sub NewElementHasDesktopDefaultsAndThumbnail()
        Dim s As New Site()
        Assert.Equal(OBJFlv.TechnoFlashVideo, s.Video.m_technologieflag)
        Assert.True(s.Video.m_autostart)
        Assert.Equal(2, s.Video.m_quality)
        ' 300 by 250 is what Site's constructor got from GetDefaultWH before Init.
        Assert.Equal(300, s.Obj.w)
        Assert.Equal(250, s.Obj.h)
        Assert.Equal("Video", s.Video.GetPresetName())
        Assert.False(s.Obj.IsFullWidth)
        Using bmp As New Bitmap(20, 20), g As Graphics = Graphics.FromImage(bmp)
            s.Video.DrawThumbnail(g, 20, 20)
            ' The centre pixel of a 20 by 20 thumbnail is light gray.
            Assert.Equal(Color.LightGray.ToArgb(), bmp.GetPixel(10, 10).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub NewElementOnMobileIsFullWidthHtml5WithoutAutostart()
        Dim s As New Site(True)
        Assert.Equal(OBJFlv.TechnoHTML5Video, s.Video.m_technologieflag)
        Assert.False(s.Video.m_autostart)
        Assert.True(s.Obj.IsFullWidth)
        ' On mobile the element is full width, with 3 above and below, 0 on the left and floating
        ' set to 1.
        Assert.Equal(1, s.Obj.floating)
        Assert.Equal(3, s.Obj.margin_top)
        Assert.Equal(3, s.Obj.margin_bottom)
        Assert.Equal(0, s.Obj.margin_left)
    End Sub

    <Fact>
    Public Sub SaveThenLoadGivesBackTheSettings()
        Dim s As New Site()
        With s.Video
            ' MakeFile returns ScnPath plus the name, so the element holds a full kernel path
            ' here.
            .m_filename = s.MakeFile("Videos\clip.flv")
            .m_autostart = False
            .m_controlbar = False
            .m_quality = 1
            .m_technologieflag = OBJFlv.TechnoQuicktime
            .m_loop = True
            .m_overwritebggcolor = True
            .m_bgcolor = Color.FromArgb(10, 20, 30)
        End With
        Dim saved As String = s.Written(Sub(fio) s.Video.Save(fio))
        ' The first saved line is the name relative to the site, "Videos\clip.flv", without the
        ' ScnPath prefix.
        Assert.Equal("Videos\clip.flv", saved.Split(ControlChars.Lf)(0).Trim())
        File.WriteAllText(Path.Combine(s.Folder, "page.txt"), saved)

        ' A fresh element on the same object, so every value checked below must come from Load and
        ' not from the original.
        Dim back As New OBJFlv()
        back.Init(s.Obj)
        ' False opens the file for reading; Written opens with True to write.
        Dim fio2 As New KernFileIO.KernFileIO(Path.Combine(s.Folder, "page.txt"), False)
        Assert.True(back.Load(fio2))
        fio2.Close()
        Assert.Equal(s.Video.m_filename, back.m_filename)
        Assert.False(back.m_autostart)
        Assert.False(back.m_controlbar)
        Assert.Equal(1, back.m_quality)
        Assert.Equal(OBJFlv.TechnoQuicktime, back.m_technologieflag)
        Assert.True(back.m_loop)
        Assert.True(back.m_overwritebggcolor)
        Assert.Equal(Color.FromArgb(10, 20, 30).ToArgb(), back.m_bgcolor.ToArgb())
    End Sub

    <Fact>
    Public Sub EmptyNameIsSavedAsNullAndLoadedEmpty()
        Dim s As New Site()
        Dim saved As String = s.Written(Sub(fio) s.Video.Save(fio))
        ' An empty file name is written as NULL.
        Assert.StartsWith("NULL", saved)
        File.WriteAllText(Path.Combine(s.Folder, "page.txt"), saved)
        ' Set to "x" so the check below proves that Load clears the name rather than leaving it.
        s.Video.m_filename = "x"
        Dim fio2 As New KernFileIO.KernFileIO(Path.Combine(s.Folder, "page.txt"), False)
        Assert.True(s.Video.Load(fio2))
        fio2.Close()
        Assert.Equal("", s.Video.m_filename)
    End Sub

    ''' <summary>
    ''' Each "|" becomes a line break. The first case has "x" where a number is expected in the
    ''' second line. The second case lacks the fourth line, so Load returns False in both cases.
    ''' </summary>
    <Theory>
    <InlineData("NULL|1 1 x 2|0 0 0 0|0 0 0 0")>
    <InlineData("NULL|1 1 1 2|0 0 0 0")>
    Public Sub LoadOfABadOrMissingLineReturnsFalse(ByVal page As String)
        Dim s As New Site()
        File.WriteAllText(Path.Combine(s.Folder, "page.txt"), page.Replace("|", vbCrLf))
        Dim fio As New KernFileIO.KernFileIO(Path.Combine(s.Folder, "page.txt"), False)
        Assert.False(s.Video.Load(fio))
        fio.Close()
    End Sub

    <Fact>
    Public Sub PreSaveImportsTheVideoAndItsHtml5Siblings()
        Dim s As New Site()
        ' Only ogg and webm siblings are made; the loop below expects both of them and the mp4
        ' itself in VIDEOS.
        s.MakeFile("in\clip.ogg")
        s.MakeFile("in\clip.webm")
        s.Video.m_filename = s.MakeFile("in\clip.mp4")
        s.Video.PreSave()
        For Each ext As String In New String() {"mp4", "ogg", "webm"}
            Assert.True(File.Exists(Path.Combine(s.Folder, "VIDEOS", "clip." & ext)), ext)
        Next
    End Sub

    <Fact>
    Public Sub PreSaveImportsNoWebAddress()
        Dim s As New Site()
        ' A web address is left where it is: no VIDEOS folder is even created.
        s.Video.m_filename = "http://example.org/clip.mp4"
        s.Video.PreSave()
        Assert.False(Directory.Exists(Path.Combine(s.Folder, "VIDEOS")))
    End Sub

    <Fact>
    Public Sub DrawPaintsTheControlBarOnlyWhenItIsOn()
        Dim s As New Site()
        Using bmp As New Bitmap(100, 80), g As Graphics = Graphics.FromImage(bmp)
            s.Video.Draw(g, 0, 0, 100, 80)
            ' Drawn on 100 by 80: a pixel near the top is black, and the row at y 78 is dim gray
            ' while the control bar is on.
            Assert.Equal(Color.Black.ToArgb(), bmp.GetPixel(50, 10).ToArgb())
            Assert.Equal(Color.DimGray.ToArgb(), bmp.GetPixel(50, 78).ToArgb())
            s.Video.m_controlbar = False
            s.Video.m_overwritebggcolor = True
            s.Video.m_bgcolor = Color.Red
            ' With the bar off and the background overwritten, red shows on that same bottom row.
            s.Video.Draw(g, 0, 0, 100, 80)
            Assert.Equal(Color.Red.ToArgb(), bmp.GetPixel(50, 78).ToArgb())
        End Using
    End Sub

    ''' <summary>
    ''' Player flags 0 to 3 map to the player names written into the script entry.
    ''' </summary>
    <Theory>
    <InlineData(0, "VideoFlash")>
    <InlineData(1, "WMP")>
    <InlineData(2, "QT")>
    <InlineData(3, "HTML5Video")>
    Public Sub ScriptEntryNamesThePlayer(ByVal flag As Integer, ByVal player As String)
        Dim s As New Site()
        s.Video.m_filename = s.MakeFile("clip.mp4")
        s.Video.m_technologieflag = flag
        ' The third argument becomes the leading arguments of LMVideoSound, followed by autostart
        ' (true by default) and the player's name.
        Dim js As String = s.Written(Sub(fio) s.Video.ExportToDHTML(fio, "v1", "'v1',0"))
        Assert.Equal("LMObjects[objindex++] = LMVideoSound('v1',0,true,'" & player & "');", js.Trim())
    End Sub

    <Fact>
    Public Sub CssRuleAddsTheInnerSelectorOnMobileOnly()
        Dim s As New Site()
        Dim css As String = s.Written(Sub(fio) s.Video.ExportCSSObject(fio, "#v1{border:0}", "", "v1", 3, True, 10, 20, 300, 250))
        ' The numbers passed above come out as left 10, top 20, width 300, height 250 and z-index
        ' 3.
        Assert.Contains("#v1{position:absolute;left:10px;top:20px;width:300px;height:250px;z-index:3;visibility:visible}", css)
        Assert.DoesNotContain("Inner", css)
        ' IsMobile is shared state. Site's constructor resets it for the next test, and the
        ' assembly disables parallel runs so this cannot leak into another test.
        LMWebCreatorCommon.CoreCtx.IsMobile = True
        css = s.Written(Sub(fio) s.Video.ExportCSSObject(fio, "#v1{border:0}", "", "v1", 3, True, 10, 20, 300, 250))
        ' On mobile, the rule passed in also gets the Inner selector, and an Inner margin rule is
        ' added.
        Assert.Contains("#v1Inner,#v1{border:0}#v1Inner{margin: 0px 0px !important;}", css)
    End Sub

    <Fact>
    Public Sub CopyFromTakesEverySettingAndAPlayerOfItsOwn()
        Dim s As New Site()
        With s.Video
            .m_filename = "http://example.org/a.mp4"
            .m_loop = True
            .m_autostart = False
            .m_contextmenu = False
            .m_quality = 0
            .m_overwritebggcolor = True
            .m_bgcolor = Color.Blue
            .m_controlbar = False
            .m_technologieflag = OBJFlv.TechnoWindowsMediaPlayer
            ' The WMP player object is made before copying, so the copy can be checked for one of
            ' its own.
            .CreateTechnologieObject(.m_technologieflag)
        End With
        Dim copy As New OBJFlv()
        copy.Init(s.Obj)
        copy.CopyFrom(s.Video)
        Assert.Equal(s.Video.m_filename, copy.m_filename)
        ' The 1 is TechnoWindowsMediaPlayer, matching the WMP row of ScriptEntryNamesThePlayer.
        Assert.Equal(New Object() {True, False, False, 0, True, Color.Blue, False, 1},
                     New Object() {copy.m_loop, copy.m_autostart, copy.m_contextmenu, copy.m_quality, copy.m_overwritebggcolor, copy.m_bgcolor, copy.m_controlbar, copy.m_technologieflag})
        Assert.IsType(Of CTechnologieWMP)(copy.m_technologieObject)
        Assert.NotSame(s.Video.m_technologieObject, copy.m_technologieObject)
    End Sub

    <Fact>
    Public Sub DroppedFileIsAcceptedForVideoExtensionsOnly()
        Dim s As New Site()
        ' The extension check ignores case, so WEBM is accepted.
        Assert.True(s.Video.SupportFileDropped("\x\clip.WEBM"))
        Assert.True(s.Video.SupportFileDropped("\x\clip.flv"))
        Assert.False(s.Video.SupportFileDropped("\x\clip.txt"))
    End Sub

    <Fact>
    Public Sub PropertyGridHidesTheLinkAndActionProperties()
        Dim s As New Site()
        Dim grid As Object = s.Video.GetPropertyClass()
        Assert.IsType(Of VideoPropertyClass)(grid)
        ' Only properties marked Browsable(Yes) are kept; asking the collection for a hidden name
        ' gives Nothing.
        Dim shown = ComponentModel.TypeDescriptor.GetProperties(grid, New Attribute() {ComponentModel.BrowsableAttribute.Yes})
        For Each name As String In New String() {"Link", "ToolTip", "RollOver", "Event_Action"}
            Assert.Null(shown(name))
        Next
    End Sub

    <Fact>
    Public Sub HostTabsAreSetUpAndInfoIsTheFileName()
        Dim s As New Site()
        Dim options As New KernelManageObject.HostTab(), position As New KernelManageObject.HostTab(), actions As New KernelManageObject.HostTab()
        s.Video.SetTabOptions(options)
        s.Video.SetTabPosition(position)
        s.Video.SetTabActions(actions)
        Assert.EndsWith(": Video", options.Text)
        Assert.EndsWith("True True True False False True True True True", position.Text)
        Assert.False(actions.Visible)
        ' GetInfo gives the bare file name of a local file, and empty text for no file or for a
        ' web address.
        Assert.Equal("", s.Video.GetInfo())
        s.Video.m_filename = s.MakeFile("Videos\clip.flv")
        Assert.Equal("clip.flv", s.Video.GetInfo())
        s.Video.m_filename = "http://example.org/clip.flv"
        Assert.Equal("", s.Video.GetInfo())
    End Sub
End Class
