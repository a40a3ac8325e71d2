Partial Friend Class SOLRAZOFile


#Region " File Processing "
    ''' <summary>
    ''' Handles one line of the export and folds it into the running state kept on the instance.
    ''' That state is the counters, the BoardTypes tree, Boards, panel fiducials and holes, scNets
    ''' and the alignment references, and it grows across calls. The caller must therefore pass
    ''' lines in file order: the header first, each BOARD line ahead of its COMP lines, and each
    ''' COMP line ahead of its PIN lines. The result is False after a field-count error or a caught
    ''' exception, and True for skipped, unknown or accepted lines.
    ''' </summary>
    Public Function PreScanLine(ByVal sLine As String, ByVal lLineNumber As Integer) As Boolean
        'purpose: prepare fields for database to store them
        '       No other validation performed here due to multi-threading...
        'inputs: a line of input
        'returns: fields to store, return = true on success
        Dim sFields(-1) As String
        ' PIN, VIA, TESTPOINT, FIDUCIAL, PROBE and HOLE records clear this flag when their
        ' coordinates come out negative.
        Dim bPreScanLine As Boolean = True
        ' After each board search below, this holds the index of the matching BoardTypes entry,
        ' because the loop exits early on a match. When nothing matches, it is left at Count + 1.
        Dim nCtr As Short
        ' Coordinates for TESTPOINT, FIDUCIAL and HOLE records. They come from fields 13 and 14,
        ' falling back to fields 26 and 27.
        Dim dx As Double, dy As Double
        ' Set True by a record's board search when field 2 names a known BoardID. It decides
        ' whether the record is stored under that board.
        Dim bBoardFile As Boolean
        Try
            ' Starts as True. Only the field-count checks and the outer Catch set it to False, and
            ' a count error does not stop the record from being processed below.
            PreScanLine = True
            bBoardFile = False
            ' Echoes the raw line in the shared title label, and Update paints it at once instead
            ' of waiting for the message loop. These are Windows Forms controls, so this call must
            ' come from the thread that owns them.
            modGlobal.glblTitle.Text = sLine
            modGlobal.glblTitle.Update()
            ' Empty lines and any line whose first three characters are EOF are skipped and still
            ' return True.
            If Len(sLine) > 0 And Left(sLine, 3) <> "EOF" Then
                ' SplitLine is expected to fill sFields with the line's fields, with the record
                ' type at index 1, since every case below keys on field 1.
                Call SplitLine(sLine, sFields)
                ' Data records must have upper bound 33, that is indices 0 to 33, while the first
                ' two lines are exempt because the header has its own layout. A short line is only
                ' reported here. The first later read past its end, such as sFields(33), throws
                ' IndexOutOfRangeException, which ends up in the outer Catch.
                If UBound(sFields) <> 33 And lLineNumber > 2 Then
                    ResultsObject.Items.Add("LINE " & lLineNumber & ": Incorrect Number of fields (" & UBound(sFields) & ")")
                    ' Selecting the newest entry keeps the list showing the latest message, and
                    ' Refresh repaints it right away.
                    ResultsObject.SelectedIndex = ResultsObject.Items.Count - 1
                    ResultsObject.Refresh()
                    PreScanLine = False
                End If
                ' Record types not listed here fall through with no action, after the field-count
                ' check above has already run on them.
                Select Case sFields(RecordFields.eRecordID)
                    Case "FILE TYPE"
                        'no action needed
                    Case "SOLRAZO ASCII CAD"
                        'file type - Must be first line !!
                        If UBound(sFields) <> 10 Then
                            ResultsObject.Items.Add("LINE " & lLineNumber & ": Incorrect Number of fields (" & UBound(sFields) & ")")
                            PreScanLine = False
                        End If
                        ' Field 1 is the record type itself, so the header data starts at field 2.
                        ResultsObject.Items.Add("FILE TYPE: " & sFields(InfoFields.eFileType))
                        ResultsObject.Items.Add("PROGRAM: " & sFields(InfoFields.eProgram))
                        ResultsObject.Items.Add("VERSION: " & sFields(InfoFields.eVersion))
                        ResultsObject.Items.Add("PANEL NAME: " & sFields(InfoFields.ePanelName))
                        ResultsObject.Items.Add("FILE NAME: " & sFields(InfoFields.eSourceFileName))
                        ResultsObject.Items.Add("PANEL LENGTH: " & sFields(InfoFields.ePanelLength))
                        ResultsObject.Items.Add("PANEL WIDTH: " & sFields(InfoFields.ePanelWidth))
                        ResultsObject.Items.Add("FILE DATE: " & sFields(InfoFields.eFileDate))
                        ResultsObject.Items.Add("FILE TIME: " & sFields(InfoFields.eFileTime))
                        ResultsObject.Items.Add("UNITS: " & sFields(InfoFields.eUnits))
                        ResultsObject.SelectedIndex = ResultsObject.Items.Count - 1
                        ResultsObject.Refresh()
                        ' These values stay on the instance for the later import. In the BOARD
                        ' case, PanelSizeX and PanelSizeY also decide whether a board's size
                        ' replaces the panel size.
                        SourceFile = sFields(InfoFields.eSourceFileName)
                        PanelName = sFields(InfoFields.ePanelName)
                        PanelSizeX = GetStringValue(sFields(InfoFields.ePanelLength))
                        PanelSizeY = GetStringValue(sFields(InfoFields.ePanelWidth))
                        UnitOfMeasure = sFields(InfoFields.eUnits)
                    Case "RECORD IDENTIFER"
                        'no action needed
                    Case "PIN"
                        ' Both counters go up for every PIN line, even when no board or component
                        ' matches and nothing is stored.
                        PinRecordCount = PinRecordCount + 1
                        TotalFeatures = TotalFeatures + 1
                        ' Linear, 1-based search of BoardTypes for the BoardID in field 2. Entries
                        ' exist only for boards already seen on a BOARD line, so pins for a board
                        ' declared later in the file are not stored.
                        For nCtr = 1 To Me.BoardTypes.Count
                            If Me.BoardTypes(nCtr).BoardID = sFields(RecordFields.eBoardID) Then
                                bBoardFile = True
                                Exit For
                            End If
                        Next
                        ' The component lookup runs only after a board match, because otherwise
                        ' nCtr would point past the end of BoardTypes.
                        If bBoardFile = True Then
                            Try
                                ' Components are keyed by BoardID followed by the designator in
                                ' field 3, the same key the COMP case builds; for board "B1" and
                                ' designator "R5" the key is "B1R5". A missing component leaves
                                ' the pin unstored, whether the lookup returns Nothing or throws.
                                ' That includes COMP records skipped because field 12 was not
                                ' positive.
                                If Not Me.BoardTypes(nCtr).Components(Me.BoardTypes(nCtr).BoardID & sFields(RecordFields.eRefDes)) Is Nothing Then
                                    bBoardFile = True
                                Else
                                    bBoardFile = False
                                End If
                            Catch ex As Exception
                                bBoardFile = False
                            End Try
                            If bBoardFile = True Then
                                ' Field 19 goes first and the designator from field 3 goes second
                                ' to last. The last argument is always an empty string.
                                Me.BoardTypes.Item(nCtr).Components.Item(Me.BoardTypes.Item(nCtr).BoardID & sFields(RecordFields.eRefDes)).Pins.Add _
                                 (sFields(RecordFields.ePinNumber) _
                                 , sFields(RecordFields.eGeometryName) _
                                 , sFields(RecordFields.eRotation) _
                                 , sFields(RecordFields.eComponentside) _
                                 , sFields(RecordFields.ePinName) _
                                 , sFields(RecordFields.ePinAccessSurface) _
                                 , sFields(RecordFields.eNetName) _
                                 , sFields(RecordFields.eNetPotential) _
                                 , sFields(RecordFields.ePinFunction) _
                                 , sFields(RecordFields.ePinDirection) _
                                 , sFields(RecordFields.ePinX) _
                                 , sFields(RecordFields.ePinY) _
                                 , sFields(RecordFields.ePadX) _
                                 , sFields(RecordFields.ePadY) _
                                 , sFields(RecordFields.ePadShape) _
                                 , sFields(RecordFields.ePinTechnology) _
                                 , sFields(RecordFields.eDrillSize) _
                                 , sFields(RecordFields.eComment) _
                                 , sFields(RecordFields.eRefDes) _
                                 , "" _
                                 )
                                ' Non-empty net names are added to scNets, keyed by the name
                                ' itself, and the Contains check means each name is added only
                                ' once.
                                If sFields(RecordFields.eNetName) <> "" Then
                                    If Me.scNets.Contains(sFields(RecordFields.eNetName)) = False Then
                                        scNets.Add(sFields(RecordFields.eNetName), sFields(RecordFields.eNetName))
                                    End If
                                End If
                            End If
                        End If

                        ' Field 33 can tag a record as TopAlign1, TopAlign2, BottomAlign1 or
                        ' BottomAlign2. The m_...Set flags live on the instance and are shared by
                        ' the PIN, VIA, TESTPOINT, FIDUCIAL and HOLE cases, so once a flag is set,
                        ' later records with that tag leave the stored reference alone. PIN
                        ' records take the point from fields 26 and 27, and they capture it even
                        ' when the pin itself was not stored.
                        If m_TopAlign1Set = False Then
                            If sFields(RecordFields.eComment) = "TopAlign1" Then
                                ExportTopAlign1RefDes = sFields(RecordFields.eRefDes)
                                ExportTopAlign1Pin = sFields(RecordFields.ePinNumber)
                                ExportTopAlign1X = GetStringValue(sFields(RecordFields.ePinX))
                                ExportTopAlign1Y = GetStringValue(sFields(RecordFields.ePinY))
                                m_TopAlign1Set = True
                            End If
                        End If
                        If m_TopAlign2Set = False Then
                            If sFields(RecordFields.eComment) = "TopAlign2" Then
                                ExportTopAlign2RefDes = sFields(RecordFields.eRefDes)
                                ExportTopAlign2Pin = sFields(RecordFields.ePinNumber)
                                ExportTopAlign2X = GetStringValue(sFields(RecordFields.ePinX))
                                ExportTopAlign2Y = GetStringValue(sFields(RecordFields.ePinY))
                                m_TopAlign2Set = True
                            End If
                        End If
                        If m_BottomAlign1Set = False Then
                            If sFields(RecordFields.eComment) = "BottomAlign1" Then
                                ExportBottomAlign1RefDes = sFields(RecordFields.eRefDes)
                                ExportBottomAlign1Pin = sFields(RecordFields.ePinNumber)
                                ExportBottomAlign1X = GetStringValue(sFields(RecordFields.ePinX))
                                ExportBottomAlign1Y = GetStringValue(sFields(RecordFields.ePinY))
                                m_BottomAlign1Set = True
                            End If
                        End If
                        If m_BottomAlign2Set = False Then
                            If sFields(RecordFields.eComment) = "BottomAlign2" Then
                                ExportBottomAlign2RefDes = sFields(RecordFields.eRefDes)
                                ExportBottomAlign2Pin = sFields(RecordFields.ePinNumber)
                                ExportBottomAlign2X = GetStringValue(sFields(RecordFields.ePinX))
                                ExportBottomAlign2Y = GetStringValue(sFields(RecordFields.ePinY))
                                m_BottomAlign2Set = True
                            End If
                        End If
                        ' A negative X or Y in fields 26 or 27 only clears bPreScanLine. The pin
                        ' has already been stored and PreScanLine is not changed.
                        If GetStringValue(sFields(RecordFields.ePinX)) < 0 Or GetStringValue(sFields(RecordFields.ePinY)) < 0 Then
                            bPreScanLine = False
                        End If
                    ' Vias add to ViaRecordCount only. Unlike pins and test points, they do not
                    ' increase TotalFeatures.
                    Case "VIA"
                        ViaRecordCount = ViaRecordCount + 1
                        For nCtr = 1 To Me.BoardTypes.Count
                            If Me.BoardTypes(nCtr).BoardID = sFields(RecordFields.eBoardID) Then
                                bBoardFile = True
                                Exit For
                            End If
                        Next
                        If bBoardFile = True Then
                            ' There is no component check, so a via needs only its board to exist.
                            ' It is stored with the same argument layout as a pin.
                            Me.BoardTypes.Item(nCtr).Vias.Add _
                            (sFields(RecordFields.ePinNumber) _
                            , sFields(RecordFields.eGeometryName) _
                            , sFields(RecordFields.eRotation) _
                            , sFields(RecordFields.eComponentside) _
                            , sFields(RecordFields.ePinName) _
                            , sFields(RecordFields.ePinAccessSurface) _
                            , sFields(RecordFields.eNetName) _
                            , sFields(RecordFields.eNetPotential) _
                            , sFields(RecordFields.ePinFunction) _
                            , sFields(RecordFields.ePinDirection) _
                            , sFields(RecordFields.ePinX) _
                            , sFields(RecordFields.ePinY) _
                            , sFields(RecordFields.ePadX) _
                            , sFields(RecordFields.ePadY) _
                            , sFields(RecordFields.ePadShape) _
                            , sFields(RecordFields.ePinTechnology) _
                            , sFields(RecordFields.eDrillSize) _
                            , sFields(RecordFields.eComment) _
                            , sFields(RecordFields.eRefDes) _
                            , "" _
                            )
                            ' Via nets go into the same scNets list as pin nets.
                            If sFields(RecordFields.eNetName) <> "" Then
                                If Me.scNets.Contains(sFields(RecordFields.eNetName)) = False Then
                                    scNets.Add(sFields(RecordFields.eNetName), sFields(RecordFields.eNetName))
                                End If
                            End If
                        End If
                        ' Vias share the alignment flags with the other record kinds and, like
                        ' pins, read the point from fields 26 and 27.
                        If m_TopAlign1Set = False Then
                            If sFields(RecordFields.eComment) = "TopAlign1" Then
                                ExportTopAlign1RefDes = sFields(RecordFields.eRefDes)
                                ExportTopAlign1Pin = sFields(RecordFields.ePinNumber)
                                ExportTopAlign1X = GetStringValue(sFields(RecordFields.ePinX))
                                ExportTopAlign1Y = GetStringValue(sFields(RecordFields.ePinY))
                                m_TopAlign1Set = True
                            End If
                        End If
                        If m_TopAlign2Set = False Then
                            If sFields(RecordFields.eComment) = "TopAlign2" Then
                                ExportTopAlign2RefDes = sFields(RecordFields.eRefDes)
                                ExportTopAlign2Pin = sFields(RecordFields.ePinNumber)
                                ExportTopAlign2X = GetStringValue(sFields(RecordFields.ePinX))
                                ExportTopAlign2Y = GetStringValue(sFields(RecordFields.ePinY))
                                m_TopAlign2Set = True
                            End If
                        End If
                        If m_BottomAlign1Set = False Then
                            If sFields(RecordFields.eComment) = "BottomAlign1" Then
                                ExportBottomAlign1RefDes = sFields(RecordFields.eRefDes)
                                ExportBottomAlign1Pin = sFields(RecordFields.ePinNumber)
                                ExportBottomAlign1X = GetStringValue(sFields(RecordFields.ePinX))
                                ExportBottomAlign1Y = GetStringValue(sFields(RecordFields.ePinY))
                                m_BottomAlign1Set = True
                            End If
                        End If
                        If m_BottomAlign2Set = False Then
                            If sFields(RecordFields.eComment) = "BottomAlign2" Then
                                ExportBottomAlign2RefDes = sFields(RecordFields.eRefDes)
                                ExportBottomAlign2Pin = sFields(RecordFields.ePinNumber)
                                ExportBottomAlign2X = GetStringValue(sFields(RecordFields.ePinX))
                                ExportBottomAlign2Y = GetStringValue(sFields(RecordFields.ePinY))
                                m_BottomAlign2Set = True
                            End If
                        End If
                        ' Same negative-coordinate check as for pins, done after the via has been
                        ' stored.
                        If GetStringValue(sFields(RecordFields.ePinX)) < 0 Or GetStringValue(sFields(RecordFields.ePinY)) < 0 Then
                            bPreScanLine = False
                        End If
                    Case "COMP"
                        ComponentRecordCount = ComponentRecordCount + 1
                        ' A board qualifies only when its BoardID equals field 2 and field 12,
                        ' read with Val and rounded by CInt, is above zero. Otherwise the search
                        ' goes on through the remaining entries. For example, "2" gives 2 and the
                        ' component is added, "0.4" gives 0 and it is skipped, and "0.5" also
                        ' gives 0 because CInt rounds halves to even.
                        For nCtr = 1 To Me.BoardTypes.Count
                            If Me.BoardTypes(nCtr).BoardID = sFields(RecordFields.eBoardID) Then
                                If CInt(Val(sFields(RecordFields.eNumberOfPins))) > 0 Then
                                    bBoardFile = True
                                    Exit For
                                End If
                            End If
                        Next
                        ' When no board qualified, nCtr is Count + 1 and nothing is added, so
                        ' every later PIN line for this designator is dropped as well.
                        If bBoardFile = True Then
                            ' Each component gets its own empty Pins collection, which the PIN
                            ' case fills later.
                            Dim newComponent As Pins = New Pins
                            ' The last argument is the key BoardID & designator that the PIN case
                            ' rebuilds to find this component, so two COMP lines with the same
                            ' board and designator produce the same key.
                            Dim objNewComponent As SOLRAZOComponent = _
                            Me.BoardTypes.Item(nCtr).Components.Add _
                            (newComponent _
                            , sFields(RecordFields.eRefDes) _
                            , sFields(RecordFields.eComponentType) _
                            , sFields(RecordFields.eGeometryName) _
                            , sFields(RecordFields.ePartNumber) _
                            , sFields(RecordFields.eBoundaryScan) _
                            , sFields(RecordFields.eComponentPackage) _
                            , sFields(RecordFields.eComponentValue) _
                            , sFields(RecordFields.eComponentPTol) _
                            , sFields(RecordFields.eComponentNTol) _
                            , sFields(RecordFields.eNumberOfPins) _
                            , sFields(RecordFields.eCenterX) _
                            , sFields(RecordFields.eCenterY) _
                            , sFields(RecordFields.eRotation) _
                            , sFields(RecordFields.eComponentside) _
                            , sFields(RecordFields.eComponentHeight) _
                            , sFields(RecordFields.eComponentTest) _
                            , sFields(RecordFields.eComment) _
                            , Me.BoardTypes(nCtr).BoardID & sFields(RecordFields.eRefDes) _
                            )
                        End If
                    Case "BOARD"
                        'board record
                        ResultsObject.Items.Add("BOARD: " & sFields(RecordFields.eBoardID) & " : " & sFields(RecordFields.eRefDes))
                        ResultsObject.SelectedIndex = ResultsObject.Items.Count - 1
                        BoardRecordCount = BoardRecordCount + 1
                        'assign values to BoardID and Revision
                        Me.Boards.Add(GetStringValue(sFields(RecordFields.eCenterX)) _
                        , sFields(RecordFields.eBoardID) _
                        , sFields(RecordFields.eRefDes) _
                        , GetStringValue(sFields(RecordFields.eCenterY)) _
                        , GetStringValue(sFields(RecordFields.eRotation)) _
                        , sFields(RecordFields.eComponentside) _
                        , GetStringValue(sFields(RecordFields.ePadX)) _
                        , GetStringValue(sFields(RecordFields.ePadY)) _
                        , "" _
                        )
                        'added for miscellaneous files where no panel info then sets Panel size to board
                        If PanelSizeX = 0 Or PanelSizeY = 0 Then
                            ' Boards is read back by BoardRecordCount, which assumes one Boards
                            ' entry per BOARD line counted here, in the same order. Each BOARD
                            ' line overwrites both panel sizes while either one is still zero. For
                            ' example, a 0 x 0 header followed by a 100 x 80 board gives a 100 x
                            ' 80 panel, and a second board then leaves it alone.
                            PanelSizeX = Me.Boards.Item(BoardRecordCount).XSize
                            PanelSizeY = Me.Boards.Item(BoardRecordCount).YSize
                        End If
                        'create instances of classes on first pass so when data is
                        'imported fast every thing is ready
                        bBoardFile = False
                        ' Several BOARD lines may share a BoardID. Only the first creates a
                        ' BoardTypes entry, so all records for that ID collect under one entry
                        ' with its own empty Components, Vias, TestPoints, Probes, Fiducials and
                        ' Holes collections.
                        For nCtr = 1 To Me.BoardTypes.Count
                            If Me.BoardTypes(nCtr).BoardID = sFields(RecordFields.eBoardID) Then
                                bBoardFile = True
                                Exit For
                            End If
                        Next
                        If bBoardFile = False Then
                            Me.BoardTypes.Add(sFields(RecordFields.eBoardID) _
                            , New Components _
                            , New Vias _
                            , New TestPoints _
                            , New Probes _
                            , New Fiducials _
                            , New Holes _
                            , "" _
                            )
                        End If
                        ' This message appears once per BOARD line, after the board is registered,
                        ' and Refresh paints it before the entity lines that follow.
                        ResultsObject.Items.Add("Processing Board Entities, This may take several minutes...")
                        ResultsObject.SelectedIndex = ResultsObject.Items.Count - 1
                        ResultsObject.Refresh()
                    Case "TESTPOINT"
                        ' Test points count toward TotalFeatures, as pins do.
                        TestPointRecordCount = TestPointRecordCount + 1
                        TotalFeatures = TotalFeatures + 1
                        For nCtr = 1 To Me.BoardTypes.Count
                            If Me.BoardTypes(nCtr).BoardID = sFields(RecordFields.eBoardID) Then
                                bBoardFile = True
                                Exit For
                            End If
                        Next
                        If bBoardFile = True Then
                            ' A test point needs only its board, not a component, and it uses the
                            ' same argument layout as a pin.
                            Me.BoardTypes.Item(nCtr).TestPoints.Add _
                            (sFields(RecordFields.ePinNumber) _
                            , sFields(RecordFields.eGeometryName) _
                            , sFields(RecordFields.eRotation) _
                            , sFields(RecordFields.eComponentside) _
                            , sFields(RecordFields.ePinName) _
                            , sFields(RecordFields.ePinAccessSurface) _
                            , sFields(RecordFields.eNetName) _
                            , sFields(RecordFields.eNetPotential) _
                            , sFields(RecordFields.ePinFunction) _
                            , sFields(RecordFields.ePinDirection) _
                            , sFields(RecordFields.ePinX) _
                            , sFields(RecordFields.ePinY) _
                            , sFields(RecordFields.ePadX) _
                            , sFields(RecordFields.ePadY) _
                            , sFields(RecordFields.ePadShape) _
                            , sFields(RecordFields.ePinTechnology) _
                            , sFields(RecordFields.eDrillSize) _
                            , sFields(RecordFields.eComment) _
                            , sFields(RecordFields.eRefDes) _
                            , "" _
                            )
                            ' Test point nets go into scNets like pin and via nets.
                            If sFields(RecordFields.eNetName) <> "" Then
                                If Me.scNets.Contains(sFields(RecordFields.eNetName)) = False Then
                                    scNets.Add(sFields(RecordFields.eNetName), sFields(RecordFields.eNetName))
                                End If
                            End If
                        End If
                        ' Fields 13 and 14 take priority, and a zero or non-numeric value, for
                        ' which Val returns 0, falls back to fields 26 and 27. For example, field
                        ' 13 "0" with field 26 "12.5" gives dx = 12.5, while field 13 "3" gives dx
                        ' = 3 whatever field 26 holds.
                        dx = Val(sFields(RecordFields.eCenterX))
                        If dx = 0 Then
                            dx = Val(sFields(RecordFields.ePinX))
                        End If
                        dy = Val(sFields(RecordFields.eCenterY))
                        If dy = 0 Then
                            dy = Val(sFields(RecordFields.ePinY))
                        End If
                        ' The alignment point here is dx, dy, rather than fields 26 and 27 as in
                        ' the PIN and VIA cases.
                        If m_TopAlign1Set = False Then
                            If sFields(RecordFields.eComment) = "TopAlign1" Then
                                ExportTopAlign1RefDes = sFields(RecordFields.eRefDes)
                                ExportTopAlign1Pin = sFields(RecordFields.ePinNumber)
                                ExportTopAlign1X = dx
                                ExportTopAlign1Y = dy
                                m_TopAlign1Set = True
                            End If
                        End If
                        If m_TopAlign2Set = False Then
                            If sFields(RecordFields.eComment) = "TopAlign2" Then
                                ExportTopAlign2RefDes = sFields(RecordFields.eRefDes)
                                ExportTopAlign2Pin = sFields(RecordFields.ePinNumber)
                                ExportTopAlign2X = dx
                                ExportTopAlign2Y = dy
                                m_TopAlign2Set = True
                            End If
                        End If
                        If m_BottomAlign1Set = False Then
                            If sFields(RecordFields.eComment) = "BottomAlign1" Then
                                ExportBottomAlign1RefDes = sFields(RecordFields.eRefDes)
                                ExportBottomAlign1Pin = sFields(RecordFields.ePinNumber)
                                ExportBottomAlign1X = dx
                                ExportBottomAlign1Y = dy
                                m_BottomAlign1Set = True
                            End If
                        End If
                        If m_BottomAlign2Set = False Then
                            If sFields(RecordFields.eComment) = "BottomAlign2" Then
                                ExportBottomAlign2RefDes = sFields(RecordFields.eRefDes)
                                ExportBottomAlign2Pin = sFields(RecordFields.ePinNumber)
                                ExportBottomAlign2X = dx
                                ExportBottomAlign2Y = dy
                                m_BottomAlign2Set = True
                            End If
                        End If
                        ' The negative check uses the same dx, dy, so a negative field 13 counts
                        ' even when field 26 is positive.
                        If dx < 0 Or dy < 0 Then
                            bPreScanLine = False
                        End If
                    Case "FIDUCIAL"
                        FiducialRecordCount = FiducialRecordCount + 1
                        For nCtr = 1 To Me.BoardTypes.Count
                            If Me.BoardTypes(nCtr).BoardID = sFields(RecordFields.eBoardID) Then
                                bBoardFile = True
                                Exit For
                            End If
                        Next
                        ' A fiducial whose field 2 matches no board is treated as panel-level and
                        ' goes to PanelFiducials instead of being dropped. Fiducials add nothing
                        ' to scNets.
                        If bBoardFile = True Then
                            Me.BoardTypes.Item(nCtr).Fiducials.Add _
                            (sFields(RecordFields.ePinNumber) _
                            , sFields(RecordFields.eGeometryName) _
                            , sFields(RecordFields.eRotation) _
                            , sFields(RecordFields.eComponentside) _
                            , sFields(RecordFields.ePinName) _
                            , sFields(RecordFields.ePinAccessSurface) _
                            , sFields(RecordFields.eNetName) _
                            , sFields(RecordFields.eNetPotential) _
                            , sFields(RecordFields.ePinFunction) _
                            , sFields(RecordFields.ePinDirection) _
                            , sFields(RecordFields.ePinX) _
                            , sFields(RecordFields.ePinY) _
                            , sFields(RecordFields.ePadX) _
                            , sFields(RecordFields.ePadY) _
                            , sFields(RecordFields.ePadShape) _
                            , sFields(RecordFields.ePinTechnology) _
                            , sFields(RecordFields.eDrillSize) _
                            , sFields(RecordFields.eComment) _
                            , sFields(RecordFields.eRefDes) _
                            , "" _
                            )
                        Else
                            ' PanelFiducials gets exactly the same arguments as a board's
                            ' Fiducials collection.
                            Me.PanelFiducials.Add _
                            (sFields(RecordFields.ePinNumber) _
                            , sFields(RecordFields.eGeometryName) _
                            , sFields(RecordFields.eRotation) _
                            , sFields(RecordFields.eComponentside) _
                            , sFields(RecordFields.ePinName) _
                            , sFields(RecordFields.ePinAccessSurface) _
                            , sFields(RecordFields.eNetName) _
                            , sFields(RecordFields.eNetPotential) _
                            , sFields(RecordFields.ePinFunction) _
                            , sFields(RecordFields.ePinDirection) _
                            , sFields(RecordFields.ePinX) _
                            , sFields(RecordFields.ePinY) _
                            , sFields(RecordFields.ePadX) _
                            , sFields(RecordFields.ePadY) _
                            , sFields(RecordFields.ePadShape) _
                            , sFields(RecordFields.ePinTechnology) _
                            , sFields(RecordFields.eDrillSize) _
                            , sFields(RecordFields.eComment) _
                            , sFields(RecordFields.eRefDes) _
                            , "" _
                            )
                        End If
                        ' Same coordinate fallback as for test points: fields 13 and 14 first,
                        ' then 26 and 27 when those read as zero.
                        dx = Val(sFields(RecordFields.eCenterX))
                        If dx = 0 Then
                            dx = Val(sFields(RecordFields.ePinX))
                        End If
                        dy = Val(sFields(RecordFields.eCenterY))
                        If dy = 0 Then
                            dy = Val(sFields(RecordFields.ePinY))
                        End If
                        If m_TopAlign1Set = False Then
                            If sFields(RecordFields.eComment) = "TopAlign1" Then
                                ExportTopAlign1RefDes = sFields(RecordFields.eRefDes)
                                ExportTopAlign1Pin = sFields(RecordFields.ePinNumber)
                                ExportTopAlign1X = dx
                                ExportTopAlign1Y = dy
                                m_TopAlign1Set = True
                            End If
                        End If
                        If m_TopAlign2Set = False Then
                            If sFields(RecordFields.eComment) = "TopAlign2" Then
                                ExportTopAlign2RefDes = sFields(RecordFields.eRefDes)
                                ExportTopAlign2Pin = sFields(RecordFields.ePinNumber)
                                ExportTopAlign2X = dx
                                ExportTopAlign2Y = dy
                                m_TopAlign2Set = True
                            End If
                        End If
                        ' Written as one AndAlso condition, this behaves the same as the nested
                        ' checks around it.
                        If sFields(RecordFields.eComment) = "BottomAlign1" AndAlso m_BottomAlign1Set = False Then
                            ExportBottomAlign1RefDes = sFields(RecordFields.eRefDes)
                            ExportBottomAlign1Pin = sFields(RecordFields.ePinNumber)
                            ExportBottomAlign1X = dx
                            ExportBottomAlign1Y = dy
                            m_BottomAlign1Set = True
                        End If
                        If m_BottomAlign2Set = False Then
                            If sFields(RecordFields.eComment) = "BottomAlign2" Then
                                ExportBottomAlign2RefDes = sFields(RecordFields.eRefDes)
                                ExportBottomAlign2Pin = sFields(RecordFields.ePinNumber)
                                ExportBottomAlign2X = dx
                                ExportBottomAlign2Y = dy
                                m_BottomAlign2Set = True
                            End If
                        End If
                        If dx < 0 Or dy < 0 Then
                            bPreScanLine = False
                        End If
                    Case "PROBE"
                        ' Probes add to ProbeRecordCount only and never set alignment references.
                        ProbeRecordCount = ProbeRecordCount + 1
                        For nCtr = 1 To Me.BoardTypes.Count
                            If Me.BoardTypes(nCtr).BoardID = sFields(RecordFields.eBoardID) Then
                                bBoardFile = True
                                Exit For
                            End If
                        Next
                        'if probe x and y value are 0 then don't add to probes
                        If GetStringValue(sFields(RecordFields.ePinX)) = 0 And GetStringValue(sFields(RecordFields.ePinY)) = 0 Then
                            bBoardFile = False
                        End If
                        If bBoardFile = True Then
                            Me.BoardTypes.Item(nCtr).Probes.Add _
                            (sFields(RecordFields.ePinNumber) _
                            , sFields(RecordFields.eGeometryName) _
                            , sFields(RecordFields.eRotation) _
                            , sFields(RecordFields.eComponentside) _
                            , sFields(RecordFields.ePinName) _
                            , sFields(RecordFields.ePinAccessSurface) _
                            , sFields(RecordFields.eNetName) _
                            , sFields(RecordFields.eNetPotential) _
                            , sFields(RecordFields.ePinFunction) _
                            , sFields(RecordFields.ePinDirection) _
                            , sFields(RecordFields.ePinX) _
                            , sFields(RecordFields.ePinY) _
                            , sFields(RecordFields.ePadX) _
                            , sFields(RecordFields.ePadY) _
                            , sFields(RecordFields.ePadShape) _
                            , sFields(RecordFields.ePinTechnology) _
                            , sFields(RecordFields.eDrillSize) _
                            , sFields(RecordFields.eComment) _
                            , sFields(RecordFields.eRefDes) _
                            , "" _
                            )
                            ' Probe nets go into scNets like pin, via and test point nets. Holes
                            ' and fiducials add none.
                            If sFields(RecordFields.eNetName) <> "" Then
                                If Me.scNets.Contains(sFields(RecordFields.eNetName)) = False Then
                                    scNets.Add(sFields(RecordFields.eNetName), sFields(RecordFields.eNetName))
                                End If
                            End If
                        End If
                        ' Same negative check as for pins, applied whether or not the probe was
                        ' stored.
                        If GetStringValue(sFields(RecordFields.ePinX)) < 0 Or GetStringValue(sFields(RecordFields.ePinY)) < 0 Then
                            bPreScanLine = False
                        End If
                    Case "HOLE"
                        ' The Align1 and Align2 tags store the hole's designator with no once-only
                        ' flag, so the last such hole in the file wins. Holes update no record
                        ' counter.
                        If sFields(RecordFields.eComment) = "Align1" Then
                            AlignPin1 = sFields(RecordFields.eRefDes)
                        End If
                        If sFields(RecordFields.eComment) = "Align2" Then
                            AlignPin2 = sFields(RecordFields.eRefDes)
                        End If
                        For nCtr = 1 To Me.BoardTypes.Count
                            If Me.BoardTypes(nCtr).BoardID = sFields(RecordFields.eBoardID) Then
                                bBoardFile = True
                                Exit For
                            End If
                        Next
                        If bBoardFile = True Then
                            ' Holes pass an empty string where the other record kinds pass field
                            ' 33, so the tag is not kept on the stored hole.
                            Me.BoardTypes.Item(nCtr).Holes.Add _
                            (sFields(RecordFields.ePinNumber) _
                            , sFields(RecordFields.eGeometryName) _
                            , sFields(RecordFields.eRotation) _
                            , sFields(RecordFields.eComponentside) _
                            , sFields(RecordFields.ePinName) _
                            , sFields(RecordFields.ePinAccessSurface) _
                            , sFields(RecordFields.eNetName) _
                            , sFields(RecordFields.eNetPotential) _
                            , sFields(RecordFields.ePinFunction) _
                            , sFields(RecordFields.ePinDirection) _
                            , sFields(RecordFields.ePinX) _
                            , sFields(RecordFields.ePinY) _
                            , sFields(RecordFields.ePadX) _
                            , sFields(RecordFields.ePadY) _
                            , sFields(RecordFields.ePadShape) _
                            , sFields(RecordFields.ePinTechnology) _
                            , sFields(RecordFields.eDrillSize) _
                            , "" _
                            , sFields(RecordFields.eRefDes) _
                            , "" _
                            )
                        Else
                            ' A hole on no known board goes to PanelHoles with the same arguments,
                            ' including the empty string in place of field 33.
                            Me.PanelHoles.Add _
                            (sFields(RecordFields.ePinNumber) _
                            , sFields(RecordFields.eGeometryName) _
                            , sFields(RecordFields.eRotation) _
                            , sFields(RecordFields.eComponentside) _
                            , sFields(RecordFields.ePinName) _
                            , sFields(RecordFields.ePinAccessSurface) _
                            , sFields(RecordFields.eNetName) _
                            , sFields(RecordFields.eNetPotential) _
                            , sFields(RecordFields.ePinFunction) _
                            , sFields(RecordFields.ePinDirection) _
                            , sFields(RecordFields.ePinX) _
                            , sFields(RecordFields.ePinY) _
                            , sFields(RecordFields.ePadX) _
                            , sFields(RecordFields.ePadY) _
                            , sFields(RecordFields.ePadShape) _
                            , sFields(RecordFields.ePinTechnology) _
                            , sFields(RecordFields.eDrillSize) _
                            , "" _
                            , sFields(RecordFields.eRefDes) _
                            , "" _
                            )
                        End If
                        ' Same fallback from fields 13 and 14 to 26 and 27, which feeds both the
                        ' alignment references and the negative check.
                        dx = Val(sFields(RecordFields.eCenterX))
                        If dx = 0 Then
                            dx = Val(sFields(RecordFields.ePinX))
                        End If
                        dy = Val(sFields(RecordFields.eCenterY))
                        If dy = 0 Then
                            dy = Val(sFields(RecordFields.ePinY))
                        End If
                        ' A hole tagged TopAlign1 and so on also sets the shared Export alignment
                        ' values, separately from AlignPin1 and AlignPin2 above.
                        If m_TopAlign1Set = False Then
                            If sFields(RecordFields.eComment) = "TopAlign1" Then
                                ExportTopAlign1RefDes = sFields(RecordFields.eRefDes)
                                ExportTopAlign1Pin = sFields(RecordFields.ePinNumber)
                                ExportTopAlign1X = dx
                                ExportTopAlign1Y = dy
                                m_TopAlign1Set = True
                            End If
                        End If
                        If m_TopAlign2Set = False Then
                            If sFields(RecordFields.eComment) = "TopAlign2" Then
                                ExportTopAlign2RefDes = sFields(RecordFields.eRefDes)
                                ExportTopAlign2Pin = sFields(RecordFields.ePinNumber)
                                ExportTopAlign2X = dx
                                ExportTopAlign2Y = dy
                                m_TopAlign2Set = True
                            End If
                        End If
                        If m_BottomAlign1Set = False Then
                            If sFields(RecordFields.eComment) = "BottomAlign1" Then
                                ExportBottomAlign1RefDes = sFields(RecordFields.eRefDes)
                                ExportBottomAlign1Pin = sFields(RecordFields.ePinNumber)
                                ExportBottomAlign1X = dx
                                ExportBottomAlign1Y = dy
                                m_BottomAlign1Set = True
                            End If
                        End If
                        If m_BottomAlign2Set = False Then
                            If sFields(RecordFields.eComment) = "BottomAlign2" Then
                                ExportBottomAlign2RefDes = sFields(RecordFields.eRefDes)
                                ExportBottomAlign2Pin = sFields(RecordFields.ePinNumber)
                                ExportBottomAlign2X = dx
                                ExportBottomAlign2Y = dy
                                m_BottomAlign2Set = True
                            End If
                        End If
                        ' As in the other cases, a negative coordinate only clears bPreScanLine,
                        ' after the hole has already been stored.
                        If dx < 0 Or dy < 0 Then
                            bPreScanLine = False
                        End If
                End Select
            End If
        Catch ex As Exception
            ' Any exception from an index read, lookup, conversion or add ends up here. It is
            ' reported through modGlobal.DisplayError and the function returns False. Counters and
            ' entries already added earlier in this line's case stay as they are.
            Call modGlobal.DisplayError("SOLRAZO IMPORT", "SOLRAZO File Pre-Scan Line")
            PreScanLine = False
        End Try
    End Function
#End Region

End Class
