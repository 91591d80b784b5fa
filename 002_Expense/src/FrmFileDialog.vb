' Presents a device file picker that lists files of one type from a fixed set of folders and
' builds a full path for opening or saving. The caller sets DialogType and FileType, shows the
' form, and reads FilePath once DialogResult is Yes. Load hides the parent form and sizes the
' controls, and Closing shows the parent again. Picking a folder refills the file list, and
' MnuDone_Click checks the choice and composes the path; the Enter key and the arrow keys route
' back into these same handlers.
Imports System.IO

Public Class FrmFileDialog

    ''' <summary>
    ''' Hidden while the dialog is open and shown again on close; it is Nothing after the
    ''' parameterless constructor, and then both steps are skipped.
    ''' </summary>
    Dim ParentForm As System.Windows.Forms.Form
    ''' <summary>
    ''' Set only by MnuDone_Click after its checks pass, so it stays empty after Cancel.
    ''' </summary>
    Friend FilePath As String = String.Empty
    ''' <summary>
    ''' Must be set before the form loads, because Load reads it once to label and enable TxtFile.
    ''' </summary>
    Friend DialogType As Common.DialogType
    ''' <summary>
    ''' Passed to Common.GetFileType both for the search pattern and for the extension appended to
    ''' FilePath.
    ''' </summary>
    Friend FileType As Common.FileType

    Public Sub New(ByVal ParentForm As System.Windows.Forms.Form)

        MyBase.New()

        InitializeComponent()

        Me.ParentForm = ParentForm

    End Sub

    Public Sub New()

        MyBase.New()

        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Setting DialogResult closes a modally shown form and leaves FilePath untouched.
    ''' </summary>
    Private Sub MnuCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuCancel.Click

        'Set Form Result 
        Me.DialogResult = Windows.Forms.DialogResult.Cancel

    End Sub

    Private Sub FrmFileDialog_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        'Show Parent Form
        If Not IsNothing(Me.ParentForm) Then Me.ParentForm.Show()

    End Sub

    Private Sub FrmFileDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Define SpecialFolders
        Dim MyDocuments As String = "\My Documents\"
        Dim PocketDocuments As String = "\Storage Card\"
        Dim AppData As String = "\Application Data\"

        ' Only the folders that exist are added, in this order, so the first existing one becomes
        ' the default selection.
        Dim SpecialFolders() As String = {MyDocuments, AppData, AppData & MyDocuments, PocketDocuments, PocketDocuments & MyDocuments}

        Dim ScreenHeight, ScreenWidth As Object

        'Assign values to variables
        ScreenHeight = Screen.PrimaryScreen.WorkingArea.Height - 5
        ' Leaves a 5-pixel margin: a working area 240 wide gives controls 235 wide.
        ScreenWidth = Screen.PrimaryScreen.WorkingArea.Width - 5

        'Hide Parent Form
        If Not IsNothing(Me.ParentForm) Then Me.ParentForm.Hide()

        'Size Controls
        Me.CboFolder.Width = ScreenWidth
        Me.LstFile.Width = ScreenWidth
        Me.TxtFile.Width = ScreenWidth
        ' Pins TxtFile to the bottom of the usable height and lets the list fill the gap above it
        ' with 2 pixels spare. For example, height 263 and TxtFile height 21 put its top at 242,
        ' and a list top of 30 gives a list height of 210.
        Me.TxtFile.Top = ScreenHeight - Me.TxtFile.Height
        Me.LstFile.Height = Me.TxtFile.Top - Me.LstFile.Top - 2

        'Load Folders
        Dim Folder As String
        CboFolder.Items.Clear()
        For Each Folder In SpecialFolders
            If Folder <> "" Then
                If Directory.Exists(Folder) Then Me.CboFolder.Items.Add(Folder)
            End If
        Next
        ' Selecting index 0 raises SelectedIndexChanged, which fills the file list. With no
        ' existing folder the list stays empty and Done asks for a folder.
        If CboFolder.Items.Count > 0 Then CboFolder.SelectedIndex = 0

        LstFile.Columns(0).Width = LstFile.Width - 10

        If DialogType = Common.DialogType.Open Then
            Me.LblFile.Text = "Select File:"
            Me.TxtFile.Enabled = False
        ElseIf DialogType = Common.DialogType.Save Then
            Me.LblFile.Text = "Enter File Name:"
            Me.TxtFile.Enabled = True
        End If

        ' Enabled later by a list selection or typed text. Nothing here disables it again, so
        ' MnuDone_Click repeats its own checks.
        MnuDone.Enabled = False

        Cursor.Current = Cursors.Default

    End Sub


    Private Sub CboFolder_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboFolder.SelectedIndexChanged

        ' Skips the refill when the selection is cleared.
        If CboFolder.SelectedIndex < 0 Then Exit Sub

        Dim FileName As String
        LstFile.Items.Clear()

        ' GetFiles returns full paths, which are reduced by Common.ExtractFileName before display.
        ' Done later re-adds the folder and the extension.
        For Each FileName In Directory.GetFiles(CboFolder.Text, "*." & Common.GetFileType(FileType))

            LstFile.Items.Add(New System.Windows.Forms.ListViewItem(Common.ExtractFileName(FileName)))

        Next

    End Sub

    Private Sub MnuDone_Click(ByVal sender As Object, _
        ByVal e As System.EventArgs) Handles MnuDone.Click

        ' The path is the folder plus the name plus "." and the type text, with a backslash
        ' inserted only when the folder text lacks one. For example, "\My Documents\" plus "trip"
        ' gives "\My Documents\trip." followed by the type.
        If CboFolder.SelectedIndex >= 0 Then

            If Me.DialogType = Common.DialogType.Open Then

                ' Open mode needs a focused item; otherwise focus returns to the list and the
                ' dialog stays open.
                If Not IsNothing(LstFile.FocusedItem) Then

                    Me.FilePath = CboFolder.Text

                    If Me.FilePath.EndsWith("\") Then
                        Me.FilePath &= Me.LstFile.FocusedItem.Text
                    Else
                        Me.FilePath &= "\" & Me.LstFile.FocusedItem.Text
                    End If

                    Me.FilePath &= "." & Common.GetFileType(FileType)

                Else

                    LstFile.Focus()
                    Exit Sub

                End If

            Else

                ' Save mode uses the trimmed typed name and refuses any name whose file already
                ' exists.
                If Me.TxtFile.Text.Trim <> String.Empty Then

                    Me.FilePath = CboFolder.Text

                    If Me.FilePath.EndsWith("\") Then
                        Me.FilePath &= Me.TxtFile.Text.Trim
                    Else
                        Me.FilePath &= "\" & Me.TxtFile.Text.Trim
                    End If

                    Me.FilePath &= "." & Common.GetFileType(FileType)

                    If File.Exists(Me.FilePath) Then

                        MessageBox.Show("Selected file name already exists! Please enter a different name!", _
                                        "File Exists", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

                        Me.TxtFile.Focus()

                        Exit Sub

                    End If

                Else

                    Me.TxtFile.Focus()

                    Exit Sub

                End If

            End If

        Else

            MessageBox.Show("Please select a folder!", "Select Folder", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            CboFolder.Focus()
            Exit Sub

        End If

        ' Yes rather than OK, so callers must test for Yes.
        Me.DialogResult = Windows.Forms.DialogResult.Yes

    End Sub

#Region "Key Press"

    ''' <summary>
    ''' Also handles the list's KeyDown. The arrows move focus between the combo, the list and
    ''' TxtFile when the list is at its first or last item.
    ''' </summary>
    Private Sub FrmFileDialog_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown, LstFile.KeyDown

        'F1
        If e.KeyCode = Keys.F1 Then

        End If

        'F2
        If e.KeyCode = Keys.F2 Then

        End If

        'Arrows
        If e.KeyCode = Keys.Up Then
            If Me.LstFile.Focused And LstFile.Items.Count > 0 Then
                If LstFile.Items(0).Selected Then CboFolder.Focus()
            Else
                CboFolder.Focus()
            End If
        End If

        If e.KeyCode = Keys.Down Then
            If Me.LstFile.Focused And LstFile.Items.Count > 0 Then
                If LstFile.Items(LstFile.Items.Count - 1).Selected Then
                    FocusNextControl()
                End If
            Else
                FocusNextControl()
            End If
        End If

        If e.KeyCode = Keys.Left AndAlso Me.LstFile.Focused Then
            CboFolder.Focus()
        End If
        If e.KeyCode = Keys.Right AndAlso Me.LstFile.Focused Then
            FocusNextControl()
        End If

        'Enter
        If e.KeyCode = Keys.Enter Then
            ' Enter confirms here only in Open mode; in Save mode TxtFile_KeyDown handles it.
            If Me.DialogType = Common.DialogType.Open AndAlso Not IsNothing(Me.LstFile.FocusedItem) Then

                ' Reuses the Done handler so the same checks apply.
                Me.MnuDone_Click(sender, e)

            End If
        End If

        'Numbers
        If e.KeyCode = Keys.D1 Then


        End If
        If e.KeyCode = Keys.D2 Then

        End If
        If e.KeyCode = Keys.D3 Then

        End If
        If e.KeyCode = Keys.D4 Then

        End If
        If e.KeyCode = Keys.D5 Then

        End If
        If e.KeyCode = Keys.D6 Then

        End If
        If e.KeyCode = Keys.D7 Then

        End If
        If e.KeyCode = Keys.D8 Then

        End If
        If e.KeyCode = Keys.D9 Then

        End If
        If e.KeyCode = Keys.F8 Then

        End If

        If e.KeyCode = Keys.D0 Then

        End If

        If e.KeyCode = Keys.F9 Then

        End If

    End Sub

    ''' <summary>
    ''' TxtFile is disabled in Open mode, so focus wraps back to the combo.
    ''' </summary>
    Private Sub FocusNextControl()

        If Me.TxtFile.Enabled Then
            TxtFile.Focus()
        Else
            CboFolder.Focus()
        End If

    End Sub

