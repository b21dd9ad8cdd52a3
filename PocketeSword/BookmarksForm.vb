' Lists the bookmarks of one chosen collection from a SQL Server CE database file and lets the
' user remove single bookmarks, empty a collection, or add and delete whole collections. The
' constructor builds picture buttons sized by g_nResScaler: two close buttons at the top and a
' header pair over the collections combo box. Pressing add swaps that pair for a text box with its
' own cancel/ok pair in the same spots. Picking a collection stores its title in
' g_sBookmarkCollectionKey and reloads the list through FillBookmarksListView, which reads rows by
' CollectionID and retries while SqlCeExceptionTryAgain allows. The three closing handlers clear
' FormBookmarks.Text, set FormMain.Text and end with DialogResult Yes, OK or Cancel.
Option Explicit On 
Option Strict On

Imports System.Data.SqlServerCe
Imports System.IO

Imports Microsoft.WindowsCE.Forms

Partial Public Class BookmarksForm

	''' <summary>
	''' Kept as fields, unlike the two close buttons, because the click handlers later show and hide
	''' these two pairs.
	''' </summary>
	Private PictureButtonAdd As New PictureButton
	Private PictureButtonDelete As New PictureButton
	Private PictureButtonCollectionCancel As New PictureButton
	Private PictureButtonCollectionOk As New PictureButton

	Public Sub New()
		MyBase.New()

		' With Resume Next, a step that fails, such as a missing icon resource, is skipped and
		' construction carries on.
		On Error Resume Next

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

		Dim newBitmap As New PictureButton
		Dim newBitmap1 As New PictureButton


		' These two close buttons are reachable only through Parent and their Click handlers;
		' nothing later hides or moves them.
		With newBitmap
			.Parent = Me
			.BackColor = .Parent.BackColor
			' Bounds are base units times g_nResScaler, so with a scaler of 2 this button sits at
			' x 396, y 4 and is 40 by 40.
			.Bounds = New Rectangle(198 * g_nResScaler, 2 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
			' Only a scaler of exactly 1 loads the small icon; any other value loads the 32
			' variant.
			If g_nResScaler = 1 Then
				.BackgroundImage = New Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.cancel.ico"))
			Else
				.BackgroundImage = New Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.cancel32.ico"))
			End If
			AddHandler .Click, AddressOf Me.PictureButtonCancel_Click
		End With
		With newBitmap1
			.Parent = Me
			.BackColor = .Parent.BackColor
			.Bounds = New Rectangle(218 * g_nResScaler, 2 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
			If g_nResScaler = 1 Then
				.BackgroundImage = New Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.ok.ico"))
			Else
				.BackgroundImage = New Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.ok32.ico"))
			End If
			AddHandler .Click, AddressOf Me.PictureButtonOk_Click
		End With

		With PictureButtonDelete
			.Parent = Me
			.BackColor = .Parent.BackColor
			.Bounds = New Rectangle(198 * g_nResScaler, 28 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
			If g_nResScaler = 1 Then
				.BackgroundImage = New Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.delete.ico"))
			Else
				.BackgroundImage = New Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.delete32.ico"))
			End If
			AddHandler .Click, AddressOf Me.PictureButtonDelete_Click
		End With
		With PictureButtonAdd
			.Parent = Me
			.BackColor = .Parent.BackColor
			.Bounds = New Rectangle(218 * g_nResScaler, 28 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
			If g_nResScaler = 1 Then
				.BackgroundImage = New Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.add.ico"))
			Else
				.BackgroundImage = New Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.add32.ico"))
			End If
			AddHandler .Click, AddressOf Me.PictureButtonAdd_Click
		End With

		' This pair takes the same rectangles as the delete/add pair and starts hidden; the
		' handlers show one pair at a time.
		With PictureButtonCollectionCancel
			.Parent = Me
			.BackColor = .Parent.BackColor
			.Bounds = New Rectangle(198 * g_nResScaler, 28 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
			If g_nResScaler = 1 Then
				.BackgroundImage = New Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.cancel.ico"))
			Else
				.BackgroundImage = New Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.cancel32.ico"))
			End If
			.Visible = False
			AddHandler .Click, AddressOf Me.PictureButtonCollectionCancel_Click
		End With
		With PictureButtonCollectionOk
			.Parent = Me
			.BackColor = .Parent.BackColor
			.Bounds = New Rectangle(218 * g_nResScaler, 28 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
			If g_nResScaler = 1 Then
				.BackgroundImage = New Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.ok.ico"))
			Else
				.BackgroundImage = New Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.ok32.ico"))
			End If
			.Visible = False
			AddHandler .Click, AddressOf Me.PictureButtonCollectionOk_Click
		End With

	End Sub

	''' <summary>
	''' Draws two separators, black at y 24 under the close buttons and dark gray at y 52 under the
	''' collection row. At scaler 1 each is a one-pixel line. Otherwise it is a filled strip
	''' g_nResScaler pixels high, so on scaler 2 the strips are 2 pixels high at y 48 and y 104.
	''' </summary>
	Private Sub BookmarksForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint

		On Error Resume Next

		If g_nResScaler = 1 Then
			Dim penLine As New Pen(Color.Black)
			e.Graphics.DrawLine(penLine, 0, 24, Me.Width, 24)
			penLine.Dispose()
		Else
			Dim brushLine As New SolidBrush(Color.Black)
			e.Graphics.FillRectangle(brushLine, 0, 24 * g_nResScaler, Me.Width, g_nResScaler)
			brushLine.Dispose()
		End If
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

	''' <summary>
	''' Handles Load as well as Resize, so the layout is set before the form first shows. The
	''' buttons sit 24 units above the bottom, and the list is 8 units narrower and 84 units shorter
	''' than the client area; a 240 by 320 client on scaler 1 gives a 232 by 236 list.
	''' </summary>
	Private Sub BookmarksForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize, MyBase.Load

		On Error Resume Next

		Me.ButtonAdd.Top = Me.ClientSize.Height - 24 * g_nResScaler
		Me.ButtonDelete.Top = Me.ClientSize.Height - 24 * g_nResScaler
		Me.ButtonReset.Top = Me.ClientSize.Height - 24 * g_nResScaler
		Me.ListViewBookmarks.Size = New Size(Me.ClientSize.Width - 8 * g_nResScaler, Me.ClientSize.Height - 84 * g_nResScaler)

	End Sub


	''' <summary>
	''' Nothing is stored here; the form only closes with DialogResult.Yes, after the same title
	''' changes as the other closing handlers.
	''' </summary>
	Private Sub ButtonAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAdd.Click

		On Error Resume Next

		FormBookmarks.Text = ""
		FormMain.Text = "Pocket e-Sword"
		Me.DialogResult = DialogResult.Yes
		Me.Close()

	End Sub

	Private Sub ButtonDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDelete.Click

		On Error Resume Next

		Dim Item As ListViewItemExt
		Dim nBookmarkID As Integer

		' Only the first selected item is handled. Its Tag holds the bookmark ID that
		' FillBookmarksListView stored as text.
		If ListViewBookmarks.SelectedIndices.Count > 0 Then
			Item = DirectCast(ListViewBookmarks.Items(ListViewBookmarks.SelectedIndices(0)), ListViewItemExt)
			nBookmarkID = CInt(Item.Tag)
			' The item leaves the list only when DeleteBookmark reports success, so a failed
			' delete stays visible.
			If DeleteBookmark(nBookmarkID) Then
				ListViewBookmarks.Items.Remove(Item)
			End If
		End If

	End Sub

	Private Sub ButtonReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonReset.Click

		On Error Resume Next

		Dim nCollectionID As Integer
		Dim Collection As CollectionClass
		Dim nResponse As Integer

		' Button2 (No) is the default, so a careless confirm keeps the bookmarks.
		nResponse = MessageBox.Show("Are you sure you want to reset this bookmark collection?", "Pocket e-Sword", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)

		If nResponse = (DialogResult.Yes) Then
			Collection = DirectCast(ComboBoxCollections.SelectedItem, CollectionClass)
			nCollectionID = Collection.ID
			' Acts on the collection selected in the combo box; the list is emptied only after
			' DeleteAllBookmarks succeeds.
			If DeleteAllBookmarks(nCollectionID) Then
				Do While ListViewBookmarks.Items.Count > 0
					ListViewBookmarks.Items.RemoveAt(0)
				Loop
			End If
		End If

	End Sub

	Private Sub ComboBoxCollections_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxCollections.SelectedIndexChanged

		On Error Resume Next

		Dim Collection As CollectionClass

		' The shown title goes into the global key before the list is reloaded.
		g_sBookmarkCollectionKey = ComboBoxCollections.Text

		Collection = DirectCast(ComboBoxCollections.SelectedItem, CollectionClass)

		' FillBookmarksListView clears the list first, so changing collection replaces the items
		' rather than appending.
		FillBookmarksListView(Collection.ID)

	End Sub

	''' <summary>
	''' Switches the header into new-collection entry and focuses the text box, which runs its
	''' GotFocus handler and brings up the input panel.
	''' </summary>
	Private Sub PictureButtonAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs)

		On Error Resume Next

		Me.PictureButtonAdd.Visible = False
		Me.PictureButtonDelete.Visible = False
		Me.ComboBoxCollections.Visible = False
		Me.PictureButtonCollectionCancel.Visible = True
		Me.PictureButtonCollectionOk.Visible = True
		Me.TextBoxCollection.Visible = True
		Me.TextBoxCollection.Text = ""
		Me.TextBoxCollection.Focus()

	End Sub


	''' <summary>
	''' Same steps as the other two closing handlers; only the DialogResult differs.
	''' </summary>
	Private Sub PictureButtonCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)

		On Error Resume Next

		FormBookmarks.Text = ""
		FormMain.Text = "Pocket e-Sword"
		Me.DialogResult = DialogResult.Cancel
		Me.Close()

	End Sub

	Private Sub PictureButtonDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs)

		On Error Resume Next

		Dim nCollectionID As Integer
		Dim Collection As CollectionClass
		Dim nResponse As Integer

		Collection = DirectCast(ComboBoxCollections.SelectedItem, CollectionClass)

		' The comparison is exact and case-sensitive, and any collection with this title is
		' refused.
		If Collection.Title = "Default" Then
			MessageBox.Show("Cannot delete the 'Default' collection.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
		Else
			nResponse = MessageBox.Show("Are you sure you want to delete this bookmark collection?", "Pocket e-Sword", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
			If nResponse = (DialogResult.Yes) Then
				nCollectionID = Collection.ID
				' The collection row goes first, and its bookmarks are removed only after that
				' succeeds. Setting SelectedIndex to 0 then reloads the list through
				' SelectedIndexChanged.
				If DeleteBookmarkCollection(nCollectionID) Then
					Me.ComboBoxCollections.Items.Remove(Collection)
					DeleteAllBookmarks(nCollectionID)
					Me.ComboBoxCollections.SelectedIndex = 0
				End If
			End If
		End If

	End Sub

	Private Sub PictureButtonOk_Click(ByVal sender As Object, ByVal e As System.EventArgs)

		On Error Resume Next

		FormBookmarks.Text = ""
		FormMain.Text = "Pocket e-Sword"
		Me.DialogResult = DialogResult.OK
		Me.Close()

	End Sub

	Private Sub PictureButtonCollectionCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)

		On Error Resume Next

		Me.PictureButtonCollectionCancel.Visible = False
		Me.PictureButtonCollectionOk.Visible = False
		Me.TextBoxCollection.Visible = False
		Me.PictureButtonAdd.Visible = True
		Me.PictureButtonDelete.Visible = True
		Me.ComboBoxCollections.Visible = True

	End Sub

	Private Sub PictureButtonCollectionOk_Click(ByVal sender As Object, ByVal e As System.EventArgs)

		On Error Resume Next

		Dim sCollectionTitle As String

		' A blank or whitespace-only title is refused and focus returns to the text box; an
		' accepted title is stored trimmed.
		If Me.TextBoxCollection.Text.Trim.Length > 0 Then
			sCollectionTitle = Me.TextBoxCollection.Text.Trim
			AddBookmarkCollection(sCollectionTitle)
			' The combo box is refilled so the new collection appears, and the header then returns
			' to its add/delete state.
			FillBookmarkCollectionsComboBox(Me.ComboBoxCollections)
			Me.ComboBoxCollections.Text = sCollectionTitle
			Me.PictureButtonCollectionCancel.Visible = False
			Me.PictureButtonCollectionOk.Visible = False
			Me.TextBoxCollection.Visible = False
			Me.PictureButtonAdd.Visible = True
			Me.PictureButtonDelete.Visible = True
			Me.ComboBoxCollections.Visible = True
		Else
			MessageBox.Show("Please enter a title for the Bookmark collection.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
			Me.TextBoxCollection.Focus()
		End If

	End Sub

	Private Sub TextBoxCollection_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxCollection.GotFocus

		On Error Resume Next

		' While the text box is being edited, the SIP menu is shown and the input panel enabled.
		Me.Menu = MainMenuSIP
		g_bDisplaySIP = True
		DisplaySIP(g_bDisplaySIP)
		Me.InputPanel1.Enabled = True

	End Sub

	Private Sub TextBoxCollection_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxCollection.LostFocus

		On Error Resume Next

		' Undoes GotFocus only while g_bDisplaySIP is set; since it is cleared here, a repeated
		' LostFocus does nothing.
		If g_bDisplaySIP Then
			Me.InputPanel1.Enabled = False
			g_bDisplaySIP = False
			DisplaySIP(g_bDisplaySIP)
			Me.Menu = Nothing
		End If

	End Sub


	''' <summary>
	''' Loads one collection's bookmarks in ID order. Each item shows Reference and carries ID as
	''' text for ButtonDelete_Click. With no file name, or a file that does not exist, it returns
	''' and leaves the list as it was.
	''' </summary>
	Private Sub FillBookmarksListView(ByVal nCollectionID As Integer)

		If g_sBookmarkFilename.Length = 0 Then Exit Sub
		If System.IO.File.Exists(g_sBookmarkFilename) = False Then Exit Sub

		Dim SqlCeCmd As SqlCeCommand
		Dim SqlCeConn As SqlCeConnection
		Dim SqlReader As SqlCeDataReader
		Dim connectionString As String
		Dim sSelect As String

		' The list is cleared before the database opens, so a read that fails outright leaves it
		' empty.
		Do While ListViewBookmarks.Items.Count > 0
			ListViewBookmarks.Items.RemoveAt(0)
		Loop

		' Open the database.
		connectionString = "Persist Security Info=False; Data Source=" & g_sBookmarkFilename & ""

		Try
			' Retry loop: a successful read ends it with Exit Do. On an exception,
			' SqlCeExceptionTryAgain decides. If it returns True, the reader and connection are
			' closed, the partly filled list is cleared and the whole open-and-read repeats;
			' otherwise the loop ends with whatever rows were added.
			Do
				Try
					SqlCeConn = New SqlCeConnection(connectionString)
					SqlCeConn.Open()

					' The ID is an Integer, so CStr yields only digits in the query text.
					sSelect = "SELECT * FROM Bookmarks WHERE CollectionID = " & CStr(nCollectionID) & " " & _
						"ORDER BY ID"
					SqlCeCmd = New SqlCeCommand(sSelect, SqlCeConn)

					' SingleResult reads only the first result set of this single SELECT.
					SqlReader = SqlCeCmd.ExecuteReader(CommandBehavior.SingleResult)

					Do While SqlReader.Read
						ListViewBookmarks.Items.Add( _
							New ListViewItemExt( _
								CStr(SqlReader.Item("Reference")), _
								CStr(SqlReader.Item("ID"))))
					Loop

					Exit Do

				Catch exp As Exception
					If SqlCeExceptionTryAgain(exp) = True Then
						If Not SqlReader Is Nothing Then SqlReader.Close()
						If Not SqlCeConn Is Nothing Then SqlCeConn.Close()
						ListViewBookmarks.Items.Clear()
						Continue Do
					End If

					Exit Do
				End Try
			Loop
		Finally
			' Close resources whether or not something went wrong.
			If Not SqlReader Is Nothing Then SqlReader.Close()
			If Not SqlCeConn Is Nothing Then SqlCeConn.Close()
		End Try

		' Disposal comes after the Finally block has already closed the reader and connection.
		If Not SqlCeCmd Is Nothing Then SqlCeCmd.Dispose()
		If Not SqlReader Is Nothing Then SqlReader.Dispose()
		If Not SqlCeConn Is Nothing Then SqlCeConn.Dispose()

	End Sub

End Class
