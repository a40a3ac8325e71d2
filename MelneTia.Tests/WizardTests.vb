''' <summary>
''' Each job of the wizard run as a user runs it: the program's own classes joined as Main joins
''' them, over a board database made from the schema.
''' </summary>
Public Class WizardTests
    Implements IDisposable

    ''' <summary>
    ''' A fresh database and a copy of the sample file for each test instance. A test may rewrite
    ''' that copy before it opens the wizard.
    ''' </summary>
    Private ReadOnly m_Database As String = NewBoardDatabase()
    Private ReadOnly m_File As String = Path.Combine(Path.GetDirectoryName(m_Database), "Main.SOLRAZO")
    ''' <summary>
    ''' This is set inside each test rather than here, because the Start test runs Main, which makes
    ''' and shows its own wizard.
    ''' </summary>
    Private m_Wizard As frmWizard

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Tests that never open a wizard leave this as Nothing.
        If m_Wizard IsNot Nothing AndAlso Not m_Wizard.IsDisposed Then m_Wizard.Dispose()
    End Sub

    <Fact>
    Public Sub Start_MainOpensTheFileScreenWithTheBoardsSOLRAZOFile_AndExitEndsIt()
        ' Main shows the wizard modally, so its results are captured inside the handler and read
        ' after Main returns.
        Dim sShown As String = Nothing
        Dim sDefault As String = Nothing
        Using oWatcher As New DialogWatcher(
            Function(oForm)
                Dim oWizard As frmWizard = TryCast(oForm, frmWizard)
                If oWizard Is Nothing Then Return False
                ' Later ticks while the wizard closes return True, so the watcher never looks for
                ' message text on it.
                If sShown IsNot Nothing Then Return True
                sShown = oWizard.lblTitle.Text
                ' The board path as the Workstation passes it on this machine: the start screen
                ' offers the CAD file of the same name.
                SOLRAZOFileClass.ExportBoardPath = "/home/u/Main.brd"
                ' After ExportBoardPath is changed, cmdLeft makes the file screen fill txt1 with
                ' the CAD path derived from the board path.
                Press(oWizard.cmdLeft)
                ' Removing the ExportCADPath prefix leaves the separator and the file name. With
                ' "/home/u/Main.brd", the expected rest is "\Main.SOLRAZO": the extension is
                ' swapped and a backslash is used.
                sDefault = oWizard.txt1.Text.Substring(SOLRAZOFileClass.ExportCADPath.Length)
                oWizard.Close()
                Return True
            End Function)
            ' Main sets up its own globals and returns only once the handler has closed its
            ' wizard.
            modGlobal.Main()
            Assert.Empty(oWatcher.Messages)
        End Using
        Assert.Equal("Enter or Browse to select the SOLRAZO file path of the file to import.", sShown)
        Assert.Equal("\Main.SOLRAZO", sDefault)
        ' When Main ends, SOLRAZOFileClass is left as Nothing.
        Assert.Null(SOLRAZOFileClass)
    End Sub

    <Fact>
    Public Sub FileScreen_NextWithAPathThatDoesNotExistWarnsAndStays()
        m_Wizard = OpenWizard(m_Database)
        Using oWatcher As New DialogWatcher
            ' The added suffix gives a path that cannot exist in the fresh temporary folder.
            m_Wizard.txt1.Text = m_File & ".missing"
            Press(m_Wizard.cmdLeftMiddle)
            Assert.Equal({"An existing SOLRAZO filepath must be entered."}, oWatcher.Messages)
        End Using
        ' An unchanged title shows that Next stayed on the file screen.
        Assert.Equal("Enter or Browse to select the SOLRAZO file path of the file to import.", m_Wizard.lblTitle.Text)
    End Sub

    <Fact>
    Public Sub PreScan_ListsTheFile_FillsTheBoards_AndKeepsBothAlignmentsWhenShownAgain()
        m_Wizard = OpenWizard(m_Database)
        m_Wizard.txt1.Text = m_File
        Press(m_Wizard.cmdLeftMiddle)
        ' Back and then Next shows PreScan a second time. The list must be rebuilt with both
        ' sides' alignments still present.
        Press(m_Wizard.cmdLeft)
        Press(m_Wizard.cmdLeftMiddle)
        Dim oLines As List(Of String) = Lines(m_Wizard.lst1)
        Assert.Contains("PANEL NAME: PANEL1", oLines)
        Assert.Contains("BOARD: MAIN : B2", oLines)
        Assert.Contains("PIN RECORDS: 12", oLines)
        Assert.Contains("COMPONENT RECORDS: 5", oLines)
        Assert.Contains("TOP ALIGN 1: R1.1", oLines)
        Assert.Contains("TOP ALIGN 2: FID1.1", oLines)
        Assert.Contains("BOTTOM ALIGN 1: U1.1", oLines)
        Assert.Contains("BOTTOM ALIGN 2: TP1.1", oLines)
        Assert.Equal("PreScan Complete!", oLines.Last())
        With SOLRAZOFileClass
            ' Boards keep the file's order, while BoardTypes(1) holds the MAIN type's components.
            Assert.Equal({"MAIN", "AUX"}, {.Boards(1).BoardType, .Boards(2).BoardType})
            Assert.Equal(4, .BoardTypes(1).Components.Count)
            ' Components are keyed by board type and RefDes, so U1 of MAIN is found as "MAINU1".
            Assert.Equal(3, .BoardTypes(1).Components("MAINU1").Pins.Count)
            Assert.Equal({1, 1, 1}, {.BoardTypes(1).Vias.Count, .BoardTypes(1).TestPoints.Count, .BoardTypes(1).Probes.Count})
            ' Nets are expected in the order first seen in the file, unlike the sorted list on the
            ' common net screen.
            Assert.Equal({"GND", "VCC", "SIG1", "SIG2"}, .scNets.Cast(Of String).ToArray())
        End With
    End Sub

    <Fact>
    Public Sub PreScan_ListsBadLines_AndDropsAPinBeforeItsComponentWithoutAMessage()
        Dim oLines As String() = File.ReadAllLines(m_File)
        ' The second PIN of R1 moved ahead of its COMP line, and a line cut short.
        Dim oBad As New List(Of String) From {oLines(0), oLines(1), oLines(2), oLines(6), oLines(4), oLines(5), """PIN"",""MAIN"",""R1""", "EOF"}
        File.WriteAllLines(m_File, oBad)
        m_Wizard = OpenWizard(m_Database)
        Using oWatcher As New DialogWatcher
            m_Wizard.txt1.Text = m_File
            Press(m_Wizard.cmdLeftMiddle)
            ' Only the short line's own error: a PIN whose COMP is not there yet is not one.
            Assert.Equal({"Error: SOLRAZO File Pre-Scan Line"}, oWatcher.Messages.Select(Function(s) s.Split(vbLf)(0)))
            ' A direct second PreScanFile on the same file also reports the errors, through its
            ' False result.
            Assert.False(SOLRAZOFileClass.PreScanFile())
        End Using
        Dim oList As List(Of String) = Lines(m_Wizard.lst1)
        Assert.Contains("LINE 7: Incorrect Number of fields (3)", oList)
        Assert.Contains("ERROR: Line: 7[""PIN"",""MAIN"",""R1""]", oList)
        Assert.DoesNotContain(oList, Function(s) s.StartsWith("ERROR: Line: 4"))
        Assert.Equal("PreScan Complete **WITH ERRORS** !", oList.Last())
        ' R1 keeps one pin: the early PIN was dropped, and the short line added none.
        Assert.Equal(1, SOLRAZOFileClass.BoardTypes(1).Components("MAINR1").Pins.Count)
    End Sub

    <Fact>
    Public Sub Options_AreStoredAndBackShowsThemAgain()
        m_Wizard = OpenWizard(m_Database)
        With m_Wizard
            .txt1.Text = m_File
            Press(.cmdLeftMiddle)
            Press(.cmdLeftMiddle)
            .chk1.Checked = True
            Press(.cmdLeftMiddle)
            ' The common net list is sorted by name, unlike the file order of scNets.
            Assert.Equal({"GND", "SIG1", "SIG2", "VCC"}, Lines(.lst1))
            SelectLine(.lst1, "VCC")
            Press(.cmdLeftMiddle)
            .opt2.Checked = True
            Press(.cmdLeftMiddle)
            .opt3.Checked = True
            .opt6.Checked = True
            .nud1.Value = 5
            .chkVias.Checked = False
            Press(.cmdLeftMiddle)
            ' Each board line is BoardType, a tab and RefDes, in file order. Process selects a
            ' board by this prefix.
            Assert.Equal({"MAIN" & vbTab & "B2", "AUX" & vbTab & "B1"}, Lines(.lst1))
            With SOLRAZOFileClass
                Assert.True(.TwoHeadedProber And Not .CommonLead)
                Assert.Equal("VCC", .CommonNet)
                Assert.Equal(SOLRAZOFile.OutputTypes.SOLRAZONet, .FileOutputType)
                ' With these choices, opt3 gives ExportNetPriority 2, opt6 gives ExportOneNode 1,
                ' and nud1 gives NetNodeLimit 5.
                Assert.Equal({2, 1, 5}, {.ExportNetPriority, .ExportOneNode, .NetNodeLimit})
                Assert.False(.ExportVias)
            End With
            ' The options are cleared before Back, so the checks after it show that Back reloads
            ' the stored settings rather than leaving the controls as they were.
            .opt3.Checked = False
            .opt6.Checked = False
            Press(.cmdLeft)
            Assert.True(.opt3.Checked And .opt6.Checked And Not .chkVias.Checked)
            Assert.Equal(5D, .nud1.Value)
            Press(.cmdLeft)
            Assert.True(.opt2.Checked)
            Press(.cmdLeft)
            Assert.Equal("VCC", .lst1.Text)
            Press(.cmdLeft)
            Assert.True(.chk1.Checked And Not .chk2.Checked)
        End With
    End Sub

    <Fact>
    Public Sub Process_ComponentTest_WritesTheBoardsSequencesComponentsPinsRangesAndLogs_ThenCompleteAndExit()
        m_Wizard = OpenWizard(m_Database)
        Dim oList As List(Of String)
        Using oWatcher As New DialogWatcher
            ' A component test of the first board line, MAIN with RefDes B2.
            oList = Process(m_Wizard, m_File, False, 1)
            Assert.Empty(oWatcher.Messages)
        End Using
        Assert.StartsWith("Process Completed Successfully", oList.Last())
        ' One sequence for each side, numbered from 1 in the order top then bottom.
        Assert.Equal({"1|TOP|Components|Top", "2|BOTTOM|Components|Bottom"}, Query(m_Database, "SELECT SeqId, Name, Type, PanelSide FROM Sequences"))
        Assert.Equal({"1|Top1", "1|Top2", "2|Bottom1", "2|Bottom2"}, Query(m_Database, "SELECT SeqId, Name FROM SequenceAlignments"))
        Assert.Equal(2, Query(m_Database, "SELECT InstId FROM SequenceInstructions").Count)
        ' C1 is not marked for test.
        Assert.Equal({"1|R1|2", "2|U1|3", "2|D1|2"}, Query(m_Database, "SELECT SeqId, Name, NumberOfPins FROM Components"))
        Assert.Equal({"1|1|GND", "1|2|VCC", "2|1|VCC", "2|2|SIG1", "2|3|GND", "3|1|GND", "3|2|SIG1"}, Query(m_Database, "SELECT CompNetId, PinNumber, NetName FROM Pins"))
        Assert.Equal(14, Query(m_Database, "SELECT RangeId FROM Ranges").Count)
        ' A bottom component is placed mirrored, as its pins are.
        Assert.Equal({"3250|3100", "3250|3200", "3250|3400"}, Query(m_Database, "SELECT c.X, p.X FROM Components c JOIN Pins p ON p.CompNetId = c.CompNetId WHERE c.Name = 'U1'"))
        ' The side logs are written beside the board database.
        Dim sLogs As String = Path.GetDirectoryName(m_Database)
        Assert.Contains("Component: R1", File.ReadAllText(Path.Combine(sLogs, "SOLRAZOTopLog.txt")))
        Assert.Contains("Component: U1", File.ReadAllText(Path.Combine(sLogs, "SOLRAZOBottomLog.txt")))

        ' Next after a successful run shows the closing screen, and cmdRight ends the wizard by
        ' disposing it.
        Press(m_Wizard.cmdLeftMiddle)
        Assert.StartsWith("Import Process is complete.", m_Wizard.lblTitle.Text)
        Press(m_Wizard.cmdRight)
        Assert.True(m_Wizard.IsDisposed)
    End Sub

    <Fact>
    Public Sub Process_ComponentTest_ASequenceTheDatabaseRefusesIsAnError()
        ' The trigger aborts only the BOTTOM insert, so TOP is stored and the run goes on to
        ' report the error in its list.
        Query(m_Database, "CREATE TRIGGER Refuse BEFORE INSERT ON Sequences WHEN NEW.Name = 'BOTTOM' BEGIN SELECT RAISE(ABORT, 'refused'); END")
        m_Wizard = OpenWizard(m_Database)
        Dim oList As List(Of String)
        Using oWatcher As New DialogWatcher
            oList = Process(m_Wizard, m_File, False, 1)
        End Using
        Assert.Contains(oList, Function(s) s.StartsWith("ERROR Creating Bottom Sequence"))
        Assert.StartsWith("Process Completed ** WITH ERRORS **", oList.Last())
        Assert.Equal({"TOP"}, Query(m_Database, "SELECT Name FROM Sequences"))
    End Sub

    <Fact>
    Public Sub Process_NetTestWithACommonNet_WritesTheChosenBoardsNetsWithTheSecondProbe()
        m_Wizard = OpenWizard(m_Database)
        Dim oList As List(Of String)
        Using oWatcher As New DialogWatcher
            ' A net test of MAIN with GND chosen as the common net.
            oList = Process(m_Wizard, m_File, True, 1, "GND")
            Assert.Empty(oWatcher.Messages)
        End Using
        ' The chosen board line sets the exported RefDes and type: B2 and MAIN.
        Assert.Equal({"B2", "MAIN"}, {SOLRAZOFileClass.ExportBoardRefDes, SOLRAZOFileClass.ExportBoardType})
        Assert.StartsWith("Process Completed Successfully", oList.Last())
        Assert.Equal({"TOP|Nets|True", "BOTTOM|Nets|True"}, Query(m_Database, "SELECT Name, Type, UseSecondProber FROM Sequences"))
        ' Every node of each net on the preferred side, in the chosen priority, probes first.
        Assert.Equal({"1|VCC|2", "1|GND|2", "2|SIG1|3", "2|VCC|1", "2|GND|2"}, Query(m_Database, "SELECT SeqId, Name, NumberOfPins FROM Components"))
        ' The first node of net 1 is probe PR1, whose location is stored in X2 and Y2.
        Assert.Equal({"PROBE:PR1|1|6220|1800"}, Query(m_Database, "SELECT PinName, PinNumber, X2, Y2 FROM Pins WHERE CompNetId = 1 AND PinNumber = 1"))
    End Sub

    <Fact>
    Public Sub Process_NetTest_ABottomNetTheDatabaseRefusesIsAnError()
        ' Only the insert of the SIG1 net is refused, so the other nets can still be written.
        Query(m_Database, "CREATE TRIGGER Refuse BEFORE INSERT ON Components WHEN NEW.Name = 'SIG1' BEGIN SELECT RAISE(ABORT, 'refused'); END")
        m_Wizard = OpenWizard(m_Database)
        Dim oList As List(Of String)
        Using oWatcher As New DialogWatcher
            oList = Process(m_Wizard, m_File, True, 1)
        End Using
        Assert.Contains("ERROR Creating SIG1", oList)
        Assert.StartsWith("Process Completed ** WITH ERRORS **", oList.Last())
    End Sub

    <Fact>
    Public Sub Process_CompletePanelNetTest_KeepsEachBoardsNodesUnderItsOwnNets()
        m_Wizard = OpenWizard(m_Database)
        Assert.StartsWith("Process Completed Successfully", Process(m_Wizard, m_File, True, -1).Last())
        ' For the complete panel, net names are prefixed with the board RefDes, so B1VCC and B2VCC
        ' stay separate nets.
        Assert.Equal({"B1VCC|2", "B1GND|2", "B2GND|1", "B2SIG2|1", "B2VCC|1"}, Query(m_Database, "SELECT Name, NumberOfPins FROM Components WHERE SeqId = 1"))
        ' Each net's count is the number of its Pins rows, numbered from 1.
        Assert.Empty(Query(m_Database, "SELECT c.Name FROM Components c WHERE NumberOfPins <> (SELECT COUNT(*) FROM Pins p WHERE p.CompNetId = c.CompNetId) OR NumberOfPins <> (SELECT MAX(PinNumber) FROM Pins p WHERE p.CompNetId = c.CompNetId)"))
    End Sub

    <Fact>
    Public Sub Process_CompletePanelComponentTest_WritesEveryBoard()
        m_Wizard = OpenWizard(m_Database)
        Assert.StartsWith("Process Completed Successfully", Process(m_Wizard, m_File, False, -1).Last())
        ' Components are prefixed with their board RefDes and come out board by board in file
        ' order.
        Assert.Equal({"B1R1", "B1U1", "B1D1", "B2Q1"}, Query(m_Database, "SELECT Name FROM Components"))
        Assert.Equal({"Top1|6220|1800"}, Query(m_Database, "SELECT Name, X, Y FROM SequenceAlignments WHERE Name = 'Top1'"))
    End Sub

    <Fact>
    Public Sub Process_CompletePanelComponentTest_Optimized_WritesEachComponentOnceInItsOrder()
        ' A third board of the first board's type, after a board of another type.
        Dim oLines As List(Of String) = File.ReadAllLines(m_File).ToList()
        ' A copy of the B2 board line, renamed B3 and moved to Y 2100, is inserted at index 4. It
        ' lands after the board line of the other type.
        oLines.Insert(4, oLines(2).Replace("""B2"",""100"",""100""", """B3"",""100"",""2100"""))
        File.WriteAllLines(m_File, oLines)
        m_Wizard = OpenWizard(m_Database)
        ' This is set after OpenWizard because OpenWizard replaces SOLRAZOFileClass.
        SOLRAZOFileClass.ExportOptomizeMethod = 1
        Using oWatcher As New DialogWatcher
            Assert.StartsWith("Process Completed Successfully", Process(m_Wizard, m_File, False, -1).Last())
            Assert.Empty(oWatcher.Messages)
        End Using
        ' Each component appears once, grouped by board in file order, B1 then B2 then B3,
        ' although B1 and B3 share a type.
        Assert.Equal({"B1R1|2", "B1U1|3", "B1D1|2", "B2Q1|3", "B3R1|2", "B3U1|3", "B3D1|2"}, Query(m_Database, "SELECT Name, NumberOfPins FROM Components"))
    End Sub

End Class