#End Region

    Private Sub LstFile_SelectedIndexChanged(ByVal sender As Object, _
        ByVal e As System.EventArgs) Handles LstFile.SelectedIndexChanged

        If Not IsNothing(Me.LstFile.FocusedItem) Then
            MnuDone.Enabled = True
            ' Copies the chosen name into TxtFile. In Save mode that name matches an existing
            ' file, so Done reports it exists unless it is edited.
            Me.TxtFile.Text = Me.LstFile.FocusedItem.Text
        End If

    End Sub

    Private Sub TxtFile_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtFile.GotFocus
        ' Selecting all lets typing replace a pre-filled name.
        Me.TxtFile.SelectAll()
    End Sub

    Private Sub TxtFile_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtFile.KeyDown

        'Enter
        If e.KeyCode = Keys.Enter Then
            If Me.DialogType = Common.DialogType.Save AndAlso Me.TxtFile.Text.Trim <> String.Empty Then

                Me.MnuDone_Click(sender, e)

            End If
        End If

    End Sub

    Private Sub TxtFile_TextChanged(ByVal sender As Object, _
        ByVal e As System.EventArgs) Handles TxtFile.TextChanged

        ' Only enables the menu item; clearing the text leaves it enabled, which MnuDone_Click's
        ' empty check covers.
        If Me.TxtFile.Text.Trim <> String.Empty Then
            MnuDone.Enabled = True
        End If

    End Sub

End Class
