' Pre-scans one delimited line of a SOLRAZO ASCII CAD export per call. It uses the line's
' record-ID field to route the data into the shared import model. Header values become panel
' properties, and BOARD lines fill Boards and create BoardTypes. COMP, PIN, VIA, TESTPOINT,
' FIDUCIAL, PROBE and HOLE lines go into the collections of the board type whose BoardID they
' carry. Board types are created only by BOARD lines and components only by COMP lines, so a
' board's BOARD line must come before its other records and a COMP line before its PIN lines.
' Otherwise those records are not attached, except fiducials and holes, which fall back to the
' panel-level collections. Along the way it writes progress to ResultsObject, gathers net names
' into scNets and records the alignment markers in the Export and AlignPin fields.
Partial Friend Class SOLRAZOFile

    '-----------------------------------------------------------------------------------------
    ' BOARDQUEUE.DAT record format constants
    '-----------------------------------------------------------------------------------------
    Public Const NumberOfColumnInPin As Integer = 26


#Region " Public Methods "

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Subroutine: PreScanLine
    ' 
    ' Description: A method called from the ScanLine function of the base import
    '              subroutine, which performs a pre-scan of the file to collect 
    '              certain required information such as: Header .....
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Function PreScanLine(ByVal sLine As String, ByVal lLineNumber As Integer) As Boolean

        ' bValidData is the value handed back to the caller. It starts True and is cleared only by
        ' a field-count mismatch or an exception, and a mismatch does not stop the record from
        ' being processed.
        Dim bRetCode As Boolean = True
        Dim bValidData As Boolean

        ' Any exception in the body, including an index past the end of sSplit on a short line,
        ' lands in the Catch at the end, which reports it and returns False instead of letting it
        ' reach the caller.
        Try

            Dim bValidType As Boolean
            ' dValX and dValY hold the alignment position for test points, fiducials and holes,
            ' chosen from either the centre fields or the pin fields.
            Dim dValX As Double
            Dim dValY As Double
            Dim sSplit() As String
            Dim oSOLRAZOComponent As SOLRAZOComponent
            ' iBrd is the loop index into BoardTypes and, after a match, the index of the board
            ' type the record is added to.
            Dim iBrd As Short
            Dim sVariedPinType As String

            bValidData = True
            ' bValidType is the "matching board type found" flag shared by every record case; the
            ' cases are exclusive, so only one of them sets it for a given line.
            bValidType = False
            ' The raw line is shown in the global title, and Update asks the control to repaint
            ' now rather than waiting, so the display follows the scan line by line.
            modGlobal.glblTitle.Text = sLine
            modGlobal.glblTitle.Update()
            ' Split the Report Data line into it's fields
            If Len(sLine) > 0 And Left(sLine, 3) <> "EOF" Then

                ' Empty lines and lines starting with EOF skip all processing and return True.
                ' SplitLine breaks the line into fields, and the record-ID field then selects the
                ' handler below.
                sSplit = SplitLine(sLine)

                ' Check that the file has all the fields in it before
                ' we continue processing the individual lines

                If UBound(sSplit) <> (33) And lLineNumber > 2 Then
                    ResultsObject.Items.Add("LINE " & lLineNumber & ": Incorrect Number of fields (" & UBound(sSplit) & ")")
                    ' Selecting the last item scrolls the results list to the newest message, and
                    ' Refresh redraws it at once.
                    ResultsObject.SelectedIndex = ResultsObject.Items.Count - 1
                    ResultsObject.Refresh()
                    bValidData = False
                End If


                ' Any record ID not listed here matches no case, changes nothing and returns the
                ' current bValidData.
                Select Case sSplit(RecordFields.eRecordID)

                    ' FILE TYPE lines match a case with no body, so they change nothing.
                    Case "FILE TYPE"

                    ' This is the header record. It must have an upper bound of 10 (eleven fields)
                    ' or it is flagged, but its fields are still read afterwards, and an index
                    ' past the end of a short header throws into the Catch.
                    Case "SOLRAZO ASCII CAD"

                        If UBound(sSplit) <> 10 Then
                            ResultsObject.Items.Add("LINE " & lLineNumber & ": Incorrect Number of fields (" & UBound(sSplit) & ")")
                            bValidData = False
                        End If

                        ' The header values are echoed to the results list in a fixed order before
                        ' being stored.
                        ResultsObject.Items.Add("FILE TYPE: " & sSplit(InfoFields.eFileType))
                        ResultsObject.Items.Add("PROGRAM: " & sSplit(InfoFields.eProgram))
                        ResultsObject.Items.Add("VERSION: " & sSplit(InfoFields.eVersion))
                        ResultsObject.Items.Add("PANEL NAME: " & sSplit(InfoFields.ePanelName))
                        ResultsObject.Items.Add("FILE NAME: " & sSplit(InfoFields.eSourceFileName))
                        ResultsObject.Items.Add("PANEL LENGTH: " & sSplit(InfoFields.ePanelLength))
                        ResultsObject.Items.Add("PANEL WIDTH: " & sSplit(InfoFields.ePanelWidth))
                        ResultsObject.Items.Add("FILE DATE: " & sSplit(InfoFields.eFileDate))
                        ResultsObject.Items.Add("FILE TIME: " & sSplit(InfoFields.eFileTime))
                        ResultsObject.Items.Add("UNITS: " & sSplit(InfoFields.eUnits))
                        ResultsObject.SelectedIndex = ResultsObject.Items.Count - 1
                        ResultsObject.Refresh()

                        ' These panel properties feed later processing. PanelSizeX and PanelSizeY
                        ' also act as a signal for the BOARD case, which substitutes the board's
                        ' own size when either is still 0.
                        SourceFile = sSplit(InfoFields.eSourceFileName)
                        PanelName = sSplit(InfoFields.ePanelName)
                        PanelSizeX = GetStringValue(sSplit(InfoFields.ePanelLength))
                        PanelSizeY = GetStringValue(sSplit(InfoFields.ePanelWidth))
                        UnitOfMeasure = sSplit(InfoFields.eUnits)

                    ' Like FILE TYPE, this record ID is matched and ignored.
                    Case "RECORD IDENTIFER"

                    Case "PIN"

                        ' PIN lines count toward PinRecordCount and TotalFeatures even when the
                        ' pin is later rejected for an unknown board or component.
                        PinRecordCount = PinRecordCount + 1
                        TotalFeatures = TotalFeatures + 1

                        ' Is this PIN in a Board Type we know about?
                        For iBrd = 1 To BoardTypes.Count
                            ' This is a linear search of BoardTypes by BoardID. On a match, Exit
                            ' For leaves iBrd at that index. With no match, iBrd ends at Count +
                            ' 1, an index that is used only behind the bValidType check.
                            If BoardTypes.Item(iBrd).BoardID = sSplit(RecordFields.eBoardID) Then
                                bValidType = True
                                Exit For
                            End If
                        Next iBrd


                        ' The component check runs only after a board match, because iBrd is a
                        ' usable index only then.
                        If bValidType = True Then
                            Try
                                ' The pin must also belong to a component registered by an earlier
                                ' COMP line under the key BoardID & RefDes; for example, board
                                ' "B1" and RefDes "U3" give the key "B1U3". A missing key either
                                ' returns Nothing or throws, and both outcomes reject the pin.
                                If BoardTypes.Item(iBrd).Components.Item(BoardTypes.Item(iBrd).BoardID & sSplit(RecordFields.eRefDes)) Is Nothing = False Then
                                    bValidType = True
                                Else
                                    bValidType = False
                                End If
                            Catch ex As Exception
                                bValidType = False
                            End Try

                        End If

                        ' Add the Pin
                        If bValidType = True Then

                            ' Net Name column - Pin Net Name - column 22
                            sVariedPinType = ""
                            ' add this pin model to the component model
                            BoardTypes.Item(iBrd).Components.Item(BoardTypes.Item(iBrd).BoardID & sSplit(RecordFields.eRefDes)).Pins.Add(sSplit(RecordFields.ePinNumber), sSplit(RecordFields.eGeometryName), sSplit(RecordFields.eRotation), sSplit(RecordFields.eComponentside), sSplit(RecordFields.ePinName), sSplit(RecordFields.ePinAccessSurface), _
                                     sSplit(RecordFields.eNetName), sSplit(RecordFields.eNetPotential), sSplit(RecordFields.ePinFunction), sSplit(RecordFields.ePinDirection), _
                                     sSplit(RecordFields.ePinX), sSplit(RecordFields.ePinY), sSplit(RecordFields.ePadX), sSplit(RecordFields.ePadY), sSplit(RecordFields.ePadShape), _
                                     sSplit(RecordFields.ePinTechnology), sSplit(RecordFields.eDrillSize), sSplit(RecordFields.eComment), sSplit(RecordFields.eRefDes), sVariedPinType)

                            ' Net names are collected once each into scNets, keyed by the name
                            ' itself. Empty names are skipped, and the Contains check keeps a net
                            ' shared by many pins from being added twice.
                            If sSplit(RecordFields.eNetName) <> "" Then 'Add the Net to Collection
                                If Not scNets.Contains(sSplit(RecordFields.eNetName)) Then scNets.Add(sSplit(RecordFields.eNetName), sSplit(RecordFields.eNetName))
                            End If

                        End If

                        ' Alignment markers are read from the comment field whether or not the pin
                        ' was attached to a board type. A later record with the same marker
                        ' overwrites the earlier one, and the coordinates come straight from the
                        ' pin X and Y fields.
                        If sSplit(RecordFields.eComment) = "TopAlign1" Then
                            ExportTopAlign1RefDes = sSplit(RecordFields.eRefDes)
                            ExportTopAlign1Pin = sSplit(RecordFields.ePinNumber)
                            ExportTopAlign1X = GetStringValue(sSplit(RecordFields.ePinX))
                            ExportTopAlign1Y = GetStringValue(sSplit(RecordFields.ePinY))
                        End If

                        If sSplit(RecordFields.eComment) = "TopAlign2" Then
                            ExportTopAlign2RefDes = sSplit(RecordFields.eRefDes)
                            ExportTopAlign2Pin = sSplit(RecordFields.ePinNumber)
                            ExportTopAlign2X = GetStringValue(sSplit(RecordFields.ePinX))
                            ExportTopAlign2Y = GetStringValue(sSplit(RecordFields.ePinY))
                        End If

                        If sSplit(RecordFields.eComment) = "BottomAlign1" Then
                            ExportBottomAlign1RefDes = sSplit(RecordFields.eRefDes)
                            ExportBottomAlign1Pin = sSplit(RecordFields.ePinNumber)
                            ExportBottomAlign1X = GetStringValue(sSplit(RecordFields.ePinX))
                            ExportBottomAlign1Y = GetStringValue(sSplit(RecordFields.ePinY))
                        End If

                        If sSplit(RecordFields.eComment) = "BottomAlign2" Then
                            ExportBottomAlign2RefDes = sSplit(RecordFields.eRefDes)
                            ExportBottomAlign2Pin = sSplit(RecordFields.ePinNumber)
                            ExportBottomAlign2X = GetStringValue(sSplit(RecordFields.ePinX))
                            ExportBottomAlign2Y = GetStringValue(sSplit(RecordFields.ePinY))
                        End If

                        If GetStringValue(sSplit(RecordFields.ePinX)) < 0 Or GetStringValue(sSplit(RecordFields.ePinY)) < 0 Then
                            bRetCode = False
                        End If

                    Case "VIA"

                        ' VIA lines count only in ViaRecordCount; unlike pins and test points,
                        ' they do not add to TotalFeatures.
                        ViaRecordCount = ViaRecordCount + 1

                        ' Is this VIA in a Board Type we know about?
                        For iBrd = 1 To BoardTypes.Count
                            ' The board-type lookup is the same as for PIN, but vias attach to the
                            ' board type directly with no component check, and their net names go
                            ' into scNets the same way.
                            If BoardTypes.Item(iBrd).BoardID = sSplit(RecordFields.eBoardID) Then
                                bValidType = True
                                Exit For
                            End If
                        Next iBrd

                        ' Add the Via
                        If bValidType = True Then
                            ' Net Name column - Pin Net Name - column 22
                            BoardTypes.Item(iBrd).Vias.Add(sSplit(RecordFields.ePinNumber), sSplit(RecordFields.eGeometryName), sSplit(RecordFields.eRotation), sSplit(RecordFields.eComponentside), sSplit(RecordFields.ePinName), _
                                                           sSplit(RecordFields.ePinAccessSurface), sSplit(RecordFields.eNetName), sSplit(RecordFields.eNetPotential), _
                                                           sSplit(RecordFields.ePinFunction), sSplit(RecordFields.ePinDirection), sSplit(RecordFields.ePinX), sSplit(RecordFields.ePinY), _
                                                           sSplit(RecordFields.ePadX), sSplit(RecordFields.ePadY), sSplit(RecordFields.ePadShape), sSplit(RecordFields.ePinTechnology), sSplit(RecordFields.eDrillSize), _
                                                           sSplit(RecordFields.eComment), sSplit(RecordFields.eRefDes), "")

                            If sSplit(RecordFields.eNetName) <> "" Then 'Add the Net to Collection
                                If Not scNets.Contains(sSplit(RecordFields.eNetName)) Then scNets.Add(sSplit(RecordFields.eNetName), sSplit(RecordFields.eNetName))
                            End If
                        End If

                        ' Vias can carry the same alignment markers as pins, with the same
                        ' overwrite rule and the same pin X and Y source for the coordinates.
                        If sSplit(RecordFields.eComment) = "TopAlign1" Then
                            ExportTopAlign1RefDes = sSplit(RecordFields.eRefDes)
                            ExportTopAlign1Pin = sSplit(RecordFields.ePinNumber)
                            ExportTopAlign1X = GetStringValue(sSplit(RecordFields.ePinX))
                            ExportTopAlign1Y = GetStringValue(sSplit(RecordFields.ePinY))
                        End If

                        If sSplit(RecordFields.eComment) = "TopAlign2" Then
                            ExportTopAlign2RefDes = sSplit(RecordFields.eRefDes)
                            ExportTopAlign2Pin = sSplit(RecordFields.ePinNumber)
                            ExportTopAlign2X = GetStringValue(sSplit(RecordFields.ePinX))
                            ExportTopAlign2Y = GetStringValue(sSplit(RecordFields.ePinY))
                        End If

                        If sSplit(RecordFields.eComment) = "BottomAlign1" Then
                            ExportBottomAlign1RefDes = sSplit(RecordFields.eRefDes)
                            ExportBottomAlign1Pin = sSplit(RecordFields.ePinNumber)
                            ExportBottomAlign1X = GetStringValue(sSplit(RecordFields.ePinX))
                            ExportBottomAlign1Y = GetStringValue(sSplit(RecordFields.ePinY))
                        End If

                        If sSplit(RecordFields.eComment) = "BottomAlign2" Then
                            ExportBottomAlign2RefDes = sSplit(RecordFields.eRefDes)
                            ExportBottomAlign2Pin = sSplit(RecordFields.ePinNumber)
                            ExportBottomAlign2X = GetStringValue(sSplit(RecordFields.ePinX))
                            ExportBottomAlign2Y = GetStringValue(sSplit(RecordFields.ePinY))
                        End If

                        If GetStringValue(sSplit(RecordFields.ePinX)) < 0 Or GetStringValue(sSplit(RecordFields.ePinY)) < 0 Then
                            bRetCode = False
                        End If

                    Case "COMP"

                        ' Every COMP line is counted, including zero-pin components that are not
                        ' stored.
                        ComponentRecordCount = ComponentRecordCount + 1

                        ' Is this COMP in a Board Type we know about?
                        For iBrd = 1 To BoardTypes.Count
                            ' A matching board only counts when the pin-count field is above zero.
                            ' Val reads the leading number, so "8" gives 8, while a blank or
                            ' non-numeric field gives 0. For a zero-pin entry the loop keeps
                            ' searching, so bValidType stays False unless another board type has
                            ' the same ID.
                            If BoardTypes.Item(iBrd).BoardID = sSplit(RecordFields.eBoardID) Then


                                ' Components with zero pins are other reference items for optical comps.
                                ' ..and we dont want them.
                                If CInt(Val(sSplit(RecordFields.eNumberOfPins))) > 0 Then
                                    bValidType = True
                                    Exit For
                                End If
                            End If
                        Next iBrd

                        ' Add the Component
                        If bValidType = True Then
                            ' Each stored component gets a fresh, empty Pins collection, which
                            ' later PIN lines fill through the key passed as the last argument.
                            Dim oPins As Pins = New Pins

                            ' The key joins the board ID and the reference designator, so the same
                            ' RefDes on two board types stays distinct, for example "B1U3" and
                            ' "B2U3". PIN lines must build the identical key to find this
                            ' component.
                            oSOLRAZOComponent = BoardTypes.Item(iBrd).Components.Add(oPins, _
                                                                           sSplit(RecordFields.eRefDes), _
                                                                           sSplit(RecordFields.eComponentType), _
                                                                           sSplit(RecordFields.eGeometryName), _
                                                                           sSplit(RecordFields.ePartNumber), _
                                                                           sSplit(RecordFields.eBoundaryScan), _
                                                                           sSplit(RecordFields.eComponentPackage), _
                                                                           sSplit(RecordFields.eComponentValue), _
                                                                           sSplit(RecordFields.eComponentPTol), _
                                                                           sSplit(RecordFields.eComponentNTol), _
                                                                           sSplit(RecordFields.eNumberOfPins), _
                                                                           sSplit(RecordFields.eCenterX), _
                                                                           sSplit(RecordFields.eCenterY), _
                                                                           sSplit(RecordFields.eRotation), _
                                                                           sSplit(RecordFields.eComponentside), _
                                                                           sSplit(RecordFields.eComponentHeight), _
                                                                           sSplit(RecordFields.eComponentTest), _
                                                                           sSplit(RecordFields.eComment), _
                                                                           BoardTypes.Item(iBrd).BoardID & _
                                                                           sSplit(RecordFields.eRefDes))


                        End If

                    Case "BOARD"

                        ' Each BOARD line reports itself and adds an entry to Boards, even when
                        ' its board ID repeats, while the board type further down is created only
                        ' once per ID.
                        ResultsObject.Items.Add("BOARD: " & sSplit(RecordFields.eBoardID) & " : " & sSplit(RecordFields.eRefDes))
                        ResultsObject.SelectedIndex = ResultsObject.Items.Count - 1

                        BoardRecordCount = BoardRecordCount + 1

                        ' Boards.Add takes centre X first, then the ID and RefDes, then centre Y.
                        ' Rotation, side and the pad X and Y fields follow, with the numeric
                        ' fields converted through GetStringValue.
                        Boards.Add(GetStringValue(sSplit(RecordFields.eCenterX)), _
                                   sSplit(RecordFields.eBoardID), _
                                   sSplit(RecordFields.eRefDes), _
                                   GetStringValue(sSplit(RecordFields.eCenterY)), _
                                   GetStringValue(sSplit(RecordFields.eRotation)), _
                                   sSplit(RecordFields.eComponentside), _
                                   GetStringValue(sSplit(RecordFields.ePadX)), _
                                   GetStringValue(sSplit(RecordFields.ePadY)), _
                                   "")


                        ' When the header left either panel dimension at 0, the board just added
                        ' supplies the panel size. Boards.Item(BoardRecordCount) depends on Boards
                        ' receiving exactly one entry per counted BOARD line, so the count matches
                        ' the index of the newest board.
                        If PanelSizeX = 0 Or PanelSizeY = 0 Then
                            PanelSizeX = Boards.Item(BoardRecordCount).XSize
                            PanelSizeY = Boards.Item(BoardRecordCount).YSize
                        End If


                        ' The flag is cleared before the lookup so that it reflects only this
                        ' board ID.
                        bValidType = False

                        ' Is this a board type that we have seen before
                        For iBrd = 1 To BoardTypes.Count
                            If BoardTypes.Item(iBrd).BoardID = sSplit(RecordFields.eBoardID) Then
                                bValidType = True
                                Exit For
                            End If
                        Next iBrd

                        ' If not, create a new "BoardType" class
                        If bValidType = False Then
                            ' A new board type starts with empty component, via, test point,
                            ' probe, fiducial and hole collections, which the other record cases
                            ' fill by BoardID. Records naming a board ID before its BOARD line
                            ' find no board type.
                            BoardTypes.Add(sSplit(RecordFields.eBoardID), New Components, New Vias, New TestPoints, _
                                New Probes, New Fiducials, New Holes, "")
                        End If

                        ' This progress message is added on every BOARD line, after the board and
                        ' its board type are in place.
                        ResultsObject.Items.Add("Processing Board Entities, This may take several minutes...")
                        ResultsObject.SelectedIndex = ResultsObject.Items.Count - 1
                        ResultsObject.Refresh()

                    Case "TESTPOINT"

                        ' Test points add to TotalFeatures just as pins do, and they are counted
                        ' before the board lookup decides whether they are stored.
                        TestPointRecordCount = TestPointRecordCount + 1
                        TotalFeatures = TotalFeatures + 1

                        ' Is this TESTPOINT in a Board Type we know about?
                        For iBrd = 1 To BoardTypes.Count
                            If BoardTypes.Item(iBrd).BoardID = sSplit(RecordFields.eBoardID) Then
                                bValidType = True
                                Exit For
                            End If
                        Next iBrd

                        ' Add the TestPoint
                        If bValidType = True Then
                            BoardTypes.Item(iBrd).TestPoints.Add(sSplit(RecordFields.ePinNumber), sSplit(RecordFields.eGeometryName), sSplit(RecordFields.eRotation), sSplit(RecordFields.eComponentside), _
                                                                 sSplit(RecordFields.ePinName), sSplit(RecordFields.ePinAccessSurface), sSplit(RecordFields.eNetName), _
                                                                 sSplit(RecordFields.eNetPotential), sSplit(RecordFields.ePinFunction), sSplit(RecordFields.ePinDirection), sSplit(RecordFields.ePinX), _
                                                                 sSplit(RecordFields.ePinY), sSplit(RecordFields.ePadX), sSplit(RecordFields.ePadY), sSplit(RecordFields.ePadShape), _
                                                                 sSplit(RecordFields.ePinTechnology), sSplit(RecordFields.eDrillSize), sSplit(RecordFields.eComment), sSplit(RecordFields.eRefDes), _
                                                                 "")

                            If sSplit(RecordFields.eNetName) <> "" Then 'Add the Net to Collection
                                If Not scNets.Contains(sSplit(RecordFields.eNetName)) Then scNets.Add(sSplit(RecordFields.eNetName), sSplit(RecordFields.eNetName))
                            End If
                        End If

                        ' The alignment position prefers the centre fields and falls back to the
                        ' pin fields when the centre reads as 0. For example, centre X "0" and pin
                        ' X "12.5" give 12.5. A centre that really is 0, or a non-numeric one that
                        ' Val reads as 0, also takes the fallback.
                        dValX = Val(sSplit(RecordFields.eCenterX))
                        If dValX = 0 Then dValX = Val(sSplit(RecordFields.ePinX))
                        dValY = Val(sSplit(RecordFields.eCenterY))
                        If dValY = 0 Then dValY = Val(sSplit(RecordFields.ePinY))

                        If sSplit(RecordFields.eComment) = "TopAlign1" Then
                            ExportTopAlign1RefDes = sSplit(RecordFields.eRefDes)
                            ExportTopAlign1Pin = sSplit(RecordFields.ePinNumber)
                            ExportTopAlign1X = dValX
                            ExportTopAlign1Y = dValY
                        End If

                        If sSplit(RecordFields.eComment) = "TopAlign2" Then
                            ExportTopAlign2RefDes = sSplit(RecordFields.eRefDes)
                            ExportTopAlign2Pin = sSplit(RecordFields.ePinNumber)
                            ExportTopAlign2X = dValX
                            ExportTopAlign2Y = dValY
                        End If

                        If sSplit(RecordFields.eComment) = "BottomAlign1" Then
                            ExportBottomAlign1RefDes = sSplit(RecordFields.eRefDes)
                            ExportBottomAlign1Pin = sSplit(RecordFields.ePinNumber)
                            ExportBottomAlign1X = dValX
                            ExportBottomAlign1Y = dValY
                        End If

                        If sSplit(RecordFields.eComment) = "BottomAlign2" Then
                            ExportBottomAlign2RefDes = sSplit(RecordFields.eRefDes)
                            ExportBottomAlign2Pin = sSplit(RecordFields.ePinNumber)
                            ExportBottomAlign2X = dValX
                            ExportBottomAlign2Y = dValY
                        End If

                        If dValX < 0 Or dValY < 0 Then
                            bRetCode = False
                        End If


                    Case "FIDUCIAL"

                        ' Fiducials are counted whether they end up on a board type or on the
                        ' panel.
                        FiducialRecordCount = FiducialRecordCount + 1

                        ' Is this FIDUCIAL in a Board Type we know about?
                        For iBrd = 1 To BoardTypes.Count
                            If BoardTypes.Item(iBrd).BoardID = sSplit(RecordFields.eBoardID) Then
                                bValidType = True
                                Exit For
                            End If
                        Next iBrd

                        ' Add the Fiducial
                        If bValidType = True Then
                            BoardTypes.Item(iBrd).Fiducials.Add(sSplit(RecordFields.ePinNumber), sSplit(RecordFields.eGeometryName), sSplit(RecordFields.eRotation), sSplit(RecordFields.eComponentside), _
                                                                sSplit(RecordFields.ePinName), sSplit(RecordFields.ePinAccessSurface), sSplit(RecordFields.eNetName), _
                                                                sSplit(RecordFields.eNetPotential), sSplit(RecordFields.ePinFunction), sSplit(RecordFields.ePinDirection), sSplit(RecordFields.ePinX), _
                                                                sSplit(RecordFields.ePinY), sSplit(RecordFields.ePadX), sSplit(RecordFields.ePadY), sSplit(RecordFields.ePadShape), _
                                                                sSplit(RecordFields.ePinTechnology), sSplit(RecordFields.eDrillSize), sSplit(RecordFields.eComment), sSplit(RecordFields.eRefDes), _
                                                                "")
                        Else
                            ' A fiducial whose board ID matches no board type is kept as a
                            ' panel-level fiducial rather than discarded, so a blank or unknown
                            ' board ID still stores it.
                            PanelFiducials.Add(sSplit(RecordFields.ePinNumber), sSplit(RecordFields.eGeometryName), sSplit(RecordFields.eRotation), sSplit(RecordFields.eComponentside), _
                                               sSplit(RecordFields.ePinName), sSplit(RecordFields.ePinAccessSurface), sSplit(RecordFields.eNetName), _
                                               sSplit(RecordFields.eNetPotential), sSplit(RecordFields.ePinFunction), sSplit(RecordFields.ePinDirection), sSplit(RecordFields.ePinX), _
                                               sSplit(RecordFields.ePinY), sSplit(RecordFields.ePadX), sSplit(RecordFields.ePadY), sSplit(RecordFields.ePadShape), _
                                               sSplit(RecordFields.ePinTechnology), sSplit(RecordFields.eDrillSize), sSplit(RecordFields.eComment), sSplit(RecordFields.eRefDes), _
                                               "")
                        End If

                        ' The position uses the same centre-then-pin fallback as test points, so a
                        ' fiducial with centre 0,0 and pin 5,7 records 5,7 for its marker.
                        dValX = Val(sSplit(RecordFields.eCenterX))
                        If dValX = 0 Then dValX = Val(sSplit(RecordFields.ePinX))
                        dValY = Val(sSplit(RecordFields.eCenterY))
                        If dValY = 0 Then dValY = Val(sSplit(RecordFields.ePinY))

                        If sSplit(RecordFields.eComment) = "TopAlign1" Then
                            ExportTopAlign1RefDes = sSplit(RecordFields.eRefDes)
                            ExportTopAlign1Pin = sSplit(RecordFields.ePinNumber)
                            ExportTopAlign1X = dValX
                            ExportTopAlign1Y = dValY
                        End If

                        If sSplit(RecordFields.eComment) = "TopAlign2" Then
                            ExportTopAlign2RefDes = sSplit(RecordFields.eRefDes)
                            ExportTopAlign2Pin = sSplit(RecordFields.ePinNumber)
                            ExportTopAlign2X = dValX
                            ExportTopAlign2Y = dValY
                        End If

                        If sSplit(RecordFields.eComment) = "BottomAlign1" Then
                            ExportBottomAlign1RefDes = sSplit(RecordFields.eRefDes)
                            ExportBottomAlign1Pin = sSplit(RecordFields.ePinNumber)
                            ExportBottomAlign1X = dValX
                            ExportBottomAlign1Y = dValY
                        End If

                        If sSplit(RecordFields.eComment) = "BottomAlign2" Then
                            ExportBottomAlign2RefDes = sSplit(RecordFields.eRefDes)
                            ExportBottomAlign2Pin = sSplit(RecordFields.ePinNumber)
                            ExportBottomAlign2X = dValX
                            ExportBottomAlign2Y = dValY
                        End If

                        If dValX < 0 Or dValY < 0 Then
                            bRetCode = False
                        End If


                    Case "PROBE"

                        ' Probes are counted before validation, so ProbeRecordCount includes
                        ' probes rejected below. Unlike the other feature cases, probes set no
                        ' alignment markers.
                        ProbeRecordCount = ProbeRecordCount + 1

                        ' Is this PROBE in a Board Type we know about?
                        For iBrd = 1 To BoardTypes.Count
                            If BoardTypes.Item(iBrd).BoardID = sSplit(RecordFields.eBoardID) Then
                                bValidType = True
                                Exit For
                            End If
                        Next iBrd

                        ' A probe at exactly 0,0 is rejected even when its board type exists,
                        ' while a probe at 0 on only one axis, such as 0,3, is still accepted.
                        If GetStringValue(sSplit(RecordFields.ePinX)) = 0 And GetStringValue(sSplit(RecordFields.ePinY)) = 0 Then
                            bValidType = False
                        End If

                        ' Add the PROBE
                        If bValidType = True Then

                            ' Net Name column - Pin Net Name - column 22
                            BoardTypes.Item(iBrd).Probes.Add(sSplit(RecordFields.ePinNumber), sSplit(RecordFields.eGeometryName), sSplit(RecordFields.eRotation), sSplit(RecordFields.eComponentside), sSplit(RecordFields.ePinName), sSplit(RecordFields.ePinAccessSurface), _
                                                             sSplit(RecordFields.eNetName), sSplit(RecordFields.eNetPotential), sSplit(RecordFields.ePinFunction), sSplit(RecordFields.ePinDirection), sSplit(RecordFields.ePinX), _
                                                             sSplit(RecordFields.ePinY), sSplit(RecordFields.ePadX), sSplit(RecordFields.ePadY), sSplit(RecordFields.ePadShape), sSplit(RecordFields.ePinTechnology), sSplit(RecordFields.eDrillSize), _
                                                             sSplit(RecordFields.eComment), sSplit(RecordFields.eRefDes), "")

                            ' Net names from accepted probes join scNets under the same
                            ' once-per-name rule as pins.
                            If sSplit(RecordFields.eNetName) <> "" Then 'Add the Net to Collection
                                If Not scNets.Contains(sSplit(RecordFields.eNetName)) Then scNets.Add(sSplit(RecordFields.eNetName), sSplit(RecordFields.eNetName))
                            End If
                        End If

                        If GetStringValue(sSplit(RecordFields.ePinX)) < 0 Or GetStringValue(sSplit(RecordFields.ePinY)) < 0 Then
                            bRetCode = False
                        End If

                    Case "HOLE"

                        'Save Panelization Align pins 
                        If sSplit(RecordFields.eComment) = "Align1" Then AlignPin1 = sSplit(RecordFields.eRefDes)
                        ' Align1 and Align2 store only the hole's reference designator in
                        ' AlignPin1 and AlignPin2, apart from the TopAlign and BottomAlign markers
                        ' handled further down. HOLE lines add to no record count.
                        If sSplit(RecordFields.eComment) = "Align2" Then AlignPin2 = sSplit(RecordFields.eRefDes)
                        'SOLRAZO generation doesn't know Board order
                        ' Is this HOLE in a Board Type we know about?
                        For iBrd = 1 To BoardTypes.Count
                            ' This is the same board-type lookup as the other cases; an unmatched
                            ' hole goes to PanelHoles instead of being dropped.
                            If BoardTypes.Item(iBrd).BoardID = sSplit(RecordFields.eBoardID) Then
                                bValidType = True
                                Exit For
                            End If
                        Next iBrd

                        ' Add the HOLE
                        If bValidType = True Then
                            ' The comment argument is passed as an empty string for holes, so the
                            ' comment text is not stored on the hole itself. The marker checks
                            ' read it from sSplit instead.
                            BoardTypes.Item(iBrd).Holes.Add(sSplit(RecordFields.ePinNumber), sSplit(RecordFields.eGeometryName), sSplit(RecordFields.eRotation), sSplit(RecordFields.eComponentside), _
                                                            sSplit(RecordFields.ePinName), sSplit(RecordFields.ePinAccessSurface), sSplit(RecordFields.eNetName), _
                                                            sSplit(RecordFields.eNetPotential), sSplit(RecordFields.ePinFunction), sSplit(RecordFields.ePinDirection), sSplit(RecordFields.ePinX), _
                                                            sSplit(RecordFields.ePinY), sSplit(RecordFields.ePadX), sSplit(RecordFields.ePadY), sSplit(RecordFields.ePadShape), _
                                                            sSplit(RecordFields.ePinTechnology), sSplit(RecordFields.eDrillSize), "", sSplit(RecordFields.eRefDes), "")

                        Else

                            'no asignet Board i.e. Panelization hole corrds
                            PanelHoles.Add(sSplit(RecordFields.ePinNumber), sSplit(RecordFields.eGeometryName), sSplit(RecordFields.eRotation), sSplit(RecordFields.eComponentside), _
                                           sSplit(RecordFields.ePinName), sSplit(RecordFields.ePinAccessSurface), sSplit(RecordFields.eNetName), _
                                           sSplit(RecordFields.eNetPotential), sSplit(RecordFields.ePinFunction), sSplit(RecordFields.ePinDirection), sSplit(RecordFields.ePinX), _
                                           sSplit(RecordFields.ePinY), sSplit(RecordFields.ePadX), sSplit(RecordFields.ePadY), sSplit(RecordFields.ePadShape), _
                                           sSplit(RecordFields.ePinTechnology), sSplit(RecordFields.eDrillSize), "", sSplit(RecordFields.eRefDes), "")

                        End If

                        ' The centre fields are read with Val, so a missing or non-numeric centre
                        ' gives 0 and takes the pin-field position.
                        dValX = Val(sSplit(RecordFields.eCenterX))
                        ' The same field-26 fallback the other feature types use.
                        If dValX = 0 Then dValX = Val(sSplit(RecordFields.ePinX))
                        dValY = Val(sSplit(RecordFields.eCenterY))
                        If dValY = 0 Then dValY = Val(sSplit(RecordFields.ePinY))

                        ' The comparisons are exact, so a comment of Align1 sets only AlignPin1
                        ' above and none of these export markers, and a hole cannot set both
                        ' kinds.
                        If sSplit(RecordFields.eComment) = "TopAlign1" Then
                            ExportTopAlign1RefDes = sSplit(RecordFields.eRefDes)
                            ExportTopAlign1Pin = sSplit(RecordFields.ePinNumber)
                            ExportTopAlign1X = dValX
                            ExportTopAlign1Y = dValY
                        End If

                        If sSplit(RecordFields.eComment) = "TopAlign2" Then
                            ExportTopAlign2RefDes = sSplit(RecordFields.eRefDes)
                            ExportTopAlign2Pin = sSplit(RecordFields.ePinNumber)
                            ExportTopAlign2X = dValX
                            ExportTopAlign2Y = dValY
                        End If

                        If sSplit(RecordFields.eComment) = "BottomAlign1" Then
                            ExportBottomAlign1RefDes = sSplit(RecordFields.eRefDes)
                            ExportBottomAlign1Pin = sSplit(RecordFields.ePinNumber)
                            ExportBottomAlign1X = dValX
                            ExportBottomAlign1Y = dValY
                        End If

                        If sSplit(RecordFields.eComment) = "BottomAlign2" Then
                            ExportBottomAlign2RefDes = sSplit(RecordFields.eRefDes)
                            ExportBottomAlign2Pin = sSplit(RecordFields.ePinNumber)
                            ExportBottomAlign2X = dValX
                            ExportBottomAlign2Y = dValY
                        End If

                        If dValX < 0 Or dValY < 0 Then
                            bRetCode = False
                        End If


                End Select

            End If

        Catch ex As Exception
            ' Any exception from any case ends up here. The error is shown with a fixed caption
            ' and the line is marked invalid, while model changes already made for this line stay
            ' in place.
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Pre-Scan Line")
            bValidData = False
        End Try

        ' Only bValidData is returned. The caller sees False for a field-count mismatch or an
        ' exception, and True for every other line, including records skipped for an unknown board
        ' type or component.
        Return bValidData

    End Function

#End Region


End Class
