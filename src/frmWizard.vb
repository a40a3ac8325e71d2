Option Strict Off
Option Explicit On
''' <summary>
''' Drives the import as a single form whose controls are reused by every screen. giScreenNumber
''' records which screen is showing, and SetupScreen redraws the form for that value. The six button
''' handlers save the current screen's choices into the shared SOLRAZOFileClass object, pick the next
''' screen number and call SetupScreen again. Screens read their starting values back from
''' SOLRAZOFileClass, so choices made earlier reappear when the user returns to a screen.
''' </summary>
Friend Class frmWizard
	Inherits System.Windows.Forms.Form
	'SOLRAZO IMPORT WITH BUTTONS

  Dim giScreenNumber As Short

  'SCREEN CONSTANTS
  Const SCREEN_STARTUP As Short = 1
  ''' <summary>
  ''' These numbers only identify screens; they do not give the order the user sees them in. That
  ''' order is set by the Back and Next handlers, so adding a screen means changing both handlers
  ''' and SetupScreen.
  ''' </summary>
  Const SCREEN_PRESCAN As Short = 2
  Const SCREEN_TESTTYPE As Short = 3
  Const SCREEN_PRIORITY As Short = 4
  Const SCREEN_SELECT_BOARD As Short = 5
  Const SCREEN_SIDE As Short = 6
  Const SCREEN_SLOT As Short = 7
  Const SCREEN_SPACERS As Short = 8
  Const SCREEN_PROCESS As Short = 9
  Const SCREEN_COMPLETE As Short = 10
  ''' <summary>
  ''' THP, COMMON and PINTOPIN are numbered after COMPLETE but are reached in the middle of the
  ''' flow: THP comes right after PRESCAN, and COMMON and PINTOPIN appear only for a two-headed
  ''' prober without a common lead.
  ''' </summary>
  Const SCREEN_THP As Short = 11
  Const SCREEN_COMMON As Short = 12
  Const SCREEN_PINTOPIN As Short = 13
  ''' <summary>
  ''' Redraws the shared controls for the screen in giScreenNumber. Each case sets visibility,
  ''' captions and button labels, and loads the current SOLRAZOFileClass values into the controls. The
  ''' PRESCAN case also runs the prescan itself, and every time that screen is shown, including on
  ''' Back from THP, the file is scanned again. A value that matches no case leaves the form as it
  ''' was.
  ''' </summary>
  Public Sub SetupScreen()
    ' Any runtime error in a case jumps straight to the handler, so the screen can be left half
    ' set up, with some controls already changed and others not.
    On Error GoTo BadErrorHandler

    ' Only the COMMON screen sorts lst1; the other screens that reuse it need their lines in the
    ' order they add them, and the board screen's index points into Boards.
    lst1.Sorted = False

    Select Case giScreenNumber
      Case SCREEN_STARTUP
        lblTitle.Visible = True
        lblTitle.Text = "Enter or Browse to select the SOLRAZO file path of the file to import."
        lblTextBox.Visible = True
        lblTextBox.Text = "Filename:"
        lblUpDown.Visible = False
        nud1.Visible = False
        lbl1.Visible = False
        lbl2.Visible = False
        txt1.Visible = True
        Dim c As String
        ' The default path is built from the board path: the last four characters of the name from
        ' GetFileName are replaced with ".SOLRAZO", so "Main.brd" becomes "Main.SOLRAZO", placed under
        ' ExportCADPath. A name shorter than four characters makes Substring raise, and control
        ' goes to the error handler.
        c = GetFileName(SOLRAZOFileClass.ExportBoardPath)
        c = c.Substring(0, c.Length - 4) & ".SOLRAZO"
        txt1.Text = SOLRAZOFileClass.ExportCADPath & "\" & c
        ' Back from the prescan screen shows the file already chosen.
        If SOLRAZOFileClass.FilePath <> "" Then txt1.Text = SOLRAZOFileClass.FilePath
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
      Case SCREEN_PRESCAN
        lblTitle.Visible = True
        lblTitle.Text = "The SOLRAZO file is being pre-scanned and the results are displayed below."
        lblTextBox.Visible = False
        lblUpDown.Visible = False
        nud1.Visible = False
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

        ' Hands the list box to SOLRAZOFileClass so the prescan can write its results straight into
        ' lst1.
        SOLRAZOFileClass.ResultsObject = lst1
        ' All buttons except Exit are disabled while PreScanFile runs, so the user cannot move to
        ' another screen in the middle of the scan.
        cmdLeft.Enabled = False
        cmdLeftMiddle.Enabled = False
        cmdMiddle.Enabled = False
        cmdRightMiddle.Enabled = False
        ' Refresh repaints the screen before the scan starts, because the scan keeps the UI thread
        ' busy and the form would not repaint until it finished.
        Refresh()
        SOLRAZOFileClass.PreScanFile()
        ' The buttons are enabled again only after PreScanFile returns normally. If it raises an
        ' error, control jumps to the handler and these lines are skipped.
        cmdLeft.Enabled = True
        cmdLeftMiddle.Enabled = True
        cmdMiddle.Enabled = True
        cmdRightMiddle.Enabled = True
        Refresh()

      Case SCREEN_THP
        lblTitle.Visible = True
        lblTitle.Text = "Does the prober used have two heads (Access DH)? If so, check the Two Headed Prober and if you want to use the Common lead to connect Common to the board check 'Use a common lead with Two Headed Prober'."
        lblTextBox.Visible = False
        lblUpDown.Visible = False
        nud1.Visible = False
        lbl1.Visible = False
        lbl2.Visible = False
        txt1.Visible = False
        gbLeftOptions.Visible = False
        gbRightOptions.Visible = False
        chk1.Visible = True
        chk1.Text = "Two Headed Prober"
        ' Both boxes start from the stored SOLRAZOFileClass flags, so a user who returns here sees the
        ' earlier answers. Next and Back both write the boxes back before leaving.
        chk1.Checked = SOLRAZOFileClass.TwoHeadedProber
        chk2.Visible = True
        chk2.Text = "Use a common lead with Two Headed Prober"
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

        chkPins.Visible = False
        chkVias.Visible = False
        chkTestPoints.Visible = False
        chkProbes.Visible = False

      Case SCREEN_COMMON
        lblTitle.Visible = True
        lblTitle.Text = "Select the net to be used for common connection."
        lblTextBox.Visible = False
        lblUpDown.Visible = False
        nud1.Visible = False
        lbl1.Visible = False
        lbl2.Visible = False
        txt1.Visible = False
        gbLeftOptions.Visible = False
        gbRightOptions.Visible = False
        chk1.Visible = False
        chk2.Visible = False

        ' The list is cleared first because lst1 also serves the prescan, board and process
        ' screens, and it would otherwise still hold their lines.
        lst1.Items.Clear()

        ' scNets is indexed from 1, while lst1 is indexed from 0. The Short counter limits this
        ' loop to 32767 nets.
        For i As Short = 1 To SOLRAZOFileClass.scNets.Count()
          lst1.Items.Add(SOLRAZOFileClass.scNets.Item(i).ToString)
        Next i

        ' Setting Sorted after the items are added sorts them alphabetically. The next screen shown
        ' turns it off again.
        lst1.Sorted = True
        lst1.Refresh()

        ' The earlier choice is only looked for when every net made it into the list.
        If lst1.Items.Count >= SOLRAZOFileClass.scNets.Count Then
          For i As Short = 1 To lst1.Items.Count
            ' The match is by exact text, and if several items match, the last one wins. If
            ' CommonNet matches nothing, no item is selected.
            If lst1.Items(i - 1).ToString = SOLRAZOFileClass.CommonNet Then
              lst1.SelectedIndex = i - 1
            End If
          Next i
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
      Case SCREEN_TESTTYPE
        lblTitle.Visible = True
        lblTitle.Text = "What Type of Test should be created?"
        lblTextBox.Visible = False
        lblUpDown.Visible = False
        nud1.Visible = False
        lbl1.Visible = False
        lbl2.Visible = False
        txt1.Visible = False
        gbLeftOptions.Visible = True
        opt1.Visible = True
        opt1.Text = "Component"
        opt2.Visible = True
        opt2.Text = "Net"
        ' Only the two known output types tick a button. Any other value leaves the radio buttons
        ' as they were on the previous screen.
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

      Case SCREEN_PINTOPIN
        lblTitle.Visible = True
        lblTitle.Text = "Do you want to probe pin to pin on two and 3 pin devices and/or pins to ground?"
        lblTextBox.Visible = False
        lblUpDown.Visible = False
        nud1.Visible = False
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

      Case SCREEN_PRIORITY
        lblTitle.Visible = True
        lblTitle.Text = "Select the Prioritizatioin order of the features used to access the nets. Also select whether to probe one node or all nodes of the net and the type of nodes and node limit."
        lblTextBox.Visible = False
        lblUpDown.Visible = True
        lblUpDown.Text = "Node Limit"
        nud1.Visible = True
        ' Maximum and Minimum are set before Value, because NumericUpDown checks Value against the
        ' current range. A NetNodeLimit outside 1 to 2048 raises here and goes to the error
        ' handler.
        nud1.Maximum = 2048
        nud1.Minimum = 1
        nud1.Value = SOLRAZOFileClass.NetNodeLimit
        nud1.Increment = 1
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
        opt5.Text = "Probe One Node"
        opt6.Visible = True
        opt6.Text = "Probe All nodes"
        opt7.Visible = False
        opt8.Visible = False

        ' The four feature-type boxes are shown only on this screen. The other net-setup screens
        ' hide them again.
        chkPins.Visible = True
        chkVias.Visible = True
        chkTestPoints.Visible = True
        chkProbes.Visible = True

        ' ExportNetPriority 0 to 3 selects opt1 to opt4 in the order of the captions above, and
        ' ExportOneNode 0 or 1 selects opt5 or opt6. Any other value leaves the buttons as they
        ' were.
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
        lblUpDown.Visible = False
        nud1.Visible = False
        lbl1.Visible = False
        lbl2.Visible = False
        txt1.Visible = False
        gbLeftOptions.Visible = False
        gbRightOptions.Visible = False

        ' The panel option appears only when the file has more than one board. chk1 still gets a
        ' check state below even when it is hidden, and the Next and Back handlers read that
        ' state.
        If SOLRAZOFileClass.Boards.Count > 1 Then
          chk1.Text = "Complete Panel Top/Bottom"
          chk1.Visible = True
        Else
          chk1.Visible = False
        End If
        ' An ExportBoardNumber of -1 means the whole panel was chosen. The form Load handler sets
        ' it to 0, so the first board is chosen by default.
        If SOLRAZOFileClass.ExportBoardNumber = -1 Then
          chk1.CheckState = CheckState.Checked
        Else
          chk1.CheckState = CheckState.Unchecked
        End If
        chk2.Visible = False
        lst1.Items.Clear()

        For i As Short = 1 To SOLRAZOFileClass.Boards.Count
          ' Each line is BoardType, a tab, then RefDes. The Next and Back handlers split lst1.Text
          ' at that tab, so this format must stay in step with them.
          lst1.Items.Add(String.Concat(SOLRAZOFileClass.Boards.Item(i).BoardType, vbTab, SOLRAZOFileClass.Boards.Item(i).RefDes))
        Next i

        'select the previously chosen board
        If lst1.Items.Count >= SOLRAZOFileClass.Boards.Count And SOLRAZOFileClass.ExportBoardNumber <> -1 Then
          ' ExportBoardNumber is a zero-based list index, while Boards is indexed from 1, so 0
          ' selects the first line, which is Boards.Item(1).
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

      Case SCREEN_SIDE
        lblTitle.Visible = True
        lblTitle.Text = "Select prefered side of board to be used in the creation of the Test."
        lblTextBox.Visible = False
        lblUpDown.Visible = False
        nud1.Visible = False
        lbl1.Visible = False
        lbl2.Visible = False
        txt1.Visible = False
        gbLeftOptions.Visible = True
        opt1.Visible = True
        opt1.Text = "Top"
        opt2.Visible = True
        opt2.Text = "Bottom"
        ' ExportSide 0 means top; any other value selects Bottom.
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

      Case SCREEN_SLOT
        lblTitle.Visible = True
        lblTitle.Text = "Select the slot of the Dorrovel Prober to be used for testing."
        lblTextBox.Visible = False
        lblUpDown.Visible = False
        nud1.Visible = False
        lbl1.Visible = True
        lbl1.Text = "Top Side Sequence"
        lbl2.Visible = True
        lbl2.Text = "Bottom Side Sequence"
        txt1.Visible = False
        gbLeftOptions.Visible = True
        gbRightOptions.Visible = True
        opt1.Visible = True
        opt1.Text = "Top"
        ' The left group holds the top-side sequence slot and the right group the bottom-side
        ' slot. In both, values 0 to 3 map to the Top, Middle, Bottom and Base buttons in order.
        If SOLRAZOFileClass.ExportSlotTop = 0 Then
          opt1.Checked = True
        End If
        opt2.Visible = True
        opt2.Text = "Middle"
        If SOLRAZOFileClass.ExportSlotTop = 1 Then
          opt2.Checked = True
        End If
        opt3.Visible = True
        opt3.Text = "Bottom"
        If SOLRAZOFileClass.ExportSlotTop = 2 Then
          opt3.Checked = True
        End If
        opt4.Visible = True
        opt4.Text = "Base (Prober IIIc, Access 2 Only)"
        If SOLRAZOFileClass.ExportSlotTop = 3 Then
          opt4.Checked = True
        End If
        opt5.Visible = True
        opt5.Text = "Top"
        If SOLRAZOFileClass.ExportSlotBottom = 0 Then
          opt5.Checked = True
        End If
        opt6.Visible = True
        opt6.Text = "Middle"
        If SOLRAZOFileClass.ExportSlotBottom = 1 Then
          opt6.Checked = True
        End If
        opt7.Visible = True
        opt7.Text = "Bottom"
        If SOLRAZOFileClass.ExportSlotBottom = 2 Then
          opt7.Checked = True
        End If
        opt8.Visible = True
        opt8.Text = "Base (Prober IIIc, Access 2 Only)"
        If SOLRAZOFileClass.ExportSlotBottom = 3 Then
          opt8.Checked = True
        End If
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

      Case SCREEN_SPACERS
        lblTitle.Visible = True
        lblTitle.Text = "Board spacers where provided with your Prober. Select below the walls of the Prober where spacers are being used. This will adjust all of the locations of the board features by 800 mils."
        lblTextBox.Visible = False
        lblUpDown.Visible = False
        nud1.Visible = False
        lbl1.Visible = True
        lbl1.Text = "Board Spacers Used On"
        lbl2.Visible = False
        txt1.Visible = False
        gbLeftOptions.Visible = True
        opt1.Visible = True
        opt1.Text = "No Walls"
        ' ExportBoardSpacers 0 to 3 maps to no walls, back, right, and back and right.
        If SOLRAZOFileClass.ExportBoardSpacers = 0 Then
          opt1.Checked = True
        End If
        opt2.Visible = True
        opt2.Text = "Back Wall"
        If SOLRAZOFileClass.ExportBoardSpacers = 1 Then
          opt2.Checked = True
        End If
        opt3.Visible = True
        opt3.Text = "Right Wall"
        If SOLRAZOFileClass.ExportBoardSpacers = 2 Then
          opt3.Checked = True
        End If
        opt4.Visible = True
        opt4.Text = "Back and Right Walls"
        If SOLRAZOFileClass.ExportBoardSpacers = 3 Then
          opt4.Checked = True
        End If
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

      Case SCREEN_PROCESS
        lblTitle.Visible = True
        lblTitle.Text = "Process the SOLRAZO file to create a test."
        lblTextBox.Visible = False
        lblUpDown.Visible = False
        nud1.Visible = False
        lbl1.Visible = False
        lbl2.Visible = False
        txt1.Visible = False
        gbLeftOptions.Visible = False
        gbRightOptions.Visible = False
        chk1.Visible = False
        chk2.Visible = False
        lst1.Visible = False

        ' Sorting is turned off so that lines ScanFile adds to lst1 keep the order in which they
        ' are added.
        lst1.Sorted = False
        cmdLeft.Visible = True
        cmdLeft.Text = "< &Back"

        ' Once the file has been processed, this screen shows Next in place of Process. Processed
        ' is set only by the PROCESS branch of cmdMiddle_Click.
        If SOLRAZOFileClass.Processed = True Then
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
      Case SCREEN_COMPLETE
        lblTitle.Visible = True
        lblTitle.Text = "Import Process is complete. Press Exit to return to Dorrovel Workstation. After returning be sure to Align, verify positions with Teach, ReAlign, and set Heights for each Sequence created."
        lblTextBox.Visible = False
        lblUpDown.Visible = False
        nud1.Visible = False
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

    'Error Handler
