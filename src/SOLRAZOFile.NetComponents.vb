Imports Scripting

Partial Friend Class SOLRAZOFile

#Region "Declarations"
    'total number of column used for boardtype database
    'total number of column used for pin database

#End Region

#Region "Creation Functions"

    ''' <summary>
    ''' Create the via nets.
    ''' </summary>
    ''' <param name="iBoardNumber"></param>
    ''' <param name="solrazoVias"></param>
    ''' <param name="sSide"></param>
    ''' <returns>True if successful</returns>
    Public Function CreateViaNets(ByRef iBoardNumber As Short, ByRef solrazoVias As Vias, ByRef sSide As String) As Boolean

        ' Set to False on every pass but never read by the loop.
        Dim bNetOnOtherSide As Boolean
        Dim dXCoordnate As Double
        Dim dYCoordnate As Double
        Dim iIndex As Short
        Dim sRefDes As String

        ' A via goes into the list only when its own side matches the requested sSide, or when its
        ' side is BOTH. Calling once with "TOP" and once with "BOTTOM" places a BOTH via in both
        ' lists. sSide is compared case-sensitively, so callers must pass the uppercase words.
        Try
            ' The collection is walked 1-based up to Count. iIndex is a Short, so a count above
            ' 32767 overflows, lands in the Catch and returns False.
            For iIndex = 1 To solrazoVias.Count
                bNetOnOtherSide = False
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                sRefDes = solrazoVias.Item(iIndex).RefDes
                ' Only the via's side is uppercased, so "top" and "Top" in the file both match
                ' "TOP". Any value other than the four listed cases adds nothing.
                Select Case Microsoft.VisualBasic.UCase(solrazoVias.Item(iIndex).Side)
                    Case "TOP"
                        If sSide = "TOP" Then
                            ' An empty location is stored as 0.0 without conversion. A non-empty
                            ' one is passed through GetStringValue and converted using the panel
                            ' size and this board's placement and rotation.
                            If solrazoVias.Item(iIndex).XLoc = "" Then
                                dXCoordnate = 0.0
                            Else
                                ' The third argument is False on the top side and True on the
                                ' bottom side. Otherwise the top and bottom conversions are
                                ' identical.
                                dXCoordnate = ConvertXPosition(GetStringValue(solrazoVias.Item(iIndex).XLoc), UnitOfMeasure, False, Me.PanelSizeX, Me.Boards.Item(iBoardNumber).XLocation, Me.Boards.Item(iBoardNumber).YLocation, Me.Boards.Item(iBoardNumber).Rotation)
                            End If
                            If solrazoVias.Item(iIndex).YLoc = "" Then
                                dYCoordnate = 0.0
                            Else
                                dYCoordnate = ConvertYPosition(GetStringValue(solrazoVias.Item(iIndex).YLoc), UnitOfMeasure, Me.PanelSizeY, Me.Boards.Item(iBoardNumber).XLocation, Me.Boards.Item(iBoardNumber).YLocation, Me.Boards.Item(iBoardNumber).Rotation)
                            End If
                            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                            ' Lists are appended in call order, so the order of calls in
                            ' CreateNets decides each net's position in TopNets and BottomNets.
                            Me.TopNets.Add(solrazoVias.Item(iIndex).NetName, sRefDes, dXCoordnate, dYCoordnate, "")
                            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                        End If
                    Case "BOTTOM"
                        If sSide = "BOTTOM" Then
                            If solrazoVias.Item(iIndex).XLoc = "" Then
                                dXCoordnate = 0.0
                            Else
                                ' Bottom-side conversion: same inputs as the top case except the
                                ' third argument is True.
                                dXCoordnate = ConvertXPosition(GetStringValue(solrazoVias.Item(iIndex).XLoc), UnitOfMeasure, True, Me.PanelSizeX, Me.Boards.Item(iBoardNumber).XLocation, Me.Boards.Item(iBoardNumber).YLocation, Me.Boards.Item(iBoardNumber).Rotation)
                            End If
                            If solrazoVias.Item(iIndex).YLoc = "" Then
                                dYCoordnate = 0.0
                            Else
                                dYCoordnate = ConvertYPosition(GetStringValue(solrazoVias.Item(iIndex).YLoc), UnitOfMeasure, Me.PanelSizeY, Me.Boards.Item(iBoardNumber).XLocation, Me.Boards.Item(iBoardNumber).YLocation, Me.Boards.Item(iBoardNumber).Rotation)
                            End If
                            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                            Me.BottomNets.Add(solrazoVias.Item(iIndex).NetName, sRefDes, dXCoordnate, dYCoordnate, "")
                            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                        End If
                    ' A BOTH via repeats the top and bottom logic, picking the branch that matches
                    ' the pass's sSide.
                    Case "BOTH"
                        If sSide = "TOP" Then
                            If solrazoVias.Item(iIndex).XLoc = "" Then
                                dXCoordnate = 0.0
                            Else
                                dXCoordnate = ConvertXPosition(GetStringValue(solrazoVias.Item(iIndex).XLoc), UnitOfMeasure, False, Me.PanelSizeX, Me.Boards.Item(iBoardNumber).XLocation, Me.Boards.Item(iBoardNumber).YLocation, Me.Boards.Item(iBoardNumber).Rotation)
                            End If
                            If solrazoVias.Item(iIndex).YLoc = "" Then
                                dYCoordnate = 0.0
                            Else
                                dYCoordnate = ConvertYPosition(GetStringValue(solrazoVias.Item(iIndex).YLoc), UnitOfMeasure, Me.PanelSizeY, Me.Boards.Item(iBoardNumber).XLocation, Me.Boards.Item(iBoardNumber).YLocation, Me.Boards.Item(iBoardNumber).Rotation)
                            End If
                            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                            Me.TopNets.Add(solrazoVias.Item(iIndex).NetName, sRefDes, dXCoordnate, dYCoordnate, "")
                            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                        End If
                        If sSide = "BOTTOM" Then
                            If solrazoVias.Item(iIndex).XLoc = "" Then
                                dXCoordnate = 0.0
                            Else
                                dXCoordnate = ConvertXPosition(GetStringValue(solrazoVias.Item(iIndex).XLoc), UnitOfMeasure, True, Me.PanelSizeX, Me.Boards.Item(iBoardNumber).XLocation, Me.Boards.Item(iBoardNumber).YLocation, Me.Boards.Item(iBoardNumber).Rotation)
                            End If
                            If solrazoVias.Item(iIndex).YLoc = "" Then
                                dYCoordnate = 0.0
                            Else
                                dYCoordnate = ConvertYPosition(GetStringValue(solrazoVias.Item(iIndex).YLoc), UnitOfMeasure, Me.PanelSizeY, Me.Boards.Item(iBoardNumber).XLocation, Me.Boards.Item(iBoardNumber).YLocation, Me.Boards.Item(iBoardNumber).Rotation)
                            End If
                            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                            Me.BottomNets.Add(solrazoVias.Item(iIndex).NetName, sRefDes, dXCoordnate, dYCoordnate, "")
                            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                        End If
                    ' NONE vias are deliberately skipped on both passes.
                    Case "NONE"

                End Select
            Next
            ' Reached only after every via has been examined. Nets added before any failure stay
            ' in the lists.
            Return True
        Catch Ex As Exception
            ' The wait cursor is cleared on failure, because the loop only resets it right after
            ' each add.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Create the net part in database.
    ''' </summary>
    ''' <param name="iBoardNumber"></param>
    ''' <param name="nNet"></param>
    ''' <param name="tsTopLog"></param>
    ''' <param name="tsBottomLog"></param>
    ''' <param name="sTopSequenceID"></param>
    ''' <param name="sBottomSequenceId"></param>
    ''' <param name="sSide"></param>
    ''' <param name="bMultipleBoards"></param>
    ''' <returns>True if successful</returns>
    Public Function CreateNetComponent(ByRef iBoardNumber As Short, ByRef nNet As SOLRAZONet, ByRef tsTopLog As TextStream, ByRef tsBottomLog As TextStream, ByRef sTopSequenceID As String, ByRef sBottomSequenceId As String, ByRef sSide As String, ByRef sNetId As String, ByVal bMultipleBoards As Boolean) As Boolean

        Dim iNetId As Integer
        Dim solrazoBottomNet As SOLRAZONet
        Dim bFound As Boolean
        Dim dDiameter As Double
        Dim dProbeSize As Double
        Dim sOptions As String
        Dim sOptionValues() As String
        Dim sDiameter As String
        Dim solrazoTopNet As SOLRAZONet
        Dim tsLog As TextStream

        ' Builds one row for the Components table from the net and the stored net options, then
        ' adds it. Returns True only when AddComponent returns 0 and the new id is not -1. Any
        ' exception, such as a non-numeric sequence id or a table with too few columns, is logged
        ' to the side's log and returns False.
        Try
            ' Any side other than "TOP" is written to the bottom log and treated as bottom
            ' throughout.
            If sSide = "TOP" Then
                tsLog = tsTopLog
            Else
                tsLog = tsBottomLog
            End If
            ' A stored setting is split on tabs, and indexes 2 through 5 are read below. It must
            ' therefore hold at least six fields, or the read throws and the method returns False.
            sOptions = modGlobal.m_WorkstationDB.GetRegistrySetting("Options\Net", "Options")
            If sOptions <> "" Then
                sOptionValues = Split(sOptions, vbTab)
            Else
                ' Defaults when nothing is stored: size index 0, "Recheck", 3 and False. Indexes 0
                ' and 1 stay unset because they are never read.
                ReDim sOptionValues(5)
                sOptionValues(2) = "0"
                sOptionValues(3) = "Recheck"
                sOptionValues(4) = "3"
                sOptionValues(5) = "False"
            End If

            ' The row is sized to the table's column count, but indexes up to 32 are written. The
            ' table must have at least 33 columns.
            Dim vValues(modGlobal.m_WorkstationDB.GetColumnCount("Components") - 1) As Object
            vValues(0) = Nothing
            If sSide = "TOP" Then
                ' The sequence id string must convert to a Long. Otherwise CLng throws and the
                ' Catch returns False.
                vValues(1) = CLng(sTopSequenceID)
            Else
                vValues(1) = CLng(sBottomSequenceId)
            End If
            ' With several boards the board number is prefixed so names stay distinct across
            ' boards. For example, board 2 and net GND give "B2GND". The same text goes to the log
            ' and into the row.
            If bMultipleBoards Then
                tsLog.WriteLine("Net: B" & CStr(iBoardNumber) & nNet.NetName)
                vValues(2) = "B" & CStr(iBoardNumber) & nNet.NetName
            Else
                tsLog.WriteLine("Net: " & nNet.NetName)
                vValues(2) = nNet.NetName
            End If
            vValues(3) = ""
            vValues(4) = ""
            vValues(5) = ""
            vValues(6) = "PROBE"
            vValues(7) = ""
            vValues(8) = ""
            vValues(9) = "None"
            vValues(10) = 0
            vValues(11) = "Prober"
            vValues(12) = sOptionValues(3)
            ' The size index maps to 8, 16, 24 or 48 mils for 0–3. Any other number gives 0, and
            ' non-numeric text becomes 0 through Val and so gives 8.
            Select Case CInt(Val(sOptionValues(2)))
                Case 0
                    dProbeSize = 8
                Case 1
                    dProbeSize = 16
                Case 2
                    dProbeSize = 24
                Case 3
                    dProbeSize = 48
                Case Else
                    dProbeSize = 0
            End Select
            ' The mils value is converted to the board unit and formatted with up to five decimals
            ' and no trailing zeros. For example, 16.0 prints as "16".
            dDiameter = modGlobal.ConvertCoordnate("MILS", m_BoardUnitOfMeasure, dProbeSize)
            sDiameter = Format(dDiameter, "0.#####")
            vValues(13) = sDiameter
            ' The fifth stored field must read as a Boolean ("True"/"False"), or CBool throws.
            vValues(14) = CBool(sOptionValues(5))
            vValues(15) = True
            vValues(16) = ""
            vValues(17) = ""
            vValues(18) = ""
            vValues(19) = 0
            ' Val reads the leading number of the fourth field, so "3" gives 3 and text gives 0.
            vValues(20) = CInt(Val(sOptionValues(4)))
            vValues(21) = 0
            vValues(22) = 0
            vValues(23) = 0
            ' Each side keeps its own counter. The first top net and the first bottom net both get
            ' order 1.
            If sSide = "TOP" Then
                m_TopNetOrderNumber += 1
                vValues(24) = m_TopNetOrderNumber
            Else
                m_BottomNetOrderNumber += 1
                vValues(24) = m_BottomNetOrderNumber
            End If
            vValues(25) = "Net"
            ' Columns 26 and 27 hold the top and bottom side values. The name check scans the
            ' other side's list, so that list must already be filled by the Create*Nets methods,
            ' or every net is treated as unmatched.
            If mvarExportOneNode = 0 Then
                bFound = False
                If mvarExportSide = 0 Then
                    If sSide = "TOP" Then
                        vValues(26) = 1
                        vValues(27) = 0
                    Else
                        ' Every top net is scanned, and any name match sets bFound. Matching is
                        ' exact and case-sensitive.
                        For Each solrazoTopNet In Me.TopNets
                            If solrazoTopNet.NetName = nNet.NetName Then
                                bFound = True
                            End If
                        Next
                        vValues(26) = 0
                        ' A bottom net whose name also appears on the top side gets 0 in both
                        ' columns. For example, GND on both sides is flagged only on its top row.
                        If bFound Then
                            vValues(27) = 0
                        Else
                            vValues(27) = 1
                        End If
                    End If
                ElseIf sSide = "TOP" Then
                    For Each solrazoBottomNet In Me.BottomNets
                        If solrazoBottomNet.NetName = nNet.NetName Then
                            bFound = True
                        End If
                    Next
                    If bFound Then
                        vValues(26) = 0
                    Else
                        vValues(26) = 1
                    End If
                    vValues(27) = 0
                Else
                    vValues(26) = 0
                    vValues(27) = 1
                End If
            ElseIf sSide = "TOP" Then
                vValues(26) = "All"
                vValues(27) = 0
            Else
                vValues(26) = 0
                vValues(27) = "All"
            End If
            vValues(28) = False
            vValues(29) = ""
            vValues(30) = ""
            vValues(31) = ""
            vValues(32) = True
            ' AddComponent returns the new id through iNetId. A return other than 0 skips this
            ' block and falls to the final Return False, without logging.
            If modGlobal.m_WorkstationDB.AddComponent(vValues, iNetId) = 0 Then
                sNetId = iNetId.ToString()
                ' An id of -1 counts as failure even when the call returned 0, and it is logged
                ' with the same name format used above.
                If CDbl(sNetId) = -1 Then
                    If bMultipleBoards Then
                        tsLog.WriteLine("Unable to add Net: B" & CStr(iBoardNumber) & nNet.NetName)
                    Else
                        tsLog.WriteLine("Unable to add Net: " & nNet.NetName)
                    End If
                    Return False
                End If
                Return True
            End If
        Catch Ex As Exception
            ' The catch picks the log by side again and writes the exception message there.
            If sSide = "TOP" Then
                tsLog = tsTopLog
            Else
                tsLog = tsBottomLog
            End If
            tsLog.WriteLine("SOLRAZO File Create Net Component: " & Ex.Message)
            Return False
        End Try
        ' Reached only when AddComponent returns a nonzero code.
        Return False

    End Function

    ''' <summary>
    ''' Create the nets for both sides.
    ''' </summary>
    ''' <param name="iBoardNumber"></param>
    ''' <param name="btBoardType"></param>
    ''' <returns>True if successful</returns>
    Public Function CreateNets(ByRef iBoardNumber As Short, ByRef btBoardType As SOLRAZOBoardType) As Boolean

        Dim sSideIndex1 As String
        Dim sSideIndex2 As String

        ' Fills TopNets and BottomNets for one board. All enabled sources are added for the
        ' primary side first, then the same sources in the same order for the other side. Each
        ' list therefore holds nets in priority order. The first creator that returns False stops
        ' the run and returns False, and nets already added stay in the lists.
        Try
            'based upon the export side the function sets the variable to process and when
            If Me.ExportSide = 0 Then
                ' ExportSide 0 makes top the primary side. Any other value makes bottom primary.
                sSideIndex1 = "TOP"
                sSideIndex2 = "BOTTOM"
            Else
                sSideIndex1 = "BOTTOM"
                sSideIndex2 = "TOP"
            End If
            'navigate through the possible export procedures based upon the export net priority. there are four possible
            'importing options based upon the database using these net priorities: 
            '   PROBES, TESTPOINTS, PINS, VIAS
            '   PROBES, TESTPOINTS, VIAS, PINS
            '   TESTPOINTS, PROBES, PINS, VIAS
            '   PINS, VIAS, PROBES, TESTPOINTS
            'once the list is created each net can then be imported with a net priority.
            Select Case Me.ExportNetPriority

                ' Priority 0: probes, test points, pins, vias. Pins come from the board type's
                ' Components collection.
                Case 0 'probes, test points, pins, vias
                    If Me.ExportProbes = True Then
                        If Me.CreateProbeNets(iBoardNumber, btBoardType.Probes, sSideIndex1) = False Then Return False
                    End If
                    If Me.ExportTestPoints = True Then
                        If Me.CreateTestpointNets(iBoardNumber, btBoardType.TestPoints, sSideIndex1) = False Then Return False
                    End If
                    If Me.ExportPins = True Then
                        If Me.CreatePinNets(iBoardNumber, btBoardType.Components, sSideIndex1) = False Then Return False
                    End If
                    If Me.ExportVias = True Then
                        If Me.CreateViaNets(iBoardNumber, btBoardType.Vias, sSideIndex1) = False Then Return False
                    End If

                    'Import all of the nets As Net types As Secondary
                    If Me.ExportProbes = True Then
                        If Me.CreateProbeNets(iBoardNumber, btBoardType.Probes, sSideIndex2) = False Then Return False
                    End If
                    If Me.ExportTestPoints = True Then
                        If Me.CreateTestpointNets(iBoardNumber, btBoardType.TestPoints, sSideIndex2) = False Then Return False
                    End If
                    If Me.ExportPins = True Then
                        If Me.CreatePinNets(iBoardNumber, btBoardType.Components, sSideIndex2) = False Then Return False
                    End If
                    If Me.ExportVias = True Then
                        If Me.CreateViaNets(iBoardNumber, btBoardType.Vias, sSideIndex2) = False Then Return False
                    End If

                ' Priority 1 differs from 0 only in putting vias before pins on both passes.
                Case 1 'probes, test points, vias, pins

                    'Import all of the nets As Net types As Primary
                    If Me.ExportProbes = True Then
                        If Me.CreateProbeNets(iBoardNumber, btBoardType.Probes, sSideIndex1) = False Then Return False
                    End If
                    If Me.ExportTestPoints = True Then
                        If Me.CreateTestpointNets(iBoardNumber, btBoardType.TestPoints, sSideIndex1) = False Then Return False
                    End If
                    If Me.ExportVias = True Then
                        If Me.CreateViaNets(iBoardNumber, btBoardType.Vias, sSideIndex1) = False Then Return False
                    End If
                    If Me.ExportPins = True Then
                        If Me.CreatePinNets(iBoardNumber, btBoardType.Components, sSideIndex1) = False Then Return False
                    End If

                    'Import all of the nets As Net types As Secondary
                    If Me.ExportProbes = True Then
                        If Me.CreateProbeNets(iBoardNumber, btBoardType.Probes, sSideIndex2) = False Then Return False
                    End If
                    If Me.ExportTestPoints = True Then
                        If Me.CreateTestpointNets(iBoardNumber, btBoardType.TestPoints, sSideIndex2) = False Then Return False
                    End If
                    If Me.ExportVias = True Then
                        If Me.CreateViaNets(iBoardNumber, btBoardType.Vias, sSideIndex2) = False Then Return False
                    End If
                    If Me.ExportPins = True Then
                        If Me.CreatePinNets(iBoardNumber, btBoardType.Components, sSideIndex2) = False Then Return False
                    End If

                ' Priority 2 puts test points before probes, then pins and vias, on both passes.
                Case 2 'test points, probes, pins, vias

                    'Import all of the nets As Net types As Primary
                    If Me.ExportTestPoints = True Then
                        If Me.CreateTestpointNets(iBoardNumber, btBoardType.TestPoints, sSideIndex1) = False Then Return False
                    End If
                    If Me.ExportProbes = True Then
                        If Me.CreateProbeNets(iBoardNumber, btBoardType.Probes, sSideIndex1) = False Then Return False
                    End If
                    If Me.ExportPins = True Then
                        If Me.CreatePinNets(iBoardNumber, btBoardType.Components, sSideIndex1) = False Then Return False
                    End If
                    If Me.ExportVias = True Then
                        If Me.CreateViaNets(iBoardNumber, btBoardType.Vias, sSideIndex1) = False Then Return False
                    End If

                    'Import all of the nets As Net types As Secondary
                    If Me.ExportTestPoints = True Then
                        If Me.CreateTestpointNets(iBoardNumber, btBoardType.TestPoints, sSideIndex2) = False Then Return False
                    End If
                    If Me.ExportProbes = True Then
                        If Me.CreateProbeNets(iBoardNumber, btBoardType.Probes, sSideIndex2) = False Then Return False
                    End If
                    If Me.ExportPins = True Then
                        If Me.CreatePinNets(iBoardNumber, btBoardType.Components, sSideIndex2) = False Then Return False
                    End If
                    If Me.ExportVias = True Then
                        If Me.CreateViaNets(iBoardNumber, btBoardType.Vias, sSideIndex2) = False Then Return False
                    End If

                ' Priority 3 puts pins and vias before probes and test points, on both passes.
                Case 3 'pins, vias, probes, test points

                    'Import all of the nets As Net types As Primary
                    If Me.ExportPins = True Then
                        If Me.CreatePinNets(iBoardNumber, btBoardType.Components, sSideIndex1) = False Then Return False
                    End If
                    If Me.ExportVias = True Then
                        If Me.CreateViaNets(iBoardNumber, btBoardType.Vias, sSideIndex1) = False Then Return False
                    End If
                    If Me.ExportProbes = True Then
                        If Me.CreateProbeNets(iBoardNumber, btBoardType.Probes, sSideIndex1) = False Then Return False
                    End If
                    If Me.ExportTestPoints = True Then
                        If Me.CreateTestpointNets(iBoardNumber, btBoardType.TestPoints, sSideIndex1) = False Then Return False
                    End If

                    'Import all of the nets  As Net types As Secondary
                    If Me.ExportPins = True Then
                        If Me.CreatePinNets(iBoardNumber, btBoardType.Components, sSideIndex2) = False Then Return False
                    End If
                    If Me.ExportVias = True Then
                        If Me.CreateViaNets(iBoardNumber, btBoardType.Vias, sSideIndex2) = False Then Return False
                    End If
                    If Me.ExportProbes = True Then
                        If Me.CreateProbeNets(iBoardNumber, btBoardType.Probes, sSideIndex2) = False Then Return False
                    End If
                    If Me.ExportTestPoints = True Then
                        If Me.CreateTestpointNets(iBoardNumber, btBoardType.TestPoints, sSideIndex2) = False Then Return False
                    End If

            End Select
            ' A priority value outside 0–3 matches no case, so nothing is added and the method
            ' still returns True.
            Return True
        Catch Ex As Exception
            ' Any exception from a creator call is turned into False, the same result a creator
            ' gives by returning False.
            Return False
        End Try

    End Function

#End Region

End Class
