' Turns a component's pins and a net's data into tester pin records, and reads supporting settings
' from the registry. CreateComponentPins walks a component's pins in pin-number order and hands
' each one to CreatePin, picking its partner from the prober mode. The partner is Nothing on a
' single-headed prober, a common-net pin found by FindCommonNetPin for pin-to-ground, or the next
' numbered pin for pin-to-pin on two- or three-pin parts. Each outcome is added to ResultsObject,
' which is scrolled and repainted so progress shows while the export runs. CreateNetPin logs a net
' to the log stream for its side, adds one pin row, then adds up to four range rows keyed by the
' returned pin id. GetFieldValue and GetDefaultRange are standalone helpers: one strips a raw
' field's outer characters, the other builds a range name from registry values.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Friend Class SOLRAZOFile

    ''' <summary>
    ''' Sizes vaDummy in CreateNetPin; a VB bound of 26 gives slots 0 to 26, of which 0 through 25
    ''' are assigned there.
    ''' </summary>
    Public Const NumberOfColumnInPin As Integer = 26

    ''' <summary>
    ''' Returns True unless a CreatePin call reports failure or an exception is caught. A failed pin
    ''' does not stop the loop, so later pins are still created and only the result turns False.
    ''' iBoardNumber and iComponentNumber index the 1-based BoardTypes collections.
    ''' </summary>
    Public Function CreateComponentPins(ByVal iBoardNumber As Integer, ByVal iComponentNumber As Integer, ByVal tsTopLog As Scripting.TextStream, ByVal tsBottomLog As Scripting.TextStream, ByVal sComponentId As String, ByVal sComponentSide As String) As Boolean
        ' The purpose of this routine is to create the tester table pin records

        ' Declare Local Variables
        Dim lLoop As Integer = 0
        Dim lTestLoop As Integer
        Dim iPin1 As Integer
        Dim iPin2 As Integer
        Dim iPinCount As Integer
        Dim lPinCount As Integer
        Dim pThePin As SOLRAZOPin = Nothing
        Dim pThePinToCommon As SOLRAZOPin = Nothing
        Dim pCommonPin As SOLRAZOPin = Nothing
        ' sSide is passed to every CreatePin call as it stands; nothing in this method assigns it.
        Dim sSide As String = ""

        Try
            ' Start optimistic; each failing pin only flips this to False, it never leaves the
            ' loop.
            CreateComponentPins = True
            ' Determine Pins in component
            iPinCount = BoardTypes(iBoardNumber).Components(iComponentNumber).Pins.Count

            ' Single-headed prober: every pin gets one record with no partner pin, so Nothing is
            ' passed as the last CreatePin argument.
            If Not SOLRAZOFileClass.TwoHeadedProber Then
                For lLoop = 1 To iPinCount
                    ' DoEvents lets ResultsObject repaint during long exports, but it also lets
                    ' other UI events run in the middle of this loop.
                    Application.DoEvents()
                    ' Assign iPin1 to iPin2
                    If CDbl(BoardTypes(iBoardNumber).Components(iComponentNumber).Pins(lLoop).PinNumber) = lLoop Then
                        iPin1 = lLoop
                    Else
                        ' Each non-matching pass of the scan resets iPin1 to lLoop, so only an
                        ' Exit For keeps a match. When no pin carries number lLoop, the pin at
                        ' position lLoop is used instead.
                        For lTestLoop = 1 To iPinCount
                            If CDbl(BoardTypes(iBoardNumber).Components(iComponentNumber).Pins(lTestLoop).PinNumber) = lLoop Then
                                iPin1 = lTestLoop
                                Exit For
                            Else
                                iPin1 = lLoop
                            End If
                        Next lTestLoop
                    End If
                    ' Now Create Pin Record
                    If Not CreatePin(sComponentId, lLoop, BoardTypes(iBoardNumber).Components(iComponentNumber).Pins(iPin1), tsTopLog, tsBottomLog, sComponentSide, sSide, Nothing) Then
                        ' The failure message shows lLoop, the pin number sought, which can differ
                        ' from the collection position iPin1.
                        ResultsObject.Items.Add("Error Creating Pin " & lLoop)
                        CreateComponentPins = False
                        ' Selecting the last item scrolls the list to the newest message; Refresh
                        ' repaints it before the next pin is processed.
                        ResultsObject.SelectedIndex = ResultsObject.Items.Count - 1
                        ResultsObject.Refresh()
                    Else
                        ' The board designator comes from Boards at ExportBoardNumber + 1, not
                        ' from iBoardNumber, so ExportBoardNumber must already be set when this
                        ' runs.
                        ResultsObject.Items.Add("Created " & Boards(ExportBoardNumber + 1).RefDes & " " & BoardTypes(iBoardNumber).Components(iComponentNumber).RefDes & " Pin " & BoardTypes(iBoardNumber).Components(iComponentNumber).Pins(iPin1).PinNumber & " (" & BoardTypes(iBoardNumber).Components(iComponentNumber).Pins(iPin1).PinName & ") in " & sComponentSide & " sequence")
                        ResultsObject.SelectedIndex = ResultsObject.Items.Count - 1
                        ResultsObject.Refresh()
                    End If
                Next lLoop
            Else
                ' On a two-headed prober, PinToGround and PinToPin are checked independently. Both
                ' may run, giving a pin a ground record and a pair record; if neither is set, no
                ' record is made and the result stays True.
                If SOLRAZOFileClass.PinToGround Then
                    ' TEST TO GROUND ONLY CODE HERE
                    For lLoop = 1 To iPinCount
                        Application.DoEvents()
                        ' Assign iPin1 to iPin2
                        If CDbl(BoardTypes(iBoardNumber).Components(iComponentNumber).Pins(lLoop).PinNumber) = lLoop Then
                            iPin1 = lLoop
                        Else
                            For lTestLoop = 1 To iPinCount
                                If CDbl(BoardTypes(iBoardNumber).Components(iComponentNumber).Pins(lTestLoop).PinNumber) = lLoop Then
                                    iPin1 = lTestLoop
                                    Exit For
                                Else
                                    iPin1 = lLoop
                                End If
                            Next lTestLoop
                        End If
                        ' Now Create Pin Record
                        pThePin = BoardTypes(iBoardNumber).Components(iComponentNumber).Pins(iPin1)
                        ' With CommonLead there is no partner pin. Otherwise a pin on
                        ' SOLRAZOFileClass.CommonNet on the same side is sought.
                        If SOLRAZOFileClass.CommonLead Then
                            pCommonPin = Nothing
                        Else
                            ' pThePin is passed ByRef, so after this call it may be Nothing, with
                            ' the component pin moved into pCommonPin. The success message below
                            ' reads the pin again from the collection by iPin1, so it still names
                            ' the right pin.
                            FindCommonNetPin(iBoardNumber, SOLRAZOFileClass.CommonNet, pThePin, pCommonPin, sComponentSide)
                        End If
                        If Not CreatePin(sComponentId, lLoop, pThePin, tsTopLog, tsBottomLog, sComponentSide, sSide, pCommonPin) Then
                            ResultsObject.Items.Add("Error Creating Pin " & lLoop)
                            CreateComponentPins = False
                            ResultsObject.SelectedIndex = ResultsObject.Items.Count - 1
                            ResultsObject.Refresh()
                        Else
                            ResultsObject.Items.Add("Created " & Boards(ExportBoardNumber + 1).RefDes & " " & BoardTypes(iBoardNumber).Components(iComponentNumber).RefDes & " Pin " & BoardTypes(iBoardNumber).Components(iComponentNumber).Pins(iPin1).PinNumber & " (" & BoardTypes(iBoardNumber).Components(iComponentNumber).Pins(iPin1).PinName & ") in " & sComponentSide & " sequence")
                            ResultsObject.SelectedIndex = ResultsObject.Items.Count - 1
                            ResultsObject.Refresh()
                        End If
                    Next lLoop
                End If

                ' NOW TEST TO EACH OTHER CODE HERE
                If SOLRAZOFileClass.PinToPin And (iPinCount = 2 Or iPinCount = 3) Then
                    For lLoop = 1 To iPinCount - 1
                        Application.DoEvents()
                        ' Assign iPin1 to iPin2
                        If CDbl(BoardTypes(iBoardNumber).Components(iComponentNumber).Pins(lLoop).PinNumber) = lLoop Then
                            iPin1 = lLoop
                            ' The fast path takes position lLoop + 1 as the partner without
                            ' checking its pin number.
                            iPin2 = lLoop + 1
                        Else
                            For lTestLoop = 1 To iPinCount
                                If CDbl(BoardTypes(iBoardNumber).Components(iComponentNumber).Pins(lTestLoop).PinNumber) = lLoop Then
                                    iPin1 = lTestLoop
                                    Exit For
                                Else
                                    iPin1 = lLoop
                                End If
                            Next lTestLoop
                            ' A second scan finds the partner with number lLoop + 1, falling back
                            ' to position lLoop + 1 when none matches, just like the first scan.
                            For lTestLoop = 1 To iPinCount
                                If CDbl(BoardTypes(iBoardNumber).Components(iComponentNumber).Pins(lTestLoop).PinNumber) = lLoop + 1 Then
                                    iPin2 = lTestLoop
                                    Exit For
                                Else
                                    iPin2 = lLoop + 1
                                End If
                            Next lTestLoop
                        End If
                        ' Now Create Pin Record
                        pThePin = BoardTypes(iBoardNumber).Components(iComponentNumber).Pins(iPin1)
                        pThePinToCommon = BoardTypes(iBoardNumber).Components(iComponentNumber).Pins(iPin2)
                        ' A pair closer than gMinimumSpacing in both X and Y is skipped silently,
                        ' with no record and no message. If gMinimumSpacing were 0.05, pins at
                        ' (1.00, 2.00) and (1.03, 2.00) would be skipped, while (1.00, 2.00) and
                        ' (1.10, 2.00) would be written.
                        If (Math.Abs(CDbl(pThePin.XLoc) - CDbl(pThePinToCommon.XLoc)) < gMinimumSpacing) And (Math.Abs(CDbl(pThePin.YLoc) - CDbl(pThePinToCommon.YLoc)) < gMinimumSpacing) Then
                            ' Do Nothing
                        Else
                            ' The pair record is numbered with lLoop, the lower pin number of the
                            ' pair.
                            If Not CreatePin(sComponentId, lLoop, pThePin, tsTopLog, tsBottomLog, sComponentSide, sSide, pThePinToCommon) Then
                                ResultsObject.Items.Add("Error Creating Pin " & lLoop)
                                CreateComponentPins = False
                                ResultsObject.SelectedIndex = ResultsObject.Items.Count - 1
                                ResultsObject.Refresh()
                            Else
                                ResultsObject.Items.Add("Created " & Boards(ExportBoardNumber + 1).RefDes & " " & BoardTypes(iBoardNumber).Components(iComponentNumber).RefDes & " Pin " & BoardTypes(iBoardNumber).Components(iComponentNumber).Pins(iPin1).PinNumber & " (" & BoardTypes(iBoardNumber).Components(iComponentNumber).Pins(iPin1).PinName & ") in " & sComponentSide & " sequence")
                                ResultsObject.SelectedIndex = ResultsObject.Items.Count - 1
                                ResultsObject.Refresh()
                            End If
                        End If
                    Next lLoop
                End If
            End If

        Catch excep As Exception
            ' Any exception, such as a non-numeric pin number or location, or an index beyond the
            ' pin collection, lands here. It skips every remaining pin of the component.
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Create Component Pins: " & excep.Message)
            CreateComponentPins = False
        End Try
    End Function

    ''' <summary>
    ''' Scans every component probed from sSide for a pin on sCommonNet. The last matching pin far
    ''' enough from pPin wins.
    ''' The result comes back only through pPin and pPin2; the return value is never set to True.
    ''' </summary>
    Public Function FindCommonNetPin(ByVal iBoardNumber As Integer, ByVal sCommonNet As String, ByRef pPin As SOLRAZOPin, ByRef pPin2 As SOLRAZOPin, ByVal sSide As String) As Boolean
        ' lCompLoop and lPinLoop walk all components of the board type and then each pin of a
        ' component on the wanted side.
        Dim lCompLoop As Integer
        Dim lPinLoop As Integer
        Dim sPCBSide As String
        ' Holds the last match that lay far enough from pPin; it starts as Nothing, which drives
        ' the fallback after the loop.
        Dim pCommonPin As SOLRAZOPin = Nothing
        Dim pTestPin As SOLRAZOPin

        FindCommonNetPin = False
        Dim pExceptionPin As SOLRAZOPin
        Try
            ' Keeps the caller's original pin so it can be handed back through pPin2 when nothing
            ' qualifies.
            pExceptionPin = pPin
            For lCompLoop = 1 To BoardTypes(iBoardNumber).Components.Count
                ' The probe side comes from SideToProbe using the component side and the first
                ' pin's side and technology. Pins(1) requires at least one pin, so a component
                ' without pins throws into the Catch.
                Select Case SideToProbe(BoardTypes(iBoardNumber).Components(lCompLoop).Side, BoardTypes(iBoardNumber).Components(lCompLoop).Pins(1).Side, BoardTypes(iBoardNumber).Components(lCompLoop).Pins(1).Technology)
                    Case BoardSides.SOLRAZOTop
                        sPCBSide = "TOP"
                    Case BoardSides.SOLRAZOBottom
                        sPCBSide = "BOTTOM"
                    Case BoardSides.SOLRAZOBoth
                        sPCBSide = ""
                    Case BoardSides.SOLRAZONone
                        sPCBSide = ""
                    Case Else
                        sPCBSide = ""
                End Select
                ' Components probed from both sides, from neither side, or from an unrecognised
                ' side map to an empty string and are never scanned. Only an exact match with
                ' sSide ("TOP" or "BOTTOM") lets a component's pins be checked.
                If sPCBSide <> "" And sPCBSide = sSide Then
                    For lPinLoop = 1 To BoardTypes(iBoardNumber).Components(lCompLoop).Pins.Count
                        pTestPin = BoardTypes(iBoardNumber).Components(lCompLoop).Pins(lPinLoop)
                        ' Net names must match exactly; pins on any other net are passed over.
                        If pTestPin.NetName = sCommonNet Then
                            pPin2 = pTestPin
                            ' A match lying within gMinimumSpacing of pPin in both X and Y is
                            ' dropped for the last match that was far enough, which covers the pin
                            ' matching itself. A later match can still set pPin2 again.
                            If (Math.Abs(CDbl(pTestPin.XLoc) - CDbl(pPin.XLoc)) < gMinimumSpacing) AndAlso (Math.Abs(CDbl(pTestPin.YLoc) - CDbl(pPin.YLoc)) < gMinimumSpacing) Then
                                pPin2 = pCommonPin
                            Else
                                pCommonPin = pTestPin
                            End If
                        End If
                    Next lPinLoop
                End If
            Next lCompLoop
            ' When no pin on the common net qualifies, both ByRef arguments change. pPin2 gets the
            ' original pin and pPin becomes Nothing, because pCommonPin was never assigned. Callers
            ' must expect their pin variable to be replaced.
            If pPin2 Is Nothing Then
                pPin2 = pExceptionPin
                pPin = pCommonPin
            End If
        Catch excep As Exception
            ' After an exception, pPin and pPin2 keep whatever values they had reached, and the
            ' function still returns False.
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Find Common Net Pin: " & excep.Message)
        End Try
    End Function

    ''' <summary>
    ''' Writes the net's name, pin number, pin name and location to the log for sSide. It adds one
    ''' pin row through AddPin, returns the new id through sPinId, then adds one range row per
    ''' enabled default range. The result is True whenever the function reaches its end; only the
    ''' error handler leaves False.
    ''' </summary>
    Public Function CreateNetPin(ByVal sComponentId As String, ByRef iPinNumber As Short, ByRef nNet As SOLRAZONet, ByRef tsTopLog As Scripting.TextStream, ByRef tsBottomLog As Scripting.TextStream, ByRef sSide As String, ByRef sPinId As String, ByVal nCommonNet As SOLRAZONet) As Boolean


        Dim dLowXloc As Double
        Dim dHighXLoc As Double
        Dim dLowYLoc As Double
        Dim dHighYLoc As Double
        Dim dTemp As Double
        Dim lRangeNumber As Integer
        ' Dummy function to create the net record
        Dim saOptions() As String
        Dim sOptions As String
        Dim sDefaultRange As String
        Dim sRangeId As String
        Dim saDefaultRange() As String
        Dim tsOutputFile As Scripting.TextStream
        ' Bound NumberOfColumnInPin gives 27 slots. Their order is the column order AddPin
        ' receives, so indexes must not shift.
        Dim vaDummy(NumberOfColumnInPin) As Object
        dLowXloc = 0
        dHighXLoc = 0
        dLowYLoc = 0
        dHighYLoc = 0
        CreateNetPin = True
        ' Any runtime error from here on jumps to the handler, including a short settings string,
        ' a failed AddPin or AddRange, or an empty log stream. Rows already added by then stay in
        ' the database.
        On Error GoTo CreateNetPinExcept
        ' The Options\Pin setting is three tab-separated fields. Field 0 is parsed with CBool,
        ' field 1 is copied as text, and field 2 is read with Val. A stored value with fewer than
        ' three fields raises an index error into the handler.
        sOptions = m_WorkstationDB.GetRegistrySetting("Options\Pin", "Options")
        If sOptions <> "" Then
            saOptions = Split(sOptions, vbTab)
        Else
            ReDim saOptions(2)
            saOptions(0) = "False"
            saOptions(1) = "A"
            saOptions(2) = "0"
        End If
        ' The Options\Range setting is 32 tab-separated fields: four blocks of eight, one block
        ' per range. In each block, field 0 is the enable flag, fields 1 to 3 are copied as text,
        ' field 4 goes through CBool, and fields 5 to 7 through Val. With the built-in defaults,
        ' blocks 1, 2 and 4 are enabled and block 3 is not.
        sDefaultRange = m_WorkstationDB.GetRegistrySetting("Options\Range", "Options")
        If sDefaultRange <> "" Then
            saDefaultRange = Split(sDefaultRange, vbTab)
        Else
            ReDim saDefaultRange(31)
            saDefaultRange(0) = "True"
            saDefaultRange(1) = "3"
            saDefaultRange(2) = "100"
            saDefaultRange(3) = "200"
            saDefaultRange(4) = "True"
            saDefaultRange(5) = "5"
            saDefaultRange(6) = "5"
            saDefaultRange(7) = "0"
            saDefaultRange(8) = "True"
            saDefaultRange(9) = "3"
            saDefaultRange(10) = "10K"
            saDefaultRange(11) = "200"
            saDefaultRange(12) = "True"
            saDefaultRange(13) = "5"
            saDefaultRange(14) = "5"
            saDefaultRange(15) = "0"
            saDefaultRange(16) = "False"
            saDefaultRange(17) = "3"
            saDefaultRange(18) = "1K"
            saDefaultRange(19) = "200"
            saDefaultRange(20) = "True"
            saDefaultRange(21) = "5"
            saDefaultRange(22) = "5"
            saDefaultRange(23) = "0"
            saDefaultRange(24) = "False"
            saDefaultRange(25) = "3"
            saDefaultRange(26) = "100K"
            saDefaultRange(27) = "200"
            saDefaultRange(28) = "True"
            saDefaultRange(29) = "5"
            saDefaultRange(30) = "5"
            saDefaultRange(31) = "0"
        End If

        ' The net's own location is the low corner; a common net, when given, supplies the high
        ' corner.
        dLowXloc = nNet.XLocation
        dLowYLoc = nNet.YLocation
        If Not nCommonNet Is Nothing Then
            dHighXLoc = nCommonNet.XLocation
            dHighYLoc = nCommonNet.YLocation
        End If
        If Not nCommonNet Is Nothing Then
            ' When the common net lies at a smaller X, both X and Y are swapped together, so the
            ' low pair always holds the point with the smaller X.
            If dLowXloc > dHighXLoc Then
                CreateNetPin = False
                dTemp = dLowXloc
                dLowXloc = dHighXLoc
                dHighXLoc = dTemp
                dTemp = dLowYLoc
                dLowYLoc = dHighYLoc
                dHighYLoc = dTemp
            End If
        End If

        vaDummy(0) = Nothing
        ' Only the exact text "TOP" selects the top log; any other side, including an empty one,
        ' writes to the bottom log.
        If sSide = "TOP" Then
            tsOutputFile = tsTopLog
        Else
            tsOutputFile = tsBottomLog
        End If

        ' Write Net Information to Import Log
        vaDummy(1) = sComponentId
        vaDummy(2) = nNet.NetName
        tsOutputFile.WriteLine("  Net Name: " & nNet.NetName)
        vaDummy(3) = iPinNumber
        tsOutputFile.WriteLine("  Pin Number: " & iPinNumber)
        vaDummy(4) = nNet.PinName
        tsOutputFile.WriteLine("  Pin Name: " & nNet.PinName)
        ' Slots 5 and 7 to 11 get the same fixed values on every call; only slots 6, 12 and 25
        ' come from the Options\Pin setting.
        vaDummy(5) = "50"
        vaDummy(6) = CBool(saOptions(0))
        vaDummy(7) = True
        vaDummy(8) = False
        vaDummy(9) = "+"
        vaDummy(10) = "Off"
        vaDummy(11) = "0.0"
        vaDummy(12) = saOptions(1)
        vaDummy(13) = nNet.OptomizeSequence
        vaDummy(14) = 0
        vaDummy(15) = 0
        ' The location stored and logged is the net's own, not the swapped low/high values.
        vaDummy(16) = nNet.XLocation
        tsOutputFile.WriteLine("  Pin X: " & vaDummy(16))
        vaDummy(17) = nNet.YLocation
        tsOutputFile.WriteLine("  Pin Y: " & vaDummy(17))
        vaDummy(18) = 0
        vaDummy(19) = 0
        vaDummy(20) = 0
        vaDummy(21) = 0
        vaDummy(22) = 0
        vaDummy(23) = System.DBNull.Value
        vaDummy(24) = System.DBNull.Value
        ' Val reads only a leading number, so text such as "abc" becomes 0 instead of raising an
        ' error.
        vaDummy(25) = CInt(Val(saOptions(2)))

        ' The returned id links the range rows below to this pin and goes back to the caller
        ' through sPinId.
        sPinId = m_WorkstationDB.AddPin(vaDummy)

        ' One 57-slot array is reused for every range. Each block rewrites slots 0 to 16, so no
        ' values carry over between ranges; the other slots stay Nothing.
        Dim vaTemp(56) As Object
        ' Counts only the ranges actually added, so numbering has no gaps. With the default
        ' settings, blocks 1, 2 and 4 become ranges 1, 2 and 3.
        lRangeNumber = 1
        ' The enable flag must be the exact text "True"; any other value skips the whole block.
        If saDefaultRange(0) = "True" Then
            vaTemp(0) = Nothing
            vaTemp(1) = sPinId
            vaTemp(2) = lRangeNumber
            vaTemp(3) = CBool(saDefaultRange(0))
            vaTemp(4) = saDefaultRange(1)
            vaTemp(5) = saDefaultRange(2)
            vaTemp(6) = saDefaultRange(3)
            vaTemp(7) = CBool(saDefaultRange(4))
            vaTemp(8) = 0
            vaTemp(9) = 0
            vaTemp(10) = 0
            vaTemp(11) = 0
            vaTemp(12) = 0
            vaTemp(13) = 0
            vaTemp(14) = CInt(Val(saDefaultRange(5)))
            vaTemp(15) = CInt(Val(saDefaultRange(6)))
            vaTemp(16) = CInt(Val(saDefaultRange(7)))

            ' Each AddRange id overwrites sRangeId; the ranges are tied to the pin only through
            ' sPinId in slot 1.
            sRangeId = m_WorkstationDB.AddRange(vaTemp)
            lRangeNumber = lRangeNumber + 1
        End If
        If saDefaultRange(8) = "True" Then
            vaTemp(0) = Nothing
            vaTemp(1) = sPinId
            vaTemp(2) = lRangeNumber
            vaTemp(3) = CBool(saDefaultRange(8))
            vaTemp(4) = saDefaultRange(9)
            vaTemp(5) = saDefaultRange(10)
            vaTemp(6) = saDefaultRange(11)
            vaTemp(7) = CBool(saDefaultRange(12))
            vaTemp(8) = 0
            vaTemp(9) = 0
            vaTemp(10) = 0
            vaTemp(11) = 0
            vaTemp(12) = 0
            vaTemp(13) = 0
            vaTemp(14) = CInt(Val(saDefaultRange(13)))
            vaTemp(15) = CInt(Val(saDefaultRange(14)))
            vaTemp(16) = CInt(Val(saDefaultRange(15)))

            sRangeId = m_WorkstationDB.AddRange(vaTemp)
            lRangeNumber = lRangeNumber + 1
        End If
        If saDefaultRange(16) = "True" Then
            vaTemp(0) = Nothing
            vaTemp(1) = sPinId
            vaTemp(2) = lRangeNumber
            vaTemp(3) = CBool(saDefaultRange(16))
            vaTemp(4) = saDefaultRange(17)
            vaTemp(5) = saDefaultRange(18)
            vaTemp(6) = saDefaultRange(19)
            vaTemp(7) = CBool(saDefaultRange(20))
            vaTemp(8) = 0
            vaTemp(9) = 0
            vaTemp(10) = 0
            vaTemp(11) = 0
            vaTemp(12) = 0
            vaTemp(13) = 0
            vaTemp(14) = CInt(Val(saDefaultRange(21)))
            vaTemp(15) = CInt(Val(saDefaultRange(22)))
            vaTemp(16) = CInt(Val(saDefaultRange(23)))

            sRangeId = m_WorkstationDB.AddRange(vaTemp)
            lRangeNumber = lRangeNumber + 1
        End If
        If saDefaultRange(24) = "True" Then
            vaTemp(0) = Nothing
            vaTemp(1) = sPinId
            vaTemp(2) = lRangeNumber
            vaTemp(3) = CBool(saDefaultRange(24))
            vaTemp(4) = saDefaultRange(25)
            vaTemp(5) = saDefaultRange(26)
            vaTemp(6) = saDefaultRange(27)
            vaTemp(7) = CBool(saDefaultRange(28))
            vaTemp(8) = 0
            vaTemp(9) = 0
            vaTemp(10) = 0
            vaTemp(11) = 0
            vaTemp(12) = 0
            vaTemp(13) = 0
            vaTemp(14) = CInt(Val(saDefaultRange(29)))
            vaTemp(15) = CInt(Val(saDefaultRange(30)))
            vaTemp(16) = CInt(Val(saDefaultRange(31)))

            sRangeId = m_WorkstationDB.AddRange(vaTemp)
            lRangeNumber = lRangeNumber + 1
        End If
        CreateNetPin = True
        Exit Function
