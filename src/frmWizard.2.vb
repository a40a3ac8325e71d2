' Runs a multi-screen import wizard on a single form, where the shared screen number
' giScreenNumber decides which screen is shown. SetupScreen reconfigures one set of labels, option
' buttons, check boxes, a list and six buttons for that screen, and loads the current values from
' SOLRAZOFileClass into them. Each button handler first stores the visible screen's choices back
' into SOLRAZOFileClass, then picks the next screen number from those choices, then calls
' SetupScreen again. That order matters: SetupScreen reads SOLRAZOFileClass, so storing after the
' switch would show stale values. The flow runs from file selection through pre-scan, prober and
' test options, and processing to a completion screen, and DefInstance supplies the shared form
' instance that several handlers close or refresh.
Partial Friend Class frmWizard

    ''' <summary>
    ''' Registers the new form as the shared default instance in two cases: while DefInstance itself
    ''' is building it, or when this form's type declares the program's entry point. A form made
    ''' with New in any other case is not stored, so a later DefInstance call builds a separate
    ''' form.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' Only the first instance made while the slot is empty can claim it, so a second New never
        ' replaces a live default instance.
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                Try
                    ' GetExecutingAssembly().EntryPoint is Nothing for a library, so DeclaringType
                    ' then raises, and the empty Catch treats that as "not the startup form".
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If
        InitializeComponent()
    End Sub

#Region "Upgrade Support "
    ''' <summary>
    ''' Shared by every frmWizard instance. DefInstance reads and writes it, and Exit closes the
    ''' form it holds.
    ''' </summary>
    Private Shared m_vb6FormDefInstance As frmWizard
    ''' <summary>
    ''' True only for the span of DefInstance's own New call, so the constructor can tell that call
    ''' apart from any other New.
    ''' </summary>
    Private Shared m_InitializingDefInstance As Boolean
    ''' <summary>
    ''' Built lazily: the getter makes a new form when none exists or the stored one is disposed. A
    ''' closed wizard is therefore replaced by a fresh form whose controls hold none of the earlier
    ''' screen state. The setter only swaps the reference and does not close the form it replaces.
    ''' </summary>
    Public Shared Property DefInstance() As frmWizard
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                ' The flag is raised just around New so the constructor's first branch stores the
                ' form, then lowered so later New calls are not stored.
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmWizard()
                m_InitializingDefInstance = False
            End If
            ' The getter returns its value by assigning to the property name, the VB style, rather
            ' than with Return.
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmWizard)
            m_vb6FormDefInstance = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' These are the values giScreenNumber takes, and every handler selects on them, so each must
    ''' stay distinct. The numbers do not set the order of the screens. The handlers' assignments
    ''' do: for example, Next on the board screen goes to SCREEN_SIDE (10) for net tests but to
    ''' SCREEN_SLOT (11) for component tests.
    ''' </summary>
    Private Const SCREEN_ASSIST As Short = 2
    Private Const SCREEN_RUN_ASSIST As Short = 3
    Private Const SCREEN_FIND_SOLRAZO As Short = 4
    Private Const SCREEN_FIND_CC As Short = 5
    Private Const SCREEN_PRESCAN As Short = 6
    Private Const SCREEN_TESTTYPE As Short = 7
    Private Const SCREEN_PRIORITY As Short = 8
    Private Const SCREEN_SELECT_BOARD As Short = 9
    Private Const SCREEN_SIDE As Short = 10
    Private Const SCREEN_SLOT As Short = 11
    Private Const SCREEN_SPACERS As Short = 12
    Private Const SCREEN_OPTOMIZE As Short = 13
    Private Const SCREEN_PROCESS As Short = 14
    Private Const SCREEN_COMPLETE As Short = 15
    Private Const SCREEN_THP As Short = 16
    Private Const SCREEN_COMMON As Short = 17
    Private Const SCREEN_PINTOPIN As Short = 18

    ''' <summary>
    ''' All screens share one set of controls. Each case sets the text and visibility of the
    ''' controls that screen uses and loads the current SOLRAZOFileClass values into them. Buttons:
    ''' cmdLeft is Back (Yes on the start screen), cmdLeftMiddle is Next (No on the start screen),
    ''' cmdMiddle is the screen's own action, cmdRightMiddle is Help, cmdRight is Exit and
    ''' cmdUpRight is Browse.
    ''' </summary>
    Public Sub SetupScreen()
        ' Any runtime error in a case jumps to ErrorHandler, which reports it and leaves the
        ' controls in whatever half-set state they reached.
        On Error GoTo ErrorHandler

        Dim lNNum As Integer
        Dim sFileName, sDefault, sCRP As String
        Dim sPath As String
        Dim iLoop As Short

        ' Only the common net screen sorts lst1; the board screen's index points into Boards.
        lst1.Sorted = False

        ' A giScreenNumber value with no case here leaves every control as the previous screen
        ' left it.
        Select Case giScreenNumber
            ' The start screen hides every input and relabels the two navigation buttons Yes and
            ' No. cmdLeft_Click and cmdLeftMiddle_Click read them in that sense on this screen
            ' only.
            Case SCREEN_STARTUP
                lblTitle.Visible = True
                lblTitle.Text = "Has an SOLRAZO file already been created?"
                lblTextBox.Visible = False
                lbl1.Visible = False
                lbl2.Visible = False
                txt1.Visible = False
                gbLeftOptions.Visible = False
                opt1.Visible = False
                opt2.Visible = False
                opt3.Visible = False
                opt4.Visible = False
                opt5.Visible = False
                opt6.Visible = False
                opt7.Visible = False
                opt8.Visible = False
                gbRightOptions.Visible = False
                chk1.Visible = False
                chk2.Visible = False
                lst1.Visible = False
                cmdLeft.Visible = True
                cmdLeft.Text = "&Yes"
                cmdLeftMiddle.Visible = True
                cmdLeftMiddle.Text = "&No"
                cmdMiddle.Visible = False
                cmdRightMiddle.Visible = True
                cmdRightMiddle.Text = "&Help"
                cmdRight.Visible = True
                cmdRight.Text = "E&xit"
                cmdUpRight.Visible = False
            ' Text-only screen. Its middle button opens the tips document through
            ' cmdMiddle_Click's SCREEN_ASSIST case.
            Case SCREEN_ASSIST
                lblTitle.Visible = True
                lblTitle.Text = "SOLRAZOAssist and CAMCAD will be started. Make sure the board has been exported from the Board Layout program. Use the SOLRAZO Assist buttons to step through the process of creating SOLRAZO and CC files. For more information click the More Info button. Be sure to exit SOLRAZOAssist and CAMCAD when finished."
                lblTextBox.Visible = False
                lbl1.Visible = False
                lbl2.Visible = False
                txt1.Visible = False
                gbLeftOptions.Visible = False
                gbRightOptions.Visible = False
                chk1.Visible = False
                chk2.Visible = False
                lst1.Visible = False
                cmdLeft.Visible = True
                cmdLeft.Text = "< &Back"
                cmdLeftMiddle.Visible = True
                cmdLeftMiddle.Text = "&Next >"
                cmdMiddle.Visible = True
                cmdMiddle.Text = "&More Info..."
                cmdRightMiddle.Visible = True
                cmdRightMiddle.Text = "&Help"
                cmdRight.Visible = True
                cmdRight.Text = "E&xit"
                cmdUpRight.Visible = False
            Case SCREEN_RUN_ASSIST
                ' An empty FirstTime setting marks a first run. The registration launch then
                ' happens once and "no" is written, so later visits skip it.
                sDefault = m_WorkstationDB.GetRegistrySetting("Options\Import", "FirstTime")
                If sDefault = "" Then
                    ' Resume Next keeps a failed launch, such as a missing executable, from
                    ' aborting the screen. The normal handler is restored right after so later
                    ' errors are still reported.
                    On Error Resume Next
                    Shell(m_WorkstationDB.GetCAMCADPath & "\CAMCADPro.exe /registeronly", AppWinStyle.NormalFocus, False)
                    On Error GoTo ErrorHandler
                    m_WorkstationDB.SetRegistrySetting("Options\Import", "FirstTime", "no")
                End If
                With SOLRAZOFileClass
                    ' GetFileName gives the board file's name, and the last four characters are
                    ' then cut off. A name shorter than four characters makes Substring raise,
                    ' which goes to ErrorHandler before anything is launched.
                    sFileName = GetFileName(.ExportBoardPath)
                    sFileName = "[" & sFileName.Substring(0, sFileName.Length - 4) & "]"
                    ' SOLRAZOAssist receives the left-trimmed reader codes and the bracketed name
                    ' joined with no space. Shell does not wait, so the wizard carries on while
                    ' the helper tools run.
                    Shell(Application.StartupPath & "\SOLRAZOAssist.exe " & LTrim(sCADReaderCodes) & sFileName, AppWinStyle.NormalFocus, False)
                End With
                ' The launches above run every time this screen is set up. Next on the assist
                ' screen always reaches it, so each visit starts the helper again.
                lblTitle.Visible = True
                lblTitle.Text = "Click Next button to continue..."
                lblTextBox.Visible = False
                lblTextBox.Text = ""
                lbl1.Visible = False
                lbl2.Visible = False
                txt1.Visible = False
                gbLeftOptions.Visible = False
                gbRightOptions.Visible = False
                chk1.Visible = False
                chk2.Visible = False
                lst1.Visible = False
                cmdLeft.Visible = True
                cmdLeft.Text = "< &Back"
                cmdLeftMiddle.Visible = True
                cmdLeftMiddle.Text = "&Next >"
                ' Hidden buttons also get empty text here, unlike most screens, which only hide
                ' them.
                cmdMiddle.Visible = False
                cmdMiddle.Text = ""
                ' Help is hidden on this screen alone. Every other case in this Select shows
                ' cmdRightMiddle.
                cmdRightMiddle.Visible = False
                cmdRightMiddle.Text = ""
                cmdRight.Visible = True
                cmdRight.Text = "E&xit"
                cmdUpRight.Visible = False
                cmdUpRight.Text = ""
            ' Browse fills txt1 through cmdUpRight_Click, and View/Edit passes txt1 as typed to
            ' frmViewEdit. Next checks that the path exists before storing it in FilePath.
            Case SCREEN_FIND_SOLRAZO
                lblTitle.Visible = True
                lblTitle.Text = "Enter or Browse to select the SOLRAZO file path of the file to import."
                lblTextBox.Visible = True
                lblTextBox.Text = "Filename:"
                lbl1.Visible = False
                lbl2.Visible = False
                txt1.Visible = True
                With SOLRAZOFileClass
                    sFileName = GetFileName(.ExportBoardPath)
                End With
                ' Uses the same four-character strip with .SOLRAZO added, placed in ExportCADPath:
                ' "Board1.xyz" gives ExportCADPath & "\Board1.SOLRAZO". This always replaces whatever
                ' a caller put in txt1 before calling SetupScreen.
                sFileName = sFileName.Substring(0, sFileName.Length - 4) & ".SOLRAZO"
                txt1.Text = SOLRAZOFileClass.ExportCADPath & "\" & sFileName
                gbLeftOptions.Visible = False
                gbRightOptions.Visible = False
                chk1.Visible = False
                chk2.Visible = False
                lst1.Visible = False
                cmdLeft.Visible = True
                cmdLeft.Text = "< &Back"
                cmdLeftMiddle.Visible = True
                cmdLeftMiddle.Text = "&Next >"
                cmdMiddle.Visible = True
                cmdMiddle.Text = "&View/Edit..."
                cmdRightMiddle.Visible = True
                cmdRightMiddle.Text = "&Help"
                cmdRight.Visible = True
                cmdRight.Text = "E&xit"
                cmdUpRight.Visible = True
                cmdUpRight.Text = "&Browse..."
            ' An empty path is allowed on this screen: Next then goes on to the pre-scan without
            ' setting CCFile.
            Case SCREEN_FIND_CC
                lblTitle.Visible = True
                lblTitle.Text = "Enter or Browse to select the CC file saved with CAMCAD."
                lblTextBox.Visible = True
                lblTextBox.Text = "Filename:"
                lbl1.Visible = False
                lbl2.Visible = False
                txt1.Visible = True
                With SOLRAZOFileClass
                    sFileName = GetFileName(.ExportBoardPath)
                End With
                ' Same as the SOLRAZO default, but with a .CC extension. Any text a caller set in txt1
                ' is overwritten here too.
                sFileName = sFileName.Substring(0, sFileName.Length - 4) & ".CC"
                txt1.Text = SOLRAZOFileClass.ExportCADPath & "\" & sFileName
                gbLeftOptions.Visible = False
                gbRightOptions.Visible = False
                chk1.Visible = False
                chk2.Visible = False
                lst1.Visible = False
                cmdLeft.Visible = True
                cmdLeft.Text = "< &Back"
                cmdLeftMiddle.Visible = True
                cmdLeftMiddle.Text = "&Next >"
                cmdMiddle.Visible = False
                cmdMiddle.Text = ""
                cmdRightMiddle.Visible = True
                cmdRightMiddle.Text = "&Help"
                cmdRight.Visible = True
                cmdRight.Text = "E&xit"
                cmdUpRight.Visible = True
                cmdUpRight.Text = "&Browse..."
            ' Reached from the SOLRAZO file screen when sCADReaderCodes is "[]", and from the CC
            ' file screen otherwise.
            Case SCREEN_PRESCAN
                lblTitle.Visible = True
                lblTitle.Text = "The SOLRAZO file is being pre-scanned and the results are displayed below."
                lblTextBox.Visible = False
                lbl1.Visible = False
                lbl2.Visible = False
                txt1.Visible = False
                gbLeftOptions.Visible = False
                gbRightOptions.Visible = False
                chk1.Visible = False
                chk2.Visible = False
                lst1.Visible = True
                cmdLeft.Visible = True
                cmdLeft.Text = "< &Back"
                cmdLeftMiddle.Visible = True
                cmdLeftMiddle.Text = "&Next >"
                cmdMiddle.Visible = False
                cmdRightMiddle.Visible = True
                cmdRightMiddle.Text = "&Help"
                cmdRight.Visible = True
                cmdRight.Text = "E&xit"
                cmdUpRight.Visible = False
                ' lst1 is handed over as ResultsObject before the scan, the same way the Process
                ' button does it before ScanFile. Unlike that path, lst1 is not cleared here.
                SOLRAZOFileClass.ResultsObject = lst1
                ' Repainting before PreScanFile makes the new title and list appear before the
                ' scan, which runs inside this call on the UI thread. DefInstance is this form
                ' only when the wizard was registered as the default instance.
                DefInstance.Refresh()
                SOLRAZOFileClass.PreScanFile()
            ' Both check boxes are loaded from SOLRAZOFileClass. Next leads to the common net
            ' screen only for a two-headed prober without a common lead, and otherwise to the test
            ' type screen.
            Case SCREEN_THP
                lblTitle.Visible = True
                lblTitle.Text = "Does the prober used have two heads (Access DH)?"
                lblTextBox.Visible = False
                lbl1.Visible = False
                lbl2.Visible = False
                txt1.Visible = False
                gbLeftOptions.Visible = False
                gbRightOptions.Visible = False
                chk1.Visible = True
                chk1.Text = "Two Headed Prober"
                chk1.Checked = SOLRAZOFileClass.TwoHeadedProber
                chk2.Visible = True
                chk2.Text = "Use a common lead"
                chk2.Checked = SOLRAZOFileClass.CommonLead
                lst1.Visible = False
                cmdLeft.Visible = True
                cmdLeft.Text = "< &Back"
                cmdLeftMiddle.Visible = True
                cmdLeftMiddle.Text = "&Next >"
                cmdMiddle.Visible = False
                cmdRightMiddle.Visible = True
                cmdRightMiddle.Text = "&Help"
                cmdRight.Visible = True
                cmdRight.Text = "E&xit"
                cmdUpRight.Visible = False
                ' The four feature check boxes are shown only on the priority screen, and every
                ' screen that Back or Next reaches from there hides them again.
                chkPins.Visible = False
                chkVias.Visible = False
                chkTestPoints.Visible = False
                chkProbes.Visible = False
            Case SCREEN_COMMON
                lblTitle.Visible = True
                lblTitle.Text = "Select the net to be used for common connection."
                lblTextBox.Visible = False
                lbl1.Visible = False
                lbl2.Visible = False
                txt1.Visible = False
                gbLeftOptions.Visible = False
                gbRightOptions.Visible = False
                chk1.Visible = False
                chk2.Visible = False

                ' The list is rebuilt on each visit. scNets is read from index 1 to Count, and
                ' with no nets the loop does not run and the list stays empty.
                lst1.Items.Clear()
                lNNum = 0
                For iLoop = 1 To SOLRAZOFileClass.scNets.Count
                    lst1.Items.Add(SOLRAZOFileClass.scNets.Item(iLoop).ToString)
                Next
                ' Setting Sorted after the items are added sorts them by text. The next screen
                ' shown turns it off again.
                lst1.Sorted = True
                lst1.Refresh()
                ' The stored CommonNet is reselected by matching text. ListBox indexes start at 0,
                ' hence iLoop - 1: for example, with items A, B, C and CommonNet "B", the loop
                ' reaches iLoop = 2 and selects index 1. If two items match, the later one wins.
                ' If none match, nothing is selected, and Next or Back then raises on
                ' SelectedItem, so the error is reported and the screen stays.
                If lst1.Items.Count >= SOLRAZOFileClass.scNets.Count Then
                    For iLoop = 1 To lst1.Items.Count
                        If lst1.Items.Item(iLoop - 1).ToString = SOLRAZOFileClass.CommonNet Then
                            lst1.SelectedIndex = iLoop - 1
                        End If
                    Next iLoop
                End If
                lst1.Visible = True

                cmdLeft.Visible = True
                cmdLeft.Text = "< &Back"
                cmdLeftMiddle.Visible = True
                cmdLeftMiddle.Text = "&Next >"
                cmdMiddle.Visible = False
                cmdRightMiddle.Visible = True
                cmdRightMiddle.Text = "&Help"
                cmdRight.Visible = True
                cmdRight.Text = "E&xit"
                cmdUpRight.Visible = False
                chkPins.Visible = False
                chkVias.Visible = False
                chkTestPoints.Visible = False
                chkProbes.Visible = False
            ' Only two test types are offered here. Next routes Component to the pin-to-pin or
            ' board screen and Net to the priority screen.
            Case SCREEN_TESTTYPE
                lblTitle.Visible = True
                lblTitle.Text = "What Type of Test should be created?"
                lblTextBox.Visible = False
                lbl1.Visible = False
                lbl2.Visible = False
                txt1.Visible = False
                gbLeftOptions.Visible = True
                opt1.Visible = True
                opt1.Text = "Component"
                opt2.Visible = True
                opt2.Text = "Net"

                ' The radio buttons are set only when FileOutputType is one of the two types. Any
                ' other value leaves the checks as the previous screen left them. Load sets
                ' Component, so the first visit shows Component checked.
                If SOLRAZOFileClass.FileOutputType = SOLRAZOFile.OutputTypes.SOLRAZOComponent Then
                    opt2.Checked = False
                    opt1.Checked = True
                End If
                If SOLRAZOFileClass.FileOutputType = SOLRAZOFile.OutputTypes.SOLRAZONet Then
                    opt1.Checked = False
                    opt2.Checked = True
                End If

                opt3.Visible = False
                opt4.Visible = False
                gbRightOptions.Visible = False
                chk1.Visible = False
                chk2.Visible = False
                lst1.Visible = False
                cmdLeft.Visible = True
                cmdLeft.Text = "< &Back"
                cmdLeftMiddle.Visible = True
                cmdLeftMiddle.Text = "&Next >"
                cmdMiddle.Visible = False
                cmdRightMiddle.Visible = True
                cmdRightMiddle.Text = "&Help"
                cmdRight.Visible = True
                cmdRight.Text = "E&xit"
                cmdUpRight.Visible = False
                chkPins.Visible = False
                chkVias.Visible = False
                chkTestPoints.Visible = False
                chkProbes.Visible = False
            ' Reached only through Next on the test type screen, with Component chosen and a
            ' two-headed prober set.
            Case SCREEN_PINTOPIN
                lblTitle.Visible = True
                lblTitle.Text = "Do you want to probe pin to pin on two and 3 pin devices and/or pins to ground?"
                lblTextBox.Visible = False
                lbl1.Visible = False
                lbl2.Visible = False
                txt1.Visible = False
                gbLeftOptions.Visible = False
                gbRightOptions.Visible = False
                chk1.Visible = True
                chk1.Text = "Probe 2 and 3 pin components Pin To Pin"
                chk1.Checked = SOLRAZOFileClass.PinToPin
                chk2.Visible = True
                chk2.Text = "Probe 2 and 3 pin components To Ground"
                chk2.Checked = SOLRAZOFileClass.PinToGround
                lst1.Visible = False
                cmdLeft.Visible = True
                cmdLeft.Text = "< &Back"
                cmdLeftMiddle.Visible = True
                cmdLeftMiddle.Text = "&Next >"
                cmdMiddle.Visible = False
                cmdRightMiddle.Visible = True
                cmdRightMiddle.Text = "&Help"
                cmdRight.Visible = True
                cmdRight.Text = "E&xit"
                cmdUpRight.Visible = False
                chkPins.Visible = False
                chkVias.Visible = False
                chkTestPoints.Visible = False
                chkProbes.Visible = False
            ' ExportNetPriority 0 to 3 maps to opt1 to opt4 in the listed order, and ExportOneNode
            ' 0 and 1 map to opt5 and opt6. Any other value leaves that group's checks from the
            ' previous screen. The four feature check boxes are made visible but are not loaded
            ' from SOLRAZOFileClass, and only Next stores them back.
            Case SCREEN_PRIORITY
                lblTitle.Visible = True
                lblTitle.Text = "Select the Prioritizatioin order of the features used to access the nets. Also select whether to probe one node or all nodes of the net."
                lblTextBox.Visible = False
                lbl1.Visible = False
                lbl2.Visible = False
                txt1.Visible = False
                gbLeftOptions.Visible = True
                gbRightOptions.Visible = True
                opt1.Visible = True
                opt1.Text = "Probes->Testpoints->Pins->Vias"
                opt2.Visible = True
                opt2.Text = "Probes->Testpoints->Vias->Pins"
                opt3.Visible = True
                opt3.Text = "Testpoints->Probes->Pins->Vias"
                opt4.Visible = True
                opt4.Text = "Pins->Vias->Probes->Testpoints"
                opt5.Visible = True
                opt5.Text = "One Node"
                opt6.Visible = True
                opt6.Text = "All nodes"
                opt7.Visible = False
                opt8.Visible = False
                chkPins.Visible = True
                chkVias.Visible = True
                chkTestPoints.Visible = True
                chkProbes.Visible = True

                Select Case SOLRAZOFileClass.ExportNetPriority
                    Case 0
                        opt1.Checked = True
                    Case 1
                        opt2.Checked = True
                    Case 2
                        opt3.Checked = True
                    Case 3
                        opt4.Checked = True
                End Select
                Select Case SOLRAZOFileClass.ExportOneNode
                    Case 0
                        opt5.Checked = True
                    Case 1
                        opt6.Checked = True
                End Select

                chk1.Visible = False
                chk2.Visible = False
                lst1.Visible = False
                cmdLeft.Visible = True
                cmdLeft.Text = "< &Back"
                cmdLeftMiddle.Visible = True
                cmdLeftMiddle.Text = "&Next >"
                cmdMiddle.Visible = False
                cmdRightMiddle.Visible = True
                cmdRightMiddle.Text = "&Help"
                cmdRight.Visible = True
                cmdRight.Text = "E&xit"
                cmdUpRight.Visible = False
            Case SCREEN_SELECT_BOARD
                lblTitle.Visible = True
                lblTitle.Text = "Select the board to be used in the creation of the Sequence tests."
                lblTextBox.Visible = False
                lbl1.Visible = False
                lbl2.Visible = False
                txt1.Visible = False
                gbLeftOptions.Visible = False
                gbRightOptions.Visible = False
                ' The whole-panel option is offered only with more than one board. Its check state
                ' is still set below from ExportBoardNumber, even when the box is hidden.
                If SOLRAZOFileClass.Boards.Count > 1 Then
                    chk1.Text = "Complete Panel Top/Bottom"
                    chk1.Visible = True
                Else
                    chk1.Visible = False
                End If
                ' ExportBoardNumber -1 stands for the whole panel, and any other value is a
                ' 0-based index into this list.
                If SOLRAZOFileClass.ExportBoardNumber = -1 Then
                    chk1.CheckState = System.Windows.Forms.CheckState.Checked
                Else
                    chk1.CheckState = System.Windows.Forms.CheckState.Unchecked
                End If
                chk2.Visible = False
                lst1.Items.Clear()

                ' Boards is read from index 1, but the list and ExportBoardNumber count from 0, so
                ' Boards(1) becomes list index 0. Each item is BoardType, a tab, then RefDes, and
                ' both navigation handlers split it at that tab.
                For iLoop = 1 To SOLRAZOFileClass.Boards.Count
                    lst1.Items.Add(SOLRAZOFileClass.Boards(iLoop).BoardType & Chr(9) & SOLRAZOFileClass.Boards(iLoop).RefDes)
                Next iLoop
                ' The earlier board is reselected only once every board is listed and the panel
                ' was not chosen.
                If (lst1.Items.Count >= SOLRAZOFileClass.Boards.Count) And (SOLRAZOFileClass.ExportBoardNumber <> -1) Then
                    lst1.SelectedIndex = SOLRAZOFileClass.ExportBoardNumber
                End If
                lst1.Visible = True

                cmdLeft.Visible = True
                cmdLeft.Text = "< &Back"
                cmdLeftMiddle.Visible = True
                cmdLeftMiddle.Text = "&Next >"
                cmdMiddle.Visible = False
                cmdRightMiddle.Visible = True
                cmdRightMiddle.Text = "&Help"
                cmdRight.Visible = True
                cmdRight.Text = "E&xit"
                cmdUpRight.Visible = False
                chkPins.Visible = False
                chkVias.Visible = False
                chkTestPoints.Visible = False
                chkProbes.Visible = False
            ' Shown only on the net test path. ExportSide 0 checks Top, and any other value checks
            ' Bottom, and both Back and Next store 0 or 1 to match.
            Case SCREEN_SIDE
                lblTitle.Visible = True
                lblTitle.Text = "Select prefered side of board to be used in the creation of the Test."
                lblTextBox.Visible = False
                lbl1.Visible = False
                lbl2.Visible = False
                txt1.Visible = False
                gbLeftOptions.Visible = True
                opt1.Visible = True
                opt1.Text = "Top"
                opt2.Visible = True
                opt2.Text = "Bottom"
                If SOLRAZOFileClass.ExportSide = 0 Then
                    opt1.Checked = True
                Else
                    opt2.Checked = True
                End If
                opt3.Visible = False
                opt4.Visible = False
                gbRightOptions.Visible = False
                chk1.Visible = False
                chk2.Visible = False
                lst1.Visible = False
                cmdLeft.Visible = True
                cmdLeft.Text = "< &Back"
                cmdLeftMiddle.Visible = True
                cmdLeftMiddle.Text = "&Next >"
                cmdMiddle.Visible = False
                cmdRightMiddle.Visible = True
                cmdRightMiddle.Text = "&Help"
                cmdRight.Visible = True
                cmdRight.Text = "E&xit"
                cmdUpRight.Visible = False
            ' The left group sets the top-side sequence slot and the right group the bottom-side
            ' slot, each stored as 0 to 3 in the order Top, Middle, Bottom, Base. A stored value
            ' outside 0 to 3 leaves those radio buttons as they were.
            Case SCREEN_SLOT
                lblTitle.Visible = True
                lblTitle.Text = "Select the slot of the Dorrovel Prober to be used for testing."
                lblTextBox.Visible = False
                lbl1.Visible = True
                lbl1.Text = "Top Side Sequence"
                lbl2.Visible = True
                lbl2.Text = "Bottom Side Sequence"
                txt1.Visible = False
                gbLeftOptions.Visible = True
                gbRightOptions.Visible = True
                opt1.Visible = True
                opt1.Text = "Top"
                If SOLRAZOFileClass.ExportSlotTop = 0 Then opt1.Checked = True
                opt2.Visible = True
                opt2.Text = "Middle"
                If SOLRAZOFileClass.ExportSlotTop = 1 Then opt2.Checked = True
                opt3.Visible = True
                opt3.Text = "Bottom"
                If SOLRAZOFileClass.ExportSlotTop = 2 Then opt3.Checked = True
                opt4.Visible = True
                opt4.Text = "Base (Prober IIIc, Access 2 Only)"
                If SOLRAZOFileClass.ExportSlotTop = 3 Then opt4.Checked = True
                opt5.Visible = True
                opt5.Text = "Top"
                If SOLRAZOFileClass.ExportSlotBottom = 0 Then opt5.Checked = True
                opt6.Visible = True
                opt6.Text = "Middle"
                If SOLRAZOFileClass.ExportSlotBottom = 1 Then opt6.Checked = True
                opt7.Visible = True
                opt7.Text = "Bottom"
                If SOLRAZOFileClass.ExportSlotBottom = 2 Then opt7.Checked = True
                opt8.Visible = True
                opt8.Text = "Base (Prober IIIc, Access 2 Only)"
                If SOLRAZOFileClass.ExportSlotBottom = 3 Then opt8.Checked = True
                chk1.Visible = False
                chk2.Visible = False
                lst1.Visible = False
                cmdLeft.Visible = True
                cmdLeft.Text = "< &Back"
                cmdLeftMiddle.Visible = True
                cmdLeftMiddle.Text = "&Next >"
                cmdMiddle.Visible = False
                cmdRightMiddle.Visible = True
                cmdRightMiddle.Text = "&Help"
                cmdRight.Visible = True
                cmdRight.Text = "E&xit"
                cmdUpRight.Visible = False
            ' ExportBoardSpacers 0 to 3 maps to opt1 to opt4 in the listed order. The same mapping
            ' is used when the choice is stored on leaving.
            Case SCREEN_SPACERS
                lblTitle.Visible = True
                lblTitle.Text = "Board spacers where provided with your Prober. Select below the walls of the Prober where spacers are being used. This will adjust all of the locations of the board features by 800 mils."
                lblTextBox.Visible = False
                lbl1.Visible = True
                lbl1.Text = "Board Spacers Used On"
                lbl2.Visible = False
                txt1.Visible = False
                gbLeftOptions.Visible = True
                opt1.Visible = True
                opt1.Text = "No Walls"
                If SOLRAZOFileClass.ExportBoardSpacers = 0 Then opt1.Checked = True
                opt2.Visible = True
                opt2.Text = "Back Wall"
                If SOLRAZOFileClass.ExportBoardSpacers = 1 Then opt2.Checked = True
                opt3.Visible = True
                opt3.Text = "Right Wall"
                If SOLRAZOFileClass.ExportBoardSpacers = 2 Then opt3.Checked = True
                opt4.Visible = True
                opt4.Text = "Back and Right Walls"
                If SOLRAZOFileClass.ExportBoardSpacers = 3 Then opt4.Checked = True
                gbRightOptions.Visible = False
                chk1.Visible = False
                chk2.Visible = False
                lst1.Visible = False
                cmdLeft.Visible = True
                cmdLeft.Text = "< &Back"
                cmdLeftMiddle.Visible = True
                cmdLeftMiddle.Text = "&Next >"
                cmdMiddle.Visible = False
                cmdRightMiddle.Visible = True
                cmdRightMiddle.Text = "&Help"
                cmdRight.Visible = True
                cmdRight.Text = "E&xit"
                cmdUpRight.Visible = False
            ' Zig Zag is checked first as a default, then the stored method overrides it: 0 checks
            ' None, and any other value checks Zig Zag.
            Case SCREEN_OPTOMIZE
                lblTitle.Visible = True
                lblTitle.Text = "Select the optimization method for the order of the test features. Using ZigZag with a net format with All Nodes set can take tens of minutes."
                lblTextBox.Visible = False
                lbl1.Visible = False
                lbl2.Visible = False
                txt1.Visible = False
                gbLeftOptions.Visible = True
                opt1.Visible = True
                opt1.Text = "None"
                opt2.Visible = True
                opt2.Text = "Zig Zag"
                opt2.Checked = True
                If SOLRAZOFileClass.ExportOptomizeMethod = 0 Then
                    opt1.Checked = True
                Else
                    opt2.Checked = True
                End If
                opt3.Visible = False
                opt4.Visible = False
                gbRightOptions.Visible = False
                chk1.Visible = False
                chk2.Visible = False
                lst1.Visible = False
                cmdLeft.Visible = True
                cmdLeft.Text = "< &Back"
                cmdLeftMiddle.Visible = True
                cmdLeftMiddle.Text = "&Next >"
                cmdMiddle.Visible = False
                cmdRightMiddle.Visible = True
                cmdRightMiddle.Text = "&Help"
                cmdRight.Visible = True
                cmdRight.Text = "E&xit"
                cmdUpRight.Visible = False
            ' Processed decides which button is offered. Next from the optimize screen clears
            ' Processed, so the Process button appears. Back from the complete screen keeps
            ' Processed set, so Next appears instead.
            Case SCREEN_PROCESS
                lblTitle.Visible = True
                lblTitle.Text = "Process the SOLRAZO file to create a test."
                lblTextBox.Visible = False
                lbl1.Visible = False
                lbl2.Visible = False
                txt1.Visible = False
                gbLeftOptions.Visible = False
                gbRightOptions.Visible = False
                chk1.Visible = False
                chk2.Visible = False
                lst1.Visible = True
                cmdLeft.Visible = True
                cmdLeft.Text = "< &Back"
                If SOLRAZOFileClass.Processed Then
                    cmdMiddle.Visible = False
                    cmdMiddle.Text = ""
                    cmdLeftMiddle.Visible = True
                    cmdLeftMiddle.Text = "&Next >"
                Else
                    cmdMiddle.Visible = True
                    cmdMiddle.Text = "&Process"
                    cmdLeftMiddle.Visible = False
                End If
                cmdRightMiddle.Visible = True
                cmdRightMiddle.Text = "&Help"
                cmdRight.Visible = True
                cmdRight.Text = "E&xit"
                cmdUpRight.Visible = False
            ' The last screen offers no Next, and cmdLeftMiddle_Click's SCREEN_COMPLETE case does
            ' nothing.
            Case SCREEN_COMPLETE
                lblTitle.Visible = True
                lblTitle.Text = "Import Process is complete. Press Exit to return to Dorrovel Workstation. After returning be sure to Align, verify positions with Teach, ReAlign, and set Heights for each Sequence created."
                lblTextBox.Visible = False
                lbl1.Visible = False
                lbl2.Visible = False
                txt1.Visible = False
                gbLeftOptions.Visible = False
                gbRightOptions.Visible = False
                chk1.Visible = False
                chk2.Visible = False
                lst1.Visible = False
                cmdLeft.Visible = True
                cmdLeft.Text = "< &Back"
                cmdLeftMiddle.Visible = False
                cmdMiddle.Visible = False
                cmdRightMiddle.Visible = True
                cmdRightMiddle.Text = "&Help"
                cmdRight.Visible = True
                cmdRight.Text = "E&xit"
                cmdUpRight.Visible = False
        End Select

        Exit Sub

' Reports the module and step names through DisplayError and ends the call. giScreenNumber may
' already have been set by the caller.
ErrorHandler:
        sPath = "SOLRAZO IMPORT"
        sCRP = "Setup Screen"
        DisplayError(sPath, sCRP)
    End Sub

    ''' <summary>
    ''' On the start screen this button is Yes and jumps straight to the SOLRAZO file screen. Elsewhere
    ''' it is Back. Each case stores the current screen's choices before leaving, so they show again
    ''' when the user returns.
    ''' </summary>
    Private Sub cmdLeft_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLeft.Click
        On Error GoTo ErrorHandler
        Dim ExportBoardRefDes, sPath As String

        ' Back mirrors the Next routing in reverse, using the same stored choices. For example,
        ' from the board screen a net test returns to the priority screen, and a component test
        ' returns to pin-to-pin only with a two-headed prober.
        Select Case giScreenNumber
            ' Yes skips both assist screens and goes straight to the SOLRAZO file screen.
            Case SCREEN_STARTUP
                giScreenNumber = SCREEN_FIND_SOLRAZO
                SetupScreen()
            Case SCREEN_ASSIST
                giScreenNumber = SCREEN_STARTUP
                SetupScreen()
            Case SCREEN_RUN_ASSIST
                ' txt1 is hidden on the run-assist screen, so this stores whatever text txt1 last
                ' held into FilePath.
                SOLRAZOFileClass.FilePath = txt1.Text
                giScreenNumber = SCREEN_STARTUP
                SetupScreen()
            Case SCREEN_FIND_SOLRAZO
                giScreenNumber = SCREEN_STARTUP
                SetupScreen()
            Case SCREEN_FIND_CC
                giScreenNumber = SCREEN_FIND_SOLRAZO
                txt1.Text = SOLRAZOFileClass.FilePath
                SetupScreen()
            Case SCREEN_PRESCAN
                ' With reader codes "[]", Next skipped the CC file screen on the way forward, so
                ' Back skips it too.
                If sCADReaderCodes = "[]" Then
                    giScreenNumber = SCREEN_FIND_SOLRAZO
                Else
                    giScreenNumber = SCREEN_FIND_CC
                End If
                txt1.Text = SOLRAZOFileClass.CCFile
                SetupScreen()
            Case SCREEN_THP
                ' The check boxes are stored even when going back, so the choice shows again on
                ' return.
                SOLRAZOFileClass.TwoHeadedProber = chk1.Checked
                SOLRAZOFileClass.CommonLead = chk2.Checked
                giScreenNumber = SCREEN_PRESCAN
                SetupScreen()
            Case SCREEN_COMMON
                ' SelectedItem is Nothing when no net is selected, and ToString then raises, so
                ' the error is reported and the screen does not change.
                SOLRAZOFileClass.CommonNet = lst1.SelectedItem.ToString
                giScreenNumber = SCREEN_THP
                SetupScreen()
            Case SCREEN_TESTTYPE
                If opt1.Checked Then
                    SOLRAZOFileClass.FileOutputType = SOLRAZOFile.OutputTypes.SOLRAZOComponent
                End If
                If opt2.Checked Then
                    SOLRAZOFileClass.FileOutputType = SOLRAZOFile.OutputTypes.SOLRAZONet
                End If
                ' Returns to the common net screen under the same condition that THP's Next uses
                ' to go there.
                If (SOLRAZOFileClass.TwoHeadedProber And Not SOLRAZOFileClass.CommonLead) Then
                    giScreenNumber = SCREEN_COMMON
                Else
                    giScreenNumber = SCREEN_THP
                End If
                SetupScreen()
            Case SCREEN_PINTOPIN
                SOLRAZOFileClass.PinToPin = chk1.Checked
                SOLRAZOFileClass.PinToGround = chk2.Checked
                giScreenNumber = SCREEN_TESTTYPE
                SetupScreen()
            ' Back stores only the radio choices. The four feature check boxes are stored only by
            ' cmdLeftMiddle_Click.
            Case SCREEN_PRIORITY
                'Set priorities
                If opt1.Checked Then SOLRAZOFileClass.ExportNetPriority = 0
                If opt2.Checked Then SOLRAZOFileClass.ExportNetPriority = 1
                If opt3.Checked Then SOLRAZOFileClass.ExportNetPriority = 2
                If opt4.Checked Then SOLRAZOFileClass.ExportNetPriority = 3
                If opt5.Checked Then SOLRAZOFileClass.ExportOneNode = 0
                If opt6.Checked Then SOLRAZOFileClass.ExportOneNode = 1
                giScreenNumber = SCREEN_TESTTYPE
                SetupScreen()
            Case SCREEN_SELECT_BOARD
                ' With the panel checked, Back stores empty board reference and type, while Next
                ' stores the panel's file name and "PANEL". Whichever handler ran last decides the
                ' values.
                If chk1.CheckState = System.Windows.Forms.CheckState.Checked Then
                    SOLRAZOFileClass.ExportBoardNumber = -1
                    SOLRAZOFileClass.ExportBoardRefDes = ""
                    SOLRAZOFileClass.ExportBoardType = ""
                    SOLRAZOFileClass.ExportRecordID = "PANEL"
                Else
                    SOLRAZOFileClass.ExportBoardNumber = lst1.SelectedIndex
                    ' Microsoft.VisualBasic.Left and Right are spelled out because inside a Form
                    ' the bare names Left and Right resolve to the form's position properties.
                    ' Each item is "type<TAB>refdes" as built on the board screen. The part
                    ' after the tab goes through GetFileName into ExportBoardRefDes, and the part
                    ' before goes into ExportBoardType. Example: in "TypeA<TAB>U1" the tab is at
                    ' position 6, so Left takes 5 characters, "TypeA", and Right takes 8 - 6 = 2
                    ' characters, "U1". With nothing selected, lst1.Text is empty and InStr
                    ' returns 0. Left then gets -1 and raises, so the handler reports an error and
                    ' the screen does not change.
                    ExportBoardRefDes = Microsoft.VisualBasic.Right(lst1.Text, Len(lst1.Text) - InStr(1, lst1.Text, Chr(9), CompareMethod.Binary))
                    ExportBoardRefDes = GetFileName(ExportBoardRefDes)
                    SOLRAZOFileClass.ExportBoardRefDes = ExportBoardRefDes
                    SOLRAZOFileClass.ExportBoardType = Microsoft.VisualBasic.Left(lst1.Text, InStr(1, lst1.Text, Chr(9), CompareMethod.Binary) - 1)
                    SOLRAZOFileClass.ExportRecordID = "BOARD"
                End If
                ' Returns to the screen that came just before the board screen on the way forward,
                ' which depends on test type and prober heads.
                If SOLRAZOFileClass.FileOutputType = SOLRAZOFile.OutputTypes.SOLRAZONet Then
                    giScreenNumber = SCREEN_PRIORITY
                Else
                    If SOLRAZOFileClass.TwoHeadedProber Then
                        giScreenNumber = SCREEN_PINTOPIN
                    Else
                        giScreenNumber = SCREEN_TESTTYPE
                    End If
                End If
                SetupScreen()
            Case SCREEN_SIDE
                If opt1.Checked Then
                    SOLRAZOFileClass.ExportSide = 0
                Else
                    SOLRAZOFileClass.ExportSide = 1
                End If
                giScreenNumber = SCREEN_SELECT_BOARD
                SetupScreen()
            Case SCREEN_SLOT
                If opt1.Checked Then SOLRAZOFileClass.ExportSlotTop = 0
                If opt2.Checked Then SOLRAZOFileClass.ExportSlotTop = 1
                If opt3.Checked Then SOLRAZOFileClass.ExportSlotTop = 2
                If opt4.Checked Then SOLRAZOFileClass.ExportSlotTop = 3

                If opt5.Checked Then SOLRAZOFileClass.ExportSlotBottom = 0
                If opt6.Checked Then SOLRAZOFileClass.ExportSlotBottom = 1
                If opt7.Checked Then SOLRAZOFileClass.ExportSlotBottom = 2
                If opt8.Checked Then SOLRAZOFileClass.ExportSlotBottom = 3

                ' Net tests came to the slot screen through the side screen, and component tests
                ' came straight from the board screen.
                If SOLRAZOFileClass.FileOutputType = SOLRAZOFile.OutputTypes.SOLRAZONet Then
                    giScreenNumber = SCREEN_SIDE
                Else
                    giScreenNumber = SCREEN_SELECT_BOARD
                End If
                SetupScreen()
            Case SCREEN_SPACERS
                If opt1.Checked Then SOLRAZOFileClass.ExportBoardSpacers = 0
                If opt2.Checked Then SOLRAZOFileClass.ExportBoardSpacers = 1
                If opt3.Checked Then SOLRAZOFileClass.ExportBoardSpacers = 2
                If opt4.Checked Then SOLRAZOFileClass.ExportBoardSpacers = 3
                giScreenNumber = SCREEN_SLOT
                SetupScreen()
            Case SCREEN_OPTOMIZE
                If opt1.Checked Then
                    SOLRAZOFileClass.ExportOptomizeMethod = 0
                Else
                    SOLRAZOFileClass.ExportOptomizeMethod = 1
                End If
                giScreenNumber = SCREEN_SPACERS
                SetupScreen()
            Case SCREEN_PROCESS
                ' Going back leaves Processed unchanged. Next from the optimize screen then clears
                ' it again.
                giScreenNumber = SCREEN_OPTOMIZE
                SetupScreen()
            Case SCREEN_COMPLETE
                giScreenNumber = SCREEN_PROCESS
                SetupScreen()
        End Select

        Exit Sub

