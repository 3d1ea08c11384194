' Stand-in for the editor's shared screens and helpers (LMWebCreatorKernelRes11): control texts,
' file copy into the project, the base of property-grid classes, the open-file and address
' dialogs and the element's name box.
Namespace LMWebCreatorKernelRes11

    Public Class VBHelpers
        ''' <summary>The editor translates the texts here; the stand-in keeps the resx texts.</summary>
        Public Shared Sub LMInitControls(ByVal controls As Control.ControlCollection, ByVal kernel As LMHypKernelWrp11.CLMKernel)
        End Sub

        ''' <summary>Copies src into the project's folder; dest in backslash form.</summary>
        Public Shared Function CopyFileSrcToDest(ByVal owner As Control, ByVal kernel As LMHypKernelWrp11.CLMKernel, ByVal folder As String, ByVal src As String, ByRef dest As String) As Boolean
            Try
                IO.Directory.CreateDirectory(kernel.ScnPath & folder)
                dest = kernel.ScnPath & folder & "\" & IO.Path.GetFileName(src)
                IO.File.Copy(src, dest, True)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function
    End Class

    Public Class CLink
        Public Url As String = ""
    End Class

    Public Class ClassBasePropertiesObject
        Private m_object As LMHypKernelWrp11.CLMObject
        Private m_link As New CLink

        Public Sub SetObjectBase(ByVal obj As LMHypKernelWrp11.CLMObject)
            m_object = obj
        End Sub

        Public ReadOnly Property Link() As CLink
            Get
                Return m_link
            End Get
        End Property
        Public Property ToolTip() As String = ""
        Public Property RollOver() As String = ""
        Public Property Event_Action() As String = ""
    End Class

    Public Class ClassOpenFile
        Public m_kernel As LMHypKernelWrp11.CLMKernel

        Public Function GetFlashVideoFile(ByVal owner As Control, ByVal current As String, ByVal flag As Boolean) As String
            Return Choose(owner, current, "Flash video (*.flv)|*.flv")
        End Function

        Public Function GetHTML5VideoFile(ByVal owner As Control, ByVal current As String, ByVal flag As Boolean) As String
            Return Choose(owner, current, "HTML5 video (*.mp4;*.webm;*.ogg)|*.mp4;*.webm;*.ogg")
        End Function

        Public Function GetAnimFile(ByVal owner As Control, ByVal current As String, ByVal flag As Boolean) As String
            Return Choose(owner, current, "Video (*.avi;*.wmv;*.mpg;*.mpeg;*.mp4;*.mov;*.qt)|*.avi;*.wmv;*.mpg;*.mpeg;*.mp4;*.mov;*.qt")
        End Function

        ''' <summary>The chosen file in backslash form, "" when cancelled.</summary>
        Private Function Choose(ByVal owner As Control, ByVal current As String, ByVal filter As String) As String
            Using dlg As New OpenFileDialog()
                dlg.Filter = filter & "|All files (*.*)|*.*"
                If current.IndexOf("\") >= 0 Then
                    dlg.InitialDirectory = IO.Path.GetDirectoryName(current)
                    dlg.FileName = IO.Path.GetFileName(current)
                End If
                If dlg.ShowDialog(owner) <> DialogResult.OK Then Return ""
                Return dlg.FileName.Replace("/", "\")
            End Using
        End Function
    End Class

    Public Class FormURL
        Inherits Form
        Public txtURL As New TextBox
        Private m_kernel As LMHypKernelWrp11.CLMKernel

        Public Sub New(ByVal kernel As LMHypKernelWrp11.CLMKernel)
            m_kernel = kernel
            Text = "Web address"
            ClientSize = New Size(420, 70)
            txtURL.SetBounds(8, 8, 404, 20)
            Dim butOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Bounds = New Rectangle(256, 38, 75, 24)}
            Dim butCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Bounds = New Rectangle(337, 38, 75, 24)}
            Controls.AddRange(New Control() {txtURL, butOK, butCancel})
            AcceptButton = butOK
            CancelButton = butCancel
        End Sub
    End Class

    Public Class UCManageNameAndAlt
        Inherits UserControl
        Private lblName As New Label With {.Dock = DockStyle.Fill}

        Public Sub New()
            Controls.Add(lblName)
        End Sub

        Public Sub Init(ByVal kernel As LMHypKernelWrp11.CLMKernel, ByVal obj As LMHypKernelWrp11.CLMObject, ByVal presetName As String)
            lblName.Text = presetName & " name: " & obj.objectname
        End Sub
    End Class

End Namespace