BadErrorHandler:
    DisplayError("SOLRAZO IMPORT", "Setup Screen")

  End Sub

  ''' <summary>
  ''' Back button. It first saves the current screen's choices, just as Next does, so they are kept.
  ''' It then moves to the screen that Next would have come from on the current settings.
  ''' </summary>
  Private Sub cmdLeft_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLeft.Click
    On Error GoTo BadErrorHandler

    Select Case giScreenNumber
      ' The start screen has no previous screen, so Back only redraws it.
      Case SCREEN_STARTUP
        SetupScreen()
      Case SCREEN_PRESCAN
        giScreenNumber = SCREEN_STARTUP
        txt1.Text = SOLRAZOFileClass.CCFile
        SetupScreen()
      Case SCREEN_THP
        ' The answers are stored before leaving, so SetupScreen on THP restores them if the user
        ' comes forward again.
        SOLRAZOFileClass.TwoHeadedProber = chk1.Checked
        SOLRAZOFileClass.CommonLead = chk2.Checked
        giScreenNumber = SCREEN_PRESCAN
        SetupScreen()
      Case SCREEN_COMMON
        ' If no net is selected, SelectedItem is Nothing and ToString raises. The handler then
        ' shows the error and giScreenNumber stays unchanged, so the user remains on this screen.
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
        ' This mirrors the forward rule: COMMON sits between THP and TESTTYPE only when there is
        ' two-headed probing without a common lead.
        If SOLRAZOFileClass.TwoHeadedProber = True And SOLRAZOFileClass.CommonLead = False Then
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
      ' The priority settings are saved on Back as well, so the values the user entered are kept
      ' on the return trip.
      Case SCREEN_PRIORITY
        If opt1.Checked Then
          SOLRAZOFileClass.ExportNetPriority = 0
        End If
        If opt2.Checked Then
          SOLRAZOFileClass.ExportNetPriority = 1
        End If
        If opt3.Checked Then
          SOLRAZOFileClass.ExportNetPriority = 2
        End If
        If opt4.Checked Then
          SOLRAZOFileClass.ExportNetPriority = 3
        End If
        If opt5.Checked Then
          SOLRAZOFileClass.ExportOneNode = 0
        End If
        If opt6.Checked Then
          SOLRAZOFileClass.ExportOneNode = 1
        End If
        ' nud1.Value is a Decimal and is converted implicitly because Option Strict is Off. Its
        ' range of 1 to 2048 was set when the screen was drawn.
        SOLRAZOFileClass.NetNodeLimit = nud1.Value
        SOLRAZOFileClass.ExportPins = chkPins.Checked
        SOLRAZOFileClass.ExportVias = chkVias.Checked
        SOLRAZOFileClass.ExportTestPoints = chkTestPoints.Checked
        SOLRAZOFileClass.ExportProbes = chkProbes.Checked
        giScreenNumber = SCREEN_TESTTYPE
        SetupScreen()
      Case SCREEN_SELECT_BOARD
        ' Going back with the panel option clears the board names, unlike Next, which fills them
        ' from PanelName.
        If chk1.CheckState = CheckState.Checked Then
          SOLRAZOFileClass.ExportBoardNumber = -1
          SOLRAZOFileClass.ExportBoardRefDes = ""
          SOLRAZOFileClass.ExportBoardType = ""
          SOLRAZOFileClass.ExportRecordID = "PANEL"
        Else
          SOLRAZOFileClass.ExportBoardNumber = lst1.SelectedIndex()
          ' The board is read from the selected line's text: the RefDes after the tab goes through
          ' GetFileName into ExportBoardRefDes, and the type before it into ExportBoardType. With
          ' nothing selected, lst1.Text is empty, InStr returns 0, and Left with length -1 raises,
          ' which sends control to the error handler.
          SOLRAZOFileClass.ExportBoardRefDes = GetFileName(Microsoft.VisualBasic.Right(lst1.Text, Len(lst1.Text) - InStr(1, lst1.Text, vbTab)))
          ' Right keeps the text after the tab. For the line "ABC<Tab>U1", the length is 6 and the
          ' tab is at 4, so Right(text, 2) gives "U1"; Left(text, 3) gives "ABC".
          SOLRAZOFileClass.ExportBoardType = Microsoft.VisualBasic.Left(lst1.Text, InStr(1, lst1.Text, vbTab) - 1)
          SOLRAZOFileClass.ExportRecordID = "BOARD"
        End If
        ' Net tests go back to PRIORITY. Component tests go back to PINTOPIN when the prober is
        ' two-headed with no common lead, as Next came, and to TESTTYPE otherwise.
        If SOLRAZOFileClass.FileOutputType = SOLRAZOFile.OutputTypes.SOLRAZONet Then
          giScreenNumber = SCREEN_PRIORITY
        Else
          If SOLRAZOFileClass.TwoHeadedProber = True And SOLRAZOFileClass.CommonLead = False Then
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
        If opt1.Checked Then
          SOLRAZOFileClass.ExportSlotTop = 0
        End If
        If opt2.Checked Then
          SOLRAZOFileClass.ExportSlotTop = 1
        End If
        If opt3.Checked Then
          SOLRAZOFileClass.ExportSlotTop = 2
        End If
        If opt4.Checked Then
          SOLRAZOFileClass.ExportSlotTop = 3
        End If
        If opt5.Checked Then
          SOLRAZOFileClass.ExportSlotBottom = 0
        End If
        If opt6.Checked Then
          SOLRAZOFileClass.ExportSlotBottom = 1
        End If
        If opt7.Checked Then
          SOLRAZOFileClass.ExportSlotBottom = 2
        End If
        If opt8.Checked Then
          SOLRAZOFileClass.ExportSlotBottom = 3
        End If
        ' Only net tests pass through SIDE, so component tests go back from SLOT directly to board
        ' selection.
        If SOLRAZOFileClass.FileOutputType = SOLRAZOFile.OutputTypes.SOLRAZONet Then
          giScreenNumber = SCREEN_SIDE
        Else
          giScreenNumber = SCREEN_SELECT_BOARD
        End If
        SetupScreen()
      Case SCREEN_SPACERS
        If opt1.Checked Then
          SOLRAZOFileClass.ExportBoardSpacers = 0
        End If
        If opt2.Checked Then
          SOLRAZOFileClass.ExportBoardSpacers = 1
        End If
        If opt3.Checked Then
          SOLRAZOFileClass.ExportBoardSpacers = 2
        End If
        If opt4.Checked Then
          SOLRAZOFileClass.ExportBoardSpacers = 3
        End If
        giScreenNumber = SCREEN_SLOT
        SetupScreen()
      Case SCREEN_PROCESS
        giScreenNumber = SCREEN_SPACERS
        SetupScreen()
      Case SCREEN_COMPLETE
        giScreenNumber = SCREEN_PROCESS
        SetupScreen()
    End Select

    Exit Sub

    'Error Handler
