''' <summary>
''' The file screen's View/Edit window and the Help window of each screen.
''' </summary>
Public Class ViewEditHelpTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own temporary folder
    ''' holding a fresh database and a copy of the sample file. The file path is taken from that
    ''' folder, so a test can change the copy without touching the others.
    ''' </summary>
    Private ReadOnly m_Database As String = NewBoardDatabase()
    Private ReadOnly m_File As String = Path.Combine(Path.GetDirectoryName(m_Database), "Main.SOLRAZO")
    ''' <summary>
    ''' Field initializers run in order, so the database exists before OpenWizard reads it.
    ''' OpenWizard replaces the shared globals and leaves the wizard showing its file screen.
    ''' </summary>
    Private ReadOnly m_Wizard As frmWizard = OpenWizard(m_Database)

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The check keeps Dispose from disposing a wizard a second time.
        If Not m_Wizard.IsDisposed Then m_Wizard.Dispose()
    End Sub

    ''' <summary>Opens View/Edit on the file, puts sEdit in place of CADTOOL and answers the save prompt.</summary>
    Private Function ViewEdit(ByVal sEdit As String, ByVal eAnswer As DialogResult) As String
        ' sShown stays Nothing until the window holds the loaded text. After the one edit, the
        ' handler returns True on later ticks, so the closing window is not inspected for message
        ' box text.
        Dim sShown As String = Nothing
        Using oWatcher As New DialogWatcher(
            Function(oForm)
                Dim oViewEdit As frmViewEdit = TryCast(oForm, frmViewEdit)
                If oViewEdit Is Nothing Then Return False
                If sShown IsNot Nothing Then Return True
                ' The file is loaded once the window manager activates the window.
                If oViewEdit.RichTextBox1.Text = "" Then Return True
                sShown = oViewEdit.RichTextBox1.Text
                ' Every CADTOOL in the text is replaced, not only the first.
                oViewEdit.RichTextBox1.Text = sShown.Replace("CADTOOL", sEdit)
                ' Modified, as typing sets it; then the window is activated again.
                oViewEdit.RichTextBox1.Modified = True
                GetType(Form).GetMethod("OnActivated", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oViewEdit, {EventArgs.Empty})
                ' Close is posted rather than called, so it runs after this timer tick has
                ' returned. The save prompt it raises is a message box, so the watcher records it
                ' and answers it with Answer.
                oViewEdit.BeginInvoke(New MethodInvoker(AddressOf oViewEdit.Close))
                Return True
            End Function)
            oWatcher.Answer = eAnswer
            m_Wizard.txt1.Text = m_File
            ' On the file screen, cmdMiddle opens View/Edit for the path in txt1. The press
            ' returns only after the handler has closed that modal window.
            Press(m_Wizard.cmdMiddle)
            ' Exactly one recorded message shows that the handler took the View/Edit window and
            ' only the save prompt reached the watcher.
            Assert.Equal({"Do you want to save the changes to the SOLRAZO File?"}, oWatcher.Messages)
        End Using
        Return sShown
    End Function

    <Fact>
    Public Sub ViewEdit_ShowsTheFile_YesSavesTheEditAsPlainText_NoLeavesItAlone()
        Dim sOriginal As String = File.ReadAllText(m_File)
        ' Trailing whitespace is trimmed on both sides, so only the ends of the file and the shown
        ' text may differ. The next check shows that No leaves the file byte for byte.
        Assert.Equal(sOriginal.TrimEnd(), ViewEdit("EDITED", DialogResult.No).TrimEnd())
        Assert.Equal(sOriginal, File.ReadAllText(m_File))
        ViewEdit("EDITED", DialogResult.Yes)
        Assert.Equal(sOriginal.Replace("CADTOOL", "EDITED").TrimEnd(), File.ReadAllText(m_File).TrimEnd())
        ' Next runs PreScan on the saved file, so "PROGRAM: EDITED" shows that the import reads
        ' the text that Yes wrote.
        Press(m_Wizard.cmdLeftMiddle)
        Assert.Contains("PROGRAM: EDITED", Lines(m_Wizard.lst1))
        Assert.Equal("PreScan Complete!", Lines(m_Wizard.lst1).Last())
    End Sub

    <Fact>
    Public Sub Help_ShowsTheDocumentOfTheScreen()
        Dim oShown As New List(Of String)
        Using oWatcher As New DialogWatcher(
            Function(oForm)
                Dim oHelp As frmMoreInfo = TryCast(oForm, frmMoreInfo)
                If oHelp Is Nothing Then Return False
                oShown.Add(oHelp.Text & ": " & oHelp.RichTextBox1.Text.Trim())
                oHelp.Close()
                Return True
            End Function)
            ' cmdRightMiddle opens the Help of the current screen: first the file screen, then,
            ' after two Next presses, the Two Headed Prober screen.
            Press(m_Wizard.cmdRightMiddle)
            m_Wizard.txt1.Text = m_File
            Press(m_Wizard.cmdLeftMiddle)
            Press(m_Wizard.cmdLeftMiddle)
            Press(m_Wizard.cmdRightMiddle)
            Assert.Empty(oWatcher.Messages)
        End Using
        ' Each entry is the window caption and the trimmed document. The second screen's body is
        ' expected to equal that screen's title label.
        Assert.Equal({"SOLRAZO Import Help: SOLRAZO Import: Find the SOLRAZO File" & vbLf & "Enter or Browse to select the SOLRAZO file path of the file to import.",
                      "SOLRAZO Import Help: SOLRAZO Import: Two Headed Prober" & vbLf & m_Wizard.lblTitle.Text}, oShown)
    End Sub

End Class
