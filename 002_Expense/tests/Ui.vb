''' <summary>
''' Helpers that answer the program's dialogs while they are open, and the temporary files and
''' registry that each test starts with.
''' </summary>
Public Module Ui

    ''' <summary>
    ''' The captions of the dialogs answered since the last Answer call.
    ''' </summary>
    Public ReadOnly Shown As New List(Of String)
    Private ReadOnly Waiting As New List(Of Timer)
    ''' <summary>
    ''' Whether a step may answer a form that isn't modal, such as the main form.
    ''' </summary>
    Public AnswerAnyForm As Boolean

    ''' <summary>
    ''' Answers the next dialogs that open, one step each, in order. A modal dialog blocks the
    ''' caller, so a timer on the same thread finds it in Application.OpenForms; the next step's
    ''' timer starts first, so a step may open a dialog of its own.
    ''' </summary>
    Public Sub Answer(ByVal ParamArray steps() As Action(Of Form))
        Shown.Clear()
        AnswerNext(New Queue(Of Action(Of Form))(steps), New List(Of Form))
    End Sub

    Private Sub AnswerNext(ByVal pending As Queue(Of Action(Of Form)), ByVal answered As List(Of Form))
        If pending.Count = 0 Then Exit Sub
        Dim oTimer As New Timer
        oTimer.Interval = 50
        AddHandler oTimer.Tick,
            Sub()
                Dim oDialog As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible AndAlso (f.Modal Or AnswerAnyForm) AndAlso Not answered.Contains(f))
                If oDialog Is Nothing Then Exit Sub
                oTimer.Stop()
                Waiting.Remove(oTimer)
                answered.Add(oDialog)
                Shown.Add(oDialog.Text)
                Dim answerStep As Action(Of Form) = pending.Dequeue()
                AnswerNext(pending, answered)
                answerStep(oDialog)
            End Sub
        Waiting.Add(oTimer)
        oTimer.Start()
    End Sub

    ''' <summary>
    ''' The captions of the dialogs that no step answered: the guard closes each that stays open
    ''' for two ticks, so that a test fails instead of waiting for ever.
    ''' </summary>
    Public ReadOnly Unanswered As New List(Of String)
    Private WithEvents Guard As Timer
    Private ReadOnly OpenAtLastTick As New List(Of Form)

    Public Sub StartAnswering()
        Unanswered.Clear()
        Guard = New Timer
        Guard.Interval = 2000
        Guard.Start()
    End Sub

    Private Sub Guard_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Guard.Tick
        Dim oOpen As List(Of Form) = Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible AndAlso f.Modal).ToList()
        For Each oForm As Form In oOpen.Intersect(OpenAtLastTick).ToList()
            Unanswered.Add(oForm.Text)
            oForm.DialogResult = DialogResult.Cancel
        Next
        OpenAtLastTick.Clear()
        OpenAtLastTick.AddRange(oOpen)
    End Sub

    ''' <summary>
    ''' Stops the guard and the steps that found no dialog.
    ''' </summary>
    Public Sub StopAnswering()
        Guard.Dispose()
        For Each oTimer As Timer In Waiting
            oTimer.Stop()
        Next
        Waiting.Clear()
    End Sub

    ''' <summary>
    ''' A step that clicks the menu item or button with this caption.
    ''' </summary>
    Public Function Click(ByVal sCaption As String) As Action(Of Form)
        Return Sub(f)
                   Dim oItem As MenuItem = Nothing
                   If f.Menu IsNot Nothing Then oItem = AllItems(f.Menu).FirstOrDefault(Function(m) m.Text = sCaption)
                   If oItem IsNot Nothing Then
                       oItem.PerformClick()
                   Else
                       AllControls(f).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = sCaption).PerformClick()
                   End If
               End Sub
    End Function

    ''' <summary>
    ''' A step that fills an EditForm and saves it.
    ''' </summary>
    Public Function Fill(ByVal sDate As String, ByVal sDesc As String, ByVal sAmount As String, ByVal iType As Integer) As Action(Of Form)
        Return Sub(f)
                   Dim oForm As EditForm = DirectCast(f, EditForm)
                   oForm.TxtDate.Text = sDate
                   oForm.TxtDesc.Text = sDesc
                   oForm.TxtAmount.Text = sAmount
                   oForm.CboType.SelectedIndex = iType
                   oForm.mnuSave.PerformClick()
               End Sub
    End Function

    ''' <summary>
    ''' A step that picks a file in "\My Documents\": by typing its name, or for Open by
    ''' focusing it in the list.
    ''' </summary>
    Public Function PickFile(ByVal sName As String) As Action(Of Form)
        Return Sub(f)
                   Dim oDialog As FrmFileDialog = DirectCast(f, FrmFileDialog)
                   oDialog.CboFolder.SelectedItem = "\My Documents\"
                   If oDialog.DialogType = Common.DialogType.Open Then
                       oDialog.LstFile.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = sName).Focused = True
                   Else
                       oDialog.TxtFile.Text = sName
                   End If
                   oDialog.MnuDone.PerformClick()
               End Sub
    End Function

    Private Function AllItems(ByVal oMenu As Menu) As IEnumerable(Of MenuItem)
        Return oMenu.MenuItems.Cast(Of MenuItem)().SelectMany(Function(m) New MenuItem() {m}.Concat(AllItems(m)))
    End Function

    Public Function AllControls(ByVal oParent As Control) As IEnumerable(Of Control)
        Return oParent.Controls.Cast(Of Control)().SelectMany(Function(c) New Control() {c}.Concat(AllControls(c)))
    End Function

    ''' <summary>
    ''' Sends a key to the control's KeyDown handlers, as a key press would.
    ''' </summary>
    Public Sub PressKey(ByVal oControl As Control, ByVal iKey As Keys)
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oControl, New Object() {New KeyEventArgs(iKey)})
    End Sub

    ''' <summary>
    ''' A fresh registry file for the coredll stand-in, and a temporary folder, given as the
    ''' program's backslash path.
    ''' </summary>
    Public Function NewTempFolder() As String
        Dim sFolder As String = Path.Combine(Path.GetTempPath(), "expense-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sFolder)
        Environment.SetEnvironmentVariable("COREDLL_REGISTRY", Path.Combine(sFolder, "registry"))
        Return sFolder.Replace("/", "\")
    End Function

    Public Sub SetSetting(ByVal sName As String, ByVal sValue As String)
        RegistrySetValue(RegistryOpenKey(RegSettingsPath), sName, sValue)
    End Sub

    Public Function GetSetting(ByVal sName As String) As String
        Return RegistryGetValue(RegistryOpenKey(RegSettingsPath), sName)
    End Function

End Module
