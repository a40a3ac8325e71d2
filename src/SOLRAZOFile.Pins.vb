Option Strict Off
Option Explicit On
Imports Scripting
Imports System.Math
Imports VB = Microsoft.VisualBasic
Partial Friend Class SOLRAZOFile

    ''' <summary>
    ''' Builds one database pin row for pPin, logs it to the log of its side, and then calls
    ''' CreateRanges for the new row. When pPin2 is given, its position becomes the second probe
    ''' head position. Returns False if the insert or range creation fails or any exception occurs;
    ''' the Catch only logs.
    ''' </summary>
    Public Function CreatePin(ByVal iBoardNumber As Integer, ByVal sComponentId As String, ByRef iPinNumber As Short, ByRef pPin As SOLRAZOPin, ByRef tsTopLog As TextStream, ByRef tsBottomLog As TextStream, ByRef sSide As String, ByRef sPinId As String, ByRef pPin2 As SOLRAZOPin, ByVal bTest As Boolean) As Boolean

        Dim xLoc2 As Double
        Dim yLoc2 As Double
        Dim xLoc As Double
        Dim yLoc As Double
        Dim xLoc3 As Double
        Dim yLoc3 As Double
        Dim bAllowProbe As Boolean
        Dim bResults As Boolean
        Dim sDBSetting As String
        Dim vSettings() As String
        Dim tsCurrentLog As TextStream
        Dim vPin() As Object

        Dim iEntityId As Integer
        Dim xSize As Double
        Dim ySize As Double
        xLoc = 0
        yLoc = 0
        xLoc2 = 0.0#
        yLoc2 = 0.0#
        bAllowProbe = True

        Try

            'Get Default Pin values
            sDBSetting = m_WorkstationDB.GetRegistrySetting("Options\Pin", "Options")
            ' The stored option string is split on tabs and must give at least three fields
            ' (enable, report letter, com port), or the later indexing throws and the pin is not
            ' created.
            If sDBSetting <> "" Then
                vSettings = Split(sDBSetting, vbTab)
            Else
                ' Defaults when no option is stored: pins disabled, report letter "A", com port 0.
                ReDim vSettings(2)
                vSettings(0) = "False"
                vSettings(1) = "A"
                vSettings(2) = "0"
            End If

            ' The second-head position starts at zero and is passed through ConvertCoordnate with
            ' the board unit. When pPin2 is Nothing, that value is what gets stored as X2/Y2.
            ConvertCoordnate("MILS", m_BoardUnitOfMeasure, xLoc2)
            ConvertCoordnate("MILS", m_BoardUnitOfMeasure, yLoc2)

            ' The only difference between the sides is the Boolean passed to ConvertXPosition:
            ' False for "TOP" and True for any other side string. Y conversion does not depend on
            ' side.
            If sSide = "TOP" Then
                xLoc = ConvertXPosition(GetStringValue(pPin.XLoc), UnitOfMeasure, False, PanelSizeX, Boards(iBoardNumber).XLocation, Boards(iBoardNumber).YLocation, Boards(iBoardNumber).Rotation)

                If Not pPin2 Is Nothing Then
                    xLoc2 = ConvertXPosition(GetStringValue(pPin2.XLoc), UnitOfMeasure, False, PanelSizeX, Boards(iBoardNumber).XLocation, Boards(iBoardNumber).YLocation, Boards(iBoardNumber).Rotation)
                End If
            Else
                xLoc = ConvertXPosition(GetStringValue(pPin.XLoc), UnitOfMeasure, True, PanelSizeX, Boards(iBoardNumber).XLocation, Boards(iBoardNumber).YLocation, Boards(iBoardNumber).Rotation)

                If Not pPin2 Is Nothing Then
                    xLoc2 = ConvertXPosition(GetStringValue(pPin2.XLoc), UnitOfMeasure, True, PanelSizeX, Boards(iBoardNumber).XLocation, Boards(iBoardNumber).YLocation, Boards(iBoardNumber).Rotation)
                End If
            End If

            yLoc = ConvertYPosition(GetStringValue(pPin.YLoc), UnitOfMeasure, PanelSizeY, Boards(iBoardNumber).XLocation, Boards(iBoardNumber).YLocation, Boards(iBoardNumber).Rotation)
            If Not pPin2 Is Nothing Then
                yLoc2 = ConvertYPosition(GetStringValue(pPin2.YLoc), UnitOfMeasure, PanelSizeY, Boards(iBoardNumber).XLocation, Boards(iBoardNumber).YLocation, Boards(iBoardNumber).Rotation)
            End If

            ' A two-headed prober needs the first head left of the second. If not, both coordinate
            ' pairs are swapped and the pin is marked not probe-allowed. Example: X=500, X2=200 is
            ' stored as X=200, X2=500 with AllowProbe False. With no pPin2, X2 keeps its default,
            ' so any X greater than it triggers the swap.
            If SOLRAZOFileClass.TwoHeadedProber Then
                If xLoc > xLoc2 Then
                    bAllowProbe = False
                    xLoc3 = xLoc
                    xLoc = xLoc2
                    xLoc2 = xLoc3
                    yLoc3 = yLoc
                    yLoc = yLoc2
                    yLoc2 = yLoc3
                End If
            End If

            ' The row is sized from the live Pins column count, but indices up to 35 are written
            ' below, so the table must have at least 36 columns or the insert is abandoned through
            ' the Catch.
            ReDim vPin(m_WorkstationDB.GetColumnCount("Pins") - 1)

            vPin(0) = Nothing
            vPin(1) = sComponentId
            vPin(2) = pPin.NetName
            If sSide = "TOP" Then
                ' tsCurrentLog is chosen here, after the coordinate work. An exception earlier
                ' than this is logged by the Catch, which picks the log itself.
                tsCurrentLog = tsTopLog
            Else
                tsCurrentLog = tsBottomLog
            End If
            tsCurrentLog.WriteLine("  Net Name: " & pPin.NetName)
            vPin(3) = iPinNumber
            tsCurrentLog.WriteLine("  Pin Number: " & CStr(iPinNumber))
            vPin(4) = pPin.PinName
            tsCurrentLog.WriteLine("  Pin Name: " & pPin.PinName)

            vPin(5) = "50" '=defect
            vPin(6) = CBool(vSettings(0)) '=enable
            vPin(7) = False '= queue
            vPin(8) = bTest '=test
            vPin(9) = "+"
            vPin(10) = "Off"
            vPin(11) = "0.0"  '=threshold (keithley)
            vPin(12) = vSettings(1) '=report letter
            ' Incremented before the insert, so a failed insert still uses up an order number.
            m_PinOrderNumber = m_PinOrderNumber + 1
            vPin(13) = m_PinOrderNumber
            vPin(14) = 0 '=pin function
            vPin(15) = xLoc
            tsCurrentLog.WriteLine("  Pin X: " & vPin(15))
            vPin(16) = yLoc
            tsCurrentLog.WriteLine("  Pin Y: " & vPin(16))
            vPin(17) = 0 '= x2
            vPin(18) = xLoc2
            tsCurrentLog.WriteLine("  Pin X2: " & vPin(18))
            vPin(19) = yLoc2
            tsCurrentLog.WriteLine("  Pin Y2: " & vPin(19))
            vPin(20) = 0 '=z2
            vPin(21) = System.DBNull.Value
            vPin(22) = CInt(Val(vSettings(2))) '=com port
            vPin(23) = bAllowProbe
            vPin(24) = False '=open detect
            vPin(25) = False '=history
            vPin(26) = False '=board power limit status
            vPin(27) = pPin.AccessSurface
            vPin(28) = pPin.NetPotential
            vPin(29) = pPin.PinFunction
            vPin(30) = pPin.PinDirection
            ' Pad sizes are parsed with Val, so non-numeric text becomes 0 before conversion to
            ' mils.
            xSize = Val(pPin.XSize)
            ConvertCoordnate("MILS", m_BoardUnitOfMeasure, xSize)
            vPin(31) = xSize
            ySize = Val(pPin.YSize)
            ConvertCoordnate("MILS", m_BoardUnitOfMeasure, ySize)
            vPin(32) = ySize
            vPin(33) = pPin.PadShape
            vPin(34) = pPin.Technology
            vPin(35) = pPin.DrillSize

            ' AddPin returning 0 is treated as success. An entity id of -1 is still a failed
            ' insert, and that exits the Try with False before any ranges are created.
            If m_WorkstationDB.AddPin(vPin, iEntityId) = 0 Then
                sPinId = iEntityId.ToString
                If CDbl(sPinId) = -1 Then
                    If sSide = "TOP" Then
                        tsCurrentLog = tsTopLog
                    Else
                        tsCurrentLog = tsBottomLog
                    End If
                    tsCurrentLog.WriteLine("Unable to add Pin Number: " & CStr(iPinNumber))
                    bResults = False
                    Exit Try
                End If

                ' The pin counts as created only if its ranges are also created for the new pin
                ' id.
                If Not CreateRanges(sPinId, tsCurrentLog) Then
                    bResults = False
                Else bResults = True
                End If
            Else
                ' A non-zero AddPin result leaves bResults at its default False.
                tsCurrentLog.WriteLine("Unable to add Pin Number: " & CStr(iPinNumber))
            End If
        Catch exError As Exception
            If sSide = "TOP" Then
                tsCurrentLog = tsTopLog
            Else
                tsCurrentLog = tsBottomLog
            End If
            tsCurrentLog.WriteLine("SOLRAZO File Create Pin: " & exError.Message)
        End Try
        Return bResults

    End Function
    ''' <summary>
    ''' Creates every pin row for one component of a board and reports progress to ResultsObject and
    ''' the side's log. Without a two-headed prober, each pin is created alone. With one, adjacent
    ''' pins may be paired (pin-to-pin), and pins may also be paired with a common-net pin. Returns
    ''' False if any pin fails, but keeps going through the remaining pins.
    ''' </summary>
    Public Function CreateComponentPins(ByVal iBoardNumber As Integer, ByVal iBoardType As Integer, ByVal iComponentNumber As Integer, ByVal tsTopLog As TextStream, ByVal tsBottomLog As TextStream, ByVal sComponentId As String, ByVal sComponentSide As String) As Boolean

        Dim iPinCount As Integer
        Dim iPinIndex As Integer
        Dim iBoardPinIndex As Integer
        Dim iSearchIndex As Integer
        Dim m_Pin As SOLRAZOPin
        Dim m_Pin2 As SOLRAZOPin
        'UPGRADE_NOTE: LoopSeq was upgraded to LoopSeq_Renamed. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
        Dim LoopSeq_Renamed As Integer
        Dim bReturnValue As Boolean
        Dim bDoProbe As Boolean
        Dim sTempComp As String
        Dim iRangeNumber As Integer
        Dim sTempID As String = ""
        Dim bIsCommonPinFound As Boolean
        Dim bReturnTrue As Boolean
        Dim bLeadCreated As Boolean
        Dim tsCurrentLog As TextStream

        m_Pin = Nothing
        m_Pin2 = Nothing
        bReturnTrue = True
        bDoProbe = True
        LoopSeq_Renamed = 0
        iRangeNumber = 0
        bLeadCreated = False

        Try

            bReturnValue = True
            sTempComp = ""

            ' The log is picked once from the component side and reused for common-net messages
            ' further down.
            If sComponentSide = "TOP" Then
                tsCurrentLog = tsTopLog
            Else
                tsCurrentLog = tsBottomLog
            End If

            iPinCount = BoardTypes(iBoardType).Components(iComponentNumber).Pins.Count
            ' Single-head path: pins are created in pin-number order 1..count, not in collection
            ' order.
            If Not SOLRAZOFileClass.TwoHeadedProber Then
                For iPinIndex = 1 To iPinCount
                    ' DoEvents keeps the form repainting and ResultsObject updating during long
                    ' imports.
                    System.Windows.Forms.Application.DoEvents()
                    ' Fast path when the collection position matches the pin number. Otherwise the
                    ' search finds the position holding that number. Example: pins stored with
                    ' numbers 2,1,3. For number 1, Pins(1) holds 2, so the search finds Pins(2).
                    ' If no pin carries the number, the loop leaves iBoardPinIndex equal to the
                    ' number itself.
                    If BoardTypes(iBoardType).Components(iComponentNumber).Pins(iPinIndex).PinNumber = iPinIndex Then
                        iBoardPinIndex = iPinIndex
                    Else
                        For iSearchIndex = 1 To iPinCount
                            If BoardTypes(iBoardType).Components(iComponentNumber).Pins(iSearchIndex).PinNumber = iPinIndex Then
                                iBoardPinIndex = iSearchIndex
                                Exit For
                            End If
                            iBoardPinIndex = iPinIndex
                        Next iSearchIndex
                    End If
                    bReturnValue = CreatePin(iBoardNumber, sComponentId, CShort(iPinIndex), BoardTypes(iBoardType).Components(iComponentNumber).Pins(iBoardPinIndex), tsTopLog, tsBottomLog, sComponentSide, sTempID, Nothing, BoardTypes(iBoardType).Components(iComponentNumber).Test)

                    If Not bReturnValue Then
                        ResultsObject.Items.Add("Error Creating Pin " & iPinIndex)
                        ResultsObject.SelectedIndex = ResultsObject.Items.Count - 1
                        ResultsObject.Refresh()
                        bReturnTrue = False
                    Else
                        ResultsObject.Items.Add("Created " & Boards(iBoardNumber).RefDes & " " & BoardTypes(iBoardType).Components(iComponentNumber).RefDes & " Pin " & BoardTypes(iBoardType).Components(iComponentNumber).Pins(iBoardPinIndex).PinNumber & " (" & BoardTypes(iBoardType).Components(iComponentNumber).Pins(iBoardPinIndex).PinName & ") in " & sComponentSide & " sequence")
                        ResultsObject.SelectedIndex = ResultsObject.Items.Count - 1
                        ResultsObject.Refresh()
                        LoopSeq_Renamed = LoopSeq_Renamed + 1
                    End If
                Next iPinIndex
            Else
                ' Pin-to-pin pairing only applies to two- or three-pin parts. It pairs each pin
                ' with the next number (1-2, then 2-3), giving iPinCount-1 paired rows. bDoProbe
                ' starts from PinToGround and decides whether common-net rows follow.
                If SOLRAZOFileClass.PinToPin And (iPinCount = 2 Or iPinCount = 3) Then
                    If SOLRAZOFileClass.PinToGround Then
                        bDoProbe = True
                    Else
                        bDoProbe = False
                    End If
                    For iPinIndex = 1 To iPinCount - 1
                        System.Windows.Forms.Application.DoEvents()
                        If BoardTypes(iBoardType).Components(iComponentNumber).Pins(iPinIndex).PinNumber = iPinIndex Then
                            iBoardPinIndex = iPinIndex
                            ' iRangeNumber here holds the collection position of the partner pin
                            ' with the next pin number, found the same way as the first pin.
                            iRangeNumber = iPinIndex + 1
                        Else
                            For iSearchIndex = 1 To iPinCount
                                If BoardTypes(iBoardType).Components(iComponentNumber).Pins(iSearchIndex).PinNumber = iPinIndex Then
                                    iBoardPinIndex = iSearchIndex
                                    Exit For
                                End If
                                iBoardPinIndex = iPinIndex
                            Next iSearchIndex
                            For iSearchIndex = 1 To iPinCount
                                If BoardTypes(iBoardType).Components(iComponentNumber).Pins(iSearchIndex).PinNumber = iPinIndex + 1 Then
                                    iRangeNumber = iSearchIndex
                                    Exit For
                                End If
                                iRangeNumber = iPinIndex + 1
                            Next iSearchIndex
                        End If
                        ' m_Pin and m_Pin2 refer to the collection's own pin objects, so the
                        ' renaming below changes the stored pins until it is undone at the end of
                        ' the iteration.
                        m_Pin = BoardTypes(iBoardType).Components(iComponentNumber).Pins(iBoardPinIndex)
                        m_Pin2 = BoardTypes(iBoardType).Components(iComponentNumber).Pins(iRangeNumber)
                        ' A pair touching the common net sets the flag. The flag is also set
                        ' whenever a pair is created, and that later suppresses the separate
                        ' common-net rows.
                        If SOLRAZOFileClass.CommonNet = m_Pin.NetName Or SOLRAZOFileClass.CommonNet = m_Pin2.NetName Then
                            bIsCommonPinFound = True
                        End If
                        Dim sPinName As String = m_Pin.PinName
                        Dim sPinNetName As String = m_Pin.NetName
                        ' The pair is stored under a combined name. Example: pins 1 "A" and 2 "K"
                        ' become "1-2 [A-K]" with net "N1-N2".
                        m_Pin.PinName = m_Pin.PinNumber.ToString & "-" & m_Pin2.PinNumber.ToString & " [" & m_Pin.PinName & "-" & m_Pin2.PinName & "]"
                        m_Pin.NetName = m_Pin.NetName & "-" & m_Pin2.NetName

                        ' The pair is created unless the pins are closer than gMinimumSpacing in
                        ' both X and Y. A pair that is too close is logged and instead forces the
                        ' common-net pass.
                        If Not (System.Math.Abs(m_Pin.XLoc - m_Pin2.XLoc) < gMinimumSpacing And System.Math.Abs(m_Pin.YLoc - m_Pin2.YLoc) < gMinimumSpacing) Then
                            bIsCommonPinFound = True
                            bReturnValue = CreatePin(iBoardNumber, sComponentId, CShort(iPinIndex), m_Pin, tsTopLog, tsBottomLog, sComponentSide, sTempID, m_Pin2, BoardTypes(iBoardType).Components(iComponentNumber).Test)
                            If Not bReturnValue Then
                                ResultsObject.Items.Add("Error Creating Pin " & iPinIndex)
                                ResultsObject.SelectedIndex = ResultsObject.Items.Count - 1
                                ResultsObject.Refresh()
                                bReturnTrue = False
                            Else
                                ' Pins(iBoardPinIndex) is the same object as m_Pin, so the message
                                ' shows the combined name, because the original name is only
                                ' restored afterwards.
                                ResultsObject.Items.Add("Created " & Boards(iBoardNumber).RefDes & " " & BoardTypes(iBoardType).Components(iComponentNumber).RefDes & " Pin " & BoardTypes(iBoardType).Components(iComponentNumber).Pins(iBoardPinIndex).PinNumber & " (" & BoardTypes(iBoardType).Components(iComponentNumber).Pins(iBoardPinIndex).PinName & ") in " & sComponentSide & " sequence")
                                ResultsObject.SelectedIndex = ResultsObject.Items.Count - 1
                                ResultsObject.Refresh()
                                LoopSeq_Renamed = LoopSeq_Renamed + 1
                            End If
                        Else
                            ResultsObject.Items.Add("Pins to close for Pin 2 Pin")
                            ResultsObject.SelectedIndex = ResultsObject.Items.Count - 1
                            ResultsObject.Refresh()
                            If sComponentSide = "TOP" Then
                                tsCurrentLog = tsTopLog
                            Else
                                tsCurrentLog = tsBottomLog
                            End If
                            tsCurrentLog.WriteLine("  Pins to close for Pin 2 Pin")
                            bDoProbe = True
                        End If

                        ' Restores the original name and net so later passes and other boards see
                        ' the unmodified pin.
                        m_Pin.PinName = sPinName
                        m_Pin.NetName = sPinNetName
                    Next iPinIndex

                    ' The common-net pass is skipped only when every pair was created and a common
                    ' pin was flagged. Example: a three-pin part with one pair too close gives
                    ' LoopSeq 1, which is not 2, so the pass still runs.
                    If LoopSeq_Renamed = iPinCount - 1 Then
                        If bIsCommonPinFound Then bDoProbe = False
                    End If
                End If

                If bDoProbe Then
                    ' iBoardPinIndex is reused as an offset so common-net pin numbers continue
                    ' after the paired rows. Example: one pair created on a three-pin part gives
                    ' numbers 2, 3 and 4.
                    iBoardPinIndex = LoopSeq_Renamed
                    For iPinIndex = 1 To iPinCount
                        System.Windows.Forms.Application.DoEvents()
                        If BoardTypes(iBoardType).Components(iComponentNumber).Pins(iPinIndex).PinNumber = iPinIndex Then
                            iRangeNumber = iPinIndex
                        Else
                            For iSearchIndex = 1 To iPinCount
                                If BoardTypes(iBoardType).Components(iComponentNumber).Pins(iSearchIndex).PinNumber = iPinIndex Then
                                    iRangeNumber = iSearchIndex
                                    Exit For
                                End If
                                iRangeNumber = iPinIndex
                            Next iSearchIndex
                        End If
                        m_Pin = BoardTypes(iBoardType).Components(iComponentNumber).Pins(iRangeNumber)
                        m_Pin2 = Nothing

                        ' With CommonLead set, no second pin is searched for and CreatePin uses
                        ' its default second-head position. Otherwise the nearest-rule match from
                        ' FindCommonNetPin becomes the second head.
                        If Not SOLRAZOFileClass.CommonLead Then
                            ' m_Pin2 is reset to Nothing just above. FindCommonNetPin keeps any
                            ' pin already in its ByRef argument, so the reset lets a fresh search
                            ' happen for every pin.
                            If Not FindCommonNetPin(iBoardType, iComponentNumber, SOLRAZOFileClass.CommonNet, m_Pin, m_Pin2, sComponentSide, sTempComp) Then
                                tsCurrentLog.WriteLine("Error finding Common Net Pin " & iPinIndex)
                                ResultsObject.Items.Add("Error finding Common Net Pin " & iPinIndex)
                                ResultsObject.SelectedIndex = ResultsObject.Items.Count - 1
                                ResultsObject.Refresh()
                                bReturnTrue = False
                            Else
                                tsCurrentLog.WriteLine("  Common Net Comp: " & sTempComp & " Pin: " & m_Pin2.PinName & " #: " & m_Pin2.PinNumber & " SOLRAZO X: " & m_Pin2.XLoc & " SOLRAZO Y: " & m_Pin2.YLoc)
                            End If
                        End If

                        ' The pin is still created when no common-net pin was found, in that case
                        ' with the default second-head position.
                        bReturnValue = CreatePin(iBoardNumber, sComponentId, CShort(iPinIndex + iBoardPinIndex), m_Pin, tsTopLog, tsBottomLog, sComponentSide, sTempID, m_Pin2, BoardTypes(iBoardType).Components(iComponentNumber).Test)
                        If Not bReturnValue Then
                            ResultsObject.Items.Add("Error Creating Pin " & iPinIndex)
                            ResultsObject.SelectedIndex = ResultsObject.Items.Count - 1
                            ResultsObject.Refresh()
                            bReturnTrue = False
                        Else
                            ResultsObject.Items.Add("Created " & Boards(iBoardNumber).RefDes & " " & BoardTypes(iBoardType).Components(iComponentNumber).RefDes & " Pin " & BoardTypes(iBoardType).Components(iComponentNumber).Pins(iRangeNumber).PinNumber & " (" & BoardTypes(iBoardType).Components(iComponentNumber).Pins(iRangeNumber).PinName & ") in " & sComponentSide & " sequence")
                            ResultsObject.SelectedIndex = ResultsObject.Items.Count - 1
                            ResultsObject.Refresh()
                            LoopSeq_Renamed = LoopSeq_Renamed + 1
                        End If
                    Next iPinIndex
                End If

                ' If the number of rows created differs from the part's pin count, the component's
                ' stored pin count is updated to match. This happens only in the two-headed path.
                If LoopSeq_Renamed <> BoardTypes(iBoardType).Components(iComponentNumber).NumberOfPins Then
                    If Not m_WorkstationDB.SetNetNumberOfPins(sComponentId, CShort(LoopSeq_Renamed)) Then
                        bReturnTrue = False
                    End If
                End If
            End If

            CreateComponentPins = bReturnTrue

        Catch exError As Exception

            If sComponentSide = "TOP" Then
                tsCurrentLog = tsTopLog
            Else
                tsCurrentLog = tsBottomLog
            End If
            tsCurrentLog.WriteLine("SOLRAZO File Create Component Pins: " & exError.Message)
            CreateComponentPins = False
        End Try
    End Function
    ''' <summary>
    ''' Finds a pin on sCommonNet, on the same side as sSide, that is at least gMinimumSpacing from
    ''' pPin in X or Y. A match on component iComponentNumber is preferred over matches on other
    ''' components. Among several matches of the same kind, the last one scanned wins. The first
    ''' argument indexes BoardTypes.
    ''' </summary>
    Public Function FindCommonNetPin(ByVal iBoardNumber As Integer, _
                                     ByVal iComponentNumber As Integer, _
                                     ByVal sCommonNet As String, _
                                     ByVal pPin As SOLRAZOPin, _
                                     ByRef pPin2 As SOLRAZOPin, _
                                     ByVal sSide As String, _
                                     ByRef sComp As String) As Boolean

        Dim iComponentIndex As Integer
        Dim iPinIndex As Integer
        Dim sTempComp As String = ""
        Dim m_TempPin As SOLRAZOPin = Nothing
        Dim pIteratePin As SOLRAZOPin
        Dim sCompSide As String

        Try
            For iComponentIndex = 1 To BoardTypes(iBoardNumber).Components.Count
                ' A component's probe side comes from its own side and its first pin's side and
                ' technology. It is read from Pins(1), so a component with no pins throws and the
                ' search returns False. Both, None and unknown sides give an empty string and are
                ' skipped.
                Select Case SideToProbe(BoardTypes(iBoardNumber).Components(iComponentIndex).Side, _
                                        BoardTypes(iBoardNumber).Components(iComponentIndex).Pins(1).Side, _
                                        BoardTypes(iBoardNumber).Components(iComponentIndex).Pins(1).Technology)
                    Case BoardSides.SOLRAZOTop
                        sCompSide = "TOP"
                    Case BoardSides.SOLRAZOBottom
                        sCompSide = "BOTTOM"
                    Case BoardSides.SOLRAZOBoth
                        sCompSide = ""
                    Case BoardSides.SOLRAZONone
                        sCompSide = ""
                    Case Else
                        sCompSide = ""
                End Select
                If sCompSide <> "" And sCompSide = sSide Then
                    For iPinIndex = 1 To BoardTypes(iBoardNumber).Components(iComponentIndex).Pins.Count
                        pIteratePin = BoardTypes(iBoardNumber).Components(iComponentIndex).Pins(iPinIndex)
                        If pIteratePin.NetName = sCommonNet Then
                            ' The match only needs to be far enough on one axis. Example: with
                            ' spacing 50, pins 60 apart in X and 0 apart in Y qualify.
                            If (Abs(CDbl(pIteratePin.XLoc) - CDbl(pPin.XLoc)) >= gMinimumSpacing) Or _
                                (Abs(CDbl(pIteratePin.YLoc) - CDbl(pPin.YLoc)) >= gMinimumSpacing) Then
                                If iComponentNumber = iComponentIndex Then
                                    pPin2 = pIteratePin
                                    sComp = BoardTypes(iBoardNumber).Components(iComponentIndex).RefDes
                                Else
                                    m_TempPin = pIteratePin
                                    sTempComp = BoardTypes(iBoardNumber).Components(iComponentIndex).RefDes
                                End If
                            End If
                        End If
                    Next iPinIndex
                End If
            Next iComponentIndex

            ' If there is no match on the component itself, the last match from another component
            ' is used along with its reference designator.
            If pPin2 Is Nothing Then
                pPin2 = m_TempPin
                sComp = sTempComp
            End If

            ' Also False when the common net has no pin far enough away on that side. pPin2 stays
            ' Nothing in that case.
            If pPin2 Is Nothing Then
                FindCommonNetPin = False
                Exit Function
            End If

            FindCommonNetPin = True

        Catch exError As Exception
            FindCommonNetPin = False
        End Try

    End Function

    ''' <summary>
    ''' Handles the net-based counterpart of CreatePin. The net's own X/Y are stored as the test
    ''' position without board conversion, and the common net's X/Y become the second position when
    ''' given. It writes 27 columns, uses iPinNumber as the order number and always marks the pin as
    ''' tested. Success returns from inside the Try; every other path falls through to "Failed....."
    ''' and False.
    ''' </summary>
    Public Function CreateNetPin(ByVal sComponentId As String, ByRef iPinNumber As Short, ByRef nNet As SOLRAZONet, ByRef tsTopLog As TextStream, ByRef tsBottomLog As TextStream, ByRef sSide As String, ByRef sPinId As String, ByVal nCommonNet As SOLRAZONet) As Boolean
        '***********************************************************************
        'Description:  Creates a pin under the specified component.  A pin
        '  record is populated in the database.
        'Assumptions: None
        'Parameters:
        '   - sComponentId (input/string): Component part number
        '   - iPinNumber (input/integer): Pin Location
        '   - nNet (input/SOLRAZONet): SOLRAZO net type
        '    Results:
        '   - sPinId (output/string): Pin record ID
        '   - Returns true if API call is successful; False if problems occur
        '***********************************************************************

        Dim iEntityId As Integer
        Dim xLoc As Double
        Dim yLoc As Double
        Dim xLoc2 As Double
        Dim yLoc2 As Double
        Dim xLoc3 As Double
        Dim yLoc3 As Double
        Dim bResults As Boolean
        Dim bAllowProbe As Boolean
        Dim sDBSetting As String
        Dim vSettings() As String
        Dim tsCurrentLog As TextStream
        Dim vPin() As Object
        xLoc = 0.0#
        yLoc = 0.0#
        ' With no common net, this default of 1.0 passed through ConvertCoordnate is what gets
        ' stored as the common position. A common net replaces it unconverted.
        xLoc2 = 1.0#
        yLoc2 = 1.0#

        bAllowProbe = True

        Try
            If sSide = "TOP" Then
                tsCurrentLog = tsTopLog
            Else
                tsCurrentLog = tsBottomLog
            End If

            'Get Default Pin values
            sDBSetting = m_WorkstationDB.GetRegistrySetting("Options\Pin", "Options")
            If sDBSetting <> "" Then
                vSettings = Split(sDBSetting, vbTab)
            Else
                ReDim vSettings(2)
                vSettings(0) = "False"
                vSettings(1) = "A"
                vSettings(2) = "0"
            End If

            xLoc = nNet.XLocation
            yLoc = nNet.YLocation

            ConvertCoordnate("MILS", m_BoardUnitOfMeasure, xLoc2)
            ConvertCoordnate("MILS", m_BoardUnitOfMeasure, yLoc2)

            If Not nCommonNet Is Nothing Then
                xLoc2 = nCommonNet.XLocation
                yLoc2 = nCommonNet.YLocation
            End If

            ' Same left-to-right swap as in CreatePin. Example: test X 300 and common X 100 are
            ' swapped and AllowProbe becomes False.
            If SOLRAZOFileClass.TwoHeadedProber Then
                If xLoc > xLoc2 Then
                    bAllowProbe = False
                    xLoc3 = xLoc
                    xLoc = xLoc2
                    xLoc2 = xLoc3
                    yLoc3 = yLoc
                    yLoc = yLoc2
                    yLoc2 = yLoc3
                End If
            End If

            ' Only indices 0..26 are written here, so the later columns keep their default values
            ' in the array passed to AddPin.
            ReDim vPin(m_WorkstationDB.GetColumnCount("Pins") - 1)

            vPin(0) = Nothing
            vPin(1) = sComponentId
            vPin(2) = nNet.NetName
            tsCurrentLog.WriteLine("Pin Net Name: " & nNet.NetName)
            vPin(3) = iPinNumber
            tsCurrentLog.WriteLine("  Pin Number: " & CStr(iPinNumber))
            vPin(4) = nNet.PinName
            tsCurrentLog.WriteLine("  Pin Name: " & nNet.PinName)
            vPin(5) = "50" '=defect
            vPin(6) = CBool(vSettings(0)) '=enable
            vPin(7) = False '= queue
            vPin(8) = True '=test
            vPin(9) = "+"
            vPin(10) = "Off"
            vPin(11) = "0.0"  '=threshold (keithley)
            vPin(12) = vSettings(1) '=report letter
            vPin(13) = iPinNumber
            vPin(14) = 0 '=pin function
            vPin(15) = xLoc
            tsCurrentLog.WriteLine("  Test X: " & vPin(15))
            vPin(16) = yLoc
            tsCurrentLog.WriteLine("  Test Y: " & vPin(16))
            vPin(17) = 0 '= x2
            vPin(18) = xLoc2
            tsCurrentLog.WriteLine("  Common X: " & vPin(18))
            vPin(19) = yLoc2
            tsCurrentLog.WriteLine("  Common Y: " & vPin(19))
            vPin(20) = 0 '=z2
            vPin(21) = System.DBNull.Value
            vPin(22) = CInt(Val(vSettings(2))) '=com port
            vPin(23) = bAllowProbe
            vPin(24) = False '=open detect
            vPin(25) = False '=history
            vPin(26) = False '=board power limit status

            If m_WorkstationDB.AddPin(vPin, iEntityId) = 0 Then
                sPinId = iEntityId.ToString
                ' An entity id of -1 means the row was not created, and the method returns False
                ' without attempting ranges.
                If CDbl(sPinId) = -1 Then
                    If sSide = "TOP" Then
                        tsCurrentLog = tsTopLog
                    Else
                        tsCurrentLog = tsBottomLog
                    End If
                    tsCurrentLog.WriteLine("Unable to add Net Pin Number: " & CStr(iPinNumber))
                    bResults = False
                    Return bResults
                End If

                ' The result depends on range creation for the new pin, and the method returns
                ' immediately either way.
                If Not CreateRanges(sPinId, tsCurrentLog) Then
                    bResults = False
                Else bResults = True
                End If
                Return bResults
            Else
                ' A non-zero AddPin result reaches the shared failure log line below and returns
                ' False.
                tsCurrentLog.WriteLine("Failed to Add")
            End If

        Catch exError As Exception
            If sSide = "TOP" Then
                tsCurrentLog = tsTopLog
            Else
                tsCurrentLog = tsBottomLog
            End If
            tsCurrentLog.WriteLine("SOLRAZO File Create Net Pin: " & exError.Message)
        End Try
        tsCurrentLog.WriteLine("Failed.....")
        Return False

    End Function

    ''' <summary>
    ''' Drops the first and last character of the field. Example: "[12]" becomes "12". Values of
    ''' length 2 or less become "". On an error, DisplayError is shown and the function returns its
    ''' default value.
    ''' </summary>
    Public Function GetFieldValue(ByVal sRawField As String) As String
        '***********************************************************************
        'Description:  Cleans up erroneous data in some CFG files.  Returns cleaned
        '  data value.
        'Assumptions: None
        'Parameters:
        '   - sRawField (input/string): Original data value
        '***********************************************************************
        On Error GoTo ErrorHandler

        If Len(sRawField) > 2 Then
            GetFieldValue = Mid(sRawField, 2, Len(sRawField) - 2)
        Else
            GetFieldValue = ""
        End If

        Exit Function

ErrorHandler:
        Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Field Value")
        Exit Function
    End Function


End Class
