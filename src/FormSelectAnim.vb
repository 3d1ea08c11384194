' Shows animation libraries read from the .lml text files in the executable's Lib folder, one
' category per file, with a thumbnail per entry, and returns the entry the user picks after the
' kernel copies its file. The first activation loads every file into Categories and fills the
' category list. Choosing a category rebuilds the image list and then the list view, whose image
' indexes depend on both walking the entries in the same order. Edited descriptions go back to the
' files of writable categories on close, and a timer reloads everything when the number of .lml
' files changes.
Option Strict Off
Option Explicit On 

Imports System
Imports System.IO
Imports System.Windows.Forms
Imports System.Drawing
Imports LMWebCreatorCommon

Public Class FormSelectAnim

    Public Sub New(ByVal kern As LMHypKernelWrp11.CLMKernel)
        MyBase.New()
        InitializeComponent()
        ' m_kernel must be set before LoadWindowState, which hands it to WindowStateStore.
        m_kernel = kern
        LoadWindowState()
        If LMWebCreatorCommon.CoreCtx.IsMobile Then
            Dim F As New FileInfo(Application.ExecutablePath)
            Me.Icon = New Icon(F.Directory.FullName & "\mobile.ico")
        End If
        LMWebCreatorKernelRes11.VBHelpers.LMInitControls(Me.Controls, m_kernel)
    End Sub

    Private NbLML As Integer
    ''' <summary>
    ''' Lets OnActivated load the libraries once, so later reactivations keep the current selection
    ''' and edits.
    ''' </summary>
    Private m_blnInitDone As Boolean = False
    Private m_kernel As LMHypKernelWrp11.CLMKernel

    ''' <summary>
    ''' Holds Categorie objects in load order as a 1-based Collection keyed by category name, so
    ''' list box index i maps to Categories.Item(i + 1).
    ''' </summary>
    Public Categories As Collection

    ''' <summary>
    ''' Set only by a successful OK; Filename is the copy's destination path, not the library path,
    ''' and Thumbnail stays unset.
    ''' </summary>
    Public AnimSelect As LibAnim

    ''' <summary>
    ''' One library entry, filled from three consecutive lines of a file's Anims block.
    ''' </summary>
    Public Class LibAnim
        Public Description As String
        Public Thumbnail As String
        Public Filename As String
    End Class

    ''' <summary>
    ''' One .lml file; read_only decides whether SaveLibFiles rewrites Filename, and ListObjects
    ''' keeps the LibAnim entries in file order.
    ''' </summary>
    Public Class Categorie
        Public name As String
        Public read_only As Boolean
        Public removable As Boolean
        Public LibFilename As String
        Public Filename As String
        Public Thumbnail As String
        Public ListObjects As New Collection
    End Class

    Private apppath As String

    ''' <summary>
    ''' apppath is set here rather than in the constructor, so the timer does nothing until the
    ''' first activation has run. The images and items are not built here: setting the selection in
    ''' UpdateListCategories raises SelectedIndexChanged, which builds them.
    ''' </summary>
    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
        If m_blnInitDone Then Exit Sub

        Dim F As New FileInfo(Application.ExecutablePath)
        apppath = F.Directory.FullName & "\"

        LoadLibFiles()
        UpdateListCategories()

        m_blnInitDone = True

    End Sub

    ''' <summary>
    ''' Images are built before items so each ImageIndex already exists when UpdateListView assigns
    ''' it.
    ''' </summary>
    Private Sub RefreshDlg()
        LoadLibFiles()
        UpdateListCategories()
        BuildImageList()
        UpdateListView()
    End Sub

    ''' <summary>
    ''' Entry i gets image position i - 1, which UpdateListView uses as ImageIndex; an empty
    ''' thumbnail or one that fails to load gets notfound.bmp instead, keeping positions aligned.
    ''' </summary>
    Private Sub BuildImageList()
        ImageList.Images.Clear()
        If ListBoxCategories.SelectedIndex < 0 Then Exit Sub

        Dim i As Integer
        Dim cat As Categorie
        cat = Categories.Item(ListBoxCategories.SelectedIndex + 1)

        For i = 1 To cat.ListObjects.Count
            Dim obj As LibAnim
            obj = cat.ListObjects.Item(i)
            Dim img As Bitmap
            If obj.Thumbnail = "" Then
                img = Bitmap.FromFile((apppath & "Lib\Materials\Anims\notfound.bmp").Replace("\", IO.Path.DirectorySeparatorChar))
            Else
				Try
					img = Bitmap.FromFile(obj.Thumbnail)
				Catch ex As Exception
					img = Bitmap.FromFile((apppath & "Lib\Materials\Anims\notfound.bmp").Replace("\", IO.Path.DirectorySeparatorChar))
				End Try
            End If
            ' GetThumbnailImage at the bitmap's own size returns a new image, so the loaded bitmap
            ' can be disposed at once and its file released.
            ImageList.Images.Add(img.GetThumbnailImage(img.Size.Width, img.Size.Height, Nothing, IntPtr.Zero))
            img.Dispose()
            img = Nothing
        Next
    End Sub

    ''' <summary>
    ''' Reselects the category whose name equals the kernel's "LMLDescription" value; when no name
    ''' matches, nothing is selected and the first category is chosen instead.
    ''' </summary>
    Private Sub UpdateListCategories()
        ListBoxCategories.Items.Clear()
        ListBoxCategories.BeginUpdate()
        Dim cat As Categorie
        For Each cat In Categories
            ListBoxCategories.Items.Add(cat.name)
        Next
        ListBoxCategories.EndUpdate()

        Dim slab As String
        m_kernel.GetApplicationData("LMLDescription", slab)
        ListBoxCategories.SelectedItem = slab

        If ListBoxCategories.Items.Count > 0 And ListBoxCategories.SelectedIndex < 0 Then ListBoxCategories.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Each item's Tag keeps its LibAnim, which OK and label editing read back.
    ''' </summary>
    Private Sub UpdateListView()
        ListView.Items.Clear()
        If ListBoxCategories.SelectedIndex < 0 Then Exit Sub

        Dim lvitem As ListViewItem
        Dim i As Integer
        Dim cat As Categorie
        cat = Categories.Item(ListBoxCategories.SelectedIndex + 1)

        ListView.BeginUpdate()
        For i = 1 To cat.ListObjects.Count
            Dim obj As LibAnim
            obj = cat.ListObjects.Item(i)
            lvitem = ListView.Items.Add(obj.Description)
            lvitem.Tag = obj
            lvitem.ImageIndex = i - 1
        Next i
        ListView.EndUpdate()
    End Sub

    ''' <summary>
    ''' Expects "Description {", a name line, a line containing "Anims", a flags line (Read_Write
    ''' clears read-only, Removable sets removable), a thumbnail line or "}", then an "Anims {"
    ''' block of entries. A file that fails the header checks returns without adding a category.
    ''' </summary>
    Private Sub LoadFile(ByVal libfilename As String)
        Dim reader As StreamReader = Nothing
        Dim cat As Categorie = Nothing

        Try
            reader = New StreamReader(libfilename, System.Text.Encoding.UTF8)
            Dim buf As String
            buf = reader.ReadLine
            buf = buf.Trim
            If buf <> "Description {" Then
                reader.Close()
                Exit Sub
            End If
            Dim slab As String
            Dim slab2 As String
            slab = reader.ReadLine.Trim
            slab2 = reader.ReadLine.Trim

            If InStr(slab2, "Anims") <= 0 Then
                reader.Close()
                Exit Sub
            End If

            Dim ro, re As Boolean
            ro = True
            re = False

            slab2 = reader.ReadLine.Trim

            If InStr(slab2, "Read_Write") Then
                ro = False
            End If

            If InStr(slab2, "Removable") Then
                re = True
            End If

            Dim category_thumbnail As String

            category_thumbnail = reader.ReadLine.Trim
            ' With no thumbnail line the closing "}" is consumed here, and the "NULL" placeholder
            ' is what gets converted to a path.
            If category_thumbnail = "}" Then
                category_thumbnail = "NULL"
            End If
            category_thumbnail = PathUtilities.FileToAbsolutePath(apppath, category_thumbnail)


            buf = ""
            While reader.EndOfStream = False
                buf = reader.ReadLine.Trim
                If buf = "Anims {" Then
                    Exit While
                End If
            End While

            ' Reaching the end without "Anims {", or with it as the last line, adds no category.
            If reader.EndOfStream = True Then
                reader.Close()
                Exit Sub
            End If

            cat = New Categorie
            cat.name = slab
            cat.read_only = ro
            cat.removable = re
            cat.Filename = libfilename
            cat.Thumbnail = category_thumbnail
            cat.ListObjects = New Collection
            ' The name is the Collection key, so a second file with an already loaded name throws
            ' here and the outer Catch skips it.
            Categories.Add(cat, slab)

            Dim objlab As LibAnim
            ' Each entry is description, thumbnail and filename plus one separator line; "}" in
            ' the description, thumbnail or separator position ends the block. For example "Walk",
            ' "NULL", "Anims\walk.avi", "" gives Description "Walk" and an empty thumbnail before
            ' path conversion.
            While reader.EndOfStream = False
                objlab = New LibAnim
                slab = reader.ReadLine.Trim
                If slab = "}" Then
                    Exit While
                End If
                objlab.Description = slab
                If objlab.Description = "NULL" Then
                    objlab.Description = ""
                End If

                slab = reader.ReadLine.Trim
                If slab = "}" Then
                    Exit While
                End If

                objlab.Thumbnail = slab
                If objlab.Thumbnail = "NULL" Then
                    objlab.Thumbnail = ""
                End If

                'Objlab thumnail is a filename
                objlab.Thumbnail = PathUtilities.FileToAbsolutePath(apppath, objlab.Thumbnail)

                objlab.Filename = PathUtilities.FileToAbsolutePath(apppath, reader.ReadLine.Trim)


                cat.ListObjects.Add(objlab)
				' ReadLine returns Nothing at end of stream, so Trim throws; catching it here ends
				' the block while keeping the entry just added.
				Try
					slab = reader.ReadLine.Trim
					If slab = "}" Then
						Exit While
					End If
				Catch ex As Exception
					Exit While
				End Try
			End While
		Catch ex As Exception
            ' A file that can't be opened adds nothing, and one that breaks off mid-way is not
            ' saved back, so the items after the error stay in it.
            If cat IsNot Nothing Then cat.read_only = True
		End Try


        ' Covers the normal and caught paths; the early exits close the reader themselves.
        If reader IsNot Nothing Then reader.Close()
    End Sub

    ''' <summary>
    ''' default.lml is loaded first so its category heads the list; the case-insensitive suffix test
    ''' also skips any other name ending in "default.lml".
    ''' </summary>
    Private Sub LoadLibFiles()
        Categories = New Collection
        LoadFile(apppath & "Lib\default.lml")

        Dim AllLML() As String
		Try

			AllLML = Directory.GetFiles(apppath & "Lib\", "*.lml")
			Dim lml As String
			For Each lml In AllLML
				If Not lml.ToLower.EndsWith("default.lml") Then
					LoadFile(lml)
				End If
			Next
		Catch ex As Exception

		End Try
        ' Holds the file count minus one, e.g. 3 files give 2, and -1 without a Lib folder; the
        ' timer compares against it.
        NbLML = If(AllLML Is Nothing, -1, UBound(AllLML))
    End Sub

    ''' <summary>
    ''' Rewrites each writable category in the format LoadFile reads, with empty fields written as
    ''' NULL and entry paths made relative to apppath, so a reload gives back the same entries. Runs
    ''' on close and before each timer reload, so edits survive the reload.
    ''' </summary>
    Private Sub SaveLibFiles()
        If Categories Is Nothing Then Exit Sub
        Dim cat As Categorie
        For Each cat In Categories
            If Not cat.read_only Then
                Dim writer As StreamWriter
				writer = New StreamWriter(cat.Filename, False, System.Text.Encoding.UTF8)
                writer.Write("Description {" & vbCrLf)
                writer.Write(cat.name & vbCrLf)
                writer.Write("Anims" & vbCrLf)
                ' Always Read_Write, because only writable categories reach this point.
                writer.Write("Read_Write" & If(cat.removable, " Removable", "") & vbCrLf)
                writer.Write(cat.Thumbnail & vbCrLf)
                writer.Write("}" & vbCrLf)
                writer.Write(vbCrLf)
                writer.Write("Anims {" & vbCrLf)
                Dim i As Integer
                Dim rel As String

                For i = 1 To cat.ListObjects.Count
                    Dim obj As LibAnim
                    obj = cat.ListObjects.Item(i)
                    If obj.Description = "" Then
                        writer.Write("NULL" & vbCrLf)
                    Else
                        writer.Write(obj.Description & vbCrLf)
                    End If
                    If obj.Thumbnail = "" Then
                        writer.Write("NULL" & vbCrLf)
                    Else

                        'thumbnail is a filename 
                        rel = PathUtilities.FileToRelatifPath(apppath, obj.Thumbnail)
                        writer.Write(rel & vbCrLf)

                    End If

                    rel = PathUtilities.FileToRelatifPath(apppath, obj.Filename)
                    writer.Write(rel & vbCrLf)
                    ' This blank line is the separator LoadFile reads after each filename.
                    writer.Write(vbCrLf)
                Next
                writer.Write("}" & vbCrLf)
                writer.Close()
            End If
        Next

    End Sub

    Private Sub butCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butCancel.Click
        SaveWindowState()
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Needs exactly one selected item. A failed copy leaves the dialog open with AnimSelect set to
    ''' Nothing; on success the copied file's destination path is returned, not the library file.
    ''' </summary>
    Private Sub butOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butOK.Click
        If ListView.SelectedIndices.Count <> 1 Then
            MsgBox(m_ResMan.GetString("RES_MUST_SINGLE_SEL"), MsgBoxStyle.Exclamation, m_ResMan.GetString("RES_ERROR"))
            Exit Sub
        End If
        SaveWindowState()
        Dim lvitem As ListViewItem
        lvitem = ListView.SelectedItems(0)
        If Not lvitem Is Nothing Then
            Dim obj As LibAnim
            obj = lvitem.Tag

			Dim dlgcopy As LMWebCreatorKernelRes11.VBHelpers
            dlgcopy = New LMWebCreatorKernelRes11.VBHelpers
            Dim destFilename As String

            Dim success As Boolean
            success = dlgcopy.CopyFileSrcToDest(CType(Me.Parent, Form), m_kernel, "Videos", obj.Filename, destFilename)
            If Not success Then
                AnimSelect = Nothing
                Exit Sub
            End If
            AnimSelect = New LibAnim()
            AnimSelect.Filename = destFilename
            AnimSelect.Description = obj.Description
        End If

        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' The timer is stopped first so a tick cannot save and reload while the libraries are being
    ''' written.
    ''' </summary>
    Private Sub FormSelectAnim_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Timer1.Stop()
        SaveLibFiles()
    End Sub

    Private Sub ListBoxCategories_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBoxCategories.SelectedIndexChanged
        BuildImageList()
        UpdateListView()
    End Sub

    Private Sub ListView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView.SelectedIndexChanged
        If ListView.SelectedItems.Count = 0 Then Exit Sub

    End Sub

    Private Sub ListView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView.DoubleClick
        butOK_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Label is Nothing when the edit is cancelled; an accepted label changes only the in-memory
    ''' entry until SaveLibFiles writes it.
    ''' </summary>
    Private Sub ListView_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles ListView.AfterLabelEdit
        If e.Label Is Nothing Then Exit Sub
        Dim obj As LibAnim
        obj = CType(ListView.Items(e.Item).Tag, LibAnim)
        obj.Description = e.Label
    End Sub

    Private Sub ListView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListView.KeyDown
        Select Case e.KeyCode
            Case Keys.A
                If e.Control Then
                    Dim i As ListViewItem
                    For Each i In ListView.Items
                        i.Selected = True
                    Next
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Sends Escape to Cancel and Enter to OK from any control; returning True stops further key
    ''' handling.
    ''' </summary>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        If keyData = Keys.Escape Then
            butCancel_Click(Nothing, Nothing)
            Return True
        ElseIf keyData = Keys.Return Then
            butOK_Click(Nothing, Nothing)
            Return True
        End If

        Return MyBase.ProcessDialogKey(keyData)
    End Function

    ''' <summary>
    ''' Resizes applied during LoadWindowState are not saved back, because m_loadingReg is set then.
    ''' </summary>
    Private Sub FormSelectAnim_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        SaveWindowState()
    End Sub

    Private m_loadingReg As Boolean = False
    Private m_ResMan As New System.Resources.ResourceManager("BrisaRo.strings", Me.GetType().Assembly)
    ''' <summary>
    ''' Only the file count is compared: for example, 3 files give UBound 2, and a fourth gives 3,
    ''' which saves current edits and reloads. Replacing a file without changing the count triggers
    ''' nothing.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        If m_kernel Is Nothing Then Exit Sub

        ' apppath stays empty until the first activation.
        If apppath = "" Then Exit Sub
        Dim AllLML() As String
        Try
            ' A missing Lib folder throws here and the tick exits without changing NbLML.
            AllLML = Directory.GetFiles(apppath & "Lib\", "*.lml")
        Catch ex As Exception
            Exit Sub
        End Try

        If NbLML = UBound(AllLML) Then Exit Sub
        NbLML = UBound(AllLML)
        SaveLibFiles()
        RefreshDlg()

    End Sub

    Private Sub LoadWindowState()
        m_loadingReg = True
        WindowStateStore.Load(Me, m_kernel)
        m_loadingReg = False
    End Sub

    Private Sub SaveWindowState()
        If Not m_loadingReg Then WindowStateStore.Save(Me, m_kernel)
    End Sub
End Class