' The local ExportBoardRefDes is reused here to carry the module name to DisplayError.
ErrorHandler:
        ExportBoardRefDes = "SOLRAZO IMPORT"
        sPath = "Left Click"
        DisplayError(ExportBoardRefDes, sPath)
    End Sub

    ''' <summary>
    ''' Next stores the visible screen's choices, checks file paths where a screen takes one, and
    ''' chooses the next screen. Failed checks show a message and keep the current screen.
    ''' </summary>
    Private Sub cmdLeftMiddle_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLeftMiddle.Click
        On Error GoTo ErrorHandler
        ' The file system object is created late-bound on each click, before the Select. If it
        ' cannot be created, the handler reports an error before any screen logic runs.
        Dim FSO As Scripting.FileSystemObject = CreateObject("Scripting.FileSystemObject")
        Dim FileOpen, sPath, ExportBoardRefDes As String

        Select Case giScreenNumber
            ' No means no SOLRAZO file exists yet, so the wizard goes through the assist screens
            ' that launch the helper tools.
            Case SCREEN_STARTUP
                giScreenNumber = SCREEN_ASSIST
                SetupScreen()
            Case SCREEN_ASSIST
                giScreenNumber = SCREEN_RUN_ASSIST
                SetupScreen()
            Case SCREEN_RUN_ASSIST
                giScreenNumber = SCREEN_FIND_SOLRAZO
                txt1.Text = SOLRAZOFileClass.FilePath
                SetupScreen()
            Case SCREEN_FIND_SOLRAZO
                ' FilePath is updated only after the typed path names an existing file.
                If FSO.FileExists(txt1.Text) Then
                    SOLRAZOFileClass.FilePath = txt1.Text
                    txt1.Text = SOLRAZOFileClass.CCFile
                    ' Reader codes of "[]" mean no CC file step, so the pre-scan follows directly.
                    If sCADReaderCodes = "[]" Then
                        giScreenNumber = SCREEN_PRESCAN
                    Else
                        giScreenNumber = SCREEN_FIND_CC
                    End If
                    SetupScreen()
                Else
                    MsgBox("An existing SOLRAZO filepath must be entered.", MsgBoxStyle.OkOnly, "SOLRAZO Import")
                End If
            Case SCREEN_FIND_CC
                ' An empty CC path skips the CC step: CCFile keeps its earlier value. A non-empty
                ' path must name an existing file.
                If txt1.Text <> "" Then
                    If FSO.FileExists(txt1.Text) Then
                        SOLRAZOFileClass.CCFile = txt1.Text
                        ' txt1 is cleared because the following screens hide it.
                        txt1.Text = ""
                        giScreenNumber = SCREEN_PRESCAN
                        SetupScreen()
                    Else
                        MsgBox("An existing CC filepath must be entered.", MsgBoxStyle.OkOnly, "SOLRAZO Import")
                    End If
                Else
                    giScreenNumber = SCREEN_PRESCAN
                    SetupScreen()
                End If
            Case SCREEN_PRESCAN
                giScreenNumber = SCREEN_THP
                SetupScreen()
            Case SCREEN_THP
                SOLRAZOFileClass.TwoHeadedProber = chk1.Checked
                SOLRAZOFileClass.CommonLead = chk2.Checked
                ' A two-headed prober without a common lead needs a common net chosen first, and
                ' every other case goes straight to the test type.
                If (SOLRAZOFileClass.TwoHeadedProber And Not SOLRAZOFileClass.CommonLead) Then
                    giScreenNumber = SCREEN_COMMON
                Else
                    giScreenNumber = SCREEN_TESTTYPE
                End If
                SetupScreen()
            Case SCREEN_COMMON
                ' Same selection rule as in cmdLeft_Click: with no net selected this raises, and
                ' the screen stays.
                SOLRAZOFileClass.CommonNet = lst1.SelectedItem.ToString
                giScreenNumber = SCREEN_TESTTYPE
                SetupScreen()
            Case SCREEN_TESTTYPE
                ' If neither option is checked, giScreenNumber is unchanged and SetupScreen
                ' redraws the test type screen.
                If opt1.Checked Then
                    SOLRAZOFileClass.FileOutputType = SOLRAZOFile.OutputTypes.SOLRAZOComponent
                    If SOLRAZOFileClass.TwoHeadedProber Then
                        giScreenNumber = SCREEN_PINTOPIN
                    Else
                        giScreenNumber = SCREEN_SELECT_BOARD
                    End If
                End If
                If opt2.Checked Then
                    SOLRAZOFileClass.FileOutputType = SOLRAZOFile.OutputTypes.SOLRAZONet
                    giScreenNumber = SCREEN_PRIORITY
                End If
                SetupScreen()
            Case SCREEN_PINTOPIN
                SOLRAZOFileClass.PinToPin = chk1.Checked
                SOLRAZOFileClass.PinToGround = chk2.Checked
                giScreenNumber = SCREEN_SELECT_BOARD
                SetupScreen()
            Case SCREEN_PRIORITY
                'Set priorities
                If opt1.Checked Then SOLRAZOFileClass.ExportNetPriority = 0
                If opt2.Checked Then SOLRAZOFileClass.ExportNetPriority = 1
                If opt3.Checked Then SOLRAZOFileClass.ExportNetPriority = 2
                If opt4.Checked Then SOLRAZOFileClass.ExportNetPriority = 3
                If opt5.Checked Then SOLRAZOFileClass.ExportOneNode = 0
                If opt6.Checked Then SOLRAZOFileClass.ExportOneNode = 1
                ' These four check boxes are stored only here. Back from the priority screen does
                ' not save them.
                SOLRAZOFileClass.ExportPins = chkPins.Checked
                SOLRAZOFileClass.ExportVias = chkVias.Checked
                SOLRAZOFileClass.ExportTestPoints = chkTestPoints.Checked
                SOLRAZOFileClass.ExportProbes = chkProbes.Checked
                giScreenNumber = SCREEN_SELECT_BOARD
                SetupScreen()
            Case SCREEN_SELECT_BOARD
                ' With the whole panel checked, the panel's file name becomes the reference and
                ' "PANEL" both the type and record ID.
                If chk1.CheckState = System.Windows.Forms.CheckState.Checked Then
                    SOLRAZOFileClass.ExportBoardNumber = -1
                    ExportBoardRefDes = GetFileName(SOLRAZOFileClass.PanelName)
                    SOLRAZOFileClass.ExportBoardRefDes = ExportBoardRefDes
                    SOLRAZOFileClass.ExportBoardType = "PANEL"
                    SOLRAZOFileClass.ExportRecordID = "PANEL"
                Else
                    SOLRAZOFileClass.ExportBoardNumber = lst1.SelectedIndex
                    ' The selected item is split at its tab the same way as in cmdLeft_Click, with
                    ' the same error when nothing is selected.
                    ExportBoardRefDes = Microsoft.VisualBasic.Right(lst1.Text, Len(lst1.Text) - InStr(1, lst1.Text, Chr(9), CompareMethod.Binary))
                    ExportBoardRefDes = GetFileName(ExportBoardRefDes)
                    SOLRAZOFileClass.ExportBoardRefDes = ExportBoardRefDes
                    SOLRAZOFileClass.ExportBoardType = Microsoft.VisualBasic.Left(lst1.Text, InStr(1, lst1.Text, Chr(9), CompareMethod.Binary) - 1)
                    SOLRAZOFileClass.ExportRecordID = "BOARD"
                End If
                ' Only net tests ask for a preferred side. Component tests go straight to the slot
                ' screen.
                If SOLRAZOFileClass.FileOutputType = SOLRAZOFile.OutputTypes.SOLRAZONet Then
                    giScreenNumber = SCREEN_SIDE
                Else
                    giScreenNumber = SCREEN_SLOT
                End If
                SetupScreen()
            Case SCREEN_SIDE
                If opt1.Checked Then
                    SOLRAZOFileClass.ExportSide = 0
                Else
                    SOLRAZOFileClass.ExportSide = 1
                End If
                giScreenNumber = SCREEN_SLOT
                SetupScreen()
            Case SCREEN_SLOT
                If opt1.Checked Then SOLRAZOFileClass.ExportSlotTop = 0
                If opt2.Checked Then SOLRAZOFileClass.ExportSlotTop = 1
                If opt3.Checked Then SOLRAZOFileClass.ExportSlotTop = 2
                If opt4.Checked Then SOLRAZOFileClass.ExportSlotTop = 3

                If opt5.Checked Then SOLRAZOFileClass.ExportSlotBottom = 0
                If opt6.Checked Then SOLRAZOFileClass.ExportSlotBottom = 1
                If opt7.Checked Then SOLRAZOFileClass.ExportSlotBottom = 2
                If opt8.Checked Then SOLRAZOFileClass.ExportSlotBottom = 3
                giScreenNumber = SCREEN_SPACERS
                SetupScreen()
            Case SCREEN_SPACERS
                If opt1.Checked Then SOLRAZOFileClass.ExportBoardSpacers = 0
                If opt2.Checked Then SOLRAZOFileClass.ExportBoardSpacers = 1
                If opt3.Checked Then SOLRAZOFileClass.ExportBoardSpacers = 2
                If opt4.Checked Then SOLRAZOFileClass.ExportBoardSpacers = 3
                giScreenNumber = SCREEN_OPTOMIZE
                SetupScreen()
            Case SCREEN_OPTOMIZE
                If opt1.Checked Then
                    SOLRAZOFileClass.ExportOptomizeMethod = 0
                Else
                    SOLRAZOFileClass.ExportOptomizeMethod = 1
                End If
                ' Clearing the results and Processed here means each arrival at the process screen
                ' from the options shows Process rather than Next, and no results from an earlier
                ' run.
                lst1.Items.Clear()
                SOLRAZOFileClass.Processed = False
                giScreenNumber = SCREEN_PROCESS
                SetupScreen()
            Case SCREEN_PROCESS
                giScreenNumber = SCREEN_COMPLETE
                SetupScreen()
            ' No action: the complete screen hides Next.
            Case SCREEN_COMPLETE

        End Select

        Exit Sub

