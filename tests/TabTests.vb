Imports BrisaRo

''' <summary>
''' Tests the element's Video tab as TabHost shows it. The tab must show the element's settings, and
''' each control change must write to the element with one undo step and one PropertyChanged event.
''' On mobile the player choices and the library are hidden. The file and URL buttons open dialogs
''' that are answered through WhenActive, armed before the click. A refused or unchanged file leaves
''' the element and the undo count as they were.
''' </summary>
Public Class TabTests

    <Fact>
    Public Sub TabShowsTheSettingsAndEachControlChangesTheElementWithOneUndo()
        Dim s As New Site()
        s.Video.m_technologieflag = OBJFlv.TechnoWindowsMediaPlayer
        s.Video.m_loop = True
        s.Video.m_quality = 1
        s.Video.m_filename = "http://example.org/a.wmv"
        Dim host As New TabHost(s)
        Assert.True(Find(host.Tab, "RadioWMP").Checked)
        Assert.True(Find(host.Tab, "chkLoop").Checked)
        Assert.Equal(1, Find(host.Tab, "ComboQuality").SelectedIndex)
        Assert.Equal("http://example.org/a.wmv", Find(host.Tab, "txtFilename").Text)
        ' Filling the tab from the element adds no undo step.
        Assert.Equal(0, s.Kernel.UndoCount)

        Find(host.Tab, "RadioHTML5Video").Checked = True
        Assert.Equal(OBJFlv.TechnoHTML5Video, s.Video.m_technologieflag)
        Assert.Equal(1, s.Kernel.UndoCount)
        Find(host.Tab, "chkControlBar").Checked = False
        Assert.False(s.Video.m_controlbar)
        Assert.Equal(2, s.Kernel.UndoCount)
        Find(host.Tab, "ComboQuality").SelectedIndex = 0
        Assert.Equal(0, s.Video.m_quality)
        Assert.Equal(3, s.Kernel.UndoCount)
        ' Changes counts the kernel's PropertyChanged events, one for each of the three changes
        ' above.
        Assert.Equal(3, host.Changes)
        host.Window.Close()
    End Sub

    <Fact>
    Public Sub FlashPreviewLeavesAPlayerFileThatItDidNotCopy()
        Dim s As New Site()
        s.Video.m_filename = s.MakeFile("in\clip.flv")
        ' A player file is made beside the clip, to check that Finish leaves it in place.
        Dim player As String = s.Machine(s.MakeFile("in\lmplayer.swf"))
        Dim host As New TabHost(s)
        host.Tab.Finish()
        Assert.True(File.Exists(player))
        host.Window.Close()
    End Sub

    <Fact>
    Public Sub TabOnMobileHidesThePlayersAndTheLibrary()
        Dim s As New Site(True)
        Dim host As New TabHost(s)
        For Each name As String In New String() {"RadioFlashVideo", "RadioWMP", "RadioQuickTime", "RadioHTML5Video", "chkContextMenu", "ComboQuality", "btnSelFromLib"}
            Assert.False(Find(host.Tab, name).Visible, name)
        Next
        Assert.True(Find(host.Tab, "PanelName").Visible)
        Assert.True(Find(host.Tab, "chkLoop").Visible)
        host.Window.Close()
    End Sub

    <Fact>
    Public Sub ChosenFileBecomesTheElementsFileAndItsExtensionPicksThePlayer()
        Dim s As New Site()
        s.Video.m_technologieflag = OBJFlv.TechnoWindowsMediaPlayer
        Dim host As New TabHost(s)
        Dim clip As String = s.MakeFile("in\clip.mov")
        Find(host.Tab, "txtFilename").Text = clip
        ' Accepts whatever dialog butFNSelUp opens; the text box already holds the clip's kernel
        ' path.
        WhenActive(Sub(f) f.AcceptButton.PerformClick(), host.Window)
        host.Click("butFNSelUp")
        Assert.Equal(clip, s.Video.m_filename)
        ' The .mov extension switches the player from WMP to QuickTime, and the radio button
        ' follows it.
        Assert.Equal(OBJFlv.TechnoQuicktime, s.Video.m_technologieflag)
        Assert.True(Find(host.Tab, "RadioQuickTime").Checked)
        host.Window.Close()
    End Sub

    <Fact>
    Public Sub OnMobileAFileOtherThanMp4IsRefused()
        Dim s As New Site(True)
        Dim host As New TabHost(s)
        Find(host.Tab, "txtFilename").Text = s.MakeFile("in\clip.webm")
        Dim shown As String = ""
        WhenActive(Sub(f)
                       ' Nested to catch the error box shown after accepting, ignoring both the
                       ' host and the file dialog.
                       WhenActive(Sub(box) shown = CloseMessageBox(box), host.Window, f)
                       f.AcceptButton.PerformClick()
                   End Sub, host.Window)
        host.Click("butFNSelUp")
        Assert.Contains(s.Video.m_ResMan.GetString("RES_MSG_ERROR_MP4"), shown)
        ' The refused webm file leaves the name empty and adds no undo step.
        Assert.Equal("", s.Video.m_filename)
        Assert.Equal(0, s.Kernel.UndoCount)
        host.Window.Close()
    End Sub

    <Fact>
    Public Sub NewWebAddressIsTakenAndAnUnchangedOneChangesNothing()
        Dim s As New Site()
        Dim host As New TabHost(s)
        WhenActive(Sub(f)
                       ' FormURL's text box is set directly before accepting.
                       CType(f, LMWebCreatorKernelRes11.FormURL).txtURL.Text = "http://example.org/a.flv"
                       f.AcceptButton.PerformClick()
                   End Sub, host.Window)
        host.Click("butUrl")
        Assert.Equal("http://example.org/a.flv", s.Video.m_filename)
        Assert.Equal(1, s.Kernel.UndoCount)
        ' Accepting the same address again changes nothing, so the undo count stays at 1.
        WhenActive(Sub(f) f.AcceptButton.PerformClick(), host.Window)
        host.Click("butUrl")
        Assert.Equal("http://example.org/a.flv", s.Video.m_filename)
        Assert.Equal(1, s.Kernel.UndoCount)
        host.Window.Close()
    End Sub
End Class
