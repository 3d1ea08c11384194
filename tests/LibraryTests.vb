Imports BrisaRo

''' <summary>
''' Tests picking clips from .lml libraries in the Lib folder beside the executable. MakeLibrary
''' writes such a library and records it in made, which Dispose deletes. Each file and category name
''' carries a random 8-character id so they can't meet libraries already there. The tests drive the
''' library dialog through WhenActive from the click that opens it. They then check the element's
''' file, the copy in the site's Videos folder and the undo count, and whether the dialog rewrote
''' each library or left it as it was.
''' </summary>
Public Class LibraryTests
    Implements IDisposable
    Private ReadOnly s As New Site()
    ''' <summary>
    ''' The first 8 hex digits of a GUID.
    ''' </summary>
    Private ReadOnly id As String = Guid.NewGuid().ToString("N").Substring(0, 8)
    Private ReadOnly libFolder As String = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "Lib")
    Private ReadOnly made As New List(Of String)

    ''' <summary>A library file beside the exe, its items' clips and thumbnails in the site.</summary>
    Private Function MakeLibrary(ByVal file As String, ByVal kind As String, ByVal flags As String, ByVal category As String, ByVal ParamArray clips() As String) As String
        ' A Description block holds the category, kind and flags on their own lines, followed by a
        ' block named after the kind. For kind "Anims" that block opens with "Anims {".
        Dim text As String = "Description {" & vbCrLf & category & vbCrLf & kind & vbCrLf & flags & vbCrLf & "}" & vbCrLf & vbCrLf & kind & " {" & vbCrLf
        For Each clip As String In clips
            Dim thumb As String = Path.Combine(s.Folder, clip & ".bmp")
            Using bmp As New Bitmap(8, 8)
                bmp.Save(thumb)
            End Using
            ' Each clip is an entry: a "Clip name" line, its thumbnail path, the machine path of a
            ' file made under "lib", then a blank line.
            text &= "Clip " & clip & vbCrLf & thumb & vbCrLf & s.Machine(s.MakeFile("lib\" & clip)) & vbCrLf & vbCrLf
        Next
        ' For example file "flash" gives "flash" plus the id plus ".lml" in the Lib folder.
        Dim name As String = Path.Combine(libFolder, file & id & ".lml")
        System.IO.File.WriteAllText(name, text & "}" & vbCrLf)
        made.Add(name)
        Return name
    End Function

    ''' <summary>Leaves the clip in the library with no thumbnail (NULL).</summary>
    Private Sub DropThumbnail(ByVal library As String, ByVal clip As String)
        ' Swapping the thumbnail's path for NULL leaves that clip without a thumbnail.
        System.IO.File.WriteAllText(library, System.IO.File.ReadAllText(library).Replace(Path.Combine(s.Folder, clip & ".bmp"), "NULL"))
    End Sub

    ''' <summary>Cuts the library off after the clip's description line; returns what is left.</summary>
    Private Function CutAfter(ByVal library As String, ByVal clip As String) As String
        Dim text As String = System.IO.File.ReadAllText(library)
        ' The 7 is the 5 characters of "Clip " plus a CRLF. For "e.flv" the cut keeps "Clip e.flv"
        ' and its line break, dropping that entry's thumbnail, path and the closing brace.
        text = text.Substring(0, text.IndexOf("Clip " & clip) + clip.Length + 7)
        System.IO.File.WriteAllText(library, text)
        Return text
    End Function

    Private Sub SelectItem(ByVal f As Form, ByVal category As String, ByVal index As Integer)
        ' The category is chosen first, so the list view shows that category's items before one is
        ' taken by index.
        Find(f, "ListBoxCategories").SelectedItem = category
        Dim item As ListViewItem = Find(f, "ListView").Items(index)
        item.Selected = True
        item.Focused = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each name As String In made
            System.IO.File.Delete(name)
        Next
    End Sub

    <Fact>
    Public Sub FlashLibraryCopiesThePickedClipIntoTheSite()
        ' Clip a.flv keeps its entry with a NULL thumbnail and must still be listed.
        DropThumbnail(MakeLibrary("flash", "FlashVideos", "Read_Write", "Clips " & id, "a.flv", "b.flv"), "a.flv")
        Dim host As New TabHost(s)
        Dim listed As New List(Of String)
        WhenActive(Sub(f)
                       Find(f, "ListBoxCategories").SelectedItem = "Clips " & id
                       For Each item As ListViewItem In Find(f, "ListView").Items
                           listed.Add(item.Text)
                       Next
                       SelectItem(f, "Clips " & id, 1)
                       ' Item 1 is selected but item 0 is focused; the result (b.flv) shows the
                       ' selection, not the focus, decides the clip.
                       Find(f, "ListView").Items(0).Focused = True
                       Find(f, "butOK").PerformClick()
                   End Sub, host.Window)
        host.Click("btnSelFromLib")
        Assert.Equal(New String() {"Clip a.flv", "Clip b.flv"}, listed)
        Assert.Equal(s.Kernel.ScnPath & "Videos\b.flv", s.Video.m_filename)
        Assert.True(System.IO.File.Exists(Path.Combine(s.Folder, "Videos", "b.flv")))
        ' Taking a clip from the library counts as one undo step.
        Assert.Equal(1, s.Kernel.UndoCount)
        host.Window.Close()
    End Sub

    <Fact>
    Public Sub FlashLibraryRefusesNoSelectionSavesRenamesFollowsNewFilesAndKeepsItsSize()
        Dim writable As String = MakeLibrary("rw", "FlashVideos", "Read_Write Removable", "Mine " & id, "a.flv")
        Dim cut As String = MakeLibrary("cut", "FlashVideos", "Read_Write", "Cut " & id, "d.flv", "e.flv")
        Dim cutText As String = CutAfter(cut, "e.flv")
        Dim theirs As String = MakeLibrary("ro", "FlashVideos", "Read_Only", "Theirs " & id, "c.flv")
        Dim theirsText As String = System.IO.File.ReadAllText(theirs)
        Dim owner As New Form()
        owner.Show()
        Dim dlg As New FormSelectFlashVideo(s.Kernel)
        Dim shown As String = "", stillOpen As Boolean, listedNew As Boolean
        WhenActive(Sub(f)
                       ' Nested so it ignores both the owner and the dialog, catching the message
                       ' box that OK raises with nothing selected.
                       WhenActive(Sub(box) shown = CloseMessageBox(box), owner, f)
                       Find(f, "butOK").PerformClick()
                       ' After refusing, the dialog stays open.
                       stillOpen = f.Visible
                       For Each category As String In New String() {"Mine " & id, "Theirs " & id}
                           Find(f, "ListBoxCategories").SelectedItem = category
                           Dim lv As ListView = Find(f, "ListView")
                           ' OnAfterLabelEdit is protected, so it is invoked by reflection to
                           ' rename item 0 as if the user had edited its label.
                           lv.GetType().GetMethod("OnAfterLabelEdit", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(lv, New Object() {New LabelEditEventArgs(0, "Renamed " & category)})
                       Next
                       ' Written while the dialog is open; after 1.5 seconds of message loop the
                       ' new category must be listed.
                       MakeLibrary("new", "FlashVideos", "Read_Write", "New " & id)
                       Wait(1500)
                       listedNew = Find(f, "ListBoxCategories").Items.Contains("New " & id)
                       ' This size must be what the next new dialog starts with.
                       f.Size = New Size(480, 330)
                       Find(f, "butCancel").PerformClick()
                   End Sub, owner)
        dlg.ShowDialog(owner)
        Assert.Contains(s.Video.m_ResMan.GetString("RES_MUST_SINGLE_SEL"), shown)
        Assert.True(stillOpen)
        Assert.True(listedNew)
        Assert.Contains("Renamed Mine " & id, System.IO.File.ReadAllText(writable))
        ' The rewritten library keeps its flags line unchanged.
        Assert.Contains("Read_Write Removable", System.IO.File.ReadAllText(writable))
        ' The cut library and the read-only one are left exactly as they were, despite the
        ' renames.
        Assert.Equal(cutText, System.IO.File.ReadAllText(cut))
        Assert.Equal(theirsText, System.IO.File.ReadAllText(theirs))
        Assert.Equal(New Size(480, 330), New FormSelectFlashVideo(s.Kernel).Size)
        owner.Close()
    End Sub

    <Fact>
    Public Sub AnimationLibraryPicksThePlayerByExtension()
        Dim anims As String = MakeLibrary("anim", "Anims", "Read_Write Removable", "Anims " & id, "a.mov", "b.wmv")
        DropThumbnail(anims, "a.mov")
        Dim cut As String = MakeLibrary("cut", "Anims", "Read_Write", "Cut " & id, "c.mov", "d.mov")
        Dim cutText As String = CutAfter(cut, "d.mov")
        ' The libraries beside it are listed without default.lml too.
        Dim defaultLml As String = Path.Combine(libFolder, "default.lml")
        ' default.lml is moved aside to show the libraries are listed without it. The Finally
        ' below puts it back even when the click fails.
        System.IO.File.Move(defaultLml, defaultLml & id)
        ' WMP is set first, so the change to QuickTime can only come from picking a .mov clip.
        s.Video.m_technologieflag = OBJFlv.TechnoWindowsMediaPlayer
        Dim host As New TabHost(s)
        WhenActive(Sub(f)
                       SelectItem(f, "Anims " & id, 0)
                       ' Item 0 (a.mov) is selected and item 1 focused, so a.mov is the clip
                       ' taken.
                       Find(f, "ListView").Items(1).Focused = True
                       Find(f, "butOK").PerformClick()
                   End Sub, host.Window)
        Try
            host.Click("btnSelFromLib")
        Finally
            System.IO.File.Move(defaultLml & id, defaultLml)
        End Try
        Assert.Equal(s.Kernel.ScnPath & "Videos\a.mov", s.Video.m_filename)
        Assert.Equal(OBJFlv.TechnoQuicktime, s.Video.m_technologieflag)
        Assert.Contains("Read_Write Removable", System.IO.File.ReadAllText(anims))
        Assert.Equal(cutText, System.IO.File.ReadAllText(cut))
        host.Window.Close()
    End Sub
End Class