ErrorHandler:
        FileOpen = "SOLRAZO IMPORT"
        sPath = "Left Middle Click"
        DisplayError(FileOpen, sPath)
    End Sub

    ''' <summary>
    ''' Only the assist, SOLRAZO file and process screens give this button an action. All other
    ''' cases are empty.
    ''' </summary>
    Private Sub cmdMiddle_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMiddle.Click
        On Error GoTo ErrorHandler
        Dim sPath As String

        Select Case giScreenNumber
            Case SCREEN_STARTUP

            Case SCREEN_ASSIST
                Dim fMore As New frmMoreInfo
                ' The document path reaches frmMoreInfo through its Tag. The dialog is modal, so
                ' the close and dispose calls run only after the user dismisses it.
                frmMoreInfo.DefInstance.Tag = Microsoft.VisualBasic.Compatibility.VB6.Support.GetPath & "\Documents\CAMCADTips.RTF"
                frmMoreInfo.DefInstance.ShowDialog()
                frmMoreInfo.DefInstance.Close()
                frmMoreInfo.DefInstance.Dispose()
            Case SCREEN_RUN_ASSIST

            Case SCREEN_FIND_SOLRAZO
                Dim view As New frmViewEdit
                ' The path is passed as typed in txt1 and is not checked for existence first.
                frmViewEdit.DefInstance.Tag = txt1.Text
                frmViewEdit.DefInstance.ShowDialog()
                frmViewEdit.DefInstance.Close()
                frmViewEdit.DefInstance.Dispose()
            Case SCREEN_FIND_CC

            Case SCREEN_PRESCAN

            Case SCREEN_THP

            Case SCREEN_COMMON


            Case SCREEN_TESTTYPE


            Case SCREEN_PINTOPIN


            Case SCREEN_PRIORITY


            Case SCREEN_SELECT_BOARD


            Case SCREEN_SIDE


            Case SCREEN_SLOT


            Case SCREEN_OPTOMIZE


            Case SCREEN_SPACERS


            Case SCREEN_PROCESS
                ' The buttons are switched in place, not through SetupScreen, so the results just
                ' written to lst1 stay on screen. If ScanFile raises, Processed stays False and
                ' the Process button remains.
                lst1.Items.Clear()
                SOLRAZOFileClass.ResultsObject = lst1
                SOLRAZOFileClass.ScanFile()
                SOLRAZOFileClass.Processed = True
                cmdMiddle.Visible = False
                cmdMiddle.Text = ""
                cmdLeftMiddle.Visible = True
                cmdLeftMiddle.Text = "&Next >"
            Case SCREEN_COMPLETE

        End Select

        Exit Sub

