' Shows one day of a Bible reading plan kept in a SQL Server CE database file and lets the user
' step through days, mark them done, switch the Bible used for the text, copy text and build a new
' plan through the wizard form. LoadReadingPlan reads the file named in g_sReadingFilename and
' sets m_nReadingDay to the first uncompleted day and m_nMaxReadingDays to the last day.
' DisplayReading then renders that day's chapters into the HTML viewer, and IsReadingCompleted
' fills the checkbox. LoadReadingPlan must run before the other two, because they work from the
' day it sets. m_bSkip is raised around every change the code makes to the checkbox or combo
' boxes, so their change handlers do not write completion state or reload the plan. Up and down
' hot keys page the viewer only between Activated and Deactivate.
Option Strict On
Imports System.Text
Imports System.Data.SqlServerCe
Imports System.IO

Public Class ReadingForm
    ''' <summary>
    ''' While True, the checkbox and combo box change handlers exit at once, so code can set those
    ''' controls without writing completion state or loading a plan.
    ''' </summary>
    Public m_bSkip As Boolean = False
    ''' <summary>
    ''' Set by LoadReadingPlan to the first uncompleted day and moved one day at a time by Next and
    ''' Previous; it is 0 after a plan is deleted, and IsReadingCompleted returns False for day 0.
    ''' </summary>
    Public m_nReadingDay As Integer ' the current reading day
    ''' <summary>
    ''' The Day value of the last row by ID, as read by LoadReadingPlan; it is the upper bound for
    ''' Next, the trigger for the completion prompt and the divisor of the progress bar.
    ''' </summary>
    Private m_nMaxReadingDays As Integer ' the max days in reading plan
    ''' <summary>
    ''' Raises UpKeyPress and DownKeyPress; the keys are registered only while this form is active.
    ''' </summary>
    Private HotKeyHandler As New MessageWin

    Public Sub New()
        MyBase.New()
        On Error Resume Next

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        AddHandler HotKeyHandler.UpKeyPress, AddressOf UpKeyPress
        AddHandler HotKeyHandler.DownKeyPress, AddressOf DownKeyPress

        ' Each of the four picture buttons is parented to the form, placed in units multiplied by
        ' g_nResScaler and given the base icon at scale 1 or the 32 icon otherwise; at scale 2 the
        ' OK button covers 436,4 to 476,44.
        Dim PictureButtonNext As PictureButton
        Dim PictureButtonOk As New PictureButton
        Dim PictureButtonPrevious As PictureButton
        Dim PictureButtonWizard As New PictureButton
        PictureButtonPrevious = New PictureButton
        PictureButtonNext = New PictureButton

        With PictureButtonOk
            .Parent = Me
            ' Parent has to be assigned first, because the back colour is copied from it.
            .BackColor = .Parent.BackColor
            .Bounds = New System.Drawing.Rectangle(218 * g_nResScaler, 2 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
            If g_nResScaler = 1 Then
                .BackgroundImage = New Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.ok.ico"))
            Else
                .BackgroundImage = New Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.ok32.ico"))
            End If
            AddHandler .Click, AddressOf PictureButtonOk_Click
        End With

        With PictureButtonWizard
            .Parent = Me
            .BackColor = .Parent.BackColor
            ' The wizard button shares the OK button's column, 26 units lower, so both sit in the
            ' band above the line that Paint draws at 52.
            .Bounds = New System.Drawing.Rectangle(218 * g_nResScaler, 28 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
            If g_nResScaler = 1 Then
                .BackgroundImage = New Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.wizard.ico"))
            Else
                .BackgroundImage = New Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.wizard32.ico"))
            End If
            AddHandler .Click, AddressOf PictureButtonWizard_Click
        End With

        With PictureButtonPrevious
            .Parent = Me
            .BackColor = .Parent.BackColor
            ' Previous and Next sit side by side at x 2 and 22, just under the gray line at 52 and
            ' inside the 80-unit strip that Resize keeps free above the reading panel.
            .Bounds = New System.Drawing.Rectangle(2 * g_nResScaler, 56 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
            If g_nResScaler = 1 Then
                .BackgroundImage = New Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.back.ico"))
            Else
                .BackgroundImage = New Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.back32.ico"))
            End If
            AddHandler .Click, AddressOf PictureButtonPrevious_Click
        End With

        With PictureButtonNext
            .Parent = Me
            .BackColor = .Parent.BackColor
            .Bounds = New System.Drawing.Rectangle(22 * g_nResScaler, 56 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
            If g_nResScaler = 1 Then
                .BackgroundImage = New Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.forward.ico"))
            Else
                .BackgroundImage = New Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.forward32.ico"))
            End If
            AddHandler .Click, AddressOf PictureButtonNext_Click
        End With
    End Sub

#Region " Form Events "

    Private Sub ReadingForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        On Error Resume Next

        ' Registering here and unregistering in Deactivate limits the up/down paging to the time
        ' this form is active.
        HotKeyHandler.RegisterHotKeys()
    End Sub

    Private Sub ReadingForm_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        On Error Resume Next

        HotKeyHandler.UnregisterHotKeys()
    End Sub

    Private Sub ReadingForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        On Error Resume Next

        ' At scale 1 a one-pixel line is drawn; at any other scale a filled band g_nResScaler
        ' pixels tall is drawn instead, so at scale 2 the black separator is a 2-pixel band
        ' starting at y 48.
        If g_nResScaler = 1 Then
            Dim penLine As New Pen(Color.Black)
            e.Graphics.DrawLine(penLine, 0, 24, Me.Width, 24)
            penLine.Dispose()
        Else
            Dim brushLine As New SolidBrush(Color.Black)
            e.Graphics.FillRectangle(brushLine, 0, 24 * g_nResScaler, Me.Width, g_nResScaler)
            brushLine.Dispose()
        End If
        ' The dark gray line at 52 separates the button rows from the Previous/Next row below it.
        If g_nResScaler = 1 Then
            Dim penLine As New Pen(Color.DarkGray)
            e.Graphics.DrawLine(penLine, 0, 52, Me.Width, 52)
            penLine.Dispose()
        Else
            Dim brushLine As New SolidBrush(Color.DarkGray)
            e.Graphics.FillRectangle(brushLine, 0, 52 * g_nResScaler, Me.Width, g_nResScaler)
            brushLine.Dispose()
        End If
    End Sub

    Private Sub ReadingForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        On Error Resume Next
        ' Both controls keep full width and give up 80 scaled units of height to the buttons
        ' above; with scale 1 and a 240x294 client area the panel is 240x214 and the viewer
        ' 242x214.
        PanelReading.Size = New Size(Me.ClientSize.Width, Me.ClientSize.Height - 80 * g_nResScaler)
        HtmlViewerReading.Size = New Size(Me.ClientSize.Width + 2 * g_nResScaler, Me.ClientSize.Height - 80 * g_nResScaler)
    End Sub

#End Region

#Region " Control Events "

    Private Sub CheckBoxCompleted_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxCompleted.CheckStateChanged
        ' The guard comes first, so changes made by code while m_bSkip is set neither save
        ' completion nor raise the prompt.
        If m_bSkip = True Then Exit Sub
        On Error Resume Next

        ' The new state is saved for the current day before the checks below, so unchecking a day
        ' is stored as well.
        CompletedReading(m_nReadingDay, CheckBoxCompleted.Checked)

        ' The prompt appears only when a plan is loaded, the last day is showing and the box has
        ' just been checked.
        If m_nMaxReadingDays <= 0 Then Exit Sub
        If m_nReadingDay <> m_nMaxReadingDays Then Exit Sub
        If CheckBoxCompleted.Checked = False Then Exit Sub
        ' No is the default button. Yes resets the plan and reloads it, which picks the first
        ' uncompleted day again, and No deletes the plan file and clears the form.
        If MessageBox.Show("You have completed this Bible reading plan!  Would you like to reset it and use it again?", _
            "Pocket e-Sword", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
            Application.DoEvents()
            Cursor.Current = Cursors.WaitCursor

            ResetReadingPlan()
            LoadReadingPlan()
            DisplayReading(m_nReadingDay)
            m_bSkip = True
            ' m_bSkip is held around this assignment so the handler is not re-entered and the
            ' state is not written again.
            CheckBoxCompleted.Checked = IsReadingCompleted(m_nReadingDay)
            m_bSkip = False
            PictureBoxReading.Refresh()

            Cursor.Current = Cursors.Default
        Else
            Application.DoEvents()
            ' delete the reading plan
            File.Delete(g_sReadingFilename)

            ' With an empty file name, DisplayReading, IsReadingCompleted and LoadReadingPlan all
            ' return at once, and day 0 shows an unchecked box.
            g_sReadingFilename = ""
            m_nReadingDay = 0
            m_nMaxReadingDays = 0
            m_bSkip = True
            ' The refill happens under m_bSkip so ComboBoxReadings_SelectedIndexChanged does not
            ' try to open a plan while the list changes.
            FillReadingsComboBox(ComboBoxReadings)
            CheckBoxCompleted.Checked = False
            m_bSkip = False

            HtmlViewerReading.Clear()
            PictureBoxReading.Refresh()
        End If
    End Sub

    Private Sub ComboBoxBibles_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxBibles.SelectedIndexChanged
        On Error Resume Next

        If m_bSkip = True Then Exit Sub
        ' An empty key makes the handler do nothing, and choosing the Bible already in use skips
        ' the redraw.
        If g_sReadingBibleKey.Length = 0 Then Exit Sub
        If g_sReadingBibleKey = ComboBoxBibles.Text Then Exit Sub ' don't change it if it didn't change
        g_sReadingBibleKey = ComboBoxBibles.Text

        Application.DoEvents()
        Cursor.Current = Cursors.WaitCursor

        ' The global is updated before this call, so the current day is rebuilt after the Bible
        ' choice changes.
        DisplayReading(m_nReadingDay)

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub ComboBoxReadings_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxReadings.SelectedIndexChanged
        If m_bSkip = True Then Exit Sub
        On Error Resume Next

        ' The plan file is the combo text plus .brp in the application folder, so "One Year" maps
        ' to g_sAppPath\One Year.brp.
        g_sReadingFilename = g_sAppPath & "\" & ComboBoxReadings.Text & ".brp"
        If Not File.Exists(g_sReadingFilename) Then Exit Sub

        Cursor.Current = Cursors.WaitCursor

        ' Loading has to come first, because it sets the day and the day count that the display,
        ' the checkbox and the progress bar use.
        LoadReadingPlan()
        HtmlViewerReading.ClearType = g_bClearType
        HtmlViewerReading.ZoomLevel = CType(g_nHtmlTextSize, Lantaro.Windows.Forms.ZoomLevels)
        DisplayReading(m_nReadingDay)

        m_bSkip = True
        CheckBoxCompleted.Checked = IsReadingCompleted(m_nReadingDay)
        m_bSkip = False
        PictureBoxReading.Refresh()

        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Decides whether Copy is enabled by emptying the clipboard, copying the current selection and
    ''' then testing for it, so opening the menu also places any selection on the clipboard.
    ''' </summary>
    Private Sub ContextMenuPopup_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenuPopup.Popup
        On Error Resume Next
        Dim hWndLayout As IntPtr
        Dim bCopyable As Boolean
        Dim hClipboard As IntPtr
        Dim hWndPanel As IntPtr

        ' empty the clipboard
        OpenClipboard(IntPtr.Zero)
        EmptyClipboard()
        CloseClipboard()

        ' Below major version 5 the viewer's own CopySelection is used; otherwise the selection is
        ' copied from the viewer's inner window.
        If Environment.OSVersion.Version.Major < 5 Then
            HtmlViewerReading.CopySelection()
        Else
            ' get the HTMLViewer handle
            HtmlViewerReading.Capture = True
            ' Capturing the mouse on the viewer makes GetCapture return the viewer's window
            ' handle, and the capture is released at once.
            hWndLayout = GetCapture()
            HtmlViewerReading.Capture = False
            ' Two GW_CHILD steps reach the first child of the first child, and that window is the
            ' one given to SelectionToClipboard and IsSelected.
            hWndPanel = GetWindow(hWndLayout, GW_CHILD)
            hWndPanel = GetWindow(hWndPanel, GW_CHILD)
            ' save the selection to the clipboard
            SelectionToClipboard(hWndPanel)
        End If

        If Environment.OSVersion.Version.Major < 5 Then
            bCopyable = OpenClipboard(IntPtr.Zero)
            hClipboard = GetClipboardData(CF_UNICODETEXT)
            bCopyable = CloseClipboard()
            ' A nonzero handle means Unicode text reached the clipboard after it was emptied
            ' above, so a selection existed.
            bCopyable = CBool(IIf(hClipboard.ToInt32() <> 0, True, False))
        Else
            bCopyable = IsSelected(hWndPanel)
        End If

        If bCopyable = False Then
            MenuItemPopupCopy.Enabled = False
        Else
            MenuItemPopupCopy.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Opens the popup form for a clicked link, passing the link target to GetPopupStrong; a click
    ''' with an empty target does nothing.
    ''' </summary>
    Private Sub HtmlViewerReading_HotSpotClick(ByRef Data As Lantaro.Windows.Forms.HTMLData) Handles HtmlViewerReading.HotSpotClick
        On Error Resume Next
        Dim sTarget As String

        sTarget = Data.szTarget

        ' exit if no data
        If sTarget.Length = 0 Then Exit Sub

        ' make the popup's form
        If FormPopup Is Nothing Then
            ' The popup form is created once and reused for every later click.
            FormPopup = New PopupForm
        End If

        With FormPopup
            .PictureButtonGo.Visible = False
            .ComboBoxResources.Visible = True
            .LabelPopup.Text = sTarget
            ' The popup's own m_bSkip is held while its combo box is filled and set, so its change
            ' handler stays quiet until the content is built here.
            .m_bSkip = True
            FillDictionariesComboBox(.ComboBoxResources, True)
            .ComboBoxResources.Text = g_sPopupStrongKey
            ' When the stored g_sPopupStrongKey is not one of the list items the text stays empty,
            ' so the first item is chosen and written back to the global.
            If .ComboBoxResources.Text.Length = 0 Then
                .ComboBoxResources.SelectedIndex = 0
                g_sPopupStrongKey = .ComboBoxResources.Text
            End If
            .m_bSkip = False
            .HtmlViewerPopup.ClearType = g_bClearType
            .HtmlViewerPopup.ZoomLevel = CType(g_nHtmlTextSize, Lantaro.Windows.Forms.ZoomLevels)
            .HtmlViewerPopup.Clear()
            .HtmlViewerPopup.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}--><!-- .greek {font-size: 150%; color: #0000ff}--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}--><!-- .latin {font-size: 125%; color: #0000ff}--><!-- .yellow {background: #ffff99}--><!-- .olive {background: #ccff99}--><!-- .green {background: #99ffcc}--><!-- .aqua {background: #99ffff}--><!-- .blue {background: #99ccff}--><!-- .violet {background: #ccccff}--><!-- .plum {background: #ffccff}--><!-- .pink {background: #ffcccc}--><!-- .orange {background: #ffcc99}--><!-- .indent1 {margin-left: .125in}--><!-- .indent2 {margin-left: .25in}--><!-- .indent3 {margin-left: .375in}--><!-- .indent4 {margin-left: .5in}--><!-- .indent5 {margin-left: .625in}--><!-- body {font-size: 8pt}--><!-- p {font-size: 8pt}--><!-- i {font-style: italic; color: #666666}--><!-- sup {vertical-align: super; font-size: 75%}--><!-- table {border: thin solid #999999}--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}--></style></head><body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & GetPopupStrong(.LabelPopup.Text, True) & "</body></html>")
        End With

        ' Both globals are set before ShowDialog, which blocks until the popup closes.
        g_PopupType = PopupTypes.ptStrong
        g_PopupParent = PopupParents.ppReading
        ' Only the form being shown carries the title; this form's title is cleared first.
        FormReading.Text = ""
        FormPopup.Text = "Pocket e-Sword"
        FormPopup.ShowDialog()
    End Sub

    Private Sub MenuItemPopupCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemPopupCopy.Click
        On Error Resume Next
        Dim hWndLayout As IntPtr
        Dim hWndPanel As IntPtr

        ' Uses the same two copy paths as ContextMenuPopup_Popup, without emptying the clipboard
        ' first.
        If Environment.OSVersion.Version.Major < 5 Then
            HtmlViewerReading.CopySelection()
        Else
            ' get the HTMLViewer handle
            HtmlViewerReading.Capture = True
            hWndLayout = GetCapture()
            HtmlViewerReading.Capture = False
            hWndPanel = GetWindow(hWndLayout, GW_CHILD)
            hWndPanel = GetWindow(hWndPanel, GW_CHILD)
            ' save the selection to the clipboard
            SelectionToClipboard(hWndPanel)
        End If
    End Sub

    Private Sub MenuItemPopupSelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemPopupSelectAll.Click
        On Error Resume Next

        HtmlViewerReading.SelectAll()
    End Sub

    Private Sub PictureBoxReading_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBoxReading.Paint
        On Error Resume Next
        Dim o As SizeF
        Dim sDays As String
        Dim nWidth As Integer

        ' The bar width is day divided by total, times the box width, rounded by CType; day 91 of
        ' 365 in a 200-pixel box gives 49.86, which becomes 50, and the result is clamped to the
        ' box width.
        nWidth = CType(((m_nReadingDay) / m_nMaxReadingDays) * PictureBoxReading.Width, Integer)
        If nWidth > PictureBoxReading.Width Then nWidth = PictureBoxReading.Width
        Dim brushDone As New SolidBrush(Color.LightGray)
        Dim penBlack As New Pen(Color.Black)
        Dim brushBlack As New SolidBrush(Color.Black)
        Dim fontDays As New Font("Tahoma", 9.0!, FontStyle.Regular)
        ' The fill is inset one pixel top and bottom and is drawn only for a positive width, with
        ' the border drawn over it afterwards.
        If nWidth > 0 Then e.Graphics.FillRectangle(brushDone, 0, 1, nWidth, PictureBoxReading.Height - 2)
        e.Graphics.DrawRectangle(penBlack, 0, 0, PictureBoxReading.Width - 1, PictureBoxReading.Height - 1)

        sDays = CStr(m_nReadingDay) & " of " & CStr(m_nMaxReadingDays)
        o = e.Graphics.MeasureString(sDays, fontDays)
        ' The label is centred by rounding the leftover width and halving it; a 200-pixel box with
        ' text 47.3 wide gives CLng(152.7) = 153, then 153 \ 2 = 76.
        e.Graphics.DrawString(sDays, fontDays, brushBlack, CType(CLng(PictureBoxReading.Width - o.Width) \ 2, Single), 2)
        brushDone.Dispose()
        penBlack.Dispose()
        brushBlack.Dispose()
        fontDays.Dispose()
    End Sub

    Private Sub PictureButtonNext_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error Resume Next

        ' Next stops at m_nMaxReadingDays and Previous stops at day 1, so the day stays within 1
        ' to the last day.
        If m_nReadingDay >= m_nMaxReadingDays Then Exit Sub

        Cursor.Current = Cursors.WaitCursor

        m_nReadingDay += 1
        DisplayReading(m_nReadingDay)

        m_bSkip = True
        ' The checkbox follows the new day under m_bSkip, so moving between days never changes
        ' what is stored.
        CheckBoxCompleted.Checked = IsReadingCompleted(m_nReadingDay)
        m_bSkip = False
        PictureBoxReading.Refresh()

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub PictureButtonOk_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error Resume Next

        FormReading.Text = ""
        FormMain.Text = "Pocket e-Sword"
        ' The form is closed with Cancel as its result after the main form takes back the title.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub PictureButtonPrevious_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error Resume Next

        If m_nReadingDay <= 1 Then Exit Sub

        Cursor.Current = Cursors.WaitCursor

        m_nReadingDay -= 1
        DisplayReading(m_nReadingDay)

        m_bSkip = True
        CheckBoxCompleted.Checked = IsReadingCompleted(m_nReadingDay)
        m_bSkip = False
        PictureBoxReading.Refresh()

        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Resets the wizard form to a plan covering the whole Bible every time, shows it, and on OK
    ''' builds a new .brp plan and selects it.
    ''' </summary>
    Private Sub PictureButtonWizard_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error Resume Next
        Dim bk As BookClass
        Dim k As Integer
        Dim nNode As TreeNode
        Dim ntBible, ntOT, ntNT As TreeNode
        Dim sFilename As String
        Dim nResult As Integer

        If FormWizard Is Nothing Then FormWizard = New WizardForm

        With FormWizard
            .TextBoxName.Text = ""

            .m_bSkip = True

            ' populate the list with checkboxes
            With .TreeViewWizard
                .BeginUpdate()
                .Nodes.Clear()
                .CheckBoxes = True
                ' Mono draws each check box inside the indent, so the indent makes room for it
                ' before the name.
                .Indent = 16
                ntBible = .Nodes.Add("Bible")
                ntBible.Tag = "Bible"
                ntBible.Checked = True
            End With

            ' add the OT books
            ntOT = ntBible.Nodes.Add("Old Testament")
            ntOT.Tag = "OT"
            ntOT.Checked = True
            ' Books is read from zero, so OT books 1-39 come from indices 0-38 and NT books 40-66
            ' from indices 39-65; each node's Tag holds the book abbreviation.
            For k = 1 To 39
                bk = Books(k - 1)
                nNode = ntOT.Nodes.Add(bk.Description)
                nNode.Tag = bk.Abbreviation
                nNode.Checked = True
            Next k

            ' add the NT books
            ntNT = ntBible.Nodes.Add("New Testament")
            ntNT.Tag = "NT"
            ntNT.Checked = True
            For k = 40 To 66
                bk = Books(k - 1)
                nNode = ntNT.Nodes.Add(bk.Description)
                nNode.Tag = bk.Abbreviation
                nNode.Checked = True
            Next k

            ' expand the Bible node
            ntBible.Expand()
            .TreeViewWizard.EndUpdate()

            ' These starting values match the defaults set above: 1189 chapters for the 66 checked
            ' books, 7 reading days for the seven checked boxes and 52 weeks for one year.
            .m_nTotalChapters = 1189

            ' check the work days
            .CheckBoxSunday.Checked = True
            .CheckBoxMonday.Checked = True
            .CheckBoxTuesday.Checked = True
            .CheckBoxWednesday.Checked = True
            .CheckBoxThursday.Checked = True
            .CheckBoxFriday.Checked = True
            .CheckBoxSaturday.Checked = True
            .m_nReadingDays = 7

            ' select 1 year
            .RadioButton1Year.Checked = True
            .m_nPlanWeeks = 52

            ' ReadingPlanDetails runs once, after m_bSkip is lowered, so it works from the
            ' complete set of defaults.
            .m_bSkip = False
            .ReadingPlanDetails()

            .Menu = Nothing
        End With

        FormReading.Text = ""
        FormWizard.Text = "Pocket e-Sword"
        nResult = CType(FormWizard.ShowDialog(), Integer)
        ' Anything but OK leaves the current plan as it is.
        If nResult <> DialogResult.OK Then Exit Sub

        With FormWizard
            ' The trimmed name becomes the file name, and an existing plan with that name is
            ' replaced.
            sFilename = g_sAppPath & "\" & .TextBoxName.Text.Trim & ".brp"

            ' delete it if it exists
            If File.Exists(sFilename) = True Then Call File.Delete(sFilename)

            ' create the reading plan database
            CreateReadingPlanDatabase(sFilename)
            ' When the database file was not created, no plan is built and the combo box is left
            ' unchanged.
            If File.Exists(sFilename) = False Then Exit Sub

            ' make the reading plan db
            .BuildReadingPlan(sFilename)

            m_bSkip = True
            FillReadingsComboBox(ComboBoxReadings)
            m_bSkip = False
            ' Setting Text is left outside the m_bSkip guard, so when the name matches an item the
            ' selection change handler loads and displays the new plan.
            ComboBoxReadings.Text = Path.GetFileNameWithoutExtension(sFilename)
        End With
    End Sub

    ''' <summary>
    ''' Each Readings row for the day names a book and a chapter range, and every chapter in that
    ''' range is appended in ID order; a row with Book 1 and chapters 1 to 3 appends three chapters
    ''' from GetReadingPlanText.
    ''' </summary>
    Public Sub DisplayReading(ByVal nDay As Integer)
        Dim Cnxn As SqlCeConnection
        Dim oReader As SqlCeDataReader
        Dim Sql As String
        Dim Cmnd As New SqlCeCommand
        Dim k As Integer
        Dim nBook As Integer
        Dim nEndChapter As Integer
        Dim nStartChapter As Integer
        Dim sbReading As New System.Text.StringBuilder(4096)

        ' With no plan, the method returns before the viewer is touched, so the previous text
        ' stays on screen.
        If g_sReadingFilename.Length = 0 Then Exit Sub
        If Not File.Exists(g_sReadingFilename) Then Exit Sub

        Dim sConnectionString As String = _
            "Persist Security Info=False; Data Source=" & g_sReadingFilename & ""
        Try
            ' This loop retries the whole read whenever SqlCeExceptionTryAgain accepts the
            ' exception; any other error ends the loop, and whatever text was gathered so far is
            ' still displayed.
            Do
                Try
                    Cnxn = New SqlCeConnection(sConnectionString)
                    Cnxn.Open()

                    ' open the reading plan table
                    Sql = "SELECT * FROM Readings WHERE Day = " & nDay & " ORDER BY ID"
                    Cmnd = New SqlCeCommand(Sql, Cnxn)
                    oReader = Cmnd.ExecuteReader(CommandBehavior.SingleResult)

                    ' loop thru all the chapters
                    Do While oReader.Read()
                        nBook = CType(oReader("Book"), Integer)
                        nStartChapter = CType(oReader("StartChapter"), Integer)
                        nEndChapter = CType(oReader("EndChapter"), Integer)
                        For k = nStartChapter To nEndChapter
                            sbReading.Append(GetReadingPlanText(nBook, k))
                        Next k
                    Loop

                    Exit Do
                Catch oException As Exception
                    If SqlCeExceptionTryAgain(oException) = True Then
                        If Not oReader Is Nothing Then oReader.Close()
                        If Not Cnxn Is Nothing Then Cnxn.Close()
                        ' The buffer is emptied so the retry does not append the same chapters a
                        ' second time.
                        sbReading.Remove(0, sbReading.Length)
                        Continue Do
                    End If
                    Exit Do
                End Try
            Loop
        Finally
            If Not oReader Is Nothing Then oReader.Close()
            If Not Cnxn Is Nothing Then Cnxn.Close()
        End Try

        ' Disposal follows the Finally block, which has already closed the reader and connection
        ' on every path.
        If Not Cmnd Is Nothing Then Cmnd.Dispose()
        If Not oReader Is Nothing Then oReader.Dispose()
        If Not Cnxn Is Nothing Then Cnxn.Dispose()

        ' The page is rebuilt with the same inline style sheet that the Strong's popup uses,
        ' followed by g_sBaseFont and the gathered chapter text.
        HtmlViewerReading.Clear()
        HtmlViewerReading.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}--><!-- .greek {font-size: 150%; color: #0000ff}--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}--><!-- .latin {font-size: 125%; color: #0000ff}--><!-- .yellow {background: #ffff99}--><!-- .olive {background: #ccff99}--><!-- .green {background: #99ffcc}--><!-- .aqua {background: #99ffff}--><!-- .blue {background: #99ccff}--><!-- .violet {background: #ccccff}--><!-- .plum {background: #ffccff}--><!-- .pink {background: #ffcccc}--><!-- .orange {background: #ffcc99}--><!-- .indent1 {margin-left: .125in}--><!-- .indent2 {margin-left: .25in}--><!-- .indent3 {margin-left: .375in}--><!-- .indent4 {margin-left: .5in}--><!-- .indent5 {margin-left: .625in}--><!-- body {font-size: 8pt}--><!-- p {font-size: 8pt}--><!-- i {font-style: italic; color: #666666}--><!-- sup {vertical-align: super; font-size: 75%}--><!-- table {border: thin solid #999999}--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}--></style></head><body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & sbReading.ToString() & "</body></html>")
    End Sub

    ''' <summary>
    ''' Pages the reading down when HotKeyHandler reports the down key.
    ''' </summary>
    Private Sub DownKeyPress(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error Resume Next

        HtmlViewerReading.PageDown()
    End Sub

#End Region

#Region " Reading Plan Subs "

    ''' <summary>
    ''' Returns the Completed flag of the first row ExecuteScalar finds for the day; with no plan, a
    ''' missing file, day 0 or an error that is not retried, the function's default False is
    ''' returned.
    ''' </summary>
    Public Function IsReadingCompleted(ByVal nDay As Integer) As Boolean
        Dim Cnxn As SqlCeConnection
        Dim Sql As String
        Dim Cmnd As New SqlCeCommand

        If g_sReadingFilename.Length = 0 Then Exit Function
        If Not File.Exists(g_sReadingFilename) Then Exit Function
        If nDay = 0 Then Exit Function

        Dim sConnectionString As String = _
            "Persist Security Info=False; Data Source=" & g_sReadingFilename & ""
        Try
            Do
                Try
                    Cnxn = New SqlCeConnection(sConnectionString)
                    Cnxn.Open()

                    ' open the reading plan table
                    Sql = "SELECT Completed FROM Readings WHERE Day = " & nDay
                    Cmnd = New SqlCeCommand(Sql, Cnxn)
                    IsReadingCompleted = CBool(Cmnd.ExecuteScalar())
                    Exit Do
                Catch oException As Exception
                    ' Only the connection is closed before a retry; the loop then opens a fresh
                    ' one.
                    If SqlCeExceptionTryAgain(oException) = True Then
                        If Not Cnxn Is Nothing Then Cnxn.Close()
                        Continue Do
                    End If
                    Exit Do
                End Try
            Loop
        Finally
            If Not Cnxn Is Nothing Then Cnxn.Close()
        End Try

        If Not Cmnd Is Nothing Then Cmnd.Dispose()
        If Not Cnxn Is Nothing Then Cnxn.Dispose()
    End Function

    ''' <summary>
    ''' Sets m_nReadingDay to the Day of the first uncompleted row by ID and m_nMaxReadingDays to
    ''' the Day of the last row; for rows of days 1 to 365 with days 1 to 90 completed, this gives
    ''' day 91 of 365.
    ''' </summary>
    Public Sub LoadReadingPlan()
        Dim Cnxn As SqlCeConnection
        Dim oReader As SqlCeDataReader
        Dim Sql As String
        Dim Cmnd As New SqlCeCommand

        If g_sReadingFilename.Length = 0 Then Exit Sub
        If Not File.Exists(g_sReadingFilename) Then Exit Sub

        Dim sConnectionString As String = _
            "Persist Security Info=False; Data Source=" & g_sReadingFilename & ""
        Try
            Do
                Try
                    Cnxn = New SqlCeConnection(sConnectionString)
                    Cnxn.Open()

                    ' open the reading plan table to get the current day
                    Sql = "SELECT * FROM Readings WHERE Completed = 0 ORDER BY ID"
                    Cmnd = New SqlCeCommand(Sql, Cnxn)
                    oReader = Cmnd.ExecuteReader(CommandBehavior.SingleResult)
                    ' When every row is completed, Read finds nothing and the Day lookup raises,
                    ' which sends control to the Catch below and leaves both counts as they were.
                    oReader.Read()
                    m_nReadingDay = CType(oReader("Day"), Integer)
                    oReader.Close()

                    ' open the reading plan table to get the number of days
                    Sql = "SELECT * FROM Readings ORDER BY ID"
                    ' The same command object is reused with new text after the first reader is
                    ' closed.
                    Cmnd.CommandText = Sql
                    oReader = Cmnd.ExecuteReader(CommandBehavior.SingleResult)
                    ' Every row is walked and the last Day value read is kept, so the count
                    ' follows the row with the highest ID.
                    Do While oReader.Read()
                        m_nMaxReadingDays = CType(oReader("Day"), Integer)
                    Loop

                    Exit Do
                Catch oException As Exception
                    If SqlCeExceptionTryAgain(oException) = True Then
                        If Not oReader Is Nothing Then oReader.Close()
                        If Not Cnxn Is Nothing Then Cnxn.Close()
                        Continue Do
                    End If
                    ' Errors that are not retried are reported with the file name, and the loop
                    ' then ends.
                    MessageBox.Show("Error loading '" & g_sReadingFilename & "'.", _
                        "Pocket e-Sword", MessageBoxButtons.OK, _
                        MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)
                    Exit Do
                End Try
            Loop
        Finally
            If Not oReader Is Nothing Then oReader.Close()
            If Not Cnxn Is Nothing Then Cnxn.Close()
        End Try

        If Not Cmnd Is Nothing Then Cmnd.Dispose()
        If Not oReader Is Nothing Then oReader.Dispose()
        If Not Cnxn Is Nothing Then Cnxn.Dispose()
    End Sub

#End Region

    ''' <summary>
    ''' Pages the reading up when HotKeyHandler reports the up key.
    ''' </summary>
    Private Sub UpKeyPress(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error Resume Next

        HtmlViewerReading.PageUp()
    End Sub

End Class
