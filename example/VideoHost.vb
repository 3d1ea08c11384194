Imports LMHypKernelWrp11
Imports KernelManageObject

''' <summary>
''' Does the web page editor's part for one video element: creates it on a site folder, shows it
''' on a page canvas with its tabs and property grid, and saves, reloads and exports the page.
''' </summary>
Public Module VideoHost
    ''' <summary>
    ''' "/mobile" in any letter case sets the shared mobile flag, and any other argument replaces
    ''' the site folder. So the last folder given wins, and with none the folder is "site" in the
    ''' current directory.
    ''' </summary>
    Sub Main(ByVal args() As String)
        Dim site As String = "site"
        For Each a As String In args
            If a.ToLower() = "/mobile" Then
                LMWebCreatorCommon.CoreCtx.IsMobile = True
            Else
                site = a
            End If
        Next
        Directory.CreateDirectory(site)
        Application.Run(New HostWindow(site))
    End Sub
End Module

''' <summary>
''' Hosts one element, "video1". The constructor builds the kernel, the object record m_obj and the
''' element m_video, and every handler works on those three. Property changes come back through the
''' kernel's event to RefreshPage.
''' </summary>
Public Class HostWindow
    Inherits Form
    Private WithEvents m_kernel As CLMKernel
    Private m_obj As CLMObject
    Private m_video As New BrisaRo.OBJFlv()
    Private m_page As String
    Private WithEvents canvas As New Panel With {.Dock = DockStyle.Left, .Width = 340, .AllowDrop = True, .BackColor = Color.White}
    Private WithEvents thumbnail As New Panel With {.Size = New Size(32, 32)}
    Private info As New Label With {.AutoSize = True}
    Private tabs As New TabControl With {.Dock = DockStyle.Fill}
    Private tabVideo As New TabPage("Video")
    Private grid As New PropertyGrid With {.Dock = DockStyle.Fill}

    Public Sub New(ByVal site As String)
        Text = "VideoHost - " & site
        ClientSize = New Size(820, 380)
        m_kernel = New CLMKernel(site)
        m_page = Path.Combine(site, "page.txt")
        m_obj = New CLMObject(m_kernel, "video1", "BrisaRo")
        ' w and h are fields, so passing them ByRef lets the element write its default size
        ' straight into m_obj before Init gets the object.
        m_video.GetDefaultWH(m_obj.w, m_obj.h)
        m_video.Init(m_obj)
        If File.Exists(m_page) Then
            Dim fio As New KernFileIO.KernFileIO(m_page, False)
            Dim marker As String = ""
            fio.LoadStringW(marker)
            ' OrElse keeps Load from running when the first line is not the marker that Save
            ' writes first.
            If marker <> m_video.SetPageMarkerTag() OrElse Not m_video.Load(fio) Then MessageBox.Show("page.txt could not be read")
            fio.Close()
        End If

        Dim bottom As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 40}
        ' Command picks the action from the button's Text, so changing a caption here means
        ' changing the matching Case there.
        For Each b As Button In New Button() {New Button With {.Text = "Save"}, New Button With {.Text = "Export"}, New Button With {.Text = "Convert"}}
            AddHandler b.Click, AddressOf Command
            bottom.Controls.Add(b)
        Next
        bottom.Controls.AddRange(New Control() {thumbnail, info})
        tabs.TabPages.Add(tabVideo)
        For Each name As String In New String() {"Options", "Position", "Actions"}
            Dim page As New TabPage(name)
            Dim tab As New HostTab With {.Dock = DockStyle.Fill}
            page.Controls.Add(tab)
            tabs.TabPages.Add(page)
            Select Case name
                Case "Options" : m_video.SetTabOptions(tab)
                Case "Position" : m_video.SetTabPosition(tab)
                Case Else : m_video.SetTabActions(tab)
            End Select
        Next
        tabs.TabPages.Add("Properties")
        ' Properties is the fifth page, after Video, Options, Position and Actions, hence index 4.
        tabs.TabPages(4).Controls.Add(grid)
        grid.SelectedObject = m_video.GetPropertyClass()
        m_video.ShowTabElement(tabVideo)
        ' Docking is laid out from the last control added back to the first: bottom takes the
        ' foot, canvas takes the left 340 pixels above it, and tabs, added first, fills the rest.
        Controls.AddRange(New Control() {tabs, canvas, bottom})
        RefreshPage()
    End Sub

    Private Sub RefreshPage() Handles m_kernel.PropertyChanged
        info.Text = "Info: " & m_video.GetInfo()
        canvas.Invalidate()
        thumbnail.Invalidate()
        grid.Refresh()
    End Sub

    Private Sub canvas_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles canvas.Paint
        ' Keeps 10 pixels clear on each side: with w = 400 on a 340 pixel canvas, the width drawn
        ' is 320. The height is not clamped.
        m_video.Draw(e.Graphics, 10, 10, Math.Min(m_obj.w, canvas.Width - 20), m_obj.h)
    End Sub

    Private Sub thumbnail_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles thumbnail.Paint
        m_video.DrawThumbnail(e.Graphics, 32, 32)
    End Sub

    Private Sub canvas_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles canvas.DragEnter
        Dim files() As String = e.Data.GetData(DataFormats.FileDrop)
        ' GetData gives Nothing for a drag without files, and only the first file is checked. An
        ' Effect left at None refuses the drop, so canvas_DragDrop does not run.
        If files IsNot Nothing AndAlso m_video.SupportFileDropped(files(0)) Then e.Effect = DragDropEffects.Copy
    End Sub

    Private Sub canvas_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles canvas.DragDrop
        m_kernel.PushUndoModifyObject(m_obj, False)
        ' Backslashes are forced because the exports take a name containing "/" as a web address
        ' and write it unchanged.
        m_video.m_filename = Path.GetFullPath(e.Data.GetData(DataFormats.FileDrop)(0)).Replace("/", "\")
        m_video.ShowTabElement(tabVideo)
        m_kernel.ReflectPropertyChange(m_obj.objectname)
    End Sub

    Private Sub Command(ByVal sender As Object, ByVal e As EventArgs)
        Select Case sender.Text
            Case "Save"
                ' The marker line goes first so the constructor's check can find it.
                m_video.PreSave()
                Dim fio As New KernFileIO.KernFileIO(m_page, True)
                fio.WriteString(m_video.SetPageMarkerTag())
                m_video.Save(fio)
                fio.WriteString("}")
                fio.Close()
            Case "Export"
                Directory.CreateDirectory(m_kernel.WebPath)
                Dim fio As New KernFileIO.KernFileIO(m_kernel.WebPath & "index.html", True)
                fio.WriteString("<html><head><style>")
                ' Places the element at 10, 10 with the object's size, where canvas_Paint draws
                ' it.
                m_video.ExportCSSObject(fio, "", "", "video1", 1, True, 10, 10, m_obj.w, m_obj.h)
                fio.WriteString("</style></head><body>")
                m_video.ExportHTMLLayoutObjectPre(fio, "", "", "", "video1", 0)
                ' Declares what an entry of the form WriteScriptEntry writes,
                ' LMObjects[objindex++] = LMVideoSound(...), needs in order to run.
                fio.WriteString("<script>var LMObjects = [], objindex = 0; function LMVideoSound() { return arguments; }")
                m_video.ExportToDHTML(fio, "video1", "'video1'")
                fio.WriteString("</script></body></html>")
                fio.Close()
                info.Text = "Exported to " & m_kernel.WebPath & "index.html"
                ' Returning here skips RefreshPage, which would overwrite the export message in
                ' info.
                Return
            Case "Convert"
                Using dlg As New OpenFileDialog()
                    If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
                    m_video.ConvertToVideoFlash(dlg.FileName.Replace("/", "\"))
                End Using
                m_video.ShowTabElement(tabVideo)
        End Select
        RefreshPage()
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        ' Finish runs before the base raises FormClosed. The cast needs ShowTabElement to have put
        ' a BrisaRo.TabVideo first in the Video page.
        CType(tabVideo.Controls(0), BrisaRo.TabVideo).Finish()
        MyBase.OnFormClosed(e)
    End Sub
End Class