ErrorHandler:

        sPath = "SOLRAZO IMPORT"
        DisplayError(sPath, "Middle Click")

    End Sub

    ''' <summary>
    ''' Every case, Case Else included, does the same thing: it closes the form held by DefInstance
    ''' and disposes frmViewEdit's default instance. The choice is therefore the same on every
    ''' screen.
    ''' </summary>
    Private Sub cmdRight_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRight.Click
        On Error GoTo ErrorHandler
        Dim sPath As String

        Select Case giScreenNumber
            Case SCREEN_STARTUP
                DefInstance.Close()
                frmViewEdit.DefInstance.Dispose()
            Case SCREEN_ASSIST
                DefInstance.Close()
                frmViewEdit.DefInstance.Dispose()
            Case SCREEN_RUN_ASSIST
                DefInstance.Close()
                frmViewEdit.DefInstance.Dispose()
            Case SCREEN_FIND_SOLRAZO
                DefInstance.Close()
                frmViewEdit.DefInstance.Dispose()
            Case SCREEN_FIND_CC
                DefInstance.Close()
                frmViewEdit.DefInstance.Dispose()
            Case SCREEN_PRESCAN
                DefInstance.Close()
                frmViewEdit.DefInstance.Dispose()
            Case SCREEN_THP
                DefInstance.Close()
                frmViewEdit.DefInstance.Dispose()
            Case SCREEN_COMMON
                DefInstance.Close()
                frmViewEdit.DefInstance.Dispose()
            Case SCREEN_TESTTYPE
                DefInstance.Close()
                frmViewEdit.DefInstance.Dispose()
            Case SCREEN_PINTOPIN
                DefInstance.Close()
                frmViewEdit.DefInstance.Dispose()
            Case SCREEN_PRIORITY
                DefInstance.Close()
                frmViewEdit.DefInstance.Dispose()
            Case SCREEN_SELECT_BOARD
                DefInstance.Close()
                frmViewEdit.DefInstance.Dispose()
            Case SCREEN_SIDE
                DefInstance.Close()
                frmViewEdit.DefInstance.Dispose()
            Case SCREEN_SLOT
                DefInstance.Close()
                frmViewEdit.DefInstance.Dispose()
            Case SCREEN_SPACERS
                DefInstance.Close()
                frmViewEdit.DefInstance.Dispose()
            Case SCREEN_OPTOMIZE
                DefInstance.Close()
                frmViewEdit.DefInstance.Dispose()
            Case SCREEN_PROCESS
                DefInstance.Close()
                frmViewEdit.DefInstance.Dispose()
            Case SCREEN_COMPLETE
                DefInstance.Close()
                frmViewEdit.DefInstance.Dispose()
            Case Else
                DefInstance.Close()
                frmViewEdit.DefInstance.Dispose()
        End Select

        Exit Sub

ErrorHandler:

        sPath = "SOLRAZO IMPORT"
        DisplayError(sPath, "Right Click")

    End Sub

    ''' <summary>
    ''' Sets the help window's title, points its Tag at the help document for the current screen,
    ''' and shows it modally. The documents lie in a Documents folder under GetPath. A screen number
    ''' with no case leaves Tag unset by this call.
    ''' </summary>
    Private Sub cmdRightMiddle_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRightMiddle.Click
        On Error GoTo ErrorHandler

        Dim fMore As New frmMoreInfo
        Dim sPath As String
        frmMoreInfo.DefInstance.Text = "SOLRAZO Import Help"
        Select Case giScreenNumber
            Case SCREEN_STARTUP
                frmMoreInfo.DefInstance.Tag = Microsoft.VisualBasic.Compatibility.VB6.Support.GetPath & "\Documents\MelneTiaStartupHelp.RTF"
            Case SCREEN_ASSIST
                frmMoreInfo.DefInstance.Tag = Microsoft.VisualBasic.Compatibility.VB6.Support.GetPath & "\Documents\MelneTiaAssistHelp.RTF"
            Case SCREEN_RUN_ASSIST
                frmMoreInfo.DefInstance.Tag = Microsoft.VisualBasic.Compatibility.VB6.Support.GetPath & "\Documents\MelneTiaRunAssistHelp.RTF"
            Case SCREEN_FIND_SOLRAZO
                frmMoreInfo.DefInstance.Tag = Microsoft.VisualBasic.Compatibility.VB6.Support.GetPath & "\Documents\MelneTiaFindSOLRAZOHelp.RTF"
            Case SCREEN_FIND_CC
                frmMoreInfo.DefInstance.Tag = Microsoft.VisualBasic.Compatibility.VB6.Support.GetPath & "\Documents\MelneTiaFindCCHelp.RTF"
            Case SCREEN_PRESCAN
                frmMoreInfo.DefInstance.Tag = Microsoft.VisualBasic.Compatibility.VB6.Support.GetPath & "\Documents\MelneTiaPreScanHelp.RTF"
            Case SCREEN_THP
                frmMoreInfo.DefInstance.Tag = Microsoft.VisualBasic.Compatibility.VB6.Support.GetPath & "\Documents\MelneTiaTwoHeadedProberHelp.RTF"
            Case SCREEN_COMMON
                frmMoreInfo.DefInstance.Tag = Microsoft.VisualBasic.Compatibility.VB6.Support.GetPath & "\Documents\MelneTiaCommonNetHelp.RTF"
            Case SCREEN_TESTTYPE
                frmMoreInfo.DefInstance.Tag = Microsoft.VisualBasic.Compatibility.VB6.Support.GetPath & "\Documents\MelneTiaTestTypeHelp.RTF"
            Case SCREEN_PINTOPIN
                frmMoreInfo.DefInstance.Tag = Microsoft.VisualBasic.Compatibility.VB6.Support.GetPath & "\Documents\MelneTiaPinToPinHelp.RTF"
            Case SCREEN_PRIORITY
                frmMoreInfo.DefInstance.Tag = Microsoft.VisualBasic.Compatibility.VB6.Support.GetPath & "\Documents\MelneTiaPriorityHelp.RTF"
            Case SCREEN_SELECT_BOARD
                frmMoreInfo.DefInstance.Tag = Microsoft.VisualBasic.Compatibility.VB6.Support.GetPath & "\Documents\MelneTiaSelectBoardHelp.RTF"
            Case SCREEN_SIDE
                frmMoreInfo.DefInstance.Tag = Microsoft.VisualBasic.Compatibility.VB6.Support.GetPath & "\Documents\MelneTiaSideHelp.RTF"
            Case SCREEN_SLOT
                frmMoreInfo.DefInstance.Tag = Microsoft.VisualBasic.Compatibility.VB6.Support.GetPath & "\Documents\MelneTiaSlotHelp.RTF"
            Case SCREEN_SPACERS
                frmMoreInfo.DefInstance.Tag = Microsoft.VisualBasic.Compatibility.VB6.Support.GetPath & "\Documents\MelneTiaSpacersHelp.RTF"
            Case SCREEN_OPTOMIZE
                frmMoreInfo.DefInstance.Tag = Microsoft.VisualBasic.Compatibility.VB6.Support.GetPath & "\Documents\MelneTiaOptomizeHelp.RTF"
            Case SCREEN_PROCESS
                frmMoreInfo.DefInstance.Tag = Microsoft.VisualBasic.Compatibility.VB6.Support.GetPath & "\Documents\MelneTiaProcessHelp.RTF"
            Case SCREEN_COMPLETE
                frmMoreInfo.DefInstance.Tag = Microsoft.VisualBasic.Compatibility.VB6.Support.GetPath & "\Documents\MelneTiaCompleteHelp.RTF"
        End Select
        ' ShowDialog blocks until the help window is dismissed, and only then is it closed and
        ' disposed.
        frmMoreInfo.DefInstance.ShowDialog()
        frmMoreInfo.DefInstance.Close()
        frmMoreInfo.DefInstance.Dispose()

        Exit Sub

