''' <summary>
''' Shows the application's folders as a tree in a dialog and hands back the folder the user picks.
''' The caller runs FillFolderTreeView on a root node, which walks the directories depth-first, tags
''' each node with its full path and records the node matching g_sResourcePath in m_nodSelected.
''' Both buttons restore the FormResource and FormMain captions and close with a DialogResult. OK
''' first copies the tree's current selection into m_nodSelected, so the caller reads the choice
''' from that field once the dialog returns.
''' </summary>
Public Class ResourceForm

    ''' <summary>
    ''' Set by FillFolderTreeView to the node whose full path equals g_sResourcePath, so the caller
    ''' can preselect it; it stays Nothing when no folder matches. OK sets it to the chosen node.
    ''' </summary>
    Public m_nodSelected As TreeNode

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The OK button lives only in this local variable; setting Parent adds it to the form's
        ' controls, which keeps it alive.
        Dim PictureButtonOk As New PictureButton
        With PictureButtonCancel
            .Parent = Me
            .BackColor = .Parent.BackColor
            ' Cancel sits at x=198 and OK at x=218, each 20 units square, all multiplied by
            ' g_nResScaler so a scaler of 2 gives 40-pixel buttons.
            .Bounds = New Rectangle(198 * g_nResScaler, 2 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
            If g_nResScaler = 1 Then
                .BackgroundImage = New System.Drawing.Icon(Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.cancel.ico"))
            Else
                .BackgroundImage = New System.Drawing.Icon(Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.cancel32.ico"))
            End If
            AddHandler .Click, AddressOf PictureButtonCancel_Click
        End With
        With PictureButtonOk
            .Parent = Me
            .BackColor = .Parent.BackColor
            .Bounds = New Rectangle(218 * g_nResScaler, 2 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
            If g_nResScaler = 1 Then
                .BackgroundImage = New System.Drawing.Icon(Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.ok.ico"))
            Else
                .BackgroundImage = New System.Drawing.Icon(Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.ok32.ico"))
            End If
            AddHandler .Click, AddressOf PictureButtonOk_Click
        End With
    End Sub


    ''' <summary>
    ''' Draws the separator under the button row at y=24 units, matching the 24-unit band the
    ''' buttons occupy.
    ''' </summary>
    Private Sub ResourceForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint

        If g_nResScaler = 1 Then
            Using penLine As New Pen(Color.Black)
                e.Graphics.DrawLine(penLine, 0, 24, Me.Width, 24)
            End Using
        Else
            ' Above scale 1 a single line would stay one pixel thick, so a filled band
            ' g_nResScaler tall is drawn instead; scaler 2 gives a 2-pixel band at y=48.
            Using brushLine As New SolidBrush(Color.Black)
                e.Graphics.FillRectangle(brushLine, 0, 24 * g_nResScaler, Me.Width, g_nResScaler)
            End Using
        End If

    End Sub


    Private Sub ResourceForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Any error while resizing is ignored so the event never stops the form.
        On Error Resume Next
        With TreeViewExplorer

            ' The tree keeps an 8-unit horizontal and 32-unit vertical margin; with scaler 2 and a
            ' 480x600 client area it becomes 464x536.
            .Size = New Size(Me.ClientSize.Width - 8 * g_nResScaler, Me.ClientSize.Height - 32 * g_nResScaler)
        End With
    End Sub

    Private Sub PictureButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        FormResource.Text = ""
        FormMain.Text = "Pocket e-Sword"
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub PictureButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Overwrites any folder FillFolderTreeView preselected, and becomes Nothing when the tree
        ' has no selection.
        m_nodSelected = TreeViewExplorer.SelectedNode
        FormResource.Text = ""
        FormMain.Text = "Pocket e-Sword"
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    ''' <summary>
    ''' Adds one child node per subfolder of dir under node, then recurses into it, so the whole
    ''' subtree is built before the next sibling.
    ''' </summary>
    Public Sub FillFolderTreeView(ByVal node As TreeNode, ByVal dir As String)
        ' If GetDirectories raises an error, execution resumes with sub_nodes still Nothing, and
        ' the check below ends this branch quietly.
        On Error Resume Next
        Dim cur_node As TreeNode
        Dim dir_info As System.IO.DirectoryInfo
        Dim sub_nodes() As String
        Dim sFolderName As String

        ' Display subfolders.
        sub_nodes = System.IO.Directory.GetDirectories(dir)
        If sub_nodes Is Nothing Then Exit Sub
        If sub_nodes.Length > 0 Then
            For Each sub_node As String In sub_nodes
                dir_info = New System.IO.DirectoryInfo(sub_node)
                sFolderName = System.IO.Path.GetFileName(sub_node)
                cur_node = New TreeNode(sFolderName)
                cur_node.Tag = sub_node
                ' Folders carrying the Temporary attribute get image 1 in the tree's image list;
                ' all others get image 0.
                If (dir_info.Attributes And IO.FileAttributes.Temporary) = IO.FileAttributes.Temporary Then
                    cur_node.ImageIndex = 1
                    cur_node.SelectedImageIndex = 1
                Else
                    cur_node.ImageIndex = 0
                    cur_node.SelectedImageIndex = 0
                End If
                node.Nodes.Add(cur_node)
                ' An exact string match of the full path; if several nodes matched, the last one
                ' visited would win.
                If cur_node.Tag = g_sResourcePath Then m_nodSelected = cur_node
                FillFolderTreeView(cur_node, sub_node)
            Next
        End If
    End Sub
End Class