BadErrorHandler:
    DisplayError("SOLRAZO IMPORT", "Left Click")

  End Sub
  ''' <summary>
  ''' Next button. It saves the current screen's choices into SOLRAZOFileClass, then picks the following
  ''' screen, branching on the prober heads, the common lead and the test type.
  ''' </summary>
  Private Sub cmdLeftMiddle_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLeftMiddle.Click
    On Error GoTo BadErrorHandler
    ' A FileSystemObject is created by late binding on every click, although only the start screen
    ' uses it.
    Dim oFso As Scripting.FileSystemObject
    oFso = CreateObject("Scripting.FileSystemObject")

    Select Case giScreenNumber
      Case SCREEN_STARTUP
        ' The wizard can leave the start screen only with a path to a file that exists. Otherwise
        ' a message box is shown and the screen stays the same.
        If oFso.FileExists(txt1.Text) Then
          SOLRAZOFileClass.FilePath = txt1.Text
          ' Setting FilePath comes first; the start screen shows it again on Back. txt1 then
          ' shows CCFile, which is hidden on the prescan screen.
          txt1.Text = SOLRAZOFileClass.CCFile
          giScreenNumber = SCREEN_PRESCAN
          SetupScreen()
        Else
          MsgBox("An existing SOLRAZO filepath must be entered.", MsgBoxStyle.OkOnly, "SOLRAZO Import")
        End If
      Case SCREEN_PRESCAN
        giScreenNumber = SCREEN_THP
        SetupScreen()
      Case SCREEN_THP
        SOLRAZOFileClass.TwoHeadedProber = chk1.Checked
        SOLRAZOFileClass.CommonLead = chk2.Checked
        ' With two heads and no common lead, the user must pick a common net before choosing the
        ' test type.
        If SOLRAZOFileClass.TwoHeadedProber = True And SOLRAZOFileClass.CommonLead = False Then
          giScreenNumber = SCREEN_COMMON
        Else
          giScreenNumber = SCREEN_TESTTYPE
        End If
        SetupScreen()
      Case SCREEN_COMMON
        ' As on Back, an empty selection makes ToString raise, and the user remains on this
        ' screen.
        SOLRAZOFileClass.CommonNet = lst1.SelectedItem.ToString
        giScreenNumber = SCREEN_TESTTYPE
        SetupScreen()
      Case SCREEN_TESTTYPE
        ' Component tests go to PINTOPIN only with two heads and no common lead, and to board
        ' selection otherwise. Net tests always go on to PRIORITY first.
        If opt1.Checked Then
          SOLRAZOFileClass.FileOutputType = SOLRAZOFile.OutputTypes.SOLRAZOComponent
          If SOLRAZOFileClass.TwoHeadedProber = True Then
            If SOLRAZOFileClass.CommonLead = False Then
              giScreenNumber = SCREEN_PINTOPIN
            Else
              giScreenNumber = SCREEN_SELECT_BOARD
            End If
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
        If opt1.Checked Then
          SOLRAZOFileClass.ExportNetPriority = 0
        End If
        If opt2.Checked Then
          SOLRAZOFileClass.ExportNetPriority = 1
        End If
        If opt3.Checked Then
          SOLRAZOFileClass.ExportNetPriority = 2
        End If
        If opt4.Checked Then
          SOLRAZOFileClass.ExportNetPriority = 3
        End If
        If opt5.Checked Then
          SOLRAZOFileClass.ExportOneNode = 0
        End If
        If opt6.Checked Then
          SOLRAZOFileClass.ExportOneNode = 1
        End If
        SOLRAZOFileClass.NetNodeLimit = nud1.Value
        SOLRAZOFileClass.ExportPins = chkPins.Checked
        SOLRAZOFileClass.ExportVias = chkVias.Checked
        SOLRAZOFileClass.ExportTestPoints = chkTestPoints.Checked
        SOLRAZOFileClass.ExportProbes = chkProbes.Checked
        giScreenNumber = SCREEN_SELECT_BOARD
        SetupScreen()
      Case SCREEN_SELECT_BOARD
        ' Choosing the whole panel stores -1 as the board number, takes the reference name from
        ' PanelName, and marks both the type and the record as PANEL.
        If chk1.CheckState = CheckState.Checked Then
          SOLRAZOFileClass.ExportBoardNumber = -1
          SOLRAZOFileClass.ExportBoardRefDes = GetFileName(SOLRAZOFileClass.PanelName)
          SOLRAZOFileClass.ExportBoardType = "PANEL"
          SOLRAZOFileClass.ExportRecordID = "PANEL"
        Else
          SOLRAZOFileClass.ExportBoardNumber = lst1.SelectedIndex()
          SOLRAZOFileClass.ExportBoardRefDes = GetFileName(Microsoft.VisualBasic.Right(lst1.Text, Len(lst1.Text) - InStr(1, lst1.Text, vbTab)))
          SOLRAZOFileClass.ExportBoardType = Microsoft.VisualBasic.Left(lst1.Text, InStr(1, lst1.Text, vbTab) - 1)
          SOLRAZOFileClass.ExportRecordID = "BOARD"
        End If
        ' Net tests then choose a preferred side. Component tests skip SIDE and go directly to
        ' slot selection.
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
        If opt1.Checked Then
          SOLRAZOFileClass.ExportSlotTop = 0
        End If
        If opt2.Checked Then
          SOLRAZOFileClass.ExportSlotTop = 1
        End If
        If opt3.Checked Then
          SOLRAZOFileClass.ExportSlotTop = 2
        End If
        If opt4.Checked Then
          SOLRAZOFileClass.ExportSlotTop = 3
        End If
        If opt5.Checked Then
          SOLRAZOFileClass.ExportSlotBottom = 0
        End If
        If opt6.Checked Then
          SOLRAZOFileClass.ExportSlotBottom = 1
        End If
        If opt7.Checked Then
          SOLRAZOFileClass.ExportSlotBottom = 2
        End If
        If opt8.Checked Then
          SOLRAZOFileClass.ExportSlotBottom = 3
        End If
        ' After the slots come the spacers and then PROCESS. Every test type passes through these
        ' screens.
        giScreenNumber = SCREEN_SPACERS
        SetupScreen()
      Case SCREEN_SPACERS
        If opt1.Checked Then
          SOLRAZOFileClass.ExportBoardSpacers = 0
        End If
        If opt2.Checked Then
          SOLRAZOFileClass.ExportBoardSpacers = 1
        End If
        If opt3.Checked Then
          SOLRAZOFileClass.ExportBoardSpacers = 2
        End If
        If opt4.Checked Then
          SOLRAZOFileClass.ExportBoardSpacers = 3
        End If
        giScreenNumber = SCREEN_PROCESS
        SetupScreen()
      ' Next is visible on PROCESS only after Processed is true, so COMPLETE is reached only after
      ' a scan.
      Case SCREEN_PROCESS
        giScreenNumber = SCREEN_COMPLETE
        SetupScreen()
      ' The last screen hides Next, so this case has nothing to do.
      Case SCREEN_COMPLETE

    End Select

    Exit Sub

    'Error Handler
