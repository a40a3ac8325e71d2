Imports Scripting
Imports HWVDBDatabase

Partial Friend Class SOLRAZOFile
    ''' <summary>
    ''' Runs the whole import and reports progress to ResultsObject and to two log files. It first
    ''' opens the logs and optionally stores the CC file. In component mode it creates a scan
    ''' sequence plus component and pins for each testable component. In any other mode it builds
    ''' per-side net lists and writes one net component per net name, with capped net pins. The
    ''' return value is False only when the error handler runs; other failures just clear bScanFile.
    ''' </summary>
    Public Function ScanFile() As Boolean
        ' Passed to CreateBottomSequence and CreateComponent, and echoed in the bottom-sequence
        ' error messages; it is never reset, so every board shares it.
        Dim sSequenceName As String = ""
        ' Top and bottom sequence IDs are declared once for the whole call. After a sequence
        ' exists, every later board and component is written into that same sequence.
        Dim sTopSequenceID As String = ""
        Dim sBottomSequenceID As String = ""
        Dim sMessage As String
        Dim sSeq As String = ""
        Dim sSide As String = ""
        Dim sComponentType As String = ""
        Dim sCommonNet As String = ""
        Dim sLoadPort As String = ""
        ' Set on each net by FindTopCommonNet or FindBottomCommonNet and then handed to
        ' CreateNetPin together with sCommonNet.
        Dim oCommonNet As SOLRAZONet = Nothing

        ' i indexes the net lookup table and is reused as a slot index in the bottom passes. j is
        ' the collection index of the component actually processed.
        Dim i As Short
        Dim j As Short
        Dim oFileSystemObject As Scripting.FileSystemObject
        Dim oTextStreamTop As Scripting.TextStream
        Dim oTextStreamBottom As Scripting.TextStream
        Dim iBoard As Short
        Dim iType As Short
        Dim iComp As Short
        ' Used only as a repeat counter when emptying TopNets and BottomNets.
        Dim iNetNameCount As Short
        ' Slot in NetNameIDs for the current top net in the single-board pass, so its pin
        ' count and limit check apply to that net's own entry.
        Dim iHitIndex As Integer
        ' Lookup table for one side's pass, rebuilt empty before each top and bottom pass. Each
        ' entry holds a net name, the database ID returned for it and how many pins were created
        ' for it.
        Dim NetNameIDs() As NetNameID
        'DD1MC-9314 Assign and use Net Name to Net ID
        Dim oNet As SOLRAZONet
        Dim sTEMP_Net_ID As String
        ' Running success flag: any failed step sets it False but lets the import carry on. At the
        ' end it picks the closing message and whether the error dialog is shown.
        Dim bScanFile As Boolean
        ' These flags make each scan sequence be created at most once per call, and only when the
        ' first item for that side turns up. They are never reset between boards.
        Dim bCreateTopSeq As Boolean
        Dim bCreateBottomSeq As Boolean

        ' Any runtime error jumps to ErrHandler, which shows a dialog and returns False.
        ' Statements after the failing one, including the closing of the log streams, do not run.
        On Error GoTo ErrHandler

        OutputStatus("Process Started: " & Now, ResultsObject)
        ' True is the return value on every path that reaches Exit Function. Only ErrHandler sets
        ' False.
        ScanFile = True
        bScanFile = True

        bCreateTopSeq = False
        bCreateBottomSeq = False
        ' The argument is 10 * 10 = 100 in mils, converted into the current UnitOfMeasure before
        ' it is stored in gMinimumSpacing.
        gMinimumSpacing = ConvertCoordnate("MILS", UnitOfMeasure, 10 * 10)
        oFileSystemObject = New FileSystemObject
        ' Under the Scripting runtime, CreateTextFile with overwrite True replaces any earlier log
        ' at the same path, and unicode False writes it as ASCII text.
        oTextStreamTop = oFileSystemObject.CreateTextFile(ExportBoardCurrentPath & "\SOLRAZOTopLog.txt", True, False)
        OutputStatus("SOLRAZOTopLog.txt file created", ResultsObject)
        oTextStreamBottom = oFileSystemObject.CreateTextFile(ExportBoardCurrentPath & "\SOLRAZOBottomLog.txt", True, False)
        OutputStatus("SOLRAZOBottomLog.txt file created", ResultsObject)
        ' Read from the workstation database; within this method it is only reported in the status
        ' list.
        m_BoardUnitOfMeasure = m_WorkstationDB.GetUOM
        OutputStatus("Board Unit of Measure: " & m_BoardUnitOfMeasure, ResultsObject)

        'Set CC file to database
        If CCFile <> "" Then
            OutputStatus("Adding CC file to database...", ResultsObject)
            ' The SetCCFile result replaces bScanFile, so a failure here marks the run as having
            ' errors. The import still continues.
            bScanFile = m_WorkstationDB.SetCCFile(CCFile)
            If CCFile <> "" And bScanFile = True Then
                OutputStatus("Set " & CCFile & " To Database", ResultsObject)
            Else
                OutputStatus("CCFile Not Set To Database", ResultsObject)
            End If
        End If

        ' Component mode is chosen only for SOLRAZOComponent; every other FileOutputType value falls
        ' through to the net branch.
        If FileOutputType = OutputTypes.SOLRAZOComponent Then
            ' With optimization on, OptomizeComponents runs first, and the loops below then visit
            ' components by ascending OptomizeSequence instead of collection order.
            If ExportOptomizeMethod = 1 Then
                OutputStatus("Optimizing Components, this may take a few minutes...", ResultsObject)
                If OptomizeComponents(oTextStreamTop, oTextStreamBottom) = False Then
                    OutputStatus("ERROR OPTIMIZING COMPONENTS", ResultsObject)
                    bScanFile = False
                End If
            End If
            ' ExportBoardNumber -1 means every board; any other value is a zero-based board index,
            ' which is why the single-board branch reads Boards(ExportBoardNumber + 1).
            If ExportBoardNumber = -1 Then
                'Export All boards @ components

                For iBoard = 1 To Boards.Count
                    ' Linear search for the board type. If nothing matches, the VB For loop leaves
                    ' iType one past the end, e.g. 4 when there are 3 types, so the check below
                    ' skips the board.
                    For iType = 1 To BoardTypes.Count
                        If Boards(iBoard).BoardType = BoardTypes(iType).BoardID Then Exit For
                    Next
                    'Cycle through components only if the board is found (should always be found)
                    If iType <= BoardTypes.Count Then
                        ' iComp is the visit rank 1..Count. When optimizing, j is found as the
                        ' component whose OptomizeSequence equals that rank. For example, if item
                        ' 5 has OptomizeSequence 1, it is processed first.
                        For iComp = 1 To BoardTypes(iType).Components.Count
                            If ExportOptomizeMethod = 1 Then
                                For j = 1 To BoardTypes(iType).Components.Count
                                    If BoardTypes(iType).Components.Item(j).OptomizeSequence = iComp Then Exit For
                                Next
                            Else
                                j = iComp
                            End If

                            ' SideToProbe picks the probing side from the component side, its
                            ' first pin's side and a pin technology, so every component processed
                            ' must have at least one pin. Only a TOP or BOTTOM result leads to
                            ' database records; Both, None and anything else are logged as NOT
                            ' CREATED NO SIDE.
                            Select Case SideToProbe(BoardTypes(iType).Components.Item(j).Side, BoardTypes(iType).Components.Item(j).Pins.Item(1).Side, BoardTypes(iType).Components.Item(j).Pins.Item(1).Technology)
                                Case BoardSides.SOLRAZOTop
                                    sSide = "TOP"
                                    'Create a top scan sequence
                                    If bCreateTopSeq = False Then
                                        If CreateTopSequence(oTextStreamTop, sTopSequenceID, sSeq, True) = False Then
                                            OutputStatus("ERROR Creating Top Sequence " & sSeq & " ID:" & sTopSequenceID, ResultsObject, oTextStreamTop)
                                            bScanFile = False
                                        Else
                                            ' The flag is set only on success, so a failed
                                            ' creation is tried again at the next top component.
                                            bCreateTopSeq = True
                                        End If
                                    End If
                                Case BoardSides.SOLRAZOBottom
                                    sSide = "BOTTOM"
                                    'Create a bottom scan sequence
                                    If bCreateBottomSeq = False Then
                                        ' Bottom counterpart of the top sequence creation, again
                                        ' created only once, with the first bottom component.
                                        If CreateBottomSequence(oTextStreamBottom, sBottomSequenceID, sSequenceName, True) = False Then
                                            ' In every OutputStatus call here the third argument
                                            ' is the top log and the fourth is the bottom log.
                                            ' Leaving the third empty sends this message to the
                                            ' bottom log only.
                                            OutputStatus("ERROR Creating Bottom Sequence " & sSequenceName & " ID:" & sBottomSequenceID, ResultsObject, , oTextStreamBottom)
                                            bScanFile = False
                                        Else
                                            bCreateBottomSeq = True
                                        End If
                                    End If
                                ' Components probed from both sides, or from neither, get an empty
                                ' side and are skipped below.
                                Case BoardSides.SOLRAZOBoth
                                    sSide = ""
                                Case BoardSides.SOLRAZONone
                                    sSide = ""
                                Case Else
                                    sSide = ""
                                    'Should never get here i think
                            End Select

                            ' An empty side means no sequence fits the component, so nothing is
                            ' written for it.
                            If sSide <> "" Then
                                'Test if component is test true
                                If BoardTypes(iType).Components.Item(j).Test = "TRUE" Then
                                    ' The all-boards branch passes the board index and True as the
                                    ' last argument; the single-board branch passes
                                    ' ExportBoardNumber + 1 and False. sComponentType is handed on
                                    ' to CreateComponentPins right after.
                                    If CreateComponent(iBoard, sSeq, sSequenceName, BoardTypes(iType).Components.Item(j), oTextStreamTop, oTextStreamBottom, sTopSequenceID, sBottomSequenceID, sSide, sComponentType, True) Then
                                        ' Messages in this branch prefix the component with B and
                                        ' the board index. For example, board 2 with RefDes U1 is
                                        ' shown as B2U1.
                                        OutputStatus("Created board  " & Boards(iBoard).RefDes & " component B" & iBoard & BoardTypes(iType).Components.Item(j).RefDes & " in " & sSide & " sequence", ResultsObject)
                                        ' Pins are created only after the component itself
                                        ' succeeds. A pin failure marks the run but the loop moves
                                        ' on to the next component.
                                        If CreateComponentPins(iBoard, iType, j, oTextStreamTop, oTextStreamBottom, sComponentType, sSide) Then
                                            OutputStatus("Created board " & Boards(iBoard).RefDes & " component B" & iBoard & BoardTypes(iType).Components.Item(j).RefDes & " pins in " & sSide & " sequence", ResultsObject, oTextStreamTop, oTextStreamBottom)
                                        Else
                                            OutputStatus("ERROR Creating board " & Boards(iBoard).RefDes & " component B" & iBoard & BoardTypes(iType).Components.Item(j).RefDes & " pins in " & sSide & " Sequence", ResultsObject, oTextStreamTop, oTextStreamBottom)
                                            bScanFile = False
                                        End If
                                    Else
                                        OutputStatus("ERROR Creating board " & Boards(iBoard).RefDes & " component B" & iBoard & BoardTypes(iType).Components.Item(j).RefDes & " in " & sSide & " Sequence", ResultsObject, oTextStreamTop, oTextStreamBottom)
                                        bScanFile = False
                                    End If
                                Else
                                    ' Any Test value other than "TRUE", including an empty one,
                                    ' skips the component with only a log line.
                                    OutputStatus("NOT CREATED TEST FALSE board " & Boards(iBoard).RefDes & " component B" & iBoard & BoardTypes(iType).Components.Item(j).RefDes & " in " & sSide & " Sequence", ResultsObject, oTextStreamTop, oTextStreamBottom)
                                End If
                            Else
                                OutputStatus("NOT CREATED NO SIDE board " & Boards(iBoard).RefDes & " component " & BoardTypes(iType).Components.Item(j).RefDes, ResultsObject, oTextStreamTop, oTextStreamBottom)
                            End If

                        Next
                    End If
                Next

            Else
                'Export only the specified board
                For iType = 1 To BoardTypes.Count
                    ' ExportBoardNumber is zero-based, so 0 selects Boards(1). The same board-type
                    ' search as above follows.
                    If Boards(ExportBoardNumber + 1).BoardType = BoardTypes(iType).BoardID Then Exit For
                Next
                'Cycle through components only if the board is found (should always be found)
                If iType <= BoardTypes.Count Then
                    ' Same visit-order logic as the all-boards loop: iComp is the rank, j is the
                    ' component processed.
                    For iComp = 1 To BoardTypes(iType).Components.Count
                        If ExportOptomizeMethod = 1 Then
                            For j = 1 To BoardTypes(iType).Components.Count
                                If BoardTypes(iType).Components.Item(j).OptomizeSequence = iComp Then Exit For
                            Next
                        Else
                            j = iComp
                        End If

                        ' Same side decision as above; only TOP and BOTTOM lead to records.
                        Select Case SideToProbe(BoardTypes(iType).Components.Item(j).Side, BoardTypes(iType).Components.Item(j).Pins.Item(1).Side, BoardTypes(iType).Components.Item(j).Pins.Item(1).Technology)
                            Case BoardSides.SOLRAZOTop
                                sSide = "TOP"
                                'Create a top scan sequence
                                If bCreateTopSeq = False Then
                                    If CreateTopSequence(oTextStreamTop, sTopSequenceID, sSeq, True) = False Then
                                        OutputStatus("ERROR Creating Top Sequence " & sSeq & " ID:" & sTopSequenceID, ResultsObject, oTextStreamTop)
                                        bScanFile = False
                                    Else
                                        bCreateTopSeq = True
                                    End If
                                End If
                            Case BoardSides.SOLRAZOBottom
                                sSide = "BOTTOM"
                                'Create a bottom scan sequence
                                If bCreateBottomSeq = False Then
                                    If CreateBottomSequence(oTextStreamBottom, sBottomSequenceID, sSequenceName, True) = False Then
                                        OutputStatus("ERROR Creating Bottom Sequence " & sSequenceName & " ID:" & sBottomSequenceID, ResultsObject, , oTextStreamBottom)
                                        bScanFile = False
                                    Else
                                        bCreateBottomSeq = True
                                    End If
                                End If
                            Case BoardSides.SOLRAZOBoth
                                sSide = ""
                            Case BoardSides.SOLRAZONone
                                sSide = ""
                            Case Else
                                sSide = ""
                                'Should never get here i think
                        End Select

                        ' Creation and pin steps for the single board. Unlike the all-boards
                        ' branch, success messages go only to the log of the component's own side.
                        If sSide <> "" Then

                            If BoardTypes(iType).Components.Item(j).Test = "TRUE" Then
                                ' Passes the selected board's one-based index and False as the
                                ' last argument, unlike the all-boards call.
                                If CreateComponent(ExportBoardNumber + 1, sSeq, sSequenceName, BoardTypes(iType).Components.Item(j), oTextStreamTop, oTextStreamBottom, sTopSequenceID, sBottomSequenceID, sSide, sComponentType, False) Then
                                    If sSide = "TOP" Then
                                        OutputStatus("Created board " & Boards(ExportBoardNumber + 1).RefDes & " component " & BoardTypes(iType).Components.Item(j).RefDes & " in " & sSide & " sequence", ResultsObject, oTextStreamTop)
                                    Else
                                        OutputStatus("Created board " & Boards(ExportBoardNumber + 1).RefDes & " component " & BoardTypes(iType).Components.Item(j).RefDes & " in " & sSide & " sequence", ResultsObject, , oTextStreamBottom)
                                    End If

                                    ' Pins follow only a successful component creation; their
                                    ' messages are routed to the TOP or BOTTOM log by sSide.
                                    If CreateComponentPins(ExportBoardNumber + 1, iType, j, oTextStreamTop, oTextStreamBottom, sComponentType, sSide) Then
                                        If sSide = "TOP" Then
                                            OutputStatus("Created board " & Boards(ExportBoardNumber + 1).RefDes & " component " & BoardTypes(iType).Components.Item(j).RefDes & " pins in " & sSide & " sequence", ResultsObject, oTextStreamTop)
                                        Else
                                            OutputStatus("Created board " & Boards(ExportBoardNumber + 1).RefDes & " component " & BoardTypes(iType).Components.Item(j).RefDes & " pins in " & sSide & " sequence", ResultsObject, , oTextStreamBottom)
                                        End If
                                    Else
                                        If sSide = "TOP" Then
                                            OutputStatus("ERROR Creating board " & Boards(ExportBoardNumber + 1).RefDes & " component " & BoardTypes(iType).Components.Item(j).RefDes & " pins in " & sSide & " Sequence", ResultsObject, oTextStreamTop)
                                        Else
                                            OutputStatus("ERROR Creating board " & Boards(ExportBoardNumber + 1).RefDes & " component " & BoardTypes(iType).Components.Item(j).RefDes & " pins in " & sSide & " Sequence", ResultsObject, , oTextStreamBottom)
                                        End If
                                        bScanFile = False
                                    End If
                                Else
                                    OutputStatus("ERROR Creating board " & Boards(ExportBoardNumber + 1).RefDes & " component " & BoardTypes(iType).Components.Item(j).RefDes & " in " & sSide & " Sequence", ResultsObject, oTextStreamTop, oTextStreamBottom)
                                    bScanFile = False
                                End If
                            Else
                                ' Components whose Test is not "TRUE" are reported to both logs
                                ' and skipped.
                                OutputStatus("NOT CREATED TEST FALSE board " & Boards(ExportBoardNumber + 1).RefDes & " component " & BoardTypes(iType).Components.Item(j).RefDes & " in " & sSide & " Sequence", ResultsObject, oTextStreamTop, oTextStreamBottom)
                            End If

                        Else
                            ' Components with no usable side are reported to both logs and
                            ' skipped.
                            OutputStatus("NOT CREATED NO SIDE board " & Boards(ExportBoardNumber + 1).RefDes & " component " & BoardTypes(iType).Components.Item(j).RefDes, ResultsObject, oTextStreamTop, oTextStreamBottom)
                        End If

                    Next
                End If
            End If


        Else

            'WS99902 -- assign net name to net ID so if there are duplicates,
            'the program will not create the duplicate next and keep corrupting 
            'the database.

            For iNetNameCount = 1 To TopNets.Count
                ' The For bound is evaluated once at the start, so removing item 1 Count times
                ' empties the collection. For example, with 3 nets, item 1 is removed three times.
                ' This runs before any nets are built.
                TopNets.Remove(1)
            Next
            ' Bottom nets are emptied the same way before net creation starts.
            For iNetNameCount = 1 To BottomNets.Count
                BottomNets.Remove(1)
            Next

            ' Net mode: for each board, CreateNets builds the nets of its board type, they are
            ' optionally optimized, and then the top and bottom passes write net components and
            ' net pins.
            If ExportBoardNumber = -1 Then
                'Export All boards @ components

                For iBoard = 1 To Boards.Count
                    ' Each board's nets are built afresh, so no board's nodes are written under
                    ' another board's nets.
                    TopNets = Nothing
                    BottomNets = Nothing
                    ' Same board-type search as in component mode; iType ends one past Count when
                    ' no type matches.
                    For iType = 1 To BoardTypes.Count
                        If Boards(iBoard).BoardType = BoardTypes(iType).BoardID Then Exit For
                    Next
                    'Cycle through components only if the board is found (should always be found)
                    If iType <= BoardTypes.Count Then

                        OutputStatus("Creating Nets, This may take several minutes...", ResultsObject)
                        ' DoEvents lets the form repaint the status list before the long
                        ' CreateNets call.
                        System.Windows.Forms.Application.DoEvents()

                        ' A CreateNets failure marks the run but does not stop optimization or
                        ' export of whatever nets exist.
                        If CreateNets(iBoard, BoardTypes(iType)) = False Then
                            OutputStatus("ERROR Creating Nets", ResultsObject, oTextStreamTop, oTextStreamBottom)
                            bScanFile = False
                        End If
                    End If

                    If ExportOptomizeMethod = 1 Then
                        OutputStatus("Optimizing Nets, This may take several minutes...", ResultsObject)
                        System.Windows.Forms.Application.DoEvents()
                        ' OptomizeNets gets the results list as well as both logs. A failure marks
                        ' the run and export still proceeds.
                        If OptomizeNets(oTextStreamTop, oTextStreamBottom, ResultsObject) = False Then
                            OutputStatus("ERROR Optimizing Nets", ResultsObject, oTextStreamTop, oTextStreamBottom)
                            bScanFile = False
                        End If
                    Else
                        For Each oNet In TopNets
                            oNet.OptomizeSequence = iComp
                        Next
                        For Each oNet In BottomNets
                            oNet.OptomizeSequence = iComp
                        Next
                    End If
                    'OK now do some exporting
                    'Top First
                    If TopNets.Count > 0 Then
                        If bCreateTopSeq = False Then
                            If CreateTopSequence(oTextStreamTop, sTopSequenceID, sSeq, False) = False Then
                                OutputStatus("ERROR Creating Top Sequence " & sSeq & " ID:" & sTopSequenceID, ResultsObject, oTextStreamTop)
                                bScanFile = False
                            Else
                                bCreateTopSeq = True
                            End If
                        End If
                        ' If the top sequence could not be created, no top nets or pins are
                        ' written, but the bottom pass below still runs.
                        If bCreateTopSeq = True Then

                            'DD1MC-9314 Assign and use Net Name to Net ID
                            NetNameIDs = New NetNameID() {}
                            ' Entries in TopNets carry a PinName, and several can share one
                            ' NetName. The table lets the net component be created once per name,
                            ' while every entry adds a pin to it.
                            For Each oNet In TopNets
                                ' DoEvents keeps the window responsive during what can be a long
                                ' loop.
                                System.Windows.Forms.Application.DoEvents()
                                sTEMP_Net_ID = ""
                                FindTopCommonNet(oNet, oCommonNet)

                                'WS99902 -- calculate net ID only once.
                                For i = 0 To NetNameIDs.Length - 1
                                    If NetNameIDs(i).sNetName = oNet.NetName Then
                                        sTEMP_Net_ID = NetNameIDs(i).sId
                                        Exit For
                                    End If
                                Next

                                ' An empty ID means the name was not found in the table.
                                If sTEMP_Net_ID = "" Then
                                    ' ReDim Preserve to the old Length sets the upper bound to
                                    ' that value, which grows the array by exactly one slot. For
                                    ' example, from length 0 it becomes one element at index 0;
                                    ' from length 3 the new slot is index 3.
                                    ReDim Preserve NetNameIDs(NetNameIDs.Length)

                                    ' sTEMP_Net_ID is read straight after a successful call and
                                    ' stored as the net's ID in the new table slot.
                                    If CreateNetComponent(iBoard, oNet, oTextStreamTop, oTextStreamBottom, sTopSequenceID, sBottomSequenceID, "TOP", sTEMP_Net_ID, True) = True Then
                                        OutputStatus("Created " & Boards(iBoard).RefDes & " B" & iBoard & oNet.NetName & " Net in TOP Sequence", ResultsObject, oTextStreamTop)

                                        NetNameIDs(NetNameIDs.Length - 1).sId = sTEMP_Net_ID
                                        NetNameIDs(NetNameIDs.Length - 1).sNetName = oNet.NetName
                                        NetNameIDs(NetNameIDs.Length - 1).iNumberOfPins = 0

                                    Else
                                        OutputStatus("ERROR Creating " & oNet.NetName, ResultsObject, oTextStreamTop)
                                        bScanFile = False
                                    End If
                                End If


                                ' i is this net's slot: where the search found it, or the slot just added.
                                If NetNameIDs(i).iNumberOfPins < mvarNetNodeLimit Then
                                    If CreateNetPin(sTEMP_Net_ID, NetNameIDs(i).iNumberOfPins + 1, oNet, oTextStreamTop, oTextStreamBottom, "TOP", sCommonNet, oCommonNet) = True Then
                                        OutputStatus("Created B" & iBoard & oNet.NetName & " Net Pin at node " & oNet.PinName, ResultsObject, oTextStreamTop)
                                        NetNameIDs(i).iNumberOfPins = NetNameIDs(i).iNumberOfPins + 1

                                    Else
                                        OutputStatus("ERROR Creating " & oNet.NetName & " Net at " & oNet.PinName, ResultsObject, oTextStreamTop)
                                        bScanFile = False
                                    End If
                                Else
                                    OutputStatus("Not Created Due To Limit" & oNet.NetName & " Net Pin at node " & oNet.PinName, ResultsObject, oTextStreamTop)
                                End If
                            Next
                            ' After all pins are processed, each net's accumulated iNumberOfPins
                            ' is written to the database. Pins skipped by the limit or by a
                            ' failure are not counted.
                            For i = 0 To NetNameIDs.Length - 1
                                If Not m_WorkstationDB.SetNetNumberOfPins(NetNameIDs(i).sId, NetNameIDs(i).iNumberOfPins) Then
                                    OutputStatus("ERROR Creating " & NetNameIDs(i).sNetName & " Net at " & NetNameIDs(i).sId, ResultsObject, oTextStreamTop)
                                    bScanFile = False
                                Else
                                    OutputStatus("Number Of Pins " & NetNameIDs(i).sNetName & " Set to " & NetNameIDs(i).iNumberOfPins, ResultsObject, oTextStreamTop)
                                End If
                            Next

                        End If
                    End If
                    'Now Bottom

                    If BottomNets.Count > 0 Then
                        ' The bottom sequence is created only when there are bottom nets and only
                        ' once per call. A failure skips the whole bottom pass.
                        If bCreateBottomSeq = False Then
                            If CreateBottomSequence(oTextStreamBottom, sBottomSequenceID, sSequenceName, False) = False Then
                                OutputStatus("ERROR Creating Bottom Sequence " & sSequenceName & " ID:" & sBottomSequenceID, ResultsObject, , oTextStreamBottom)
                                bScanFile = False
                            Else
                                bCreateBottomSeq = True
                            End If
                        End If

                        If bCreateBottomSeq = True Then

                            ' A fresh table for the bottom side. A net name already written on top
                            ' gets its own bottom net, because lookups only search this side's
                            ' entries.
                            NetNameIDs = New NetNameID() {}
                            For Each oNet In BottomNets
                                System.Windows.Forms.Application.DoEvents()
                                sTEMP_Net_ID = ""
                                ' Supplies the bottom common net handed to CreateNetPin for this
                                ' entry.
                                FindBottomCommonNet(oNet, oCommonNet)

                                'WS99902 -- calculate net ID only once.
                                For i = 0 To NetNameIDs.Length - 1
                                    If NetNameIDs(i).sNetName = oNet.NetName Then
                                        sTEMP_Net_ID = NetNameIDs(i).sId
                                        Exit For
                                    End If
                                Next

                                If sTEMP_Net_ID = "" Then
                                    'DD1MC-11836 create a net
                                    ReDim Preserve NetNameIDs(NetNameIDs.Length)   'DD1MC-11690

                                    If CreateNetComponent(iBoard, oNet, oTextStreamTop, oTextStreamBottom, sTopSequenceID, sBottomSequenceID, "BOTTOM", sTEMP_Net_ID, True) = True Then

                                        OutputStatus("Created " & Boards(iBoard).RefDes & " B" & iBoard & oNet.NetName & " Net in BOTTOM Sequence", ResultsObject, , oTextStreamBottom)

                                        NetNameIDs(NetNameIDs.Length - 1).sId = sTEMP_Net_ID
                                        NetNameIDs(NetNameIDs.Length - 1).sNetName = oNet.NetName
                                        NetNameIDs(NetNameIDs.Length - 1).iNumberOfPins = 0
                                    Else
                                        OutputStatus("ERROR Creating " & oNet.NetName, ResultsObject, , oTextStreamBottom)
                                        bScanFile = False
                                    End If

                                End If
                                ' i is this net's slot: where the search found it, or the slot just added.
                                If NetNameIDs(i).iNumberOfPins < mvarNetNodeLimit Then
                                    If CreateNetPin(sTEMP_Net_ID, NetNameIDs(i).iNumberOfPins + 1, oNet, oTextStreamTop, oTextStreamBottom, "BOTTOM", sCommonNet, oCommonNet) = True Then
                                        OutputStatus("Created B" & iBoard & oNet.NetName & " Net Pin at node " & oNet.PinName, ResultsObject, , oTextStreamBottom)
                                        NetNameIDs(i).iNumberOfPins = NetNameIDs(i).iNumberOfPins + 1
                                    Else
                                        OutputStatus("ERROR Creating " & oNet.NetName & " Net at " & oNet.PinName, ResultsObject, , oTextStreamBottom)
                                        bScanFile = False
                                    End If
                                Else
                                    OutputStatus("Not Created Due To Limit" & oNet.NetName & " Net Pin at node " & oNet.PinName, ResultsObject, , oTextStreamBottom)
                                End If
                                ' Selecting the last item and refreshing scrolls the list to the
                                ' newest message after each bottom net entry.
                                ResultsObject.SelectedIndex = ResultsObject.Items.Count - 1
                                ResultsObject.Refresh()
                            Next
                            ' Writes each bottom net's final pin count to the database.
                            For i = 0 To NetNameIDs.Length - 1
                                If Not m_WorkstationDB.SetNetNumberOfPins(NetNameIDs(i).sId, NetNameIDs(i).iNumberOfPins) Then
                                    OutputStatus("ERROR Creating " & NetNameIDs(i).sNetName & " Net at " & NetNameIDs(i).sId, ResultsObject, , oTextStreamBottom)
                                    bScanFile = False
                                Else
                                    OutputStatus("Number Of Pins " & NetNameIDs(i).sNetName & " Set to " & NetNameIDs(i).iNumberOfPins, ResultsObject, , oTextStreamBottom)
                                End If
                            Next

                        End If
                    End If
                Next

            Else
                'Export only the specified board
                For iType = 1 To BoardTypes.Count
                    ' Single-board net export: the same board-type search using the zero-based
                    ' ExportBoardNumber.
                    If Boards(ExportBoardNumber + 1).BoardType = BoardTypes(iType).BoardID Then Exit For
                Next
                'Cycle through components only if the board is found (should always be found)
                If iType <= BoardTypes.Count Then


                    OutputStatus("Creating Nets, This may take several minutes...", ResultsObject)
                    ' Builds the nets for the selected board only, passing its one-based index.
                    If CreateNets(ExportBoardNumber + 1, BoardTypes(iType)) = False Then
                        OutputStatus("ERROR Creating Nets", ResultsObject, oTextStreamTop, oTextStreamBottom)
                        ' Scrolls the list to the newest message so the error is visible.
                        ResultsObject.SelectedIndex = ResultsObject.Items.Count - 1
                        ResultsObject.Refresh()
                        bScanFile = False
                    End If

                    If ExportOptomizeMethod = 1 Then
                        OutputStatus("Optimizing Nets, This may take several minutes...", ResultsObject)
                        ' Optional net optimization, as in the all-boards branch.
                        If OptomizeNets(oTextStreamTop, oTextStreamBottom, ResultsObject) = False Then
                            OutputStatus("ERROR Optimizing Nets", ResultsObject, oTextStreamTop, oTextStreamBottom)
                            bScanFile = False
                        End If
                    Else
                        For Each oNet In TopNets
                            oNet.OptomizeSequence = iComp
                        Next
                        For Each oNet In BottomNets
                            oNet.OptomizeSequence = iComp
                        Next
                    End If
                    'OK now do some exporting
                    'Top First
                    'DD1MC-1097 Check for topnets and bottom nets count
                    If TopNets.Count > 0 Then
                        If bCreateTopSeq = False Then
                            If CreateTopSequence(oTextStreamTop, sTopSequenceID, sSeq, False) = False Then
                                OutputStatus("ERROR Creating Top Sequence " & sSeq & " ID:" & sTopSequenceID, ResultsObject, oTextStreamTop)
                                bScanFile = False
                            Else
                                bCreateTopSeq = True
                            End If
                        End If
                        If bCreateTopSeq = True Then
                            'DD1MC-9314 Assign and use Net Name to Net ID
                            NetNameIDs = New NetNameID() {}

                            For Each oNet In TopNets
                                System.Windows.Forms.Application.DoEvents()
                                sTEMP_Net_ID = ""
                                FindTopCommonNet(oNet, oCommonNet)


                                'WS99902 -- calculate net ID only once.
                                For i = 0 To NetNameIDs.Length - 1
                                    If NetNameIDs(i).sNetName = oNet.NetName Then
                                        sTEMP_Net_ID = NetNameIDs(i).sId
                                        iHitIndex = i
                                        Exit For
                                    End If
                                Next

                                If sTEMP_Net_ID = "" Then
                                    'We need to create the net in the board
                                    ReDim Preserve NetNameIDs(NetNameIDs.Length) 'DD1MC-11690
                                    ' The new net takes the slot just added by ReDim Preserve,
                                    ' which is the last index, whether or not it is created.
                                    iHitIndex = NetNameIDs.Length - 1

                                    ' Passes -1 as the board argument and False as the last
                                    ' argument, where the all-boards branch passes the board index
                                    ' and True.
                                    If CreateNetComponent(-1, oNet, oTextStreamTop, oTextStreamBottom, sTopSequenceID, sBottomSequenceID, "TOP", sTEMP_Net_ID, False) = True Then
                                        OutputStatus("Created " & oNet.NetName & " Net in TOP Sequence", ResultsObject, oTextStreamTop)
                                        NetNameIDs(iHitIndex).sId = sTEMP_Net_ID
                                        NetNameIDs(iHitIndex).sNetName = oNet.NetName
                                        NetNameIDs(iHitIndex).iNumberOfPins = 0
                                    Else
                                        OutputStatus("ERROR Creating " & oNet.NetName, ResultsObject, oTextStreamTop)
                                        bScanFile = False
                                    End If
                                End If
                                ' mvarNetNodeLimit caps the pins per net. For example, with a
                                ' limit of 4, the fifth and later entries for the same name are
                                ' only logged as Not Created Due To Limit.
                                If NetNameIDs(iHitIndex).iNumberOfPins < mvarNetNodeLimit Then
                                    ' The pin number passed is the current count plus one, so a
                                    ' net's pins are numbered 1, 2, 3 in the order their entries
                                    ' come out of TopNets. The counter rises only on success, so a
                                    ' failed pin's number is reused by the next one.
                                    If CreateNetPin(sTEMP_Net_ID, NetNameIDs(iHitIndex).iNumberOfPins + 1, oNet, oTextStreamTop, oTextStreamBottom, "TOP", sCommonNet, oCommonNet) = True Then
                                        OutputStatus("Created Top " & oNet.NetName & " Net Pin at node " & oNet.PinName, ResultsObject, oTextStreamTop)
                                        NetNameIDs(iHitIndex).iNumberOfPins = NetNameIDs(iHitIndex).iNumberOfPins + 1
                                    Else
                                        OutputStatus("ERROR Creating Top " & oNet.NetName & " Net at " & oNet.PinName, ResultsObject, oTextStreamTop)
                                        bScanFile = False
                                    End If
                                Else
                                    OutputStatus("Not Created Due To Limit Top " & oNet.NetName & " Net Pin at node " & oNet.PinName, ResultsObject, oTextStreamTop)
                                End If
                            Next

                            ' Stores each top net's final pin count.
                            For i = 0 To NetNameIDs.Length - 1
                                If Not m_WorkstationDB.SetNetNumberOfPins(NetNameIDs(i).sId, NetNameIDs(i).iNumberOfPins) Then
                                    OutputStatus("ERROR Setting Number of Pins Top " & NetNameIDs(i).sNetName & " Net at " & NetNameIDs(i).sId, ResultsObject, oTextStreamTop)
                                    bScanFile = False
                                Else
                                    OutputStatus("Number Of Pins Top " & NetNameIDs(i).sNetName & " Set to " & NetNameIDs(i).iNumberOfPins, ResultsObject, oTextStreamTop)
                                End If
                            Next

                        End If
                    End If
                    'Now Bottom
                    If BottomNets.Count > 0 Then
                        If bCreateBottomSeq = False Then
                            If CreateBottomSequence(oTextStreamBottom, sBottomSequenceID, sSequenceName, False) = False Then
                                OutputStatus("ERROR Creating Bottom Sequence " & sSequenceName & " ID:" & sBottomSequenceID, ResultsObject, , oTextStreamBottom)
                                bScanFile = False
                            Else
                                bCreateBottomSeq = True
                            End If
                        End If

                        If bCreateBottomSeq = True Then
                            NetNameIDs = New NetNameID() {}
                            ' Bottom pass for the single board, with its own table rebuilt empty.
                            For Each oNet In BottomNets
                                System.Windows.Forms.Application.DoEvents()
                                sTEMP_Net_ID = ""
                                FindBottomCommonNet(oNet, oCommonNet)

                                'WS99902 -- calculate net ID only once.
                                For i = 0 To NetNameIDs.Length - 1
                                    If NetNameIDs(i).sNetName = oNet.NetName Then
                                        sTEMP_Net_ID = NetNameIDs(i).sId
                                        Exit For
                                    End If
                                Next

                                If sTEMP_Net_ID = "" Then
                                    'We need to create the net in the board
                                    ReDim Preserve NetNameIDs(NetNameIDs.Length) 'DD1MC-11690

                                    If CreateNetComponent(-1, oNet, oTextStreamTop, oTextStreamBottom, sTopSequenceID, sBottomSequenceID, "BOTTOM", sTEMP_Net_ID, False) = True Then
                                        OutputStatus("Created " & oNet.NetName & " Net in BOTTOM Sequence", ResultsObject, , oTextStreamBottom)
                                    Else
                                        OutputStatus("ERROR Creating " & oNet.NetName, ResultsObject, , oTextStreamBottom)
                                        bScanFile = False
                                    End If
                                    ' For a new name, i is pointed at the slot just added, so both
                                    ' the new-name and repeat-name cases leave i on the current
                                    ' net's entry.
                                    i = NetNameIDs.Length - 1
                                    NetNameIDs(i).sId = sTEMP_Net_ID
                                    NetNameIDs(i).sNetName = oNet.NetName
                                    NetNameIDs(i).iNumberOfPins = 0
                                End If
                                ' Same per-net cap as the top pass, applied through slot i.
                                If NetNameIDs(i).iNumberOfPins < mvarNetNodeLimit Then
                                    If CreateNetPin(sTEMP_Net_ID, NetNameIDs(i).iNumberOfPins + 1, oNet, oTextStreamTop, oTextStreamBottom, "BOTTOM", sCommonNet, oCommonNet) = True Then
                                        OutputStatus("Created Bottom " & oNet.NetName & " Net Pin at node " & oNet.PinName, ResultsObject, , oTextStreamBottom)
                                        NetNameIDs(i).iNumberOfPins = NetNameIDs(i).iNumberOfPins + 1
                                    Else
                                        OutputStatus("ERROR Creating Bottom " & oNet.NetName & " Net at " & oNet.PinName, ResultsObject, , oTextStreamBottom)
                                        bScanFile = False
                                    End If
                                Else
                                    OutputStatus("Not Created Due To Limit Bottom " & oNet.NetName & " Net Pin at node " & oNet.PinName, ResultsObject, , oTextStreamBottom)
                                End If
                            Next
                            ' Writes each bottom net's final pin count; i is free for reuse here
                            ' because the per-net loop is done.
                            For i = 0 To NetNameIDs.Length - 1
                                If Not m_WorkstationDB.SetNetNumberOfPins(NetNameIDs(i).sId, NetNameIDs(i).iNumberOfPins) Then
                                    OutputStatus("ERROR Creating Bottom " & NetNameIDs(i).sNetName & " Net at " & NetNameIDs(i).sId, ResultsObject, , oTextStreamBottom)
                                    bScanFile = False
                                Else
                                    OutputStatus("Number Of Pins Bottom " & NetNameIDs(i).sNetName & " Set to " & NetNameIDs(i).iNumberOfPins, ResultsObject, , oTextStreamBottom)
                                End If
                            Next

                        End If
                    End If
                End If
            End If

        End If

        ' The closing line depends only on the accumulated bScanFile, not on the function's return
        ' value.
        If bScanFile = True Then
            sMessage = "Process Completed Successfully " & Now()
        Else
            sMessage = "Process Completed ** WITH ERRORS ** ! " & Now()
        End If
        ' The closing line is written to the list and to both logs.
        OutputStatus(sMessage, ResultsObject, oTextStreamTop, oTextStreamBottom)

        ' Closing the streams completes the two logs; setting the objects to Nothing afterwards
        ' releases the Scripting runtime objects.
        oTextStreamTop.Close()
        oTextStreamBottom.Close()

        oTextStreamTop = Nothing
        oTextStreamBottom = Nothing
        oFileSystemObject = Nothing
        ' DoEvents lets the form repaint before the modal error dialog appears.
        Application.DoEvents()

        ' The dialog is shown only when some step failed without raising an error; the function
        ' still returns True in that case.
        If bScanFile = False Then DisplayError("SOLRAZO IMPORT", "Errors occurred during import, Check the list and the log files")

        ' Exit Function keeps the normal path from falling through into ErrHandler.
        Exit Function

ErrHandler:
        ' Shows only a fixed title and text, with no detail of the runtime error, and then returns
        ' False.
        DisplayError("SOLRAZO IMPORT", "SOLRAZO File Scan File")
        If oTextStreamTop IsNot Nothing Then oTextStreamTop.Close()
        If oTextStreamBottom IsNot Nothing Then oTextStreamBottom.Close()
        ScanFile = False
    End Function

End Class
