''' <summary>
''' Helpers that answer the program's dialogs while they are open, and the temporary files and
''' registry that each test starts with.
''' </summary>
Public Module Ui

    ''' <summary>
    ''' Answers the next dialogs that open, one step each, in order: a modal dialog blocks the
    ''' caller, so a timer on the same thread finds it in Application.OpenForms.
    ''' </summary>
    Public Sub Answer(ByVal ParamArray steps() As Action(Of Form))
        Dim pending As New Queue(Of Action(Of Form))(steps)
        Dim answered As New List(Of Form)
        Dim timer As New Timer
        timer.Interval = 50
        AddHandler timer.Tick,
            Sub()
                Dim dialog As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible AndAlso f.Modal AndAlso Not answered.Contains(f))
                If dialog Is Nothing Then Exit Sub
                answered.Add(dialog)
                timer.Stop()
                pending.Dequeue()(dialog)
                If pending.Count > 0 Then timer.Start() Else timer.Dispose()
            End Sub
        timer.Start()
    End Sub

    ''' <summary>
    ''' A step that clicks the button or menu item with this caption.
    ''' </summary>
    Public Function Click(ByVal sCaption As String) As Action(Of Form)
        Return Sub(f)
                   If f.Menu IsNot Nothing Then
                       Dim oItem As MenuItem = f.Menu.MenuItems.Cast(Of MenuItem)().FirstOrDefault(Function(m) m.Text = sCaption)
                       If oItem IsNot Nothing Then oItem.PerformClick() : Exit Sub
                   End If
                   AllControls(f).OfType(Of Button)().First(Function(b) b.Text = sCaption).PerformClick()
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

    Public Function AllControls(ByVal oParent As Control) As IEnumerable(Of Control)
        Return oParent.Controls.Cast(Of Control)().SelectMany(Function(c) New Control() {c}.Concat(AllControls(c)))
    End Function

    ''' <summary>
    ''' A fresh registry file for the coredll stand-in, and a temporary folder given as the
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