ErrorHandler:

        sPath = "SOLRAZO IMPORT"
        DisplayError(sPath, "Right Click")

    End Sub

    ''' <summary>
    ''' Browse is active only on the SOLRAZO and CC file screens. Other cases are empty, and the
    ''' button is hidden on those screens.
    ''' </summary>
    Private Sub cmdUpRight_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUpRight.Click
        On Error GoTo ErrorHandler
        Dim sPath As String

        Select Case giScreenNumber
            Case SCREEN_STARTUP

            Case SCREEN_ASSIST

            Case SCREEN_RUN_ASSIST

            Case SCREEN_FIND_SOLRAZO
                OpenFileDialog1.DefaultExt = "SOLRAZO"
                OpenFileDialog1.Title = "Open SOLRAZO File"
                OpenFileDialog1.FileName = "*.SOLRAZO"
                OpenFileDialog1.Filter = "SOLRAZO Files (*.SOLRAZO)|*.SOLRAZO"
                ' The dialog's result is not checked. txt1 gets whatever FileName holds
                ' afterwards, and Next then tests that path with FileExists.
                OpenFileDialog1.ShowDialog()
                txt1.Text = OpenFileDialog1.FileName
            Case SCREEN_FIND_CC
                OpenFileDialog1.DefaultExt = "CC"
                OpenFileDialog1.Title = "Open CC File"
                OpenFileDialog1.FileName = "*.CC"
                OpenFileDialog1.Filter = "CC Files (*.CC)|*.CC"
                ' Same pattern as the SOLRAZO browse, filtered to *.CC files.
                OpenFileDialog1.ShowDialog()
                txt1.Text = OpenFileDialog1.FileName
            Case SCREEN_PRESCAN

            Case SCREEN_THP

            Case SCREEN_COMMON


            Case SCREEN_TESTTYPE


            Case SCREEN_PINTOPIN

            Case SCREEN_PRIORITY

            Case SCREEN_SELECT_BOARD

            Case SCREEN_SIDE

            Case SCREEN_SLOT

            Case SCREEN_SPACERS

            Case SCREEN_OPTOMIZE

            Case SCREEN_PROCESS

            Case SCREEN_COMPLETE

        End Select

        Exit Sub

