Imports System.Reflection
Imports Mono.Data.Sqlite

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Sets the wizard up as Main does, over a board database made from the schema, and reads back
''' what it writes.
''' </summary>
Friend Module TestSupport

    Function DataFile(ByVal sName As String) As String
        Return Path.Combine(Path.GetDirectoryName(GetType(TestSupport).Assembly.Location), "Data", sName)
    End Function

    ''' <summary>A new folder holding a board database with one Boards row, and a copy of the sample file.</summary>
    Function NewBoardDatabase() As String
        Dim sFolder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(sFolder)
        File.Copy(DataFile("TwoBoards.SOLRAZO"), Path.Combine(sFolder, "Main.SOLRAZO"))
        Dim sPath As String = Path.Combine(sFolder, "Main.brd")
        Using oConnection As New SqliteConnection("Data Source=" & sPath)
            oConnection.Open()
            Using oCommand As SqliteCommand = oConnection.CreateCommand()
                oCommand.CommandText = File.ReadAllText(DataFile("BoardDatabase.sql")) & "INSERT INTO Boards (Name, UnitOfMeasure) VALUES ('Main', 'MILS');"
                oCommand.ExecuteNonQuery()
            End Using
        End Using
        Return sPath
    End Function

    Function Query(ByVal sDatabase As String, ByVal sSQL As String) As List(Of String)
        Dim oRows As New List(Of String)
        Using oConnection As New SqliteConnection("Data Source=" & sDatabase)
            oConnection.Open()
            Using oCommand As SqliteCommand = oConnection.CreateCommand()
                oCommand.CommandText = sSQL
                Using oReader = oCommand.ExecuteReader()
                    While oReader.Read()
                        Dim oValues(oReader.FieldCount - 1) As Object
                        oReader.GetValues(oValues)
                        oRows.Add(String.Join("|", oValues.Select(Function(v) Convert.ToString(v, Globalization.CultureInfo.InvariantCulture))))
                    End While
                End Using
            End Using
        End Using
        Return oRows
    End Function

    ''' <summary>The program's globals as Main sets them, and the wizard shown on its first screen.</summary>
    Function OpenWizard(ByVal sDatabase As String) As frmWizard
        SOLRAZOFileClass = New SOLRAZOFile
        SOLRAZOFileClass.ExportBoardPath = sDatabase
        SOLRAZOFileClass.ExportBoardCurrentPath = Path.GetDirectoryName(sDatabase)
        SOLRAZOFileClass.ExportCADPath = Path.GetDirectoryName(sDatabase)
        m_WorkstationDB = New WorkstationDB
        Assert.True(m_WorkstationDB.OpenDatabase(sDatabase))
        Dim oWizard As New frmWizard
        oWizard.Show()
        Application.DoEvents()
        Return oWizard
    End Function

    Sub Press(ByVal oButton As Button)
        oButton.PerformClick()
        Application.DoEvents()
    End Sub

    Function Lines(ByVal oList As ListBox) As List(Of String)
        Return oList.Items.Cast(Of Object).Select(Function(o) o.ToString()).ToList()
    End Function

    Sub SelectLine(ByVal oList As ListBox, ByVal sStart As String)
        oList.SelectedIndex = Lines(oList).FindIndex(Function(s) s.StartsWith(sStart))
    End Sub

    ''' <summary>
    ''' Walks the wizard from the file screen to Process and presses it: iBoard is the file's board
    ''' (1-based, chosen by its line in the list) or -1 for the complete panel.
    ''' </summary>
    Function Process(ByVal oWizard As frmWizard, ByVal sFile As String, ByVal bNetTest As Boolean, ByVal iBoard As Integer, Optional ByVal sCommonNet As String = "") As List(Of String)
        With oWizard
            .txt1.Text = sFile
            Press(.cmdLeftMiddle)
            Press(.cmdLeftMiddle)
            .chk1.Checked = (sCommonNet <> "")
            Press(.cmdLeftMiddle)
            If sCommonNet <> "" Then
                SelectLine(.lst1, sCommonNet)
                Press(.cmdLeftMiddle)
            End If
            .opt2.Checked = bNetTest
            .opt1.Checked = Not bNetTest
            Press(.cmdLeftMiddle)
            If bNetTest Then
                .opt6.Checked = True
            End If
            If bNetTest Or sCommonNet <> "" Then Press(.cmdLeftMiddle)
            .chk1.Checked = (iBoard = -1)
            If iBoard > 0 Then SelectLine(.lst1, SOLRAZOFileClass.Boards(iBoard).BoardType & vbTab)
            Press(.cmdLeftMiddle)
            If bNetTest Then Press(.cmdLeftMiddle)
            Press(.cmdLeftMiddle)
            Press(.cmdLeftMiddle)
            Assert.Equal("Process the SOLRAZO file to create a test.", .lblTitle.Text)
            Press(.cmdMiddle)
            Return Lines(.lst1)
        End With
    End Function

End Module

''' <summary>
''' Answers the modal windows that a job opens: each one goes to the handler when it takes it, else
''' a message box is recorded in Messages and answered with Answer.
''' </summary>
Friend Class DialogWatcher
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Public Answer As DialogResult = DialogResult.OK
    Private ReadOnly m_Handler As Func(Of Form, Boolean)
    Private WithEvents m_Timer As New Timer With {.Interval = 100}

    Sub New(Optional ByVal oHandler As Func(Of Form, Boolean) = Nothing)
        m_Handler = oHandler
        m_Timer.Start()
    End Sub

    Private Sub m_Timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_Timer.Tick
        ' Mono keeps the modal windows that are showing in Form.modal_dialogs.
        Dim oModal As ArrayList = GetType(Form).GetField("modal_dialogs", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        For Each oForm As Form In oModal.ToArray()
            If Not oForm.Visible Then Continue For
            If m_Handler IsNot Nothing AndAlso m_Handler(oForm) Then Continue For
            Dim oText As FieldInfo = oForm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            If oText IsNot Nothing Then
                Messages.Add(CStr(oText.GetValue(oForm)))
                oForm.DialogResult = Answer
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Timer.Stop()
    End Sub
End Class
