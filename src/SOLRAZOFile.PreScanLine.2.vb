Partial Friend Class SOLRAZOFile

    '-----------------------------------------------------------------------------------------
    ' BOARDQUEUE.DAT record format constants
    '-----------------------------------------------------------------------------------------
    ''' <summary>
    ''' Both constants are used as field indexes into a split record, not as counts. Field 22 is the
    ''' net name and field 26 is read as the X position, with Y in field 27.
    ''' </summary>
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

        ' bValidData is the return value: False after a field-count mismatch or an exception.
        ' bRetCode separately notes a negative X or Y on feature lines.
        Dim bRetCode As Boolean = True
        Dim bValidData As Boolean

        Try

            Dim bValidType As Boolean
            Dim dValX As Double
            Dim dValY As Double
            Dim sSplit() As String
            Dim oSOLRAZOComponent As SOLRAZOComponent
            Dim iBrd As Short
            Dim sVariedPinType As String

            bValidData = True
            bValidType = False
            ' Update repaints the label at once instead of waiting for the message loop, so the
            ' current line stays visible during the scan.
            modGlobal.glblTitle.Text = sLine
            modGlobal.glblTitle.Update()
            ' Split the Report Data line into it's fields
            If Len(sLine) > 0 And Left(sLine, 3) <> "EOF" Then

                sSplit = SplitLine(sLine)

                ' Check that the file has all the fields in it before
                ' we continue processing the individual lines

                If UBound(sSplit) <> (33) And lLineNumber > 2 Then
                    ResultsObject.Items.Add("LINE " & lLineNumber & ": Incorrect Number of fields (" & UBound(sSplit) & ")")
                    ' Selecting the last item scrolls the list to the newest message, and Refresh
                    ' repaints it right away.
                    ResultsObject.SelectedIndex = ResultsObject.Items.Count - 1
                    ResultsObject.Refresh()
                    bValidData = False
                End If


                ' Field 1 holds the record type. "FILE TYPE" and "RECORD IDENTIFER" lines are
                ' matched and ignored, and the text must match the file exactly. Any other type
                ' falls through with no effect.
                Select Case sSplit(1)

                    Case "FILE TYPE"

                    Case "SOLRAZO ASCII CAD"

                        ' The header carries 11 fields, indexes 0 to 10. The fields are still
                        ' logged after a mismatch, and a shorter line throws at the first missing
                        ' index.
                        If UBound(sSplit) <> 10 Then
                            ResultsObject.Items.Add("LINE " & lLineNumber & ": Incorrect Number of fields (" & UBound(sSplit) & ")")
                            bValidData = False
                        End If

                        ResultsObject.Items.Add("FILE TYPE: " & sSplit(1))
                        ResultsObject.Items.Add("PROGRAM: " & sSplit(2))
                        ResultsObject.Items.Add("VERSION: " & sSplit(3))
                        ResultsObject.Items.Add("PANEL NAME: " & sSplit(4))
                        ResultsObject.Items.Add("FILE NAME: " & sSplit(5))
                        ResultsObject.Items.Add("PANEL LENGTH: " & sSplit(6))
                        ResultsObject.Items.Add("PANEL WIDTH: " & sSplit(7))
                        ResultsObject.Items.Add("FILE DATE: " & sSplit(8))
                        ResultsObject.Items.Add("FILE TIME: " & sSplit(9))
                        ResultsObject.Items.Add("UNITS: " & sSplit(10))
                        ResultsObject.SelectedIndex = ResultsObject.Items.Count - 1
                        ResultsObject.Refresh()

                        SourceFile = sSplit(5)
                        PanelName = sSplit(4)
                        ' A zero header size here lets the next BOARD record supply the panel
                        ' size.
                        PanelSizeX = GetStringValue(sSplit(6))
                        PanelSizeY = GetStringValue(sSplit(7))
                        UnitOfMeasure = sSplit(10)

                    Case "RECORD IDENTIFER"

                    Case "PIN"

                        ' Both counters grow for every PIN record, including pins dropped below.
                        ' TotalFeatures counts only PIN and TESTPOINT records.
                        PinRecordCount = PinRecordCount + 1
                        TotalFeatures = TotalFeatures + 1

                        ' Is this PIN in a Board Type we know about?
                        For iBrd = 1 To BoardTypes.Count
                            If BoardTypes.Item(iBrd).BoardID = sSplit(2) Then
                                bValidType = True
                                Exit For
                            End If
                        Next iBrd


                        If bValidType = True Then
                            Try
                                ' The key is the board ID joined directly to field 3, the same key
                                ' COMP records build. A pin is kept only if its COMP record came
                                ' earlier in the file and had a pin count above zero. A lookup
                                ' that throws and one that returns Nothing both count as no match.
                                If BoardTypes.Item(iBrd).Components.Item(BoardTypes.Item(iBrd).BoardID & sSplit(3)) Is Nothing = False Then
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
                            BoardTypes.Item(iBrd).Components.Item(BoardTypes.Item(iBrd).BoardID & sSplit(3)).Pins.Add(sSplit(19), sSplit(5), sSplit(15), sSplit(16), sSplit(20), sSplit(21), _
                                     sSplit(NumberOfColumnInBoard), sSplit(23), sSplit(24), sSplit(25), _
                                     sSplit(NumberOfColumnInPin), sSplit(27), sSplit(28), sSplit(29), sSplit(30), _
                                     sSplit(31), sSplit(32), sSplit(33), sSplit(3), sVariedPinType)

                            If sSplit(NumberOfColumnInBoard) <> "" Then 'Add the Net to Collection
                                ' scNets is keyed by the net name itself. Contains checks the key
                                ' first, so a repeated name is not added a second time, which
                                ' would raise. Collection keys compare without regard to case, so
                                ' "GND" and "gnd" are one entry.
                                If Not scNets.Contains(sSplit(NumberOfColumnInBoard)) Then scNets.Add(sSplit(NumberOfColumnInBoard), sSplit(NumberOfColumnInBoard))
                            End If

                        End If

                        ' Field 33 holds the alignment tag. A later record with the same tag
                        ' overwrites these values. The capture runs even when the record's board
                        ' type was not found. PIN and VIA records take the position straight from
                        ' fields 26 and 27.
                        If sSplit(33) = "TopAlign1" Then
                            ExportTopAlign1RefDes = sSplit(3)
                            ExportTopAlign1Pin = sSplit(19)
                            ExportTopAlign1X = GetStringValue(sSplit(26))
                            ExportTopAlign1Y = GetStringValue(sSplit(27))
                        End If

                        If sSplit(33) = "TopAlign2" Then
                            ExportTopAlign2RefDes = sSplit(3)
                            ExportTopAlign2Pin = sSplit(19)
                            ExportTopAlign2X = GetStringValue(sSplit(26))
                            ExportTopAlign2Y = GetStringValue(sSplit(27))
                        End If

                        If sSplit(33) = "BottomAlign1" Then
                            ExportBottomAlign1RefDes = sSplit(3)
                            ExportBottomAlign1Pin = sSplit(19)
                            ExportBottomAlign1X = GetStringValue(sSplit(26))
                            ExportBottomAlign1Y = GetStringValue(sSplit(27))
                        End If

                        If sSplit(33) = "BottomAlign2" Then
                            ExportBottomAlign2RefDes = sSplit(3)
                            ExportBottomAlign2Pin = sSplit(19)
                            ExportBottomAlign2X = GetStringValue(sSplit(26))
                            ExportBottomAlign2Y = GetStringValue(sSplit(27))
                        End If

                        If GetStringValue(sSplit(26)) < 0 Or GetStringValue(sSplit(27)) < 0 Then
                            bRetCode = False
                        End If

                    ' Vias need only a known board type. There is no component lookup, and they
                    ' are not counted in TotalFeatures.
                    Case "VIA"

                        ViaRecordCount = ViaRecordCount + 1

                        ' Is this VIA in a Board Type we know about?
                        For iBrd = 1 To BoardTypes.Count
                            If BoardTypes.Item(iBrd).BoardID = sSplit(2) Then
                                bValidType = True
                                Exit For
                            End If
                        Next iBrd

                        ' Add the Via
                        If bValidType = True Then
                            ' Net Name column - Pin Net Name - column 22
                            BoardTypes.Item(iBrd).Vias.Add(sSplit(19), sSplit(5), sSplit(15), sSplit(16), sSplit(20), _
                                                           sSplit(21), sSplit(NumberOfColumnInBoard), sSplit(23), _
                                                           sSplit(24), sSplit(25), sSplit(NumberOfColumnInPin), sSplit(27), _
                                                           sSplit(28), sSplit(29), sSplit(30), sSplit(31), sSplit(32), _
                                                           sSplit(33), sSplit(3), "")

                            If sSplit(NumberOfColumnInBoard) <> "" Then 'Add the Net to Collection
                                If Not scNets.Contains(sSplit(NumberOfColumnInBoard)) Then scNets.Add(sSplit(NumberOfColumnInBoard), sSplit(NumberOfColumnInBoard))
                            End If
                        End If

                        If sSplit(33) = "TopAlign1" Then
                            ExportTopAlign1RefDes = sSplit(3)
                            ExportTopAlign1Pin = sSplit(19)
                            ExportTopAlign1X = GetStringValue(sSplit(26))
                            ExportTopAlign1Y = GetStringValue(sSplit(27))
                        End If

                        If sSplit(33) = "TopAlign2" Then
                            ExportTopAlign2RefDes = sSplit(3)
                            ExportTopAlign2Pin = sSplit(19)
                            ExportTopAlign2X = GetStringValue(sSplit(26))
                            ExportTopAlign2Y = GetStringValue(sSplit(27))
                        End If

                        If sSplit(33) = "BottomAlign1" Then
                            ExportBottomAlign1RefDes = sSplit(3)
                            ExportBottomAlign1Pin = sSplit(19)
                            ExportBottomAlign1X = GetStringValue(sSplit(26))
                            ExportBottomAlign1Y = GetStringValue(sSplit(27))
                        End If

                        If sSplit(33) = "BottomAlign2" Then
                            ExportBottomAlign2RefDes = sSplit(3)
                            ExportBottomAlign2Pin = sSplit(19)
                            ExportBottomAlign2X = GetStringValue(sSplit(26))
                            ExportBottomAlign2Y = GetStringValue(sSplit(27))
                        End If

                        If GetStringValue(sSplit(26)) < 0 Or GetStringValue(sSplit(27)) < 0 Then
                            bRetCode = False
                        End If

                    Case "COMP"

                        ComponentRecordCount = ComponentRecordCount + 1

                        ' Is this COMP in a Board Type we know about?
                        For iBrd = 1 To BoardTypes.Count
                            If BoardTypes.Item(iBrd).BoardID = sSplit(2) Then


                                ' Components with zero pins are other reference items for optical comps.
                                ' ..and we dont want them.
                                If CInt(Val(sSplit(12))) > 0 Then
                                    bValidType = True
                                    Exit For
                                End If
                            End If
                        Next iBrd

                        ' Add the Component
                        If bValidType = True Then
                            Dim oPins As Pins = New Pins

                            ' The last argument is the lookup key: board ID "B1" with field 3 "U5"
                            ' gives "B1U5". PIN records rebuild it the same way.
                            oSOLRAZOComponent = BoardTypes.Item(iBrd).Components.Add(oPins, _
                                                                           sSplit(3), _
                                                                           sSplit(4), _
                                                                           sSplit(5), _
                                                                           sSplit(6), _
                                                                           sSplit(7), _
                                                                           sSplit(8), _
                                                                           sSplit(9), _
                                                                           sSplit(10), _
                                                                           sSplit(11), _
                                                                           sSplit(12), _
                                                                           sSplit(13), _
                                                                           sSplit(14), _
                                                                           sSplit(15), _
                                                                           sSplit(16), _
                                                                           sSplit(17), _
                                                                           sSplit(18), _
                                                                           sSplit(33), _
                                                                           BoardTypes.Item(iBrd).BoardID & _
                                                                           sSplit(3))


                        End If

                    Case "BOARD"

                        ResultsObject.Items.Add("BOARD: " & sSplit(2) & " : " & sSplit(3))
                        ResultsObject.SelectedIndex = ResultsObject.Items.Count - 1

                        BoardRecordCount = BoardRecordCount + 1

                        Boards.Add(GetStringValue(sSplit(13)), _
                                   sSplit(2), _
                                   sSplit(3), _
                                   GetStringValue(sSplit(14)), _
                                   GetStringValue(sSplit(15)), _
                                   sSplit(16), _
                                   GetStringValue(sSplit(28)), _
                                   GetStringValue(sSplit(29)), _
                                   "")


                        ' If either header dimension is 0, both are replaced by the size of the
                        ' board just added. Boards.Item(BoardRecordCount) relies on each BOARD
                        ' record adding exactly one entry to a list that started empty. Once both
                        ' are non-zero, later boards leave the size alone.
                        If PanelSizeX = 0 Or PanelSizeY = 0 Then
                            PanelSizeX = Boards.Item(BoardRecordCount).XSize
                            PanelSizeY = Boards.Item(BoardRecordCount).YSize
                        End If


                        bValidType = False

                        ' Is this a board type that we have seen before
                        For iBrd = 1 To BoardTypes.Count
                            If BoardTypes.Item(iBrd).BoardID = sSplit(2) Then
                                bValidType = True
                                Exit For
                            End If
                        Next iBrd

                        ' If not, create a new "BoardType" class
                        If bValidType = False Then
                            BoardTypes.Add(sSplit(2), New Components, New Vias, New TestPoints, _
                                New Probes, New Fiducials, New Holes, "")
                        End If

                        ' This message is added once per BOARD record.
                        ResultsObject.Items.Add("Processing Board Entities, This may take several minutes...")
                        ResultsObject.SelectedIndex = ResultsObject.Items.Count - 1
                        ResultsObject.Refresh()

                    Case "TESTPOINT"

                        TestPointRecordCount = TestPointRecordCount + 1
                        TotalFeatures = TotalFeatures + 1

                        ' Is this TESTPOINT in a Board Type we know about?
                        For iBrd = 1 To BoardTypes.Count
                            If BoardTypes.Item(iBrd).BoardID = sSplit(2) Then
                                bValidType = True
                                Exit For
                            End If
                        Next iBrd

                        ' Add the TestPoint
                        If bValidType = True Then
                            BoardTypes.Item(iBrd).TestPoints.Add(sSplit(19), sSplit(5), sSplit(15), sSplit(16), _
                                                                 sSplit(20), sSplit(21), sSplit(NumberOfColumnInBoard), _
                                                                 sSplit(23), sSplit(24), sSplit(25), sSplit(NumberOfColumnInPin), _
                                                                 sSplit(27), sSplit(28), sSplit(29), sSplit(30), _
                                                                 sSplit(31), sSplit(32), sSplit(33), sSplit(3), _
                                                                 "")

                            If sSplit(NumberOfColumnInBoard) <> "" Then 'Add the Net to Collection
                                If Not scNets.Contains(sSplit(NumberOfColumnInBoard)) Then scNets.Add(sSplit(NumberOfColumnInBoard), sSplit(NumberOfColumnInBoard))
                            End If
                        End If

                        ' The position comes from fields 13 and 14, with fields 26 and 27 used
                        ' wherever the first value is 0. Val returns 0 for empty text, so an empty
                        ' field 13 with "12.5" in field 26 gives X = 12.5.
                        dValX = Val(sSplit(13))
                        If dValX = 0 Then dValX = Val(sSplit(26))
                        dValY = Val(sSplit(14))
                        If dValY = 0 Then dValY = Val(sSplit(27))

                        If sSplit(33) = "TopAlign1" Then
                            ExportTopAlign1RefDes = sSplit(3)
                            ExportTopAlign1Pin = sSplit(19)
                            ExportTopAlign1X = dValX
                            ExportTopAlign1Y = dValY
                        End If

                        If sSplit(33) = "TopAlign2" Then
                            ExportTopAlign2RefDes = sSplit(3)
                            ExportTopAlign2Pin = sSplit(19)
                            ExportTopAlign2X = dValX
                            ExportTopAlign2Y = dValY
                        End If

                        If sSplit(33) = "BottomAlign1" Then
                            ExportBottomAlign1RefDes = sSplit(3)
                            ExportBottomAlign1Pin = sSplit(19)
                            ExportBottomAlign1X = dValX
                            ExportBottomAlign1Y = dValY
                        End If

                        If sSplit(33) = "BottomAlign2" Then
                            ExportBottomAlign2RefDes = sSplit(3)
                            ExportBottomAlign2Pin = sSplit(19)
                            ExportBottomAlign2X = dValX
                            ExportBottomAlign2Y = dValY
                        End If

                        If dValX < 0 Or dValY < 0 Then
                            bRetCode = False
                        End If


                    Case "FIDUCIAL"

                        FiducialRecordCount = FiducialRecordCount + 1

                        ' Is this FIDUCIAL in a Board Type we know about?
                        For iBrd = 1 To BoardTypes.Count
                            If BoardTypes.Item(iBrd).BoardID = sSplit(2) Then
                                bValidType = True
                                Exit For
                            End If
                        Next iBrd

                        ' Add the Fiducial
                        If bValidType = True Then
                            BoardTypes.Item(iBrd).Fiducials.Add(sSplit(19), sSplit(5), sSplit(15), sSplit(16), _
                                                                sSplit(20), sSplit(21), sSplit(NumberOfColumnInBoard), _
                                                                sSplit(23), sSplit(24), sSplit(25), sSplit(NumberOfColumnInPin), _
                                                                sSplit(27), sSplit(28), sSplit(29), sSplit(30), _
                                                                sSplit(31), sSplit(32), sSplit(33), sSplit(3), _
                                                                "")
                        Else
                            ' A fiducial whose board ID matches no board type, such as a
                            ' panel-level one, goes to PanelFiducials instead of being dropped.
                            PanelFiducials.Add(sSplit(19), sSplit(5), sSplit(15), sSplit(16), _
                                               sSplit(20), sSplit(21), sSplit(NumberOfColumnInBoard), _
                                               sSplit(23), sSplit(24), sSplit(25), sSplit(NumberOfColumnInPin), _
                                               sSplit(27), sSplit(28), sSplit(29), sSplit(30), _
                                               sSplit(31), sSplit(32), sSplit(33), sSplit(3), _
                                               "")
                        End If

                        ' Same fallback as test points: fields 13 and 14 first, then 26 and 27
                        ' where the value is 0.
                        dValX = Val(sSplit(13))
                        If dValX = 0 Then dValX = Val(sSplit(26))
                        dValY = Val(sSplit(14))
                        If dValY = 0 Then dValY = Val(sSplit(27))

                        If sSplit(33) = "TopAlign1" Then
                            ExportTopAlign1RefDes = sSplit(3)
                            ExportTopAlign1Pin = sSplit(19)
                            ExportTopAlign1X = dValX
                            ExportTopAlign1Y = dValY
                        End If

                        If sSplit(33) = "TopAlign2" Then
                            ExportTopAlign2RefDes = sSplit(3)
                            ExportTopAlign2Pin = sSplit(19)
                            ExportTopAlign2X = dValX
                            ExportTopAlign2Y = dValY
                        End If

                        If sSplit(33) = "BottomAlign1" Then
                            ExportBottomAlign1RefDes = sSplit(3)
                            ExportBottomAlign1Pin = sSplit(19)
                            ExportBottomAlign1X = dValX
                            ExportBottomAlign1Y = dValY
                        End If

                        If sSplit(33) = "BottomAlign2" Then
                            ExportBottomAlign2RefDes = sSplit(3)
                            ExportBottomAlign2Pin = sSplit(19)
                            ExportBottomAlign2X = dValX
                            ExportBottomAlign2Y = dValY
                        End If

                        If dValX < 0 Or dValY < 0 Then
                            bRetCode = False
                        End If


                    Case "PROBE"

                        ProbeRecordCount = ProbeRecordCount + 1

                        ' Is this PROBE in a Board Type we know about?
                        For iBrd = 1 To BoardTypes.Count
                            If BoardTypes.Item(iBrd).BoardID = sSplit(2) Then
                                bValidType = True
                                Exit For
                            End If
                        Next iBrd

                        ' A probe with both field 26 and field 27 exactly 0 is dropped, even on a
                        ' known board. One zero coordinate alone keeps it. ProbeRecordCount has
                        ' already counted it, and probe records set no alignment points.
                        If GetStringValue(sSplit(26)) = 0 And GetStringValue(sSplit(27)) = 0 Then
                            bValidType = False
                        End If

                        ' Add the PROBE
                        If bValidType = True Then

                            ' Net Name column - Pin Net Name - column 22
                            BoardTypes.Item(iBrd).Probes.Add(sSplit(19), sSplit(5), sSplit(15), sSplit(16), sSplit(20), sSplit(21), _
                                                             sSplit(NumberOfColumnInBoard), sSplit(23), sSplit(24), sSplit(25), sSplit(NumberOfColumnInPin), _
                                                             sSplit(27), sSplit(28), sSplit(29), sSplit(30), sSplit(31), sSplit(32), _
                                                             sSplit(33), sSplit(3), "")

                            If sSplit(NumberOfColumnInBoard) <> "" Then 'Add the Net to Collection
                                If Not scNets.Contains(sSplit(NumberOfColumnInBoard)) Then scNets.Add(sSplit(NumberOfColumnInBoard), sSplit(NumberOfColumnInBoard))
                            End If
                        End If

                        If GetStringValue(sSplit(26)) < 0 Or GetStringValue(sSplit(27)) < 0 Then
                            bRetCode = False
                        End If

                    Case "HOLE"

                        'Save Panelization Align pins 
                        If sSplit(33) = "Align1" Then AlignPin1 = sSplit(3)
                        ' Only field 3 is kept for the Align1 and Align2 tags. These are separate
                        ' from the TopAlign and BottomAlign points set below.
                        If sSplit(33) = "Align2" Then AlignPin2 = sSplit(3)
                        'SOLRAZO generation doesn't know Board order
                        ' Is this HOLE in a Board Type we know about?
                        For iBrd = 1 To BoardTypes.Count
                            If BoardTypes.Item(iBrd).BoardID = sSplit(2) Then
                                bValidType = True
                                Exit For
                            End If
                        Next iBrd

                        ' Add the HOLE
                        If bValidType = True Then
                            ' Holes pass "" where other features pass field 33, so the tag is not
                            ' stored with the hole. Holes with an unmatched board ID go to
                            ' PanelHoles.
                            BoardTypes.Item(iBrd).Holes.Add(sSplit(19), sSplit(5), sSplit(15), sSplit(16), _
                                                            sSplit(20), sSplit(21), sSplit(NumberOfColumnInBoard), _
                                                            sSplit(23), sSplit(24), sSplit(25), sSplit(NumberOfColumnInPin), _
                                                            sSplit(27), sSplit(28), sSplit(29), sSplit(30), _
                                                            sSplit(31), sSplit(32), "", sSplit(3), "")

                        Else

                            'no asignet Board i.e. Panelization hole corrds
                            PanelHoles.Add(sSplit(19), sSplit(5), sSplit(15), sSplit(16), _
                                           sSplit(20), sSplit(21), sSplit(NumberOfColumnInBoard), _
                                           sSplit(23), sSplit(24), sSplit(25), sSplit(NumberOfColumnInPin), _
                                           sSplit(27), sSplit(28), sSplit(29), sSplit(30), _
                                           sSplit(31), sSplit(32), "", sSplit(3), "")

                        End If

                        dValX = Val(sSplit(13))
                        ' NumberOfColumnInPin is 26, so this is the same field-26 fallback the
                        ' other feature types use.
                        If dValX = 0 Then dValX = Val(sSplit(NumberOfColumnInPin))
                        dValY = Val(sSplit(14))
                        If dValY = 0 Then dValY = Val(sSplit(27))

                        If sSplit(33) = "TopAlign1" Then
                            ExportTopAlign1RefDes = sSplit(3)
                            ExportTopAlign1Pin = sSplit(19)
                            ExportTopAlign1X = dValX
                            ExportTopAlign1Y = dValY
                        End If

                        If sSplit(33) = "TopAlign2" Then
                            ExportTopAlign2RefDes = sSplit(3)
                            ExportTopAlign2Pin = sSplit(19)
                            ExportTopAlign2X = dValX
                            ExportTopAlign2Y = dValY
                        End If

                        If sSplit(33) = "BottomAlign1" Then
                            ExportBottomAlign1RefDes = sSplit(3)
                            ExportBottomAlign1Pin = sSplit(19)
                            ExportBottomAlign1X = dValX
                            ExportBottomAlign1Y = dValY
                        End If

                        If sSplit(33) = "BottomAlign2" Then
                            ExportBottomAlign2RefDes = sSplit(3)
                            ExportBottomAlign2Pin = sSplit(19)
                            ExportBottomAlign2X = dValX
                            ExportBottomAlign2Y = dValY
                        End If

                        If dValX < 0 Or dValY < 0 Then
                            bRetCode = False
                        End If


                End Select

            End If

        Catch ex As Exception
            ' Any exception is reported here and the line returns False, including an index past
            ' the end of a short line. The rest of the line is not processed, but counters already
            ' incremented stay.
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Pre-Scan Line")
            bValidData = False
        End Try

        Return bValidData

    End Function

#End Region


End Class
