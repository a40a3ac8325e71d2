Partial Friend Class SOLRAZOFile

    ''' <summary>
    ''' Returns a board X coordinate in board units, including the panel position and a fixed offset
    ''' chosen by ExportBoardSpacers. The X position is added to the raw value before conversion.
    ''' </summary>
    Public Function ConvertXPosition(ByVal dValue As Double, ByVal sUnitofMeasure As String, ByVal bMirror As Boolean, ByVal dPanelX As Double, ByVal dPanelPositionX As Double, ByVal dPanelPositionY As Double, ByVal dPanelRotation As Double) As Double
        On Error GoTo Err
        'Modified to correct problems created by the board Offset when importing panels and fixture information
        'May need additional testing.
        dValue = dValue + dPanelPositionX

        ' Mirrored (bottom) coordinates keep the shifted value as measured. Unmirrored ones are
        ' measured back from the panel width. For example, if the conversions leave values
        ' unchanged, a panel width of 5000, a value of 900 and a board X position of 100 give 5000
        ' - 1000 = 4000.
        If bMirror Then
            ConvertXPosition = ConvertCoordnate(sUnitofMeasure, m_BoardUnitOfMeasure, dValue)
        Else
            ConvertXPosition = ConvertCoordnate(sUnitofMeasure, m_BoardUnitOfMeasure, dPanelX) - ConvertCoordnate(sUnitofMeasure, m_BoardUnitOfMeasure, dValue)
        End If
        'BoardSpacing
        Dim dBoardSpacingMilKey As Double = ConvertCoordnate("MILS", m_BoardUnitOfMeasure, gcBoardSpacerOffset)
        'Board Offset
        Dim dBoardOffsetMilKey As Double = ConvertCoordnate("MILS", m_BoardUnitOfMeasure, gcAlignCameraOffsetX)

        ' Modes 0 and 1 add only the offset, and modes 2 and 3 add offset plus spacing. Continuing
        ' the example with unchanged units, mode 0 gives 4000 + 2500 = 6500 and mode 2 gives 7300.
        ' Any other mode value adds nothing.
        Select Case Me.ExportBoardSpacers
            Case 0 'No Spaces All Others set to zero
                ConvertXPosition = ConvertXPosition + dBoardOffsetMilKey
            Case 1 'Spaces between Boards'
                ConvertXPosition = ConvertXPosition + dBoardOffsetMilKey
            Case 2 'Spaces between Panels
                ConvertXPosition = ConvertXPosition + dBoardOffsetMilKey + dBoardSpacingMilKey
            Case 3 'Spaces Both
                ConvertXPosition = ConvertXPosition + dBoardOffsetMilKey + dBoardSpacingMilKey
        End Select

        ' Leaves before the error label, so a normal run never shows the error message.
        Exit Function
' On any runtime error the message is shown and the function returns whatever ConvertXPosition
' held at that point. That is 0 if the failure came before the first assignment.
Err:
        DisplayError("SOLRAZO IMPORT", "SOLRAZO File Convert X Position")
    End Function
    ''' <summary>
    ''' Returns a board Y coordinate in board units. The Y position is added first, and the result
    ''' is always measured back from the panel height, with no mirror case.
    ''' </summary>
    Public Function ConvertYPosition(ByVal dValue As Double, ByVal sUnitofMeasure As String, ByVal dPanelSizeY As Double, ByVal dPanelPositionX As Double, ByVal dPanelPositionY As Double, ByVal dPanelRotation As Double) As Double
        On Error GoTo Err
        'Modified to correct problems created by the board Offset when importing panels and fixture information
        'May need additional testing.
        dValue = dValue + dPanelPositionY

        ' With unchanged units, a panel height of 4000, a value of 300 and a board Y position of
        ' 200 give 4000 - 500 = 3500.
        ConvertYPosition = ConvertCoordnate(sUnitofMeasure, m_BoardUnitOfMeasure, dPanelSizeY) - ConvertCoordnate(sUnitofMeasure, m_BoardUnitOfMeasure, dValue)
        'This only handles the default orientation originY on top
        'BoardSpacing
        Dim dBoardSpacingMilKey As Double = ConvertCoordnate("MILS", m_BoardUnitOfMeasure, gcBoardSpacerOffset)
        'Board Offset
        Dim dBoardOffsetMilKey As Double = ConvertCoordnate("MILS", m_BoardUnitOfMeasure, gcAlignCameraOffsetY)

        ' Unlike X, Y receives the spacing only in mode 3. Modes 0, 1 and 2 add just the offset,
        ' so the earlier 3500 becomes 3700 in modes 0 to 2 and 4500 in mode 3.
        Select Case Me.ExportBoardSpacers
            Case 0 'No Spaces All Others set to zero
                ConvertYPosition = ConvertYPosition + dBoardOffsetMilKey
            Case 1 'Spaces between Boards'
                ConvertYPosition = ConvertYPosition + dBoardOffsetMilKey
            Case 2 'Spaces between Panels
                ConvertYPosition = ConvertYPosition + dBoardOffsetMilKey
            Case 3 'Spaces Both
                ConvertYPosition = ConvertYPosition + dBoardOffsetMilKey + dBoardSpacingMilKey
        End Select
        ' Skips the error handler on success, as in ConvertXPosition.
        Exit Function
