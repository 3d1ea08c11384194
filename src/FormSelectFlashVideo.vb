' Lets the user pick a video from library files (*.lml in the Lib folder next to the executable),
' copies the chosen file into the project and hands it back to the caller. On first activation,
' LoadLibFiles parses each file through LoadFile into Categories. The category list's selection
' then drives BuildImageList and UpdateListView, which must walk the same item order because each
' list item uses its position as its image index. Description edits live in memory until
' SaveLibFiles writes the writable files back, which happens on close and before each timer-driven
' reload. Window size is restored and saved through WindowStateStore.
Option Strict Off
Option Explicit On
Imports LMUtilRes11

Public Class FormSelectFlashVideo
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Timer1_Tick compares this against a fresh scan of the Lib folder and reloads only when the
    ''' two differ.
    ''' </summary>
    Private NbLML As Integer
    '
    Private m_blnInitDone As Boolean = False
    '
    Private m_kernel As LMHypKernelWrp11.CLMKernel
    '
    Public Categories As Collection
    ''' <summary>
    ''' Result for the caller, set only by a successful OK. Its Filename is the copied destination,
    ''' not the library path, and it is Nothing when the copy fails.
    ''' </summary>
    Public FlashVideoSelect As LibFlashVideo
    '
    Private apppath As String
    '
    Private m_ResMan As New System.Resources.ResourceManager("BrisaRo.strings", Me.GetType().Assembly)
    ''' <summary>
    ''' Raised while LoadWindowState applies the stored size, so the SizeChanged events it causes
    ''' don't save a half-restored state.
    ''' </summary>
    Private m_loadingReg As Boolean = False
    Public Sub New(ByVal kern As LMHypKernelWrp11.CLMKernel)
        MyBase.New()

        '
        'This call is required by the Windows Form Designer.
        '
        InitializeComponent()
        '
        m_kernel = kern
        '
        LoadWindowState()
        '
        If LMWebCreatorCommon.CoreCtx.IsMobile Then
            ' On mobile builds the icon is read from mobile.ico in the executable's folder, and a
            ' missing file throws from the constructor.
            Dim info As System.IO.FileInfo = New System.IO.FileInfo(Application.ExecutablePath)
            Me.Icon = New System.Drawing.Icon(info.Directory.FullName & "\mobile.ico")
        End If
        LMWebCreatorKernelRes11.VBHelpers.LMInitControls(Me.Controls, m_kernel)
        '
    End Sub 'New
    '
    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
        ' apppath is set here rather than in the constructor. LoadFile, BuildImageList and
        ' Timer1_Tick all build paths from it, and the tick does nothing while it is still empty.
        If Not m_blnInitDone Then
            Dim info As System.IO.FileInfo = New System.IO.FileInfo(System.Windows.Forms.Application.ExecutablePath)
            apppath = info.Directory.FullName & "\"
            '
            LoadLibFiles()
            '
            UpdateListCategories()
            '
            m_blnInitDone = True
        End If
    End Sub 'OnActivated
    '
    Private Sub RefreshDlg()
        ' LoadLibFiles replaces Categories before the list is refilled. BuildImageList must run
        ' before UpdateListView, because list items point into the image list by index.
        LoadLibFiles()
        UpdateListCategories()
        BuildImageList()
        UpdateListView()
    End Sub
    '
    Private Sub BuildImageList()
        ' Adds one image per item, in the category's item order, so image i - 1 belongs to
        ' ListView item i - 1. An empty or unloadable thumbnail falls back to notfound.bmp.
        Dim LibCat As Categorie
        Dim LibItem As LibFlashVideo
        Dim i As Integer
        Dim bitmap As System.Drawing.Bitmap
        '
        ImageList.Images.Clear()
        If ListBoxCategories.SelectedIndex < 0 Then
            Exit Sub
        End If
        ' SelectedIndex counts from 0 and Collection from 1, so selected index 0 reads item 1.
        LibCat = Categories.Item(ListBoxCategories.SelectedIndex + 1)
        For i = 1 To LibCat.ListObjects.Count
            LibItem = LibCat.ListObjects.Item(i)
            If LibItem.Thumbnail = "" Then
                ' Backslashes are swapped for the platform separator, and on Windows the path is
                ' unchanged.
                bitmap = System.Drawing.Image.FromFile((apppath & "Lib\Materials\FlashVideos\notfound.bmp").Replace("\", IO.Path.DirectorySeparatorChar))
            Else
                Try
                    bitmap = System.Drawing.Image.FromFile(LibItem.Thumbnail)
                Catch ex As Exception
                    bitmap = System.Drawing.Image.FromFile((apppath & "Lib\Materials\FlashVideos\notfound.bmp").Replace("\", IO.Path.DirectorySeparatorChar))
                End Try
            End If
            '
            ImageList.Images.Add(bitmap.GetThumbnailImage(bitmap.Size.Width, bitmap.Size.Height, Nothing, System.IntPtr.Zero))

            ' GetThumbnailImage at full size yields a separate image, so the loaded bitmap can be
            ' disposed, which releases the lock FromFile holds on the file.
            bitmap.Dispose()
            bitmap = Nothing

        Next i
    End Sub
    '
    Private Sub UpdateListCategories()
        ' Restores the last chosen category by name from the kernel's "LMLDescription" data. If
        ' that name isn't in the list, SelectedIndex stays -1 and the first category is chosen
        ' instead.
        Dim LibCat As Categorie
        Dim CategorySelected As String

        ListBoxCategories.Items.Clear()
        ListBoxCategories.BeginUpdate()
        For Each LibCat In Categories
            ListBoxCategories.Items.Add(LibCat.name)
        Next LibCat
        ListBoxCategories.EndUpdate()
        '
        m_kernel.GetApplicationData("LMLDescription", CategorySelected)
        ' A selection change raises SelectedIndexChanged, which rebuilds the image list and the
        ' item view.
        ListBoxCategories.SelectedItem = CategorySelected
        If ListBoxCategories.Items.Count > 0 And ListBoxCategories.SelectedIndex < 0 Then
            ListBoxCategories.SelectedIndex = 0
        End If
    End Sub
    '
    Private Sub UpdateListView()
        Dim objListView As System.Windows.Forms.ListViewItem
        Dim LibItem As LibFlashVideo
        Dim LibCat As Categorie
        Dim i As Integer
        '
        ListView.Items.Clear()
        If ListBoxCategories.SelectedIndex < 0 Then
            Exit Sub
        End If
        '
        LibCat = Categories.Item(ListBoxCategories.SelectedIndex + 1)
        '
        ListView.BeginUpdate()
        For i = 1 To LibCat.ListObjects.Count
            LibItem = LibCat.ListObjects.Item(i)
            ' ImageIndex i - 1 is only right if BuildImageList ran for this same category.
            objListView = ListView.Items.Add(LibItem.Description)
            ' The Tag holds the library object itself, so label edits and OK reach it directly,
            ' and an edited description is what SaveLibFiles later writes.
            objListView.Tag = LibItem
            objListView.ImageIndex = i - 1
        Next i
        ListView.EndUpdate()
    End Sub
    '
    Private Sub LoadFile(ByVal libfilename As String)
        ' Expects a header of "Description {", the category name, a line containing "FlashVideos",
        ' a flags line (Read_Write, Removable) and a thumbnail line. Any lines up to "FlashVideos
        ' {" are then skipped. Items follow as description, thumbnail and file lines, each
        ' followed by one separator line, until "}".
        Dim libfile As System.IO.StreamReader
        Dim LibCat As Categorie
        Dim line As String
        Dim catName As String
        Dim LibItem As LibFlashVideo
        '
        Try
            libfile = New System.IO.StreamReader(libfilename, System.Text.Encoding.UTF8)
            line = libfile.ReadLine
            line = line.Trim
            ' An empty file makes the line Nothing, and Trim then throws into the outer Catch.
            If line <> "Description {" Then
                libfile.Close()
                Exit Sub
            End If
            '
            catName = libfile.ReadLine
            catName = catName.Trim
            line = libfile.ReadLine
            line = line.Trim
            ' A file whose third line lacks "FlashVideos" belongs to another kind of library and
            ' is silently skipped.
            If InStr(line, "FlashVideos") <= 0 Then
                libfile.Close()
                Exit Sub
            End If
            ' Without "Read_Write" on the flags line, the category is never saved back.
            Dim read_only As Boolean = True
            Dim removable As Boolean = False
            line = libfile.ReadLine
            line = line.Trim
            If InStr(line, "Read_Write") <> 0 Then
                read_only = False
            End If
            If InStr(line, "Removable") <> 0 Then
                removable = True
            End If
            Dim catThumbnail As String = libfile.ReadLine
            catThumbnail = catThumbnail.Trim
            ' A header that closes right after the flags line has no thumbnail, so "NULL" is
            ' resolved in its place.
            If catThumbnail = "}" Then
                catThumbnail = "NULL"
            End If
            catThumbnail = LMWebCreatorCommon.PathUtilities.FileToAbsolutePath(apppath, catThumbnail)

            While Not libfile.EndOfStream
                line = libfile.ReadLine
                line = line.Trim
                If line = "FlashVideos {" Then
                    Exit While
                End If
            End While
            ' If "FlashVideos {" is never found, or is the file's last line, no category is added.
            If libfile.EndOfStream Then
                libfile.Close()
                Exit Sub
            End If
            LibCat = New Categorie
            LibCat.name = catName
            LibCat.read_only = read_only
            LibCat.removable = removable
            LibCat.Filename = libfilename
            LibCat.Thumbnail = catThumbnail
            '
            LibCat.ListObjects = New Collection
            ' Keyed by name, so a second file with the same category name makes Add throw into the
            ' outer Catch, and that file isn't listed.
            Categories.Add(LibCat, catName)
            While Not libfile.EndOfStream
                LibItem = New LibFlashVideo
                line = libfile.ReadLine
                line = line.Trim
                If line = "}" Then
                    Exit While
                End If
                LibItem.Description = line
                If LibItem.Description = "NULL" Then
                    LibItem.Description = ""
                End If
                '
                line = libfile.ReadLine
                line = line.Trim
                ' A "}" where a thumbnail is expected ends the list and drops the half-read item.
                If line = "}" Then
                    Exit While
                End If
                LibItem.Thumbnail = line
                If LibItem.Thumbnail = "NULL" Then
                    LibItem.Thumbnail = ""
                End If
                LibItem.Thumbnail = LMWebCreatorCommon.PathUtilities.FileToAbsolutePath(apppath, LibItem.Thumbnail)
                '
                LibItem.Filename = LMWebCreatorCommon.PathUtilities.FileToAbsolutePath(apppath, libfile.ReadLine.Trim)
                '
                LibCat.ListObjects.Add(LibItem)
                '
                Try
                    ' At end of file ReadLine gives Nothing and Trim throws. This inner Catch ends
                    ' the list normally, so the category stays writable, unlike an error caught by
                    ' the outer Catch.
                    line = libfile.ReadLine
                    line = line.Trim
                    If line = "}" Then
                        Exit While
                    End If
                    '
                Catch ex As Exception
                    Exit While
                End Try
            End While
            '
        Catch ex As Exception
            ' A file that can't be opened adds nothing, and one that breaks off mid-way is not
            ' saved back, so the items after the error stay in it.
            If LibCat IsNot Nothing Then LibCat.read_only = True
        End Try
        '
        If libfile IsNot Nothing Then libfile.Close()
        '
    End Sub 'LoadFile
    '
    Private Sub LoadLibFiles()
        ' default.lml is loaded first so it is always the first category. Any other file whose
        ' name ends in "default.lml", in any case, is skipped, for example MyDefault.lml.
        Dim lml As String
        Dim files As String()
        '
        Categories = New Collection
        '
        LoadFile(apppath & "Lib\default.lml")
        '
        Try
            ' A missing Lib folder throws here, the empty Catch swallows it, and files stays
            ' Nothing.
            files = System.IO.Directory.GetFiles(apppath & "Lib\", "*.lml")
            For Each lml In files
                If Not lml.ToLower.EndsWith("default.lml") Then
                    LoadFile(lml)
                End If
            Next
        Catch
        End Try
        ' This stores the upper bound, not the count. For example, 3 files give 2, and no Lib
        ' folder gives -1.
        NbLML = If(files Is Nothing, -1, UBound(files))
    End Sub 'LoadLibFiles
    '
    Private Sub SaveLibFiles()
        ' Writes the same layout LoadFile reads, with the header, a blank line, then the item
        ' triplets. Paths are made relative to apppath, and an empty description or thumbnail is
        ' written as "NULL", which LoadFile turns back into "". Each file is overwritten, not
        ' appended.
        Dim i As Integer
        Dim LibItem As LibFlashVideo
        Dim relPath As String
        Dim LibCat As Categorie
        '
        If Categories Is Nothing Then
            Exit Sub
        End If
        '
        For Each LibCat In Categories
            ' Only Read_Write categories are rewritten, and Removable is written back with them.
            If LibCat.read_only = False Then
                '
                Dim writer As New System.IO.StreamWriter(LibCat.Filename, False, System.Text.Encoding.UTF8)
                writer.Write("Description {" & vbCrLf)
                writer.Write(LibCat.name & vbCrLf)
                writer.Write("FlashVideos" & vbCrLf)
                writer.Write("Read_Write" & If(LibCat.removable, " Removable", "") & vbCrLf)
                writer.Write(LibCat.Thumbnail & vbCrLf)
                writer.Write("}" & vbCrLf & vbCrLf)
                '
                writer.Write("FlashVideos {" & vbCrLf)
                For i = 1 To LibCat.ListObjects.Count
                    LibItem = LibCat.ListObjects.Item(i)
                    '
                    If LibItem.Description = "" Then
                        writer.Write("NULL" & vbCrLf)
                    Else
                        writer.Write(LibItem.Description & vbCrLf)
                    End If
                    '
                    If LibItem.Thumbnail = "" Then
                        writer.Write("NULL" & vbCrLf)
                    Else
                        relPath = LMWebCreatorCommon.PathUtilities.FileToRelatifPath(apppath, LibItem.Thumbnail)
                        writer.Write(relPath & vbCrLf)
                    End If
                    '
                    relPath = LMWebCreatorCommon.PathUtilities.FileToRelatifPath(apppath, LibItem.Filename)
                    writer.Write(relPath & vbCrLf)
                    ' This blank separator is the line LoadFile reads after each file path while
                    ' looking for "}".
                    writer.Write(vbCrLf)
                Next i
                writer.Write("}" & vbCrLf)
                writer.Close()
            End If
        Next

    End Sub
    '
    Private Sub butCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butCancel.Click
        ' FlashVideoSelect is left untouched, so the caller should read it only after an OK
        ' result.
        SaveWindowState()
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    '
    Private Sub butOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butOK.Click
        Dim item As System.Windows.Forms.ListViewItem
        Dim libitem As LibFlashVideo
        Dim dest As String
        '
        If ListView.SelectedIndices.Count <> 1 Then
            MsgBox(m_ResMan.GetString("RES_MUST_SINGLE_SEL"), MsgBoxStyle.Exclamation, m_ResMan.GetString("RES_ERROR"))
            Exit Sub
        End If
        '
        SaveWindowState()
        '
        item = ListView.SelectedItems(0)
        If Not item Is Nothing Then
            libitem = item.Tag
            Dim aHlpr As LMWebCreatorKernelRes11.VBHelpers = New LMWebCreatorKernelRes11.VBHelpers
            ' The helper copies the library file into the project's "Videos" target. On failure
            ' the form stays open and FlashVideoSelect is cleared.
            If Not aHlpr.CopyFileSrcToDest(Me.Parent, m_kernel, "Videos", libitem.Filename, dest) Then
                FlashVideoSelect = Nothing
                Exit Sub
            Else
                FlashVideoSelect = New LibFlashVideo
                FlashVideoSelect.Filename = dest
                FlashVideoSelect.Description = libitem.Description
            End If
        End If
        '
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    '
    Private Sub FormSelectFlashVideo_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' The timer stops first so a tick can't reload the files while they are being written.
        ' Saving runs on every close, OK or Cancel, so label edits are kept either way.
        Timer1.Stop()
        SaveLibFiles()
    End Sub
    '
    Private Sub ListBoxCategories_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBoxCategories.SelectedIndexChanged
        BuildImageList()
        UpdateListView()
    End Sub
    '
    Private Sub ListView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView.SelectedIndexChanged
        If ListView.SelectedItems.Count = 0 Then
            Exit Sub
        End If
    End Sub 'ListView_SelectedIndexChanged
    '
    Private Sub ListView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView.DoubleClick
        ' A double-click behaves exactly like OK, including the single-selection check and the
        ' copy.
        butOK_Click(Nothing, Nothing)
    End Sub
    '
    Private Sub ListView_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles ListView.AfterLabelEdit
        Dim LibItem As LibFlashVideo
        '
        If e.Label Is Nothing Then
            Exit Sub
        End If
        '
        LibItem = ListView.Items.Item(e.Item).Tag
        ' The change stays in memory until SaveLibFiles runs, and is kept on disk only for
        ' Read_Write categories.
        LibItem.Description = e.Label
    End Sub
    '
    Private Sub ListView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListView.KeyDown
        Select Case e.KeyCode
            Case Keys.A
                If e.Control Then
                    For Each obj As System.Windows.Forms.ListViewItem In ListView.Items
                        obj.Selected = True
                    Next
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Escape and Enter reach Cancel and OK whatever control has focus. Enter with nothing selected
    ''' shows the single-selection message.
    ''' </summary>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Select Case keyData
            Case System.Windows.Forms.Keys.Escape
                butCancel_Click(Nothing, Nothing)
                Return True
            Case System.Windows.Forms.Keys.Enter
                butOK_Click(Nothing, Nothing)
                Return True
            Case Else
                Return MyBase.ProcessDialogKey(keyData)
        End Select
    End Function
    '
    Private Sub FormSelectFlashVideo_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        ' Every resize is saved, except while LoadWindowState has m_loadingReg raised.
        SaveWindowState()
    End Sub
    '
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Polls the Lib folder. Adding or removing an .lml file changes the upper bound and
        ' triggers a reload, but swapping one file for another of the same count does not.
        If m_kernel Is Nothing Then
            Exit Sub
        End If
        If apppath = "" Then
            Exit Sub
        End If
        Dim files As String()
        Try
            files = System.IO.Directory.GetFiles(apppath & "Lib\", "*.lml")
        Catch ex As Exception
            Exit Sub
        End Try
        If NbLML = UBound(files) Then
            Exit Sub
        End If
        '
        NbLML = UBound(files)
        ' Saving before RefreshDlg keeps in-memory edits, because the reload rereads every file
        ' from disk.
        SaveLibFiles()
        RefreshDlg()
    End Sub
    '
    Public Class LibFlashVideo
        ''' <summary>
        ''' After LoadFile, Thumbnail and Filename hold absolute paths, while SaveLibFiles writes
        ''' them relative to apppath.
        ''' </summary>
        Public Description As String
        Public Thumbnail As String
        Public Filename As String

    End Class
    Public Class Categorie
        Public name As String
        ''' <summary>
        ''' When True, SaveLibFiles skips this category. This comes from a missing Read_Write flag
        ''' or an error while parsing.
        ''' </summary>
        Public read_only As Boolean
        Public removable As Boolean
        Public LibFilename As String
        Public Filename As String
        Public Thumbnail As String
        Public ListObjects As New Collection
    End Class
    Private Sub LoadWindowState()
        ' WindowStateStore.Load can resize the form, and the flag keeps the resulting SizeChanged
        ' from saving midway.
        m_loadingReg = True
        WindowStateStore.Load(Me, m_kernel)
        m_loadingReg = False
    End Sub

    Private Sub SaveWindowState()
        If Not m_loadingReg Then WindowStateStore.Save(Me, m_kernel)
    End Sub
End Class
