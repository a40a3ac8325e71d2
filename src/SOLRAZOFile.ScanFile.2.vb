' Exports the loaded boards to a top and a bottom sequence, and reports each step in ResultsObject
' and in two text logs. Component output walks every board, or only the one chosen by
' ExportBoardNumber, and finds its board type. It orders the components by OptomizeSequence when
' ExportOptomizeMethod is 1, asks SideToProbe for a side, and creates that side's sequence on
' first use before calling CreateComponent and CreateComponentPins. Routing output empties TopNets
' and BottomNets and runs CreateNets. For each side it then creates the sequence, one net
' component per distinct net name and one net pin per list entry, and stores each net's pin count
' in the workstation database. Failures clear bGoodProcess and only change the closing message;
' the Boolean result becomes False only when a runtime error reaches LocalError.
Option Strict Off
Option Explicit On
Partial Friend Class SOLRAZOFile
	Public Function ScanFile() As Boolean
		' BoardID and BoardTypeID are loop counters, and the routing branch also reuses them as
		' scratch variables while it empties the net lists.
		Dim BoardID As Short
		Dim BoardTypeID As Short
		' OptID is a position in the output order; CompID is the index of the component found for
		' that position.
		Dim OptID As Short
		Dim CompID As Short
		' IDCntr1 indexes NetNameIDs. After a lookup or an append it points at the entry for the
		' current net, and the pin-creation call and the pin counter both read that entry.
		Dim IDCntr1 As Short
		' One entry per distinct net name on the side being processed, holding the ID returned by
		' CreateNetComponent and the number of pins created so far. It is emptied before each
		' side, so top and bottom nets are counted apart.
		Dim NetNameIDs() As NetNameID
		' Passed to FindTopCommonNet or FindBottomCommonNet for each net entry, and then to
		' CreateNetPin for the same entry.
		Dim lpCommonNet As SOLRAZONet
		' sEvent holds the ID of the current net: it is copied from an existing NetNameIDs entry
		' or obtained from CreateNetComponent for a new name.
		Dim sEvent As String
		Dim sActionID As String
		' The sequence IDs and output file names are passed to CreateTopSequence and
		' CreateBottomSequence, and then to every component and net creation call and error
		' message that follows.
		Dim sTopSeqID As String
		Dim sTopOutputFilename As String
		Dim sBotOutputFilename As String
		Dim bGoodProcess As Boolean

		Dim sBotSeqID As String
		' These flags make each side's sequence be created at most once per call. In the
		' all-boards component path, components from every board therefore share one top and one
		' bottom sequence. A failed creation leaves the flag False, so the next item on that side
		' tries again.
		Dim bTopDone As Boolean
		Dim bBottomDone As Boolean
		' sComment is passed to CreateComponent and then to CreateComponentPins for the same
		' component, so both calls work with the same variable.
		Dim sComment As String
		Dim sSeq As String
        ' sNetSide is passed to every CreateNetPin call. It is never reset between pins or sides.
        Dim sNetSide As String

        sTopOutputFilename = ""
        sBotOutputFilename = ""
        sActionID = ""
        sTopSeqID = ""
        sBotSeqID = ""
        sSeq = ""
        sComment = ""
        sNetSide = ""
        'UPGRADE_NOTE: Object lpCommonNet may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        lpCommonNet = Nothing

        ' From here on, any runtime error jumps to LocalError. That skips all remaining boards,
        ' components and nets, closes whichever logs are open, and returns False.
        On Error GoTo LocalError

        'Begin Process
        Me.ResultsObject.Items.Add("Process Started: " & Now)

        ' The result is set to True before any work. The error handler is the only place that
        ' changes it, so creation failures that are only logged still leave it True.
        ScanFile = True
        bGoodProcess = True
		
		bTopDone = False
		bBottomDone = False

		'Get Min spacing for component pins
		gMinimumSpacing = modGlobal.ConvertCoordnate("MILS", UnitOfMeasure, 100)
		
		'Create Fso object and TextStream objects for log files
		Dim fso As Scripting.FileSystemObject
        ' The log streams are opened once here and passed into most of the helper calls below, so
        ' those helpers can write to them.
        Dim logTop As Scripting.TextStream
        Dim logBot As Scripting.TextStream
        fso = New Scripting.FileSystemObject
		
		' Overwrite is True and unicode is False, so each run replaces the previous log with a
		' fresh ASCII file in the export folder.
		logTop = fso.CreateTextFile(ExportBoardCurrentPath & "\SOLRAZOTopLog.txt", True, False)
        Me.ResultsObject.Items.Add("SOLRAZOTopLog.txt file created")
        logBot = fso.CreateTextFile(ExportBoardCurrentPath & "\SOLRAZOBottomLog.txt", True, False)
        Me.ResultsObject.Items.Add("SOLRAZOBottomLog.txt file created")
		
		'Get UOM for board
		Me.m_BoardUnitOfMeasure = modGlobal.m_WorkstationDB.GetUOM
        Me.ResultsObject.Items.Add("Board Unit of Measure: " & m_BoardUnitOfMeasure)
        ' Selecting the last item scrolls the list to the newest message. Refresh repaints it,
        ' because the export runs on the UI thread and the form would otherwise not update until
        ' the end.
        Me.ResultsObject.SelectedIndex = (Me.ResultsObject.Items.Count - 1)
        Me.ResultsObject.Refresh()
		
        Me.ResultsObject.Items.Add("Adding CC file to database...")
        Me.ResultsObject.SelectedIndex = (Me.ResultsObject.Items.Count - 1)
        Me.ResultsObject.Refresh()

        ' SetCCFile is called even when CCFile is empty; only the message that follows tells the
        ' two cases apart.
        m_WorkstationDB.SetCCFile(CCFile)

        If CCFile <> "" Then
            Me.ResultsObject.Items.Add("Set " & CCFile & " To Database")
        Else
            Me.ResultsObject.Items.Add("CCFile Not Set To Database")
        End If
        Me.ResultsObject.SelectedIndex = (Me.ResultsObject.Items.Count - 1)
        Me.ResultsObject.Refresh()

        'Prep the sub layer components for optomization
        If FileOutputType = OutputTypes.SOLRAZOComponent Then
            ' Optimizing must run before the component loops, because with method 1 those loops
            ' pick components by the OptomizeSequence values. A failure is only logged, and the
            ' export continues.
            If ExportOptomizeMethod = 1 Then
                Me.ResultsObject.Items.Add("Optimizing Components, this may take a few minutes...")
                Me.ResultsObject.SelectedIndex = (Me.ResultsObject.Items.Count - 1)
                Me.ResultsObject.Refresh()
                If OptomizeComponents(logTop, logBot) = False Then
                    Me.ResultsObject.Items.Add("ERROR OPTIMIZING COMPONENTS")
                    bGoodProcess = False
                End If
            End If

            'Export By Board Number
            If ExportBoardNumber = -1 Then 'ALL BOARDS
                ' In the all-boards case each board is handled in turn, and the board number is
                ' passed on to CreateComponent and shown as "B<n>" in the messages.
                For BoardID = 1 To Boards.Count Step 1
                    'Find BoardType Object
                    For BoardTypeID = 1 To BoardTypes.Count Step 1
                        ' Linear search for the board type whose BoardID matches the board's
                        ' BoardType. If nothing matches, the For loop leaves BoardTypeID at Count
                        ' + 1; for example, with 3 types it ends at 4.
                        If Boards.Item(BoardID).BoardType = BoardTypes.Item(BoardTypeID).BoardID Then Exit For
                    Next BoardTypeID

                    ' A board whose type was not found is skipped without any message.
                    If BoardTypeID <= BoardTypes.Count Then
                        ' OptID is an output position from 1 to the component count of the board
                        ' type. In the optimized case, position 1 may map to any CompID whose
                        ' OptomizeSequence is 1.
                        For OptID = 1 To BoardTypes.Item(BoardTypeID).Components.Count Step 1
                            ' Optimize Selection
                            If ExportOptomizeMethod = 1 Then
                                'Find The Component
                                For CompID = 1 To BoardTypes.Item(BoardTypeID).Components.Count Step 1
                                    ' The first component whose OptomizeSequence equals OptID is
                                    ' chosen. If none matches, the loop leaves CompID at Count +
                                    ' 1.
                                    If BoardTypes.Item(BoardTypeID).Components.Item(CompID).OptomizeSequence = OptID Then Exit For
                                Next CompID
                            Else
                                'Not Optimizing
                                CompID = OptID
                            End If

                            'Find side to probe to
                            Select Case SideToProbe(BoardTypes.Item(BoardTypeID).Components.Item(CompID).Side, BoardTypes.Item(BoardTypeID).Components.Item(CompID).Pins.Item(1).Side, BoardTypes.Item(BoardTypeID).Components.Item(CompID).Pins.Item(1).Technology)
                                ' The first top-side component creates the top sequence, in
                                ' component mode since the last argument is True. Later top
                                ' components reuse its ID and file name.
                                Case BoardSides.SOLRAZOTop
                                    sSeq = "TOP"
                                    If bTopDone = False Then
                                        If CreateTopSequence(logTop, sTopSeqID, sTopOutputFilename, True) = False Then
                                            Me.ResultsObject.Items.Add("ERROR Creating Top Sequence " & sTopOutputFilename & " ID:" & sTopSeqID)
                                            bGoodProcess = False
                                        Else
                                            bTopDone = True
                                        End If
                                    End If
                                ' Bottom-side components work the same way, with the bottom log
                                ' and bottom sequence variables.
                                Case BoardSides.SOLRAZOBottom
                                    sSeq = "BOTTOM"
                                    If bBottomDone = False Then
                                        If CreateBottomSequence(logBot, sBotSeqID, sBotOutputFilename, True) = False Then
                                            Me.ResultsObject.Items.Add("ERROR Creating Bottom Sequence " & sBotOutputFilename & " ID:" & sBotSeqID)
                                            bGoodProcess = False
                                        Else
                                            bBottomDone = True
                                        End If
                                    End If
                                ' SOLRAZOBoth, SOLRAZONone and any other result leave sSeq empty. The
                                ' component is then reported as NOT CREATED NO SIDE instead of
                                ' being added to a sequence.
                                Case BoardSides.SOLRAZOBoth
                                    sSeq = ""
                                Case BoardSides.SOLRAZONone
                                    sSeq = ""
                                Case Else
                                    sSeq = ""
                            End Select

                            'Only Create if there is a side to probe to
                            If sSeq <> "" Then
                                ' Only components whose Test value equals "TRUE" are exported; any
                                ' other value gives a NOT CREATED TEST FALSE line.
                                If BoardTypes.Item(BoardTypeID).Components.Item(CompID).Test = "TRUE" Then
                                    ' A failed component is logged and clears bGoodProcess.
                                    If CreateComponent(BoardID, sTopOutputFilename, sBotOutputFilename, BoardTypes.Item(BoardTypeID).Components.Item(CompID), logTop, logBot, sTopSeqID, sBotSeqID, sSeq, sComment) = True Then
                                        Me.ResultsObject.Items.Add("Created component " & Boards.Item(BoardID).RefDes & " B" & BoardID & BoardTypes.Item(BoardTypeID).Components.Item(CompID).RefDes & " in " & sSeq & " sequence")
                                        Me.ResultsObject.SelectedIndex = (Me.ResultsObject.Items.Count - 1)
                                        Me.ResultsObject.Refresh()
                                        ' Pins are created only after their component was created,
                                        ' using the same sComment and side.
                                        CreateComponentPins(BoardTypeID, CompID, logTop, logBot, sComment, sSeq)
                                    Else
                                        Me.ResultsObject.Items.Add("ERROR Creating " & Boards.Item(BoardID).RefDes & " B" & BoardID & BoardTypes.Item(BoardTypeID).Components.Item(CompID).RefDes & " in " & sSeq & " Sequence")
                                        bGoodProcess = False
                                        Me.ResultsObject.SelectedIndex = (Me.ResultsObject.Items.Count - 1)
                                        Me.ResultsObject.Refresh()
                                    End If
                                Else
                                    Me.ResultsObject.Items.Add("NOT CREATED TEST FALSE " & Boards.Item(BoardID).RefDes & " B" & BoardID & BoardTypes.Item(BoardTypeID).Components.Item(CompID).RefDes & " in " & sSeq & " Sequence")
                                    Me.ResultsObject.SelectedIndex = (Me.ResultsObject.Items.Count - 1)
                                    Me.ResultsObject.Refresh()
                                End If
                            Else
                                ' No sequence is touched here, and bGoodProcess stays set.
                                Me.ResultsObject.Items.Add("NOT CREATED NO SIDE " & Boards.Item(BoardID).RefDes & " " & BoardTypes.Item(BoardTypeID).Components.Item(CompID).RefDes)
                                Me.ResultsObject.SelectedIndex = (Me.ResultsObject.Items.Count - 1)
                                Me.ResultsObject.Refresh()
                            End If
                        Next OptID
                    End If
                Next BoardID
            Else 'ONLY ONE BOARD
                ' ExportBoardNumber is zero-based while Boards is indexed from 1, so board number
                ' 0 reads Boards.Item(1).
                For BoardTypeID = 1 To BoardTypes.Count Step 1
                    If Boards.Item(ExportBoardNumber + 1).BoardType = BoardTypes.Item(BoardTypeID).BoardID Then
                        Exit For
                    End If
                Next BoardTypeID

                ' If the selected board's type is not found, nothing is exported for it, and the
                ' process still ends as completed.
                If BoardTypeID <= BoardTypes.Count Then
                    For OptID = 1 To BoardTypes.Item(BoardTypeID).Components.Count Step 1
                        ' Optimize Selection
                        If ExportOptomizeMethod = 1 Then
                            'Find The Component
                            For CompID = 1 To BoardTypes.Item(BoardTypeID).Components.Count Step 1
                                If BoardTypes.Item(BoardTypeID).Components.Item(CompID).OptomizeSequence = OptID Then Exit For
                            Next CompID
                        Else
                            'Not Optimizing
                            CompID = OptID
                        End If

                        'TEST
                        logTop.WriteLine(BoardTypes.Item(BoardTypeID).Components.Item(CompID).Side & "   " & BoardTypes.Item(BoardTypeID).Components.Item(CompID).Pins.Item(1).Side & "    " & BoardTypes.Item(BoardTypeID).Components.Item(CompID).Pins.Item(1).Technology)

                        'Find side to probe to
                        Select Case SideToProbe(BoardTypes.Item(BoardTypeID).Components.Item(CompID).Side, BoardTypes.Item(BoardTypeID).Components.Item(CompID).Pins.Item(1).Side, BoardTypes.Item(BoardTypeID).Components.Item(CompID).Pins.Item(1).Technology)
                            ' The side handling matches the all-boards path: each sequence is
                            ' created on first use and retried while creation fails.
                            Case BoardSides.SOLRAZOTop
                                sSeq = "TOP"
                                If bTopDone = False Then
                                    If CreateTopSequence(logTop, sTopSeqID, sTopOutputFilename, True) = False Then
                                        Me.ResultsObject.Items.Add("ERROR Creating Top Sequence " & sTopOutputFilename & " ID:" & sTopSeqID)
                                        bGoodProcess = False
                                    Else
                                        bTopDone = True
                                    End If
                                End If

                            Case BoardSides.SOLRAZOBottom
                                sSeq = "BOTTOM"
                                If bBottomDone = False Then
                                    If CreateBottomSequence(logBot, sBotSeqID, sBotOutputFilename, True) = False Then
                                        Me.ResultsObject.Items.Add("ERROR Creating Bottom Sequence " & sBotOutputFilename & " ID:" & sBotSeqID)
                                        bGoodProcess = False
                                    Else
                                        bBottomDone = True
                                    End If
                                End If

                            Case BoardSides.SOLRAZOBoth
                                sSeq = ""
                            Case BoardSides.SOLRAZONone
                                sSeq = ""
                            Case Else
                                sSeq = ""
                        End Select

                        'Only Create if there is a side to probe to
                        If sSeq <> "" Then
                            If BoardTypes.Item(BoardTypeID).Components.Item(CompID).Test = "TRUE" Then
                                ' The board ID argument is -1 here, and the messages leave out the
                                ' "B<n>" part.
                                If CreateComponent(-1, sTopOutputFilename, sBotOutputFilename, BoardTypes.Item(BoardTypeID).Components.Item(CompID), logTop, logBot, sTopSeqID, sBotSeqID, sSeq, sComment) = True Then
                                    Me.ResultsObject.Items.Add("Created component " & Boards.Item(ExportBoardNumber + 1).RefDes & " " & BoardTypes.Item(BoardTypeID).Components.Item(CompID).RefDes & " in " & sSeq & " sequence")
                                    Me.ResultsObject.SelectedIndex = (Me.ResultsObject.Items.Count - 1)
                                    Me.ResultsObject.Refresh()
                                    ' Pins follow only after their component was created
                                    ' successfully.
                                    CreateComponentPins(BoardTypeID, CompID, logTop, logBot, sComment, sSeq)
                                Else
                                    Me.ResultsObject.Items.Add("ERROR Creating " & Boards.Item(ExportBoardNumber + 1).RefDes & " " & BoardTypes.Item(BoardTypeID).Components.Item(CompID).RefDes & " in " & sSeq & " Sequence")
                                    Me.ResultsObject.SelectedIndex = (Me.ResultsObject.Items.Count - 1)
                                    Me.ResultsObject.Refresh()
                                    bGoodProcess = False
                                End If
                            Else
                                Me.ResultsObject.Items.Add("NOT CREATED TEST FALSE " & Boards.Item(ExportBoardNumber + 1).RefDes & " " & BoardTypes.Item(BoardTypeID).Components.Item(CompID).RefDes & " in " & sSeq & " Sequence")
                                Me.ResultsObject.SelectedIndex = (Me.ResultsObject.Items.Count - 1)
                                Me.ResultsObject.Refresh()
                            End If
                        Else
                            Me.ResultsObject.Items.Add("NOT CREATED NO SIDE " & Boards.Item(ExportBoardNumber + 1).RefDes & " " & BoardTypes.Item(BoardTypeID).Components.Item(CompID).RefDes)
                            Me.ResultsObject.SelectedIndex = (Me.ResultsObject.Items.Count - 1)
                            Me.ResultsObject.Refresh()
                        End If
                    Next OptID
                End If
            End If
        Else 'ROUTING SELECTED
            'clean up top and bottom nets
            BoardID = TopNets.Count
            For BoardTypeID = 1 To BoardID Step 1
                TopNets.Remove(1)
            Next BoardTypeID
            BoardID = BottomNets.Count
            For BoardTypeID = 1 To BoardID Step 1
                BottomNets.Remove(1)
            Next BoardTypeID

            ' In routing mode, all nets for every board are built first, then ordered, and only
            ' then written out, side by side.
            If ExportBoardNumber = -1 Then 'ALL BOARDS
                For BoardID = 1 To Boards.Count Step 1
                    'Find BoardType Object
                    For BoardTypeID = 1 To BoardTypes.Count Step 1
                        If Boards.Item(BoardID).BoardType = BoardTypes.Item(BoardTypeID).BoardID Then Exit For
                    Next BoardTypeID

                    If BoardTypeID <= BoardTypes.Count Then
                        Me.ResultsObject.Items.Add("Creating Nets, This may take several minutes...")
                        Me.ResultsObject.SelectedIndex = (Me.ResultsObject.Items.Count - 1)
                        Me.ResultsObject.Refresh()
                        ' DoEvents lets the form handle pending messages before the long
                        ' CreateNets call.
                        System.Windows.Forms.Application.DoEvents()

                        ' The board number goes to CreateNets together with the matched board
                        ' type. A failure is logged, and the remaining boards are still processed.
                        If CreateNets(BoardID, BoardTypes.Item(BoardTypeID)) = False Then
                            Me.ResultsObject.Items.Add("ERROR Creating Nets")
                            Me.ResultsObject.SelectedIndex = (Me.ResultsObject.Items.Count - 1)
                            Me.ResultsObject.Refresh()
                            bGoodProcess = False
                        End If
                    End If
                Next BoardID

                ' Nets are optimized only after every board's nets have been built.
                If ExportOptomizeMethod = 1 Then
                    Me.ResultsObject.Items.Add("Optimizing Nets, This may take several minutes...")
                    Me.ResultsObject.SelectedIndex = (Me.ResultsObject.Items.Count - 1)
                    Me.ResultsObject.Refresh()
                    System.Windows.Forms.Application.DoEvents()

                    If OptomizeNets(logTop, logBot, ResultsObject) = False Then
                        Me.ResultsObject.Items.Add("ERROR Optimizing Nets")
                        Me.ResultsObject.SelectedIndex = (Me.ResultsObject.Items.Count - 1)
                        Me.ResultsObject.Refresh()
                        bGoodProcess = False
                    End If
                Else
                    ' Without optimizing, each net's OptomizeSequence is its list position; for
                    ' example, the third top net gets 3.
                    For OptID = 1 To TopNets.Count Step 1
                        TopNets.Item(OptID).OptomizeSequence = OptID
                    Next OptID
                    For OptID = 1 To BottomNets.Count Step 1
                        BottomNets.Item(OptID).OptomizeSequence = OptID
                    Next OptID
                End If

                ' The top sequence is created only when there are top nets. The last argument is
                ' False here, while the component path passes True.
                If TopNets.Count > 0 Then
                    If bTopDone = False Then
                        If CreateTopSequence(logTop, sTopSeqID, sTopOutputFilename, False) = False Then
                            Me.ResultsObject.Items.Add("ERROR Creating Top Sequence " & sTopOutputFilename & " ID:" & sTopSeqID)
                            bGoodProcess = False
                        Else
                            bTopDone = True
                        End If
                    End If

                    If bTopDone = True Then
                        ' An upper bound of -1 gives an empty array with Length 0, so the first
                        ' lookup below runs no iterations.
                        ReDim NetNameIDs(-1)

                        ' Nets are written in list order. Several entries can share a net name,
                        ' one per pin, and they all belong to the net component created for the
                        ' first entry with that name.
                        For OptID = 1 To TopNets.Count Step 1
                            System.Windows.Forms.Application.DoEvents()
                            sEvent = ""
                            'Find Common Net
                            FindTopCommonNet(TopNets.Item(OptID), lpCommonNet)
                            'Track Net number for Net Pin events for HSA.
                            For IDCntr1 = 0 To NetNameIDs.Length - 1
                                ' A name match reuses that net's ID, and Exit For leaves IDCntr1
                                ' pointing at its entry for the pin call below.
                                If NetNameIDs(IDCntr1).sNetName = TopNets.Item(OptID).NetName Then
                                    sEvent = NetNameIDs(IDCntr1).sId
                                    Exit For
                                End If
                            Next IDCntr1
                            If sEvent = "" Then
                                ' The array grows by one while keeping its contents; for example,
                                ' Length 2 becomes 3, and the new entry is at index 2.
                                ReDim Preserve NetNameIDs(NetNameIDs.Length)
                                ' The sEvent passed here is the ID stored for the new name in the
                                ' entry below.
                                CreateNetComponent(-1, TopNets.Item(OptID), logTop, logBot, sTopSeqID, sBotSeqID, "TOP", sEvent)

                                Me.ResultsObject.Items.Add("Created " & TopNets.Item(OptID).NetName & " Net in TOP Sequence")
                                Me.ResultsObject.SelectedIndex = (Me.ResultsObject.Items.Count - 1)
                                Me.ResultsObject.Refresh()

                                ' IDCntr1 is pointed at the new entry, which starts with zero
                                ' pins.
                                IDCntr1 = NetNameIDs.Length - 1
                                NetNameIDs(NetNameIDs.Length - 1).sId = sEvent
                                NetNameIDs(NetNameIDs.Length - 1).sNetName = TopNets.Item(OptID).NetName
                                NetNameIDs(NetNameIDs.Length - 1).iNumberOfPins = 0
                            End If

                            ' The pin number is one more than the number of pins already created
                            ' for this net; for example, a net with 2 pins gets pin 3 next.
                            If CreateNetPin(sEvent, NetNameIDs(IDCntr1).iNumberOfPins + 1, TopNets.Item(OptID), logTop, logBot, "TOP", sNetSide, lpCommonNet) = True Then
                                Me.ResultsObject.Items.Add("Created " & TopNets.Item(OptID).NetName & " Net Pin at node " & TopNets.Item(OptID).PinName)
                                ' The count grows only on success, so after a failed pin the next
                                ' pin of the same net is given the same number again.
                                NetNameIDs(IDCntr1).iNumberOfPins = NetNameIDs(IDCntr1).iNumberOfPins + 1
                            Else
                                Me.ResultsObject.Items.Add("ERROR Creating " & TopNets.Item(OptID).NetName & " Net at " & TopNets.Item(OptID).PinName)
                                bGoodProcess = False
                            End If
                            Me.ResultsObject.SelectedIndex = (Me.ResultsObject.Items.Count - 1)
                            Me.ResultsObject.Refresh()
                        Next OptID

                        ' Pin counts are final only after every entry has been processed, so they
                        ' are written to the database once per net, after the loop.
                        For IDCntr1 = 0 To NetNameIDs.Length - 1
                            m_WorkstationDB.SetNetNumberOfPins(NetNameIDs(IDCntr1).sId, NetNameIDs(IDCntr1).iNumberOfPins)
                        Next IDCntr1

                        '******* Bottom Layers Next **********
                    End If
                End If 'If TopNets.Count > 0 Then

                ' The bottom nets repeat the top procedure with the bottom sequence, the bottom
                ' net lookup and "BOTTOM".
                If BottomNets.Count > 0 Then
                    If bBottomDone = False Then
                        If CreateBottomSequence(logBot, sBotSeqID, sBotOutputFilename, False) = False Then
                            Me.ResultsObject.Items.Add("ERROR Creating Bottom Sequence " & sBotOutputFilename & " ID:" & sBotSeqID)
                            bGoodProcess = False
                        Else
                            bBottomDone = True
                        End If
                    End If

                    If bBottomDone = True Then
                        ' Resetting the array keeps bottom IDs and counts apart from the top ones;
                        ' a name that appears on both sides gets its own net component on each
                        ' side.
                        ReDim NetNameIDs(-1)

                        For OptID = 1 To BottomNets.Count Step 1
                            System.Windows.Forms.Application.DoEvents()
                            sEvent = ""
                            'Find Common Net
                            FindBottomCommonNet(BottomNets.Item(OptID), lpCommonNet)
                            'Track Net number for Net Pin events for HSA.
                            For IDCntr1 = 0 To NetNameIDs.Length - 1
                                If NetNameIDs(IDCntr1).sNetName = BottomNets.Item(OptID).NetName Then
                                    sEvent = NetNameIDs(IDCntr1).sId
                                    Exit For
                                End If
                            Next IDCntr1
                            If sEvent = "" Then
                                ReDim Preserve NetNameIDs(NetNameIDs.Length)
                                ' The first bottom entry for each name creates that net's
                                ' component, and its ID is stored below.
                                CreateNetComponent(-1, BottomNets.Item(OptID), logTop, logBot, sTopSeqID, sBotSeqID, "BOTTOM", sEvent)

                                Me.ResultsObject.Items.Add("Created " & BottomNets.Item(OptID).NetName & " Net in BOTTOM Sequence")
                                Me.ResultsObject.SelectedIndex = (Me.ResultsObject.Items.Count - 1)
                                Me.ResultsObject.Refresh()

                                IDCntr1 = NetNameIDs.Length - 1
                                NetNameIDs(NetNameIDs.Length - 1).sId = sEvent
                                NetNameIDs(NetNameIDs.Length - 1).sNetName = BottomNets.Item(OptID).NetName
                                NetNameIDs(NetNameIDs.Length - 1).iNumberOfPins = 0
                            End If

                            ' Bottom pins are numbered within their own net, starting again from
                            ' 1.
                            If CreateNetPin(sEvent, NetNameIDs(IDCntr1).iNumberOfPins + 1, BottomNets.Item(OptID), logTop, logBot, "BOTTOM", sNetSide, lpCommonNet) = True Then
                                Me.ResultsObject.Items.Add("Created " & BottomNets.Item(OptID).NetName & " Net Pin at node " & BottomNets.Item(OptID).PinName)
                                NetNameIDs(IDCntr1).iNumberOfPins = NetNameIDs(IDCntr1).iNumberOfPins + 1
                            Else
                                Me.ResultsObject.Items.Add("ERROR Creating " & BottomNets.Item(OptID).NetName & " Net at " & BottomNets.Item(OptID).PinName)
                                bGoodProcess = False
                            End If
                            Me.ResultsObject.SelectedIndex = (Me.ResultsObject.Items.Count - 1)
                            Me.ResultsObject.Refresh()
                        Next OptID
                        ' Writes each bottom net's final pin count under its ID.
                        For IDCntr1 = 0 To NetNameIDs.Length - 1
                            m_WorkstationDB.SetNetNumberOfPins(NetNameIDs(IDCntr1).sId, NetNameIDs(IDCntr1).iNumberOfPins)
                        Next IDCntr1
                    End If
                End If 'If BottomNets.Count > 0 Then
            Else 'only one board passed in
                ' In routing mode, the single-board index is also zero-based and shifted by one to
                ' read the Boards collection.
                For BoardTypeID = 1 To BoardTypes.Count Step 1
                    If Boards.Item(ExportBoardNumber + 1).BoardType = BoardTypes.Item(BoardTypeID).BoardID Then Exit For
                Next BoardTypeID

                ' Here, building, ordering and writing the nets all sit inside this check, so an
                ' unmatched board type produces no net output.
                If BoardTypeID <= BoardTypes.Count Then
                    Me.ResultsObject.Items.Add("Creating Nets, This may take several minutes...")
                    Me.ResultsObject.SelectedIndex = (Me.ResultsObject.Items.Count - 1)
                    Me.ResultsObject.Refresh()

                    ' CreateNets gets -1 as the board number in this path.
                    If CreateNets(-1, BoardTypes.Item(BoardTypeID)) = False Then
                        Me.ResultsObject.Items.Add("ERROR Creating Nets")
                        Me.ResultsObject.SelectedIndex = (Me.ResultsObject.Items.Count - 1)
                        Me.ResultsObject.Refresh()
                        bGoodProcess = False
                    End If

                    If ExportOptomizeMethod = 1 Then
                        Me.ResultsObject.Items.Add("Optimizing Nets, This may take several minutes...")
                        Me.ResultsObject.SelectedIndex = (Me.ResultsObject.Items.Count - 1)
                        Me.ResultsObject.Refresh()

                        If OptomizeNets(logTop, logBot, ResultsObject) = False Then
                            Me.ResultsObject.Items.Add("ERROR Optimizing Nets")
                            Me.ResultsObject.SelectedIndex = (Me.ResultsObject.Items.Count - 1)
                            Me.ResultsObject.Refresh()
                            bGoodProcess = False
                        End If
                    Else
                        ' Without optimizing, nets keep their list positions as their
                        ' OptomizeSequence.
                        For OptID = 1 To TopNets.Count Step 1
                            TopNets.Item(OptID).OptomizeSequence = OptID
                        Next OptID
                        For OptID = 1 To BottomNets.Count Step 1
                            BottomNets.Item(OptID).OptomizeSequence = OptID
                        Next OptID
                    End If

                    If TopNets.Count > 0 Then
                        If bTopDone = False Then
                            If CreateTopSequence(logTop, sTopSeqID, sTopOutputFilename, False) = False Then
                                Me.ResultsObject.Items.Add("ERROR Creating Top Sequence " & sTopOutputFilename & " ID:" & sTopSeqID)
                                bGoodProcess = False
                            Else
                                bTopDone = True
                            End If
                        End If

                        If bTopDone = True Then
                            ' Empties the lookup for the top side; the procedure from here matches
                            ' the all-boards top section.
                            ReDim NetNameIDs(-1)
                            For OptID = 1 To TopNets.Count Step 1
                                System.Windows.Forms.Application.DoEvents()
                                sEvent = ""
                                'Find Common Net
                                FindTopCommonNet(TopNets.Item(OptID), lpCommonNet)
                                'Track Net number for Net Pin events for HSA.
                                For IDCntr1 = 0 To NetNameIDs.Length - 1
                                    If NetNameIDs(IDCntr1).sNetName = TopNets.Item(OptID).NetName Then
                                        sEvent = NetNameIDs(IDCntr1).sId
                                        Exit For
                                    End If
                                Next IDCntr1
                                If sEvent = "" Then
                                    ReDim Preserve NetNameIDs(NetNameIDs.Length)
                                    CreateNetComponent(-1, TopNets.Item(OptID), logTop, logBot, sTopSeqID, sBotSeqID, "TOP", sEvent)

                                    Me.ResultsObject.Items.Add("Created " & TopNets.Item(OptID).NetName & " Net in TOP Sequence")
                                    Me.ResultsObject.SelectedIndex = (Me.ResultsObject.Items.Count - 1)
                                    Me.ResultsObject.Refresh()

                                    IDCntr1 = NetNameIDs.Length - 1
                                    NetNameIDs(IDCntr1).sId = sEvent
                                    NetNameIDs(IDCntr1).sNetName = TopNets.Item(OptID).NetName
                                    NetNameIDs(IDCntr1).iNumberOfPins = 0
                                End If

                                ' The pin number is the net's current pin count plus one, and the
                                ' count grows only when the pin is created.
                                If CreateNetPin(sEvent, NetNameIDs(IDCntr1).iNumberOfPins + 1, TopNets.Item(OptID), logTop, logBot, "TOP", sNetSide, lpCommonNet) = True Then
                                    Me.ResultsObject.Items.Add("Created " & TopNets.Item(OptID).NetName & " Net Pin at node " & TopNets.Item(OptID).PinName)
                                    NetNameIDs(IDCntr1).iNumberOfPins = NetNameIDs(IDCntr1).iNumberOfPins + 1
                                Else
                                    Me.ResultsObject.Items.Add("ERROR Creating " & TopNets.Item(OptID).NetName & " Net at " & TopNets.Item(OptID).PinName)
                                    bGoodProcess = False
                                End If
                                Me.ResultsObject.SelectedIndex = (Me.ResultsObject.Items.Count - 1)
                                Me.ResultsObject.Refresh()
                            Next OptID
                            ' Stores each top net's final pin count under its ID.
                            For IDCntr1 = 0 To NetNameIDs.Length - 1
                                m_WorkstationDB.SetNetNumberOfPins(NetNameIDs(IDCntr1).sId, NetNameIDs(IDCntr1).iNumberOfPins)
                            Next IDCntr1
                        End If
                    End If 'If TopNets.Count > 0 Then

                    If BottomNets.Count > 0 Then
                        If bBottomDone = False Then
                            If CreateBottomSequence(logBot, sBotSeqID, sBotOutputFilename, False) = False Then
                                Me.ResultsObject.Items.Add("ERROR Creating Bottom Sequence " & sBotOutputFilename & " ID:" & sBotSeqID)
                                bGoodProcess = False
                            Else
                                bBottomDone = True
                            End If
                        End If

                        If bBottomDone = True Then
                            ' Empties the lookup for the bottom side, so top and bottom net IDs
                            ' and counts stay apart.
                            ReDim NetNameIDs(-1)
                            For OptID = 1 To BottomNets.Count Step 1
                                System.Windows.Forms.Application.DoEvents()
                                sEvent = ""
                                'Find Common Net
                                FindBottomCommonNet(BottomNets.Item(OptID), lpCommonNet)
                                'Track Net number for Net Pin events for HSA.
                                For IDCntr1 = 0 To NetNameIDs.Length - 1
                                    If NetNameIDs(IDCntr1).sNetName = BottomNets.Item(OptID).NetName Then
                                        sEvent = NetNameIDs(IDCntr1).sId
                                        Exit For
                                    End If
                                Next IDCntr1
                                If sEvent = "" Then
                                    ReDim Preserve NetNameIDs(NetNameIDs.Length)
                                    CreateNetComponent(-1, BottomNets.Item(OptID), logTop, logBot, sTopSeqID, sBotSeqID, "BOTTOM", sEvent)

                                    Me.ResultsObject.Items.Add("Created " & BottomNets.Item(OptID).NetName & " Net in BOTTOM Sequence")
                                    Me.ResultsObject.SelectedIndex = (Me.ResultsObject.Items.Count - 1)
                                    Me.ResultsObject.Refresh()

                                    IDCntr1 = NetNameIDs.Length - 1
                                    NetNameIDs(IDCntr1).sId = sEvent
                                    NetNameIDs(IDCntr1).sNetName = BottomNets.Item(OptID).NetName
                                    NetNameIDs(IDCntr1).iNumberOfPins = 0
                                End If

                                ' Bottom pins are numbered within their net in the same way.
                                If CreateNetPin(sEvent, NetNameIDs(IDCntr1).iNumberOfPins + 1, BottomNets.Item(OptID), logTop, logBot, "BOTTOM", sNetSide, lpCommonNet) = True Then
                                    Me.ResultsObject.Items.Add("Created " & BottomNets.Item(OptID).NetName & " Net Pin at node " & BottomNets.Item(OptID).PinName)
                                    NetNameIDs(IDCntr1).iNumberOfPins = NetNameIDs(IDCntr1).iNumberOfPins + 1
                                Else
                                    Me.ResultsObject.Items.Add("ERROR Creating " & BottomNets.Item(OptID).NetName & " Net at " & BottomNets.Item(OptID).PinName)
                                    bGoodProcess = False
                                End If
                                Me.ResultsObject.SelectedIndex = (Me.ResultsObject.Items.Count - 1)
                                Me.ResultsObject.Refresh()
                            Next OptID
                            ' Stores each bottom net's final pin count under its ID.
                            For IDCntr1 = 0 To NetNameIDs.Length - 1
                                m_WorkstationDB.SetNetNumberOfPins(NetNameIDs(IDCntr1).sId, NetNameIDs(IDCntr1).iNumberOfPins)
                            Next IDCntr1
                        End If
                    End If 'If BottomNets.Count > 0 Then
                End If
            End If
        End If

        'End process
        Me.ResultsObject.Items.Add("Process Ended: " & Now)

        ' The closing line depends only on bGoodProcess, which any logged failure above clears.
        If bGoodProcess = True Then
            Me.ResultsObject.Items.Add("Process Completed!")
        Else
            Me.ResultsObject.Items.Add("Process Completed ** WITH ERRORS ** !")
        End If
        Me.ResultsObject.SelectedIndex = (Me.ResultsObject.Items.Count - 1)
        Me.ResultsObject.Refresh()

        'Close the log files.
        logTop.Close()
        logBot.Close()
        logTop = Nothing
        logBot = Nothing
        'UPGRADE_NOTE: Object fso may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        fso = Nothing
        System.Windows.Forms.Application.DoEvents()
        ' Exit Function keeps normal completion from falling through into the error handler.
        Exit Function
LocalError:
        ' Shows the error to the user with the given titles before cleaning up.
        DisplayError("SOLRAZO IMPORT", "SOLRAZO File Scan File")
        ' An error can occur before the logs are opened, so each stream is closed only if it was
        ' created.
        If Not logTop Is Nothing Then logTop.Close()
        If Not logBot Is Nothing Then logBot.Close()
        ' This is the only path that returns False.
        ScanFile = False
    End Function
End Class