CreateNetPinExcept:
        DisplayError("SOLRAZO IMPORT", "SOLRAZO File Create Net Pin")
        CreateNetPin = False
    End Function

    ''' <summary>
    ''' Removes the first and last characters of the raw field, for example the quotes around "R12"
    ''' to give R12. A field of two characters or fewer returns an empty string.
    ''' </summary>
    Public Function GetFieldValue(ByVal sRawField As String) As String
        ' The purpose of this routine is to get the information from the field without its first and last characters
        On Error GoTo GetFieldValuesExcept
        If Len(sRawField) > 2 Then
            GetFieldValue = Mid(sRawField, 2, Len(sRawField) - 2)
        Else
            GetFieldValue = ""
        End If
        Exit Function
GetFieldValuesExcept:
        DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Field Value")
    End Function

    ''' <summary>
    ''' Reads three values for range iRangeNumber from the current user's settings key, plus a
    ''' software mode from the local machine key. From these it builds sRangeName; when a key cannot
    ''' be opened, the ByRef outputs it would fill are left unchanged.
    ''' </summary>
    Public Sub GetDefaultRange(ByVal iRangeNumber As Short, ByRef sRangeName As String, ByRef bRangeEnabled As Boolean, ByRef lVoltage As Integer, ByRef lResistance As Integer, ByRef lFrequency As Integer)

        Dim sVoltage As String = ""
        Dim sResistance As String = ""
        Dim sFrequency As String = ""
        Dim sRange As String = ""
        Dim sMode As String = ""
        Dim lTypeReturn As Integer
        Dim lTypeField As Integer
        Dim lResultKey As Integer
        Dim lResultKeyLength As Integer
        Dim lResult As Integer
        Dim sKeyString As String
        Dim saTempRange() As String
        ' The purpose of this routine is to get the default VI Range from the registry

        On Error GoTo GetDefaultRangeExcept

        lResult = RegOpenKeyEx(HKEY_CURRENT_USER, "Software\Dorrovel\Dorrovel Workstation (32Bit)\General Settings", 0, 1, lResultKey)

        ' Determine If The Key To Read Registry Information Is found
        If lResult = 0 Then
            ' The Key Was Found So Just Read The Value Name

            ' Start By Determining if the is range is checked
            sKeyString = Space(256) ' Allocate A String Space
            ' RegQueryValueEx takes the buffer size in this variable and replaces it with the byte
            ' count written. That count includes the terminating null of a string value, which is
            ' why later reads keep lResultKeyLength - 1 characters.
            lResultKeyLength = Len(sKeyString) ' Get The Key Length
            sRange = "Enable Range " & iRangeNumber & " for component add."
            lResult = RegQueryValueEx(lResultKey, sRange, 0, lTypeField, sKeyString, lResultKeyLength)

            ' Check The Result
            If lResult = 0 Then ' Something Was Returned
                ' Only a first character with code 1 marks the range as enabled; any other value,
                ' or a failed read, disables it.
                If Asc(Microsoft.VisualBasic.Left(sKeyString, 1)) = 1 Then
                    bRangeEnabled = True
                Else
                    bRangeEnabled = False
                End If
            Else
                bRangeEnabled = False
            End If

            ' Now determine the default voltage
            sKeyString = Space(256) ' Allocate A String Space
            lResultKeyLength = Len(sKeyString) ' Get The Key Length
            sRange = "Default Voltage Range For Component Add in Range " & iRangeNumber
            lResult = RegQueryValueEx(lResultKey, sRange, 0, lTypeField, sKeyString, lResultKeyLength)
            ' Check The Result
            If lResult = 0 Then ' Something Was Returned
                ' The value text, with its terminator removed, goes to GetRangeVoltage together
                ' with both voltage outputs; on a failed read both outputs are set to zero
                ' instead.
                GetRangeVoltage(Microsoft.VisualBasic.Left(sKeyString, lResultKeyLength - 1), lVoltage, sVoltage)
            Else 'Return the default
                lVoltage = 0
                sVoltage = "0"
            End If

            ' Now determine the default resistance
            sKeyString = Space(256) ' Allocate A String Space
            lResultKeyLength = Len(sKeyString) ' Get The Key Length
            sRange = "Default Impedance Range For Component Add in Range " & iRangeNumber
            lResult = RegQueryValueEx(lResultKey, sRange, 0, lTypeField, sKeyString, lResultKeyLength)
            ' Check The Result
            If lResult = 0 Then ' Something Was Returned
                GetRangeResistance(Microsoft.VisualBasic.Left(sKeyString, lResultKeyLength - 1), lResistance, sResistance)
            Else ' Return the default
                lResistance = 0
                sResistance = "0"
            End If

            ' Now determine the default frequency
            sKeyString = Space(256) ' Allocate A String Space
            lResultKeyLength = Len(sKeyString) ' Get The Key Length
            sRange = "Default Frequency Range Component Add in Range " & iRangeNumber
            lResult = RegQueryValueEx(lResultKey, sRange, 0, lTypeField, sKeyString, lResultKeyLength)
            ' Check The Result
            If lResult = 0 Then ' Something Was Returned
                GetRangeFrequency(Microsoft.VisualBasic.Left(sKeyString, lResultKeyLength - 1), lFrequency, sFrequency)
            Else ' Return the default
                lFrequency = 0
                sFrequency = "0"
            End If

            ' The key handle is zeroed after closing, so the error handler does not close it a
            ' second time.
            lResult = RegCloseKey(lResultKey)
            lResultKey = 0
        End If

        ' Also get software mode
        lResult = RegOpenKeyEx(HKEY_LOCAL_MACHINE, "Software\Dorrovel", 0, 1, lResultKey)

        ' Determine If The Key To Read Registry Information Is found
        If lResult = 0 Then
            ' The Key Was Found So Just Read The Value Name

            ' Start By Determining if the is range is checked
            sKeyString = Space(256) ' Allocate A String Space
            lResultKeyLength = Len(sKeyString) ' Get The Key Length
            lResult = RegQueryValueEx(lResultKey, "Software Mode", 0, lTypeField, sKeyString, lResultKeyLength)

            ' Check The Result
            If lResult = 0 Then ' Something Was Returned
                ' Only the exact mode "C" changes the name format further down; an empty or
                ' missing mode takes the other format.
                sMode = Microsoft.VisualBasic.Left(sKeyString, lResultKeyLength - 1)
            Else
                sMode = ""
            End If

            lResult = RegCloseKey(lResultKey)
            lResultKey = 0
        End If

        ' If any of voltage, resistance or frequency is empty or "0", the name is three spaces.
        ' This covers a settings key that could not be opened, since the strings then stay empty.
        If sVoltage = "" Or sVoltage = "0" Or sResistance = "" Or sResistance = "0" Or sFrequency = "" Or sFrequency = "0" Then
            sRangeName = "   "
            Exit Sub
        End If
        ' These four resistance settings become the whole name on their own, without voltage or
        ' frequency.
        If sResistance = "DS Low" Or sResistance = "DS Med1" Or sResistance = "DS Med2" Or sResistance = "DS High" Then
            sRangeName = sResistance
        Else
            ' With voltage "5", resistance "100" and frequency "200", mode "C" gives "5V100-200";
            ' any other mode gives "E5R100F200".
            If sMode = "C" Then
                sRangeName = sVoltage & "V" & sResistance & "-" & sFrequency
            Else
                sRangeName = "E" & sVoltage & "R" & sResistance & "F" & sFrequency
            End If
        End If
        Exit Sub
GetDefaultRangeExcept:
        DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Default Range")
        ' Closes a key left open when an error struck between opening and closing it.
        If lResultKey <> 0 Then RegCloseKey(lResultKey)
    End Sub

End Class
