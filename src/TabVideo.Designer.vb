<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TabVideo
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PanelName As System.Windows.Forms.Panel
    Friend WithEvents UcManageNameAndAlt1 As LMWebCreatorKernelRes11.UCManageNameAndAlt

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TabVideo))
        Me.panPreview2 = New System.Windows.Forms.Panel()
        Me.panPreview = New System.Windows.Forms.Panel()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.butUrl = New System.Windows.Forms.Button()
        Me.ImageUtilList = New System.Windows.Forms.ImageList(Me.components)
        Me.txtFilename = New LMUtilRes11.LMPathBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.btnSelFromLib = New System.Windows.Forms.Button()
        Me.butFNSelUp = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PanelSetting = New System.Windows.Forms.Panel()
        Me.chkControlBar = New System.Windows.Forms.CheckBox()
        Me.chkLoop = New System.Windows.Forms.CheckBox()
        Me.ComboQuality = New System.Windows.Forms.ComboBox()
        Me.LabelQuality = New System.Windows.Forms.Label()
        Me.chkAutoStart = New System.Windows.Forms.CheckBox()
        Me.RadioQuickTime = New System.Windows.Forms.RadioButton()
        Me.RadioWMP = New System.Windows.Forms.RadioButton()
        Me.RadioFlashVideo = New System.Windows.Forms.RadioButton()
        Me.RadioHTML5Video = New System.Windows.Forms.RadioButton()
        Me.chkContextMenu = New System.Windows.Forms.CheckBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.PanelName = New System.Windows.Forms.Panel()
        Me.UcManageNameAndAlt1 = New LMWebCreatorKernelRes11.UCManageNameAndAlt()
        Me.panPreview2.SuspendLayout()
        Me.PanelSetting.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.PanelName.SuspendLayout()
        Me.SuspendLayout()
        '
        'panPreview2
        '
        Me.panPreview2.Controls.Add(Me.panPreview)
        Me.panPreview2.Controls.Add(Me.Label40)
        resources.ApplyResources(Me.panPreview2, "panPreview2")
        Me.panPreview2.Name = "panPreview2"
        '
        'panPreview
        '
        Me.panPreview.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.panPreview, "panPreview")
        Me.panPreview.Name = "panPreview"
        '
        'Label40
        '
        resources.ApplyResources(Me.Label40, "Label40")
        Me.Label40.Name = "Label40"
        '
        'butUrl
        '
        resources.ApplyResources(Me.butUrl, "butUrl")
        Me.butUrl.ForeColor = System.Drawing.SystemColors.Control
        Me.butUrl.ImageList = Me.ImageUtilList
        Me.butUrl.Name = "butUrl"
        Me.ToolTip1.SetToolTip(Me.butUrl, resources.GetString("butUrl.ToolTip"))
        '
        'ImageUtilList
        '
        Me.ImageUtilList.ImageStream = CType(resources.GetObject("ImageUtilList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageUtilList.TransparentColor = System.Drawing.Color.Fuchsia
        Me.ImageUtilList.Images.SetKeyName(0, "")
        Me.ImageUtilList.Images.SetKeyName(1, "")
        Me.ImageUtilList.Images.SetKeyName(2, "")
        Me.ImageUtilList.Images.SetKeyName(3, "")
        Me.ImageUtilList.Images.SetKeyName(4, "")
        Me.ImageUtilList.Images.SetKeyName(5, "")
        '
        'txtFilename
        '
        resources.ApplyResources(Me.txtFilename, "txtFilename")
        Me.txtFilename.Name = "txtFilename"
        '
        'Label35
        '
        resources.ApplyResources(Me.Label35, "Label35")
        Me.Label35.Name = "Label35"
        '
        'btnSelFromLib
        '
        resources.ApplyResources(Me.btnSelFromLib, "btnSelFromLib")
        Me.btnSelFromLib.ForeColor = System.Drawing.SystemColors.Control
        Me.btnSelFromLib.ImageList = Me.ImageUtilList
        Me.btnSelFromLib.Name = "btnSelFromLib"
        Me.ToolTip1.SetToolTip(Me.btnSelFromLib, resources.GetString("btnSelFromLib.ToolTip"))
        '
        'butFNSelUp
        '
        resources.ApplyResources(Me.butFNSelUp, "butFNSelUp")
        Me.butFNSelUp.ForeColor = System.Drawing.SystemColors.Control
        Me.butFNSelUp.ImageList = Me.ImageUtilList
        Me.butFNSelUp.Name = "butFNSelUp"
        Me.ToolTip1.SetToolTip(Me.butFNSelUp, resources.GetString("butFNSelUp.ToolTip"))
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'PanelSetting
        '
        Me.PanelSetting.Controls.Add(Me.chkControlBar)
        Me.PanelSetting.Controls.Add(Me.chkLoop)
        Me.PanelSetting.Controls.Add(Me.ComboQuality)
        Me.PanelSetting.Controls.Add(Me.LabelQuality)
        Me.PanelSetting.Controls.Add(Me.chkAutoStart)
        Me.PanelSetting.Controls.Add(Me.RadioQuickTime)
        Me.PanelSetting.Controls.Add(Me.RadioWMP)
        Me.PanelSetting.Controls.Add(Me.RadioFlashVideo)
        Me.PanelSetting.Controls.Add(Me.RadioHTML5Video)
        Me.PanelSetting.Controls.Add(Me.chkContextMenu)
        resources.ApplyResources(Me.PanelSetting, "PanelSetting")
        Me.PanelSetting.Name = "PanelSetting"
        '
        'chkControlBar
        '
        resources.ApplyResources(Me.chkControlBar, "chkControlBar")
        Me.chkControlBar.Name = "chkControlBar"
        '
        'chkLoop
        '
        resources.ApplyResources(Me.chkLoop, "chkLoop")
        Me.chkLoop.Name = "chkLoop"
        '
        'ComboQuality
        '
        Me.ComboQuality.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.ComboQuality, "ComboQuality")
        Me.ComboQuality.Items.AddRange(New Object() {resources.GetString("ComboQuality.Items"), resources.GetString("ComboQuality.Items1"), resources.GetString("ComboQuality.Items2")})
        Me.ComboQuality.Name = "ComboQuality"
        '
        'LabelQuality
        '
        resources.ApplyResources(Me.LabelQuality, "LabelQuality")
        Me.LabelQuality.Name = "LabelQuality"
        '
        'chkAutoStart
        '
        resources.ApplyResources(Me.chkAutoStart, "chkAutoStart")
        Me.chkAutoStart.Name = "chkAutoStart"
        '
        'RadioQuickTime
        '
        resources.ApplyResources(Me.RadioQuickTime, "RadioQuickTime")
        Me.RadioQuickTime.Name = "RadioQuickTime"
        '
        'RadioWMP
        '
        resources.ApplyResources(Me.RadioWMP, "RadioWMP")
        Me.RadioWMP.Name = "RadioWMP"
        '
        'RadioFlashVideo
        '
        resources.ApplyResources(Me.RadioFlashVideo, "RadioFlashVideo")
        Me.RadioFlashVideo.Name = "RadioFlashVideo"
        '
        'RadioHTML5Video
        '
        resources.ApplyResources(Me.RadioHTML5Video, "RadioHTML5Video")
        Me.RadioHTML5Video.Name = "RadioHTML5Video"
        '
        'chkContextMenu
        '
        resources.ApplyResources(Me.chkContextMenu, "chkContextMenu")
        Me.chkContextMenu.Name = "chkContextMenu"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.panPreview2)
        Me.Panel1.Controls.Add(Me.butFNSelUp)
        Me.Panel1.Controls.Add(Me.butUrl)
        Me.Panel1.Controls.Add(Me.btnSelFromLib)
        Me.Panel1.Controls.Add(Me.txtFilename)
        Me.Panel1.Controls.Add(Me.PanelSetting)
        Me.Panel1.Controls.Add(Me.Label35)
        Me.Panel1.Controls.Add(Me.Label1)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'PanelName
        '
        Me.PanelName.Controls.Add(Me.UcManageNameAndAlt1)
        resources.ApplyResources(Me.PanelName, "PanelName")
        Me.PanelName.Name = "PanelName"
        '
        'UcManageNameAndAlt1
        '
        resources.ApplyResources(Me.UcManageNameAndAlt1, "UcManageNameAndAlt1")
        Me.UcManageNameAndAlt1.Name = "UcManageNameAndAlt1"
        '
        'TabVideo
        '
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.PanelName)
        resources.ApplyResources(Me, "$this")
        Me.Name = "TabVideo"
        Me.panPreview2.ResumeLayout(False)
        Me.panPreview2.PerformLayout()
        Me.PanelSetting.ResumeLayout(False)
        Me.PanelSetting.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.PanelName.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents RadioHTML5Video As System.Windows.Forms.RadioButton
    Friend WithEvents RadioFlashVideo As System.Windows.Forms.RadioButton
    Friend WithEvents RadioQuickTime As System.Windows.Forms.RadioButton
    Friend WithEvents RadioWMP As System.Windows.Forms.RadioButton
    Friend WithEvents chkLoop As System.Windows.Forms.CheckBox
    Friend WithEvents chkControlBar As System.Windows.Forms.CheckBox
    Friend WithEvents chkContextMenu As System.Windows.Forms.CheckBox
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents btnSelFromLib As System.Windows.Forms.Button
    Friend WithEvents butFNSelUp As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents txtFilename As LMUtilRes11.LMPathBox
    Friend WithEvents PanelSetting As System.Windows.Forms.Panel
    Friend WithEvents LabelQuality As System.Windows.Forms.Label
    Friend WithEvents chkAutoStart As System.Windows.Forms.CheckBox
    Friend WithEvents panPreview As System.Windows.Forms.Panel
    Friend WithEvents ImageUtilList As System.Windows.Forms.ImageList
    Friend WithEvents ComboQuality As System.Windows.Forms.ComboBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents butUrl As System.Windows.Forms.Button
    Friend WithEvents panPreview2 As System.Windows.Forms.Panel

End Class