BadErrorHandler:
    DisplayError("SOLRAZO IMPORT", "Left Middle Click")

  End Sub
  ''' <summary>
  ''' Middle button. It has a job only on two screens: View/Edit on the start screen and Process on
  ''' the PROCESS screen. On the others it is hidden and its cases are empty.
  ''' </summary>
  Private Sub cmdMiddle_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMiddle.Click
    On Error GoTo BadErrorHandler

    Select Case giScreenNumber
      Case SCREEN_STARTUP
        ' The editor opens only for a file that exists. It gets the path through its Tag, is shown
        ' as a modal dialog, and is disposed when it closes.
        If System.IO.File.Exists(txt1.Text) Then
          Dim frmViewEdit As New frmViewEdit
          frmViewEdit.Tag = txt1.Text 'pass the SOLRAZO filepath to the View/Edit form
          frmViewEdit.ShowDialog()
          frmViewEdit.Close()
          frmViewEdit.Dispose()
        Else
          MsgBox("An existing SOLRAZO filepath must be entered.", MsgBoxStyle.OkOnly, "SOLRAZO Import")
        End If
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
      Case SCREEN_PROCESS
        ' The same pattern as the prescan applies: the buttons are disabled, the results go to
        ' lst1, and the form is repainted before the blocking ScanFile call.
        cmdLeft.Enabled = False
        cmdLeftMiddle.Enabled = False
        cmdMiddle.Enabled = False
        cmdRightMiddle.Enabled = False
        lst1.Visible = True
        lst1.Items.Clear()
        SOLRAZOFileClass.ResultsObject = lst1
        Refresh()
        SOLRAZOFileClass.ScanFile()
        ' Processed is set only if ScanFile returns without raising. After that, SetupScreen on
        ' this screen offers Next in place of Process.
        SOLRAZOFileClass.Processed = True
        ' The buttons are swapped here by hand, because SetupScreen is not called again.
        cmdMiddle.Visible = False
        cmdMiddle.Text = ""
        cmdLeftMiddle.Visible = True
        cmdLeftMiddle.Text = "&Next >"
        cmdLeft.Enabled = True
        cmdLeftMiddle.Enabled = True
        cmdMiddle.Enabled = True
        cmdRightMiddle.Enabled = True
        Refresh()
      Case SCREEN_COMPLETE
    End Select

    Exit Sub

    'Error Handler