' On failure the message is shown and the partial result, or 0, is returned.
Err:
        DisplayError("SOLRAZO IMPORT", "SOLRAZO File Convert Y Position")
    End Function
    ''' <summary>
    ''' Builds one Components row for a testable component, writes a summary to the side's log and
    ''' inserts the row through the workstation database. It returns True when the insert path
    ''' completes, and False when the component is not marked for test, the database reports id -1,
    ''' or anything throws. The new id is handed back through sComponentId.
    ''' </summary>
    Public Function CreateComponent(ByRef iBoardNumber As Short, ByRef sTopSequenceName As String, ByRef sBottomSequenceName As String, ByRef cComponent As SOLRAZOComponent, ByRef tsTopLog As Scripting.TextStream, ByRef tsBottomLog As Scripting.TextStream, ByRef sTopSequenceID As String, ByRef sBottomSequenceId As String, ByRef sSide As String, ByRef sComponentId As String, ByVal bMultipleBoards As Boolean) As Boolean
        ' Declared outside the Try so the Catch block can assign it. It points at one of the two
        ' side logs passed in, and is not opened or closed here.
        Dim tsLog As Scripting.TextStream
        Try
            Dim iCount As Integer
            Dim dToleranceMils As Double
            Dim sOption As String
            Dim sOptions() As String
            Dim vToleranceMils As String
            Dim vValue() As Object
            ' The test flag is compared case-sensitively with the exact text TRUE. Any other value
            ' skips the whole method and reaches the final Return False.
            If cComponent.Test = "TRUE" Then
                'load user-made default options
                sOption = m_WorkstationDB.GetRegistrySetting("Options\Component", "Options")
                'if user has previously used the function
                If sOption <> "" Then
                    'put options into array
                    sOptions = Split(sOption, vbTab)
                Else 'user has not used the program before, set to default values
                    ' ReDim with upper bound 10 gives eleven elements. Only the ones read later
                    ' get defaults, and the rest stay Nothing.
                    ReDim sOptions(10)
                    sOptions(3) = "0"
                    sOptions(4) = "Recheck"
                    sOptions(5) = "None"
                    sOptions(6) = "True"
                    sOptions(7) = "False"
                    sOptions(9) = "3"
                    sOptions(10) = "100"
                End If
                ' The row array is sized from the table's column count, but indexes up to 32 are
                ' written below. The Components table must therefore have at least 33 columns, or
                ' the write throws into the Catch.
                ReDim vValue(m_WorkstationDB.GetColumnCount("Components") - 1)
                vValue(0) = Nothing
                If sSide = "TOP" Then
                    tsLog = tsTopLog
                    ' The sequence id arrives as text and is converted with CLng. Non-numeric text
                    ' throws and the component is not added.
                    vValue(1) = CLng(sTopSequenceID)
                Else
                    tsLog = tsBottomLog
                    vValue(1) = CLng(sBottomSequenceId)
                End If
                ' With several boards the reference designator is prefixed with B and the board
                ' number, so R15 on board 2 becomes B2R15. The same name goes to both the log and
                ' column 2, keeping names distinct across boards.
                If bMultipleBoards = True Then
                    tsLog.WriteLine("Component: B" & iBoardNumber & cComponent.RefDes)
                    vValue(2) = "B" & iBoardNumber & cComponent.RefDes
                Else
                    tsLog.WriteLine("Component: " & cComponent.RefDes)
                    vValue(2) = cComponent.RefDes
                End If
                vValue(3) = cComponent.DeviceClass
                tsLog.WriteLine("  Type: " & cComponent.DeviceClass)
                vValue(4) = cComponent.PartNumber
                tsLog.WriteLine("  Replacement: " & cComponent.PartNumber)
                vValue(5) = ""
                vValue(6) = "Multi"
                vValue(7) = cComponent.PartNumber
                tsLog.WriteLine("  Part Number: " & cComponent.PartNumber)
                vValue(8) = cComponent.Package
                tsLog.WriteLine("  Part Package: " & cComponent.Package)
                ' Option 5 defaults to None when no saved options exist.
                vValue(9) = sOptions(5)
                vValue(10) = cComponent.NumberOfPins
                tsLog.WriteLine("  Number Of Pins: " & cComponent.NumberOfPins)
                vValue(11) = "Prober"
                ' Option 4 defaults to Recheck.
                vValue(12) = sOptions(4)
                ' The option string is compared with integer cases, so VB converts the text to a
                ' number first. Text 2 selects 24 mils, any number outside 0 to 3 selects 0, and
                ' non-numeric text throws.
                Select Case sOptions(3)
                    Case 0
                        dToleranceMils = 8
                    Case 1
                        dToleranceMils = 16
                    Case 2
                        dToleranceMils = 24
                    Case 3
                        dToleranceMils = 48
                    Case Else
                        dToleranceMils = 0
                End Select
                ' The tolerance is picked in mils and then converted to board units, matching the
                ' coordinates.
                dToleranceMils = ConvertCoordnate("MILS", m_BoardUnitOfMeasure, dToleranceMils)
                ' Stored as text with up to five decimals and no trailing zeros. A converted 0.024
                ' becomes 0.024, and 24 becomes 24 with no decimal point.
                vToleranceMils = Format(dToleranceMils, "0.#####")
                vValue(13) = vToleranceMils
                ' Columns 14 and 15 take options 7 and 6 in that reversed order. With defaults
                ' they are False and True. CBool throws on text that is not a Boolean or a number.
                vValue(14) = CBool(sOptions(7))
                vValue(15) = CBool(sOptions(6))
                vValue(16) = cComponent.Value
                tsLog.WriteLine("  Value: " & cComponent.Value)
                vValue(17) = cComponent.PTol
                vValue(18) = cComponent.NTol
                ' Val reads only a leading number, so 100 gives 100 and non-numeric text gives 0
                ' instead of throwing. Column 19 takes option 10 and column 20 takes option 9.
                vValue(19) = CInt(Val(sOptions(10)))
                vValue(20) = CInt(Val(sOptions(9)))
                ' Bottom components pass mirror True, as their pins and the net builders do.
                ' Boards(iBoardNumber) must exist, or the lookup throws.
                If sSide = "TOP" Then
                    vValue(21) = ConvertXPosition(GetStringValue(cComponent.XLoc), Me.UnitOfMeasure, False, Me.PanelSizeX, Me.Boards(iBoardNumber).XLocation, Me.Boards(iBoardNumber).YLocation, Me.Boards(iBoardNumber).Rotation)
                    vValue(22) = ConvertYPosition(GetStringValue(cComponent.YLoc), Me.UnitOfMeasure, Me.PanelSizeY, Me.Boards(iBoardNumber).XLocation, Me.Boards(iBoardNumber).YLocation, Me.Boards(iBoardNumber).Rotation)
                    vValue(23) = 0
                Else
                    ' Modify to correct problems created by the board Offset when importing panels and fixture information
                    vValue(21) = ConvertXPosition(GetStringValue(cComponent.XLoc), Me.UnitOfMeasure, True, Me.PanelSizeX, Me.Boards(iBoardNumber).XLocation, Me.Boards(iBoardNumber).YLocation, Me.Boards(iBoardNumber).Rotation)
                    vValue(22) = ConvertYPosition(GetStringValue(cComponent.YLoc), Me.UnitOfMeasure, Me.PanelSizeY, Me.Boards(iBoardNumber).XLocation, Me.Boards(iBoardNumber).YLocation, Me.Boards(iBoardNumber).Rotation)
                    vValue(23) = 0
                End If
                ' Order numbers are per side and cumulative, so the third top component added in a
                ' run gets 3, even if bottom components were added between them.
                If sSide = "TOP" Then
                    m_TopComponentOrderNumber += 1
                    vValue(24) = m_TopComponentOrderNumber
                Else
                    m_BottomComponentOrderNumber += 1
                    vValue(24) = m_BottomComponentOrderNumber
                End If
                vValue(25) = "Component"
                vValue(26) = DBNull.Value
                vValue(27) = DBNull.Value
                vValue(28) = False
                vValue(29) = ""
                vValue(30) = ""
                vValue(31) = ""
                vValue(32) = True
                ' Only a return of 0 from AddComponent is examined. Any other return still ends in
                ' True, with sComponentId left as passed in.
                If m_WorkstationDB.AddComponent(vValue, iCount) = 0 Then
                    ' iCount is passed to AddComponent, and its value afterwards is used as the
                    ' component id.
                    sComponentId = iCount.ToString
                    m_PinOrderNumber = 0
                    ' An id of -1 means no row was created. The failure is logged under the same
                    ' name form used above, and False tells the caller to skip the component.
                    If CDbl(sComponentId) = -1 Then
                        If bMultipleBoards = True Then
                            tsLog.WriteLine("Unable to add Component: B" & iBoardNumber & cComponent.RefDes)
                        Else
                            tsLog.WriteLine("Unable to add Component: " & cComponent.RefDes)
                        End If
                        Return False
                    End If
                End If
                Return True
            End If
        Catch ex As Exception
            ' The log is picked again by side because the exception may have been raised before
            ' tsLog was assigned in the Try block.
            If sSide = "TOP" Then
                tsLog = tsTopLog
            Else
                tsLog = tsBottomLog
            End If
            tsLog.WriteLine("SOLRAZO File Create Component: " & ex.Message)
            Return False
        End Try
        ' Reached only when the component is not marked for test.
        Return False
    End Function

    ''' <summary>
    ''' Adds one net entry per probe to TopNets or BottomNets for the requested side. The probe's
    ''' side text is matched case-insensitively, while sSide must be exactly TOP or BOTTOM. BOTH
    ''' probes go to whichever side is being built, and NONE or unrecognised sides are skipped. Any
    ''' exception stops the loop and returns False, leaving entries already added in place.
    ''' </summary>
    Public Function CreateProbeNets(ByRef iBoardNumber As Short, ByRef solrazoProbes As Probes, ByRef sSide As String) As Boolean
        Try
            Dim dXPosition As Double, dYPosition As Double
            ' The loop counter is a Short, so the 1-based probe collection is walked from 1 to
            ' Count. An empty collection adds nothing and still returns True.
            Dim iCount As Short
            Dim sAccessName As String
            For iCount = 1 To solrazoProbes.Count
                ' The access name tags the net entry as a probe, for example PROBE:P12.
                sAccessName = "PROBE:" & solrazoProbes(iCount).RefDes
                Select Case UCase(solrazoProbes(iCount).Side)
                    Case "TOP"
                        If sSide = "TOP" Then
                            ' An empty location is stored as a raw 0, without the panel position
                            ' or offset. A probe with no coordinates therefore lands at the origin
                            ' rather than at the offset board position.
                            If solrazoProbes(iCount).XLoc = "" Then
                                dXPosition = 0
                            Else
                                dXPosition = ConvertXPosition(GetStringValue(solrazoProbes(iCount).XLoc), Me.UnitOfMeasure, False, Me.PanelSizeX, Me.Boards(iBoardNumber).XLocation, Me.Boards(iBoardNumber).YLocation, Me.Boards(iBoardNumber).Rotation)
                            End If
                            If solrazoProbes(iCount).YLoc = "" Then
                                dYPosition = 0
                            Else
                                dYPosition = ConvertYPosition(GetStringValue(solrazoProbes(iCount).YLoc), Me.UnitOfMeasure, Me.PanelSizeY, Me.Boards(iBoardNumber).XLocation, Me.Boards(iBoardNumber).YLocation, Me.Boards(iBoardNumber).Rotation)
                            End If
                            ' The wait cursor is shown only around the list insertion and restored
                            ' right after it.
                            Cursor.Current = Cursors.WaitCursor
                            Me.TopNets.Add(solrazoProbes(iCount).NetName, sAccessName, dXPosition, dYPosition, "")
                            Cursor.Current = Cursors.Default
                        End If
                    Case "BOTTOM"
                        If sSide = "BOTTOM" Then
                            If solrazoProbes(iCount).XLoc = "" Then
                                dXPosition = 0
                            Else
                                ' Bottom-side probes pass mirror True, so X is kept as measured
                                ' plus the board position, rather than measured back from the
                                ' panel width.
                                dXPosition = ConvertXPosition(GetStringValue(solrazoProbes(iCount).XLoc), Me.UnitOfMeasure, True, Me.PanelSizeX, Me.Boards(iBoardNumber).XLocation, Me.Boards(iBoardNumber).YLocation, Me.Boards(iBoardNumber).Rotation)
                            End If
                            If solrazoProbes(iCount).YLoc = "" Then
                                dYPosition = 0
                            Else
                                dYPosition = ConvertYPosition(GetStringValue(solrazoProbes(iCount).YLoc), Me.UnitOfMeasure, Me.PanelSizeY, Me.Boards(iBoardNumber).XLocation, Me.Boards(iBoardNumber).YLocation, Me.Boards(iBoardNumber).Rotation)
                            End If
                            Cursor.Current = Cursors.WaitCursor
                            Me.BottomNets.Add(solrazoProbes(iCount).NetName, sAccessName, dXPosition, dYPosition, "")
                            Cursor.Current = Cursors.Default
                        End If
                    Case "BOTH"
                        ' A BOTH probe is checked against each side in turn. One call adds it to
                        ' only one list, so both lists get it only when the method is called once
                        ' for TOP and once for BOTTOM.
                        If sSide = "TOP" Then
                            If solrazoProbes(iCount).XLoc = "" Then
                                dXPosition = 0
                            Else
                                dXPosition = ConvertXPosition(GetStringValue(solrazoProbes(iCount).XLoc), Me.UnitOfMeasure, False, Me.PanelSizeX, Me.Boards(iBoardNumber).XLocation, Me.Boards(iBoardNumber).YLocation, Me.Boards(iBoardNumber).Rotation)
                            End If
                            If solrazoProbes(iCount).YLoc = "" Then
                                dYPosition = 0
                            Else
                                dYPosition = ConvertYPosition(GetStringValue(solrazoProbes(iCount).YLoc), Me.UnitOfMeasure, Me.PanelSizeY, Me.Boards(iBoardNumber).XLocation, Me.Boards(iBoardNumber).YLocation, Me.Boards(iBoardNumber).Rotation)
                            End If
                            Cursor.Current = Cursors.WaitCursor
                            Me.TopNets.Add(solrazoProbes(iCount).NetName, sAccessName, dXPosition, dYPosition, "")
                            Cursor.Current = Cursors.Default
                        End If
                        If sSide = "BOTTOM" Then
                            If solrazoProbes(iCount).XLoc = "" Then
                                dXPosition = 0
                            Else
                                ' Mirrored as on the bottom case, so a BOTH probe's bottom X
                                ' follows the same rule as a bottom-only probe.
                                dXPosition = ConvertXPosition(GetStringValue(solrazoProbes(iCount).XLoc), Me.UnitOfMeasure, True, Me.PanelSizeX, Me.Boards(iBoardNumber).XLocation, Me.Boards(iBoardNumber).YLocation, Me.Boards(iBoardNumber).Rotation)
                            End If
                            If solrazoProbes(iCount).YLoc = "" Then
                                dYPosition = 0
                            Else
                                dYPosition = ConvertYPosition(GetStringValue(solrazoProbes(iCount).YLoc), Me.UnitOfMeasure, Me.PanelSizeY, Me.Boards(iBoardNumber).XLocation, Me.Boards(iBoardNumber).YLocation, Me.Boards(iBoardNumber).Rotation)
                            End If
                            Cursor.Current = Cursors.WaitCursor
                            Me.BottomNets.Add(solrazoProbes(iCount).NetName, sAccessName, dXPosition, dYPosition, "")
                            Cursor.Current = Cursors.Default
                        End If
                    ' Probes marked NONE are deliberately skipped. Any other side text is skipped
                    ' too, because no Case matches it.
                    Case "NONE"
                End Select
            Next iCount
            CreateProbeNets = True
        Catch ex As Exception
            CreateProbeNets = False
        End Try
    End Function
    ''' <summary>
    ''' Builds net entries for test points with the same side rules, empty-location handling and
    ''' mirroring as CreateProbeNets. Entries are named TP: plus the reference designator, for
    ''' example TP:TP7. On any exception it returns False, keeping entries added before the failure.
    ''' </summary>
    Public Function CreateTestpointNets(ByRef iBoardNumber As Short, ByRef solrazoTestPoints As TestPoints, ByRef sSide As String) As Boolean
        Try
            Dim bNetAdded As Boolean
            Dim dXPosition As Double, dYPosition As Double
            Dim iCount As Short
            Dim sAccessName As String
            For iCount = 1 To solrazoTestPoints.Count
                bNetAdded = False
                ' The wait cursor is set at the start of every test point, including ones the side
                ' match skips.
                Cursor.Current = Cursors.WaitCursor
                sAccessName = "TP:" & solrazoTestPoints(iCount).RefDes
                Select Case UCase(solrazoTestPoints(iCount).Side)
                    Case "TOP"
                        If sSide = "TOP" Then
                            If solrazoTestPoints(iCount).XLoc = "" Then
                                dXPosition = 0
                            Else
                                dXPosition = ConvertXPosition(GetStringValue(solrazoTestPoints(iCount).XLoc), Me.UnitOfMeasure, False, Me.PanelSizeX, Me.Boards(iBoardNumber).XLocation, Me.Boards(iBoardNumber).YLocation, Me.Boards(iBoardNumber).Rotation)
                            End If
                            If solrazoTestPoints(iCount).YLoc = "" Then
                                dYPosition = 0
                            Else
                                dYPosition = ConvertYPosition(GetStringValue(solrazoTestPoints(iCount).YLoc), Me.UnitOfMeasure, Me.PanelSizeY, Me.Boards(iBoardNumber).XLocation, Me.Boards(iBoardNumber).YLocation, Me.Boards(iBoardNumber).Rotation)
                            End If
                            Cursor.Current = Cursors.WaitCursor
                            Me.TopNets.Add(solrazoTestPoints(iCount).NetName, sAccessName, dXPosition, dYPosition, "")
                            Cursor.Current = Cursors.Default
                        End If
                    Case "BOTTOM"
                        If sSide = "BOTTOM" Then
                            If solrazoTestPoints(iCount).XLoc = "" Then
                                dXPosition = 0
                            Else
                                ' Bottom X uses mirror True, as for probes.
                                dXPosition = ConvertXPosition(GetStringValue(solrazoTestPoints(iCount).XLoc), Me.UnitOfMeasure, True, Me.PanelSizeX, Me.Boards(iBoardNumber).XLocation, Me.Boards(iBoardNumber).YLocation, Me.Boards(iBoardNumber).Rotation)
                            End If
                            If solrazoTestPoints(iCount).YLoc = "" Then
                                dYPosition = 0
                            Else
                                dYPosition = ConvertYPosition(GetStringValue(solrazoTestPoints(iCount).YLoc), Me.UnitOfMeasure, Me.PanelSizeY, Me.Boards(iBoardNumber).XLocation, Me.Boards(iBoardNumber).YLocation, Me.Boards(iBoardNumber).Rotation)
                            End If
                            Cursor.Current = Cursors.WaitCursor
                            Me.BottomNets.Add(solrazoTestPoints(iCount).NetName, sAccessName, dXPosition, dYPosition, "")
                            Cursor.Current = Cursors.Default
                        End If
                    Case "BOTH"
                        ' BOTH test points go only into the list for the side currently being
                        ' built.
                        If sSide = "TOP" Then
                            If solrazoTestPoints(iCount).XLoc = "" Then
                                dXPosition = 0
                            Else
                                dXPosition = ConvertXPosition(GetStringValue(solrazoTestPoints(iCount).XLoc), Me.UnitOfMeasure, False, Me.PanelSizeX, Me.Boards(iBoardNumber).XLocation, Me.Boards(iBoardNumber).YLocation, Me.Boards(iBoardNumber).Rotation)
                            End If
                            If solrazoTestPoints(iCount).YLoc = "" Then
                                dYPosition = 0
                            Else
                                dYPosition = ConvertYPosition(GetStringValue(solrazoTestPoints(iCount).YLoc), Me.UnitOfMeasure, Me.PanelSizeY, Me.Boards(iBoardNumber).XLocation, Me.Boards(iBoardNumber).YLocation, Me.Boards(iBoardNumber).Rotation)
                            End If
                            Cursor.Current = Cursors.WaitCursor
                            Me.TopNets.Add(solrazoTestPoints(iCount).NetName, sAccessName, dXPosition, dYPosition, "")
                            Cursor.Current = Cursors.Default
                        End If
                        If sSide = "BOTTOM" Then
                            If solrazoTestPoints(iCount).XLoc = "" Then
                                dXPosition = 0
                            Else
                                dXPosition = ConvertXPosition(GetStringValue(solrazoTestPoints(iCount).XLoc), Me.UnitOfMeasure, True, Me.PanelSizeX, Me.Boards(iBoardNumber).XLocation, Me.Boards(iBoardNumber).YLocation, Me.Boards(iBoardNumber).Rotation)
                            End If
                            If solrazoTestPoints(iCount).YLoc = "" Then
                                dYPosition = 0
                            Else
                                dYPosition = ConvertYPosition(GetStringValue(solrazoTestPoints(iCount).YLoc), Me.UnitOfMeasure, Me.PanelSizeY, Me.Boards(iBoardNumber).XLocation, Me.Boards(iBoardNumber).YLocation, Me.Boards(iBoardNumber).Rotation)
                            End If
                            Cursor.Current = Cursors.WaitCursor
                            Me.BottomNets.Add(solrazoTestPoints(iCount).NetName, sAccessName, dXPosition, dYPosition, "")
                            Cursor.Current = Cursors.Default
                        End If
                    ' NONE, and any unmatched side text, adds nothing.
                    Case "NONE"

                End Select
            Next iCount
            CreateTestpointNets = True
        Catch ex As Exception
            CreateTestpointNets = False
        End Try
    End Function

    ''' <summary>
    ''' Adds a net entry for every pin of every component marked for test, named reference
    ''' designator, dash, pin number (for example U3-14). The list is chosen by SideToProbe.
    ''' Untested components contribute nothing, and any exception returns False.
    ''' </summary>
    Public Function CreatePinNets(ByRef iBoardNumber As Short, ByRef solrazoComponents As Components, ByRef sSide As String) As Boolean
        Try
            Dim sAccessName As String
            Dim dXPosition As Double, dYPosition As Double
            Dim iComponentCount As Short, iPinCount As Short
            For iComponentCount = 1 To solrazoComponents.Count
                ' The inner loop runs only when the component has at least one pin. Reading
                ' Pins.Item(1) below is therefore always within range.
                For iPinCount = 1 To solrazoComponents(iComponentCount).Pins.Count
                    Cursor.Current = Cursors.WaitCursor
                    sAccessName = solrazoComponents(iComponentCount).RefDes & "-" & solrazoComponents(iComponentCount).Pins(iPinCount).PinNumber
                    If solrazoComponents(iComponentCount).Test = "TRUE" Then
                        ' The probing side is decided from the component's side and its first
                        ' pin's side and technology. Every pin of a component goes to the same
                        ' list, whatever its own side, and the decision is re-evaluated for each
                        ' pin with the same inputs.
                        Select Case Me.SideToProbe(solrazoComponents(iComponentCount).Side, solrazoComponents(iComponentCount).Pins.Item(1).Side, solrazoComponents(iComponentCount).Pins.Item(1).Technology)
                            Case BoardSides.SOLRAZOTop
                                If sSide = "TOP" Then
                                    ' An empty pin location is stored as 0, unconverted, as for
                                    ' probes and test points.
                                    If solrazoComponents(iComponentCount).Pins(iPinCount).XLoc = "" Then
                                        dXPosition = 0
                                    Else
                                        dXPosition = ConvertXPosition(GetStringValue(solrazoComponents(iComponentCount).Pins(iPinCount).XLoc), Me.UnitOfMeasure, False, Me.PanelSizeX, Me.Boards(iBoardNumber).XLocation, Me.Boards(iBoardNumber).YLocation, Me.Boards(iBoardNumber).Rotation)
                                    End If
                                    If solrazoComponents(iComponentCount).Pins(iPinCount).YLoc = "" Then
                                        dYPosition = 0
                                    Else
                                        dYPosition = ConvertYPosition(GetStringValue(solrazoComponents(iComponentCount).Pins(iPinCount).YLoc), Me.UnitOfMeasure, Me.PanelSizeY, Me.Boards(iBoardNumber).XLocation, Me.Boards(iBoardNumber).YLocation, Me.Boards(iBoardNumber).Rotation)
                                    End If
                                    Me.TopNets.Add(solrazoComponents(iComponentCount).Pins(iPinCount).NetName, sAccessName, dXPosition, dYPosition, "")
                                End If
                            Case BoardSides.SOLRAZOBottom
                                If sSide = "BOTTOM" Then
                                    If solrazoComponents(iComponentCount).Pins(iPinCount).XLoc = "" Then
                                        dXPosition = 0
                                    Else
                                        ' Bottom pins are mirrored like bottom probes and test
                                        ' points.
                                        dXPosition = ConvertXPosition(GetStringValue(solrazoComponents(iComponentCount).Pins(iPinCount).XLoc), Me.UnitOfMeasure, True, Me.PanelSizeX, Me.Boards(iBoardNumber).XLocation, Me.Boards(iBoardNumber).YLocation, Me.Boards(iBoardNumber).Rotation)
                                    End If
                                    If solrazoComponents(iComponentCount).Pins(iPinCount).YLoc = "" Then
                                        dYPosition = 0
                                    Else
                                        dYPosition = ConvertYPosition(GetStringValue(solrazoComponents(iComponentCount).Pins(iPinCount).YLoc), Me.UnitOfMeasure, Me.PanelSizeY, Me.Boards(iBoardNumber).XLocation, Me.Boards(iBoardNumber).YLocation, Me.Boards(iBoardNumber).Rotation)
                                    End If
                                    Me.BottomNets.Add(solrazoComponents(iComponentCount).Pins(iPinCount).NetName, sAccessName, dXPosition, dYPosition, "")
                                End If
                            ' When SideToProbe answers both sides, no net entry is added for
                            ' either side.
                            Case BoardSides.SOLRAZOBoth
                        End Select
                        ' The cursor is restored only inside the tested-component branch. Pins of
                        ' untested components leave whatever cursor the previous iteration set.
                        Cursor.Current = Cursors.Default
                    End If
                Next iPinCount
            Next iComponentCount
            CreatePinNets = True
        Catch ex As Exception
            CreatePinNets = False
        End Try
    End Function

End Class