ErrorHandler:
        sPath = "SOLRAZO IMPORT"
        DisplayError(sPath, "Upper Right Click")

    End Sub

    Private Sub frmWizard_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo ErrorHandler

        Dim sPath As String

        ' The title label is published through the global glblTitle so code outside this form can
        ' write to it.
        glblTitle = lblTitle

        ' With sCADReaderCodes exactly "[]", the start question is skipped and the wizard opens on
        ' the SOLRAZO file screen.
        If sCADReaderCodes = "[]" Then
            giScreenNumber = SCREEN_FIND_SOLRAZO
        Else
            giScreenNumber = SCREEN_STARTUP
        End If
        Me.Text = "SOLRAZO Import " & Application.ProductVersion

        ' Component is preset so the test type screen first shows Component checked. This also
        ' keeps Back routing defined before the user picks a type.
        SOLRAZOFileClass.FileOutputType = SOLRAZOFile.OutputTypes.SOLRAZOComponent
        SetupScreen()

        Exit Sub

ErrorHandler:
        sPath = "SOLRAZO IMPORT"
        DisplayError(sPath, "Wizard Form Load")
    End Sub

    ''' <summary>
    ''' The handler does no work on close. Only the error path would report, with the step name
    ''' "Wizard Form Unload".
    ''' </summary>
    Private Sub frmWizard_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        On Error GoTo ErrorHandler
        Exit Sub

ErrorHandler:
        Dim sPath As String = "SOLRAZO IMPORT"
        DisplayError(sPath, "Wizard Form Unload")
    End Sub

End Class