BadErrorHandler:
    DisplayError("SOLRAZO IMPORT", "Middle Click")

  End Sub

  ''' <summary>
  ''' Exit button. Every screen value, listed or not, takes the same path: dispose this form, then
  ''' dispose the frmViewEdit reference if it is set.
  ''' </summary>
  Private Sub cmdRight_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRight.Click
    On Error GoTo BadErrorHandler

    Select Case giScreenNumber
      Case SCREEN_STARTUP, SCREEN_PRESCAN, SCREEN_TESTTYPE, SCREEN_PRIORITY, SCREEN_SELECT_BOARD, SCREEN_SIDE, SCREEN_SLOT, SCREEN_SPACERS, SCREEN_PROCESS, SCREEN_COMPLETE, SCREEN_THP, SCREEN_COMMON, SCREEN_PINTOPIN
        Me.Dispose()
        If frmViewEdit IsNot Nothing Then
          frmViewEdit.Dispose()
        End If
      Case Else
        Me.Dispose()
        If frmViewEdit IsNot Nothing Then
          frmViewEdit.Dispose()
        End If
    End Select

    Exit Sub

    'Error Handler
BadErrorHandler:
    DisplayError("SOLRAZO IMPORT", "Right Click")

  End Sub
  ''' <summary>
  ''' Help button. It opens the shared frmMoreInfo instance as a modal dialog and gives it, through
  ''' Tag, the path of an RTF file for the current screen.
  ''' </summary>
  Private Sub cmdRightMiddle_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRightMiddle.Click
    On Error GoTo BadErrorHandler
    Dim oMoreInfo As New frmMoreInfo

    frmMoreInfo.DefInstance.Text = "SOLRAZO Import Help"

    Select Case giScreenNumber
      Case SCREEN_STARTUP
        ' Help files are looked up in a Documents folder next to the running assembly, so they
        ' must be installed there.
        frmMoreInfo.DefInstance.Tag = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\Documents\MelneTiaFindSOLRAZOHelp.RTF"
      Case SCREEN_PRESCAN
        frmMoreInfo.DefInstance.Tag = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\Documents\MelneTiaPreScanHelp.RTF"
      Case SCREEN_THP
        frmMoreInfo.DefInstance.Tag = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\Documents\MelneTiaTwoHeadedProberHelp.RTF"
      Case SCREEN_COMMON
        frmMoreInfo.DefInstance.Tag = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\Documents\MelneTiaCommonNetHelp.RTF"
      Case SCREEN_TESTTYPE
        frmMoreInfo.DefInstance.Tag = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\Documents\MelneTiaTestTypeHelp.RTF"
      Case SCREEN_PINTOPIN
        frmMoreInfo.DefInstance.Tag = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\Documents\MelneTiaPinToPinHelp.RTF"
      Case SCREEN_PRIORITY
        frmMoreInfo.DefInstance.Tag = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\Documents\MelneTiaPriorityHelp.RTF"
      Case SCREEN_SELECT_BOARD
        frmMoreInfo.DefInstance.Tag = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\Documents\MelneTiaSelectBoardHelp.RTF"
      Case SCREEN_SIDE
        frmMoreInfo.DefInstance.Tag = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\Documents\MelneTiaSideHelp.RTF"
      Case SCREEN_SLOT
        frmMoreInfo.DefInstance.Tag = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\Documents\MelneTiaSlotHelp.RTF"
      Case SCREEN_SPACERS
        frmMoreInfo.DefInstance.Tag = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\Documents\MelneTiaSpacersHelp.RTF"
      Case SCREEN_PROCESS
        frmMoreInfo.DefInstance.Tag = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\Documents\MelneTiaProcessHelp.RTF"
      Case SCREEN_COMPLETE
        frmMoreInfo.DefInstance.Tag = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\Documents\MelneTiaCompleteHelp.RTF"
    End Select
    ' The dialog is closed and disposed after each use, so the next click on Help shows it again
    ' from its DefInstance.
    frmMoreInfo.DefInstance.ShowDialog()
    frmMoreInfo.DefInstance.Close()
    frmMoreInfo.DefInstance.Dispose()

    Exit Sub

    'Error Handler
BadErrorHandler:
    DisplayError("SOLRAZO IMPORT", "Right Click")

  End Sub
  ''' <summary>
  ''' Browse button, active only on the start screen, where it fills txt1 from a file dialog.
  ''' </summary>
  Private Sub cmdUpRight_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUpRight.Click
    On Error GoTo BadErrorHandler

    Select Case giScreenNumber
      Case SCREEN_STARTUP
        OpenFileDialog1.DefaultExt = "SOLRAZO"
        OpenFileDialog1.Title = "Open SOLRAZO File"
        OpenFileDialog1.FileName = "*.SOLRAZO"
        OpenFileDialog1.Filter = "SOLRAZO Files (*.SOLRAZO)|*.SOLRAZO"
        ' The dialog result is not checked. On Cancel, FileName keeps the "*.SOLRAZO" set above, and
        ' that text goes into txt1, where the FileExists check on Next turns it away.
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
      Case SCREEN_PROCESS
      Case SCREEN_COMPLETE
    End Select

    Exit Sub

    'Error Handler
BadErrorHandler:
    DisplayError("SOLRAZO IMPORT", "Upper Right Click")

  End Sub
  ''' <summary>
  ''' Prepares the wizard before it is first shown: it shares lblTitle through glblTitle, starts on
  ''' the start screen, and resets the output type and board choice.
  ''' </summary>
  Private Sub frmWizard_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
    On Error GoTo BadErrorHandler
    'Initialize the import screen

    glblTitle = lblTitle
    ' The screen number must be set before SetupScreen is called, because SetupScreen branches on
    ' it.
    giScreenNumber = SCREEN_STARTUP

    ' The window caption shows the application's product version after the title.
    Me.Text = "SOLRAZO Import " & Application.ProductVersion

    ' The defaults are a component test on the first board, which is list index 0.
    SOLRAZOFileClass.FileOutputType = SOLRAZOFile.OutputTypes.SOLRAZOComponent
    SOLRAZOFileClass.ExportBoardNumber = 0
    SetupScreen()

    Exit Sub

    'Error Handler
BadErrorHandler:
    DisplayError("SOLRAZO IMPORT", "Wizard Form Load")

  End Sub
  ''' <summary>
  ''' Nothing runs when the form closes; the handler only reports an error if one occurs.
  ''' </summary>
  Private Sub frmWizard_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
    On Error GoTo BadErrorHandler

    Exit Sub

    'Error Handler
BadErrorHandler:
    DisplayError("SOLRAZO IMPORT", "Wizard Form Unload")

  End Sub
End Class
