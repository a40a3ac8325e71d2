' Turns board data into net and sequence records for a workstation database. CreateNets is the
' entry point for nets: for each side it calls the probe, test point, pin and via creators in the
' order set by ExportNetPriority, preferred side first. CreateViaNets fills the shared TopNets and
' BottomNets lists. CreateNetComponent reads those lists when it sets columns 33 and 34, so the
' other side's list must already be filled for that check to find anything. CreateNetComponent
' turns its sequence ID argument into a number with CLng, so it needs a numeric ID string, such as
' the one CreateTopSequence returns through sTopSequenceID.
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic
Imports System
Imports System.IO
Imports System.Math
Imports System.Windows.Forms
Imports Scripting

Partial Friend Class SOLRAZOFile

    ''' <summary>
    ''' These constants are upper bounds for ReDim, not counts. ReDim vSequenceData(38) makes 39
    ''' slots, indexed 0 to 38, and the last one filled is vSequenceData(38). The component record
    ''' likewise has 35 slots, indexed 0 to 34.
    ''' </summary>
    Public Const NumberOfColumnInSequence As Integer = 38
    Public Const NumberOfColumnInComponent As Integer = 34
    Public Const NumberOfColumnInPin As Integer = 26

    ''' <summary>
    ''' Adds each via whose side matches sSide to TopNets or BottomNets, with coordinates converted
    ''' to panel units. The Vias collection is read as 1-based, from 1 to Count, so an empty
    ''' collection skips the loop and returns True. K and J are Short, so a Count above 32767 raises
    ''' an overflow, which goes to ErrFailed and returns False.
    ''' </summary>
    Public Function CreateViaNets(ByRef iBoardNumber As Short, ByRef solrazoVias As Vias, ByRef sSide As String) As Boolean
        On Error GoTo ErrFailed

        Dim bSuccess As Boolean
        Dim bReturn As Boolean = True

        Dim StartRow As Integer = 1

        Dim varNetXLoc As Double
        Dim varNetYLoc As Double
        Dim sExportSide As String
        Dim sNetName As String
        Dim sRefDes As String
        Dim J As Short
        Dim K As Short

        ' Count is read once, so the loop bound is fixed before any nets are added.
        K = solrazoVias.Count
        For J = StartRow To K


            bSuccess = False
            Cursor.Current = Cursors.WaitCursor

            ' Create the RefDes 
            If iBoardNumber = -1 Then
                sRefDes = solrazoVias.Item(J).RefDes
            Else
                sRefDes = "B" & CStr(iBoardNumber) & solrazoVias.Item(J).RefDes
            End If

            ' UCase makes the via's own side match regardless of case. sSide, however, is compared
            ' exactly, so callers must pass "TOP" or "BOTTOM" in upper case. A side value other
            ' than the four listed matches no Case and is skipped.
            sExportSide = UCase(solrazoVias.Item(J).Side)

            Select Case sExportSide
                Case "TOP"
                    If sSide = "TOP" Then
                        ' An empty XLoc or YLoc gives a coordinate of 0 instead of going through
                        ' the conversion.
                        If solrazoVias.Item(J).XLoc = "" Then
                            varNetXLoc = 0
                        Else
                            ' Top-side X conversion passes False as the third argument, and every
                            ' bottom-side X conversion below passes True. Y conversion has no such
                            ' flag. Each converted X value uses the same flag as the list the via
                            ' is added to.
                            varNetXLoc = ConvertXPosition(GetStringValue(solrazoVias.Item(J).XLoc), UnitOfMeasure, False, PanelSizeX)
                        End If
                        If solrazoVias.Item(J).YLoc = "" Then
                            varNetYLoc = 0
                        Else
                            varNetYLoc = ConvertYPosition(GetStringValue(solrazoVias.Item(J).YLoc), UnitOfMeasure, PanelSizeY)
                        End If
                        Cursor.Current = Cursors.WaitCursor

                        Call TopNets.Add(solrazoVias.Item(J).NetName, sRefDes, varNetXLoc, varNetYLoc, "")
                        Cursor.Current = Cursors.Default
                    End If
                Case "BOTTOM"
                    If sSide = "BOTTOM" Then
                        If solrazoVias.Item(J).XLoc = "" Then
                            varNetXLoc = 0
                        Else
                            varNetXLoc = ConvertXPosition(GetStringValue(solrazoVias.Item(J).XLoc), UnitOfMeasure, True, PanelSizeX)
                        End If
                        If solrazoVias.Item(J).YLoc = "" Then
                            varNetYLoc = 0
                        Else
                            varNetYLoc = ConvertYPosition(GetStringValue(solrazoVias.Item(J).YLoc), UnitOfMeasure, PanelSizeY)
                        End If
                        Cursor.Current = Cursors.WaitCursor

                        Call BottomNets.Add(solrazoVias.Item(J).NetName, sRefDes, varNetXLoc, varNetYLoc, "")
                        Cursor.Current = Cursors.Default
                    End If
                ' A "BOTH" via goes into whichever list matches the requested side. CreateNets
                ' calls this once per side, so such a via ends up in both lists, once with each X
                ' flag.
                Case "BOTH"
                    If sSide = "TOP" Then
                        If solrazoVias.Item(J).XLoc = "" Then
                            varNetXLoc = 0
                        Else
                            varNetXLoc = ConvertXPosition(GetStringValue(solrazoVias.Item(J).XLoc), UnitOfMeasure, False, PanelSizeX)
                        End If
                        If solrazoVias.Item(J).YLoc = "" Then
                            varNetYLoc = 0
                        Else
                            varNetYLoc = ConvertYPosition(GetStringValue(solrazoVias.Item(J).YLoc), UnitOfMeasure, PanelSizeY)
                        End If
                        Cursor.Current = Cursors.WaitCursor

                        Call TopNets.Add(solrazoVias.Item(J).NetName, sRefDes, varNetXLoc, varNetYLoc, "")
                        Cursor.Current = Cursors.Default
                    End If
                    If sSide = "BOTTOM" Then
                        If solrazoVias.Item(J).XLoc = "" Then
                            varNetXLoc = 0
                        Else
                            varNetXLoc = ConvertXPosition(GetStringValue(solrazoVias.Item(J).XLoc), UnitOfMeasure, True, PanelSizeX)
                        End If
                        If solrazoVias.Item(J).YLoc = "" Then
                            varNetYLoc = 0
                        Else
                            varNetYLoc = ConvertYPosition(GetStringValue(solrazoVias.Item(J).YLoc), UnitOfMeasure, PanelSizeY)
                        End If
                        Cursor.Current = Cursors.WaitCursor

                        Call BottomNets.Add(solrazoVias.Item(J).NetName, sRefDes, varNetXLoc, varNetYLoc, "")
                        Cursor.Current = Cursors.Default
                    End If
                ' "NONE" vias are deliberately ignored, as are unknown side values.
                Case "NONE"

            End Select
        Next J

        ' Returning here keeps the success path from running into the error handler below.
        Return bReturn
' Any runtime error stops the loop part way. Vias already added stay in TopNets or BottomNets. The
' cursor is reset because the loop leaves it as a wait cursor.
ErrFailed:
        DisplayError("SOLRAZO IMPORT", "SOLRAZO File Create Via Nets")
        bReturn = False
        Cursor.Current = Cursors.Default
        Return bReturn
    End Function

    ''' <summary>
    ''' Builds one net component record and stores it with m_WorkstationDB.AddComponent, putting the
    ''' new ID in sNetId as a string. Probe defaults come from a tab-separated registry option
    ''' string; if that string has fewer than six fields, indexing it raises an error and the
    ''' function returns False. The side decides which log, sequence ID and order counter are used.
    ''' Any sSide other than "TOP" is treated as bottom.
    ''' </summary>
    Public Function CreateNetComponent(ByRef iBoardNumber As Short, ByRef nNet As SOLRAZONet, ByRef tsTopLog As Scripting.TextStream, ByRef tsBottomLog As Scripting.TextStream, ByRef sTopSequenceID As String, ByRef sBottomSequenceId As String, ByRef sSide As String, ByRef sNetId As String) As Boolean
        On Error GoTo ErrFailed

        Dim bReturn As Boolean = True

        Dim vReturnID As Object
        Dim iNumberAdded As Integer
        Dim bSuccess As Boolean

        Dim sCurrentItem As String
        Dim varBoardName As String
        Dim dProbeSize As Double
        Dim varProbeSize As Double
        Dim sProbeSize As String

        Dim vNetOptions() As String
        Dim sNetOptions As String
        Dim K As Integer

        Dim tsCurrentLog As TextStream

        Dim vNetComponentRecord() As Object

        ReDim vNetComponentRecord(NumberOfColumnInComponent)

        ' Retrieve the default probe type
        sNetOptions = m_WorkstationDB.GetRegistrySetting("Options\Net", "Options")

        ' Only indices 2 to 5 of the option array are read. The fallback defines just those: probe
        ' size code 0, "Recheck", "3" and "False".
        If sNetOptions <> "" Then
            vNetOptions = VB.Split(sNetOptions, vbTab)

        Else
            ReDim vNetOptions(5)
            ' Assigning 0 into a String array stores "0", which Val later turns back into 0.
            vNetOptions(2) = 0
            vNetOptions(3) = "Recheck"
            vNetOptions(4) = "3"
            vNetOptions(5) = "False"
        End If

        vNetComponentRecord(0) = Nothing
        If sSide = "TOP" Then
            tsCurrentLog = tsTopLog
            ' CLng raises an error on an empty or non-numeric sequence ID, which goes to
            ' ErrFailed.
            vNetComponentRecord(1) = CLng(sTopSequenceID)
        Else
            tsCurrentLog = tsBottomLog
            vNetComponentRecord(1) = CLng(sBottomSequenceId)
        End If
        vNetComponentRecord(2) = System.DBNull.Value

        If iBoardNumber <> -1 Then
            ' The log line and the record's net name use the same "B" plus board number prefix,
            ' for example "Net: B1GND" and "B1GND".
            tsCurrentLog.WriteLine("Net: B" & iBoardNumber & nNet.NetName)
            vNetComponentRecord(3) = "B" & iBoardNumber & nNet.NetName
        Else
            tsCurrentLog.WriteLine("Net: " & nNet.NetName)
            vNetComponentRecord(3) = nNet.NetName
        End If

        vNetComponentRecord(4) = ""
        vNetComponentRecord(5) = ""
        vNetComponentRecord(6) = ""
        vNetComponentRecord(7) = "PROBE"
        vNetComponentRecord(8) = ""
        vNetComponentRecord(9) = ""
        vNetComponentRecord(10) = "None"
        vNetComponentRecord(11) = 0

        ' Probe size
        vNetComponentRecord(12) = "Prober"

        vNetComponentRecord(13) = vNetOptions(3)
        ' The probe size code maps 0, 1, 2 and 3 to 8, 16, 24 and 48 mils. Any other code matches
        ' no Case, so dProbeSize stays 0 and a zero size is stored.
        Select Case CInt(Val(vNetOptions(2)))
            Case 0
                dProbeSize = 8

            Case 1
                dProbeSize = 16

            Case 2
                dProbeSize = 24

            Case 3
                dProbeSize = 48
        End Select

        ' The size is converted from MILS into the board's unit. Format "0.#####" keeps at most
        ' five decimals and drops trailing zeros, so a converted value of 16 is stored as "16",
        ' not "16.00000".
        varProbeSize = ConvertCoordnate("MILS", m_BoardUnitOfMeasure, dProbeSize)
        sProbeSize = Format(varProbeSize, "0.#####")
        vNetComponentRecord(14) = sProbeSize
        vNetComponentRecord(15) = CBool(vNetOptions(5))
        vNetComponentRecord(16) = True

        vNetComponentRecord(17) = ""
        vNetComponentRecord(18) = ""
        vNetComponentRecord(19) = 0
        ' Val accepts leading numeric text and gives 0 for non-numeric text, so a bad option
        ' stores 0 here instead of raising an error.
        vNetComponentRecord(20) = CInt(Val(vNetOptions(4)))
        vNetComponentRecord(21) = 0
        vNetComponentRecord(22) = 0
        vNetComponentRecord(23) = 0
        vNetComponentRecord(24) = 0

        vNetComponentRecord(25) = 0
        vNetComponentRecord(26) = 0
        vNetComponentRecord(27) = 0
        vNetComponentRecord(28) = 0

        ' Each side has its own counter, incremented before use, so the first net on a side gets
        ' 1. The counters are class fields and keep counting across calls.
        If sSide = "TOP" Then
            m_TopNetOrderNumber = m_TopNetOrderNumber + 1
            vNetComponentRecord(29) = m_TopNetOrderNumber
        Else
            m_BottomNetOrderNumber = m_BottomNetOrderNumber + 1
            vNetComponentRecord(29) = m_BottomNetOrderNumber
        End If

        vNetComponentRecord(30) = System.DBNull.Value
        vNetComponentRecord(31) = System.DBNull.Value
        vNetComponentRecord(32) = False

        ' Columns 33 and 34 are per-side values: 0 or 1 when mvarExportOneNode is 0, and "All" on
        ' the current side otherwise. With mvarExportSide = 0, a top net always gets 1/0. A bottom
        ' net gets 0/0 if a net of the same name is already in TopNets, and 0/1 if not.
        If mvarExportOneNode = 0 Then
            bSuccess = False
            If mvarExportSide = 0 Then
                If sSide = "TOP" Then
                    vNetComponentRecord(33) = 1
                    vNetComponentRecord(34) = 0
                Else
                    ' The whole list is scanned without stopping at the first match; only whether
                    ' a match exists matters. The match compares unprefixed net names, the same
                    ' form CreateViaNets stores.
                    For K = 1 To TopNets.Count
                        If TopNets.Item(K).NetName = nNet.NetName Then
                            bSuccess = True
                        End If
                    Next K
                    vNetComponentRecord(33) = 0
                    If bSuccess Then
                        vNetComponentRecord(34) = 0
                    Else
                        vNetComponentRecord(34) = 1
                    End If
                End If
            Else
                ' With mvarExportSide not 0, the roles swap. A top net gets 0/0 if the same name
                ' is already in BottomNets and 1/0 if not, and a bottom net always gets 0/1.
                If sSide = "TOP" Then
                    For K = 1 To BottomNets.Count
                        If BottomNets.Item(K).NetName = nNet.NetName Then
                            bSuccess = True
                        End If
                    Next K

                    If bSuccess Then
                        vNetComponentRecord(33) = 0
                    Else
                        vNetComponentRecord(33) = 1
                    End If
                    vNetComponentRecord(34) = 0
                Else
                    vNetComponentRecord(33) = 0
                    vNetComponentRecord(34) = 1
                End If
            End If
        Else
            If sSide = "TOP" Then
                vNetComponentRecord(33) = "All"
                vNetComponentRecord(34) = 0
            Else
                vNetComponentRecord(33) = 0
                vNetComponentRecord(34) = "All"
            End If
        End If

        ' The database's returned ID is converted with CStr and handed back through the ByRef
        ' sNetId.
        sNetId = CStr(m_WorkstationDB.AddComponent(vNetComponentRecord))

        Return bReturn

' On failure sNetId keeps whatever value the caller passed in, and no record is added unless the
' error happened after AddComponent.
ErrFailed:
        DisplayError("SOLRAZO IMPORT", "SOLRAZO File Create Net Component")
        Return False
    End Function

    ''' <summary>
    ''' Creates all nets for one board type, running the four creators once for the preferred side
    ''' and again for the other. The first creator that returns False stops the whole run and
    ''' returns False, and later creators are skipped. A priority outside 0 to 3 matches no Case, so
    ''' nothing is created and the function still returns True.
    ''' </summary>
    Public Function CreateNets(ByRef iBoardNumber As Short, ByRef btBoardType As SOLRAZOBoardType) As Boolean
        On Error GoTo ErrFailed

        Const FirstSide As Short = 0
        Const LastSide As Short = 1

        ' The function's return value is set here so that Exit Function at the end returns True.
        CreateNets = True
        Dim iSide As Short
        Dim sFirstSide As String
        Dim sLastSide As String

        ' An ExportSide of 0 makes TOP the preferred side; any other value makes BOTTOM preferred.
        If ExportSide = FirstSide Then
            sFirstSide = "TOP"
            sLastSide = "BOTTOM"
        Else
            sFirstSide = "BOTTOM"
            sLastSide = "TOP"
        End If

        Select Case ExportNetPriority
            ' All four kinds are created for the first side before any are created for the last
            ' side. By the time the last side runs, the first side's net list already holds every
            ' kind.
            Case 0  ' Probe->Test->Pin->Via
                If ExportProbes Then
                    If Not CreateProbeNets(iBoardNumber, btBoardType.Probes, sFirstSide) Then
                        Return False
                    End If
                End If
                If ExportTestPoints Then
                    If Not CreateTestpointNets(iBoardNumber, btBoardType.TestPoints, sFirstSide) Then
                        Return False
                    End If
                End If
                If ExportPins Then
                    If Not CreatePinNets(iBoardNumber, btBoardType.Components, sFirstSide) Then
                        Return False
                    End If
                End If
                If ExportVias Then
                    If Not CreateViaNets(iBoardNumber, btBoardType.Vias, sFirstSide) Then
                        Return False
                    End If
                End If
                If ExportProbes Then
                    If Not CreateProbeNets(iBoardNumber, btBoardType.Probes, sLastSide) Then
                        Return False
                    End If
                End If
                If ExportTestPoints Then
                    If Not CreateTestpointNets(iBoardNumber, btBoardType.TestPoints, sLastSide) Then
                        Return False
                    End If
                End If
                If ExportPins Then
                    If Not CreatePinNets(iBoardNumber, btBoardType.Components, sLastSide) Then
                        Return False
                    End If
                End If
                If ExportVias Then
                    If Not CreateViaNets(iBoardNumber, btBoardType.Vias, sLastSide) Then
                        Return False
                    End If
                End If

            Case 1  ' Probe->Test->Via->Pin
                If ExportProbes Then
                    If Not CreateProbeNets(iBoardNumber, btBoardType.Probes, sFirstSide) Then
                        Return False
                    End If
                End If

                If ExportTestPoints Then
                    If Not CreateTestpointNets(iBoardNumber, btBoardType.TestPoints, sFirstSide) Then
                        Return False
                    End If
                End If
                If ExportVias Then
                    If Not CreateViaNets(iBoardNumber, btBoardType.Vias, sFirstSide) Then
                        Return False
                    End If
                End If
                If ExportPins Then
                    If Not CreatePinNets(iBoardNumber, btBoardType.Components, sFirstSide) Then
                        Return False
                    End If
                End If

                If ExportProbes Then
                    If Not CreateProbeNets(iBoardNumber, btBoardType.Probes, sLastSide) Then
                        Return False
                    End If
                End If
                If ExportTestPoints Then
                    If Not CreateTestpointNets(iBoardNumber, btBoardType.TestPoints, sLastSide) Then
                        Return False
                    End If
                End If
                If ExportVias Then
                    If Not CreateViaNets(iBoardNumber, btBoardType.Vias, sLastSide) Then
                        Return False
                    End If
                End If

                If ExportPins Then
                    If Not CreatePinNets(iBoardNumber, btBoardType.Components, sLastSide) Then
                        Return False
                    End If
                End If

            Case 2 ' Test->Probe->Pin->Via
                If ExportTestPoints Then
                    If Not CreateTestpointNets(iBoardNumber, btBoardType.TestPoints, sFirstSide) Then
                        Return False
                    End If
                End If
                If ExportProbes Then
                    If Not CreateProbeNets(iBoardNumber, btBoardType.Probes, sFirstSide) Then
                        Return False
                    End If
                End If
                If ExportPins Then
                    If Not CreatePinNets(iBoardNumber, btBoardType.Components, sFirstSide) Then
                        Return False
                    End If
                End If

                If ExportVias Then
                    If Not CreateViaNets(iBoardNumber, btBoardType.Vias, sFirstSide) Then
                        Return False
                    End If
                End If
                If ExportTestPoints Then
                    If Not CreateTestpointNets(iBoardNumber, btBoardType.TestPoints, sLastSide) Then
                        Return False
                    End If
                End If
                If ExportProbes Then
                    If Not CreateProbeNets(iBoardNumber, btBoardType.Probes, sLastSide) Then
                        Return False
                    End If
                End If
                If ExportPins Then
                    If Not CreatePinNets(iBoardNumber, btBoardType.Components, sLastSide) Then
                        Return False
                    End If
                End If

                If ExportVias Then
                    If Not CreateViaNets(iBoardNumber, btBoardType.Vias, sLastSide) Then
                        Return False
                    End If
                End If

            ' The only ordering that puts pins and vias ahead of probes and test points.
            Case 3
                ' Pin->Via->Probe->Test
                If ExportPins Then
                    If Not CreatePinNets(iBoardNumber, btBoardType.Components, sFirstSide) Then
                        Return False
                    End If
                End If
                If ExportVias Then
                    If Not CreateViaNets(iBoardNumber, btBoardType.Vias, sFirstSide) Then
                        Return False
                    End If
                End If

                If ExportProbes Then
                    If Not CreateProbeNets(iBoardNumber, btBoardType.Probes, sFirstSide) Then
                        Return False
                    End If
                End If
                If ExportTestPoints Then
                    If Not CreateTestpointNets(iBoardNumber, btBoardType.TestPoints, sFirstSide) Then
                        Return False
                    End If
                End If
                If ExportPins Then
                    If Not CreatePinNets(iBoardNumber, btBoardType.Components, sLastSide) Then
                        Return False
                    End If
                End If
                If ExportVias Then
                    If Not CreateViaNets(iBoardNumber, btBoardType.Vias, sLastSide) Then
                        Return False
                    End If
                End If

                If ExportProbes Then
                    If Not CreateProbeNets(iBoardNumber, btBoardType.Probes, sLastSide) Then
                        Return False
                    End If
                End If
                If ExportTestPoints Then
                    If Not CreateTestpointNets(iBoardNumber, btBoardType.TestPoints, sLastSide) Then
                        Return False
                    End If
                End If
        End Select

        ' Exit Function returns the True set at the start, because no later step assigned
        ' CreateNets.
        Exit Function

ErrFailed:
        DisplayError("SOLRAZO IMPORT", "SOLRAZO File Create Nets")
        Return False
    End Function

    ''' <summary>
    ''' Builds the 39-slot top sequence record, stores it with m_WorkstationDB.AddSequence and
    ''' returns its ID and the name "TOP" through ByRef arguments. Sequence options come from a
    ''' tab-separated registry string and fall back to fixed defaults. The record also holds both
    ''' sides' alignment points and a text summary of the export settings.
    ''' </summary>
    Public Function CreateTopSequence(ByRef tsTopLog As Scripting.TextStream, ByRef sTopSequenceID As String, ByRef sTopSequenceName As String, ByVal bComponentSequence As Boolean) As Boolean
        On Error GoTo ErrFailed

        Dim bReturn As Boolean = True

        tsTopLog.WriteLine("Create Top Side Sequence Record")

        Dim vReturnID As Object
        Dim iPosition As Short

        Dim sCurrentItem As String
        Dim varBoardName As String
        Dim varConversionFactor As Double

        Dim vOptions() As String
        Dim sOptions As String

        Dim vSequenceData() As Object

        sOptions = m_WorkstationDB.GetRegistrySetting("Options\Sequence", "Options")

        ' Query database for the current settings
        If sOptions <> "" Then
            vOptions = VB.Split(sOptions, vbTab)

        Else
            ' The defaults leave indices 0, 1, 6 and 10 unset, and those indices are never read
            ' below.
            ReDim vOptions(18)

            vOptions(2) = "False"           ' Component Sequence
            vOptions(3) = "True"            ' Test Sequence
            vOptions(4) = "False"           ' Plotted
            vOptions(5) = "False"           ' Minimize Nozzles
            vOptions(7) = "Same"          ' Board Process
            vOptions(8) = "False"         ' Minimize Time
            vOptions(9) = "Sequence"      ' Probe Alignment Type
            vOptions(11) = "0"             ' DCR
            vOptions(12) = "True"         ' Comments Allowed
            vOptions(13) = "False"         ' Open Sequence
            vOptions(14) = "False"         ' Tester Assigned
            vOptions(15) = "False"         ' Auto Scan
            vOptions(16) = "False"         ' Board Stiffeners
            vOptions(17) = "False"   ' Skip Next Sequence
        End If


        ReDim vSequenceData(NumberOfColumnInSequence)

        vSequenceData(0) = Nothing  ' Sequence ID
        vSequenceData(1) = 1  ' Sequence Order number
        vSequenceData(2) = "TOP"  ' Sequence Name
        sTopSequenceName = "TOP"
        tsTopLog.WriteLine("  Sequence Name: TOP")
        ' Column 3 takes the caller's bComponentSequence, while column 6 takes the
        ' component-sequence option, so the two can differ.
        vSequenceData(3) = bComponentSequence ' Sequence Type
        vSequenceData(4) = True ' Used
        tsTopLog.WriteLine("  Side: TOP")
        Dim sSlot As String

        ' An ExportSlotTop outside 0 to 3 stores the text "Bad Slot" in column 5.
        Select Case ExportSlotTop
            Case 0
                sSlot = "Top"

            Case 1
                sSlot = "Middle"

            Case 2
                sSlot = "Bottom"

            Case 3
                sSlot = "Base"

            Case Else
                sSlot = "Bad Slot"
        End Select

        vSequenceData(5) = sSlot
        ' CBool accepts "True" and "False" text. Any other text in these option fields raises an
        ' error, which goes to ErrFailed.
        vSequenceData(6) = CBool(vOptions(2))
        vSequenceData(7) = vOptions(7)
        vSequenceData(8) = CBool(vOptions(8))
        vSequenceData(9) = CBool(vOptions(4))

        vSequenceData(10) = vOptions(9)
        vSequenceData(11) = ""
        vSequenceData(12) = CBool(vOptions(5))   ' Minimize Nozzles
        ' The top sequence stores the bottom alignment points as well. Bottom X values pass True
        ' as the third argument, as bottom vias do in CreateViaNets.
        vSequenceData(13) = ConvertXPosition(ExportTopAlign1X, UnitOfMeasure, False, PanelSizeX)
        vSequenceData(14) = ConvertYPosition(ExportTopAlign1Y, UnitOfMeasure, PanelSizeY)
        vSequenceData(15) = ConvertXPosition(ExportTopAlign2X, UnitOfMeasure, False, PanelSizeX)
        vSequenceData(16) = ConvertYPosition(ExportTopAlign2Y, UnitOfMeasure, PanelSizeY)
        vSequenceData(17) = ConvertXPosition(ExportBottomAlign1X, UnitOfMeasure, True, PanelSizeX)
        vSequenceData(18) = ConvertYPosition(ExportBottomAlign1Y, UnitOfMeasure, PanelSizeY)
        vSequenceData(19) = ConvertXPosition(ExportBottomAlign2X, UnitOfMeasure, True, PanelSizeX)
        vSequenceData(20) = ConvertYPosition(ExportBottomAlign2Y, UnitOfMeasure, PanelSizeY)
        vSequenceData(21) = 0
        vSequenceData(22) = 0
        vSequenceData(23) = 0
        vSequenceData(24) = 0
        vSequenceData(25) = System.DBNull.Value  ' Tester Band
        vSequenceData(26) = System.DBNull.Value  ' Tester Panel
        vSequenceData(27) = System.DBNull.Value  ' Tester Face
        vSequenceData(28) = System.DBNull.Value  ' Tester User Bin
        vSequenceData(29) = CBool(vOptions(3))  ' Test Sequence

        ' sSlot is reused from here on as a buffer for the instruction text. RefDes "U1" pin "1"
        ' and RefDes "U2" pin "3" give "Align 1 = U1.1    Align 2 = U2.3".
        sSlot = "Align 1 = " & ExportTopAlign1RefDes & "." & ExportTopAlign1Pin & "    Align 2 = " & ExportTopAlign2RefDes & "." & ExportTopAlign2Pin


        ' Net priority and preferred side are added to the text only for the SOLRAZONet output
        ' type. Their wording matches the order CreateNets uses for each priority value.
        If FileOutputType = OutputTypes.SOLRAZONet Then
            sSlot = sSlot & "    Net Priority: "

            Select Case ExportNetPriority
                Case 0
                    sSlot = sSlot & "Probes->Testpoints->Pins->Vias "

                Case 1
                    sSlot = sSlot & "Probes->Testpoints->Vias->Pins "

                Case 2
                    sSlot = sSlot & "Testpoints->Probes->Pins->Vias "

                Case 3
                    sSlot = sSlot & "Pins->Vias->Probes->Testpoints "
            End Select

            sSlot = sSlot & "    Prefered Side: "

            ' Uses the same ExportSide test as CreateNets, so the text names the side that
            ' CreateNets processes first.
            If ExportSide = 0 Then
                sSlot = sSlot & "TOP "
            Else
                sSlot = sSlot & "BOTTOM "
            End If
        End If

        sSlot = sSlot & "    Top Side Slot: "

        ' An out-of-range slot adds only the label here, while column 5 still holds "Bad Slot".
        Select Case ExportSlotTop
            Case 0
                sSlot = sSlot & "Top "

            Case 1
                sSlot = sSlot & "Middle "

            Case 2
                sSlot = sSlot & "Bottom "

            Case 3
                sSlot = sSlot & "Base "
        End Select

        sSlot = sSlot & "    Board Spacers: "

        Select Case ExportBoardSpacers
            Case 0
                sSlot = sSlot & "No Walls "

            Case 1
                sSlot = sSlot & "Back Wall "

            Case 2
                sSlot = sSlot & "Right Wall "

            Case 3
                sSlot = sSlot & "Back and Right Walls "
        End Select

        sSlot = sSlot & "    Optomize Method: "

        If ExportOptomizeMethod = 0 Then
            sSlot = sSlot & "None"
        Else
            sSlot = sSlot & "ZigZag"
        End If

        vSequenceData(30) = sSlot
        tsTopLog.WriteLine("  Instructions: " & sSlot)

        ' Column 1 is always 1, while column 31 takes its order number from the database.
        vSequenceData(31) = m_WorkstationDB.GetNextSequenceOrderNumber()
        ' Options 12 to 17 are stored as their raw text, not converted with CBool like the earlier
        ' flags.
        vSequenceData(32) = vOptions(12)  ' Comments Allowed
        vSequenceData(33) = vOptions(13)  ' Open Sequence
        vSequenceData(34) = vOptions(14)  ' Tester Assigned
        vSequenceData(35) = vOptions(15)  ' Auto Scan
        vSequenceData(36) = vOptions(16)  ' Board Stiffeners
        vSequenceData(37) = vOptions(17)  ' Skip Next Sequence
        vSequenceData(38) = ""

        ' Add a top sequence record
        sTopSequenceID = CStr(m_WorkstationDB.AddSequence(vSequenceData))

        ' This board list goes only to the log, after the record is saved. With two boards whose
        ' RefDes values are "P1" and "P2", the line reads "  Instructions: B1=P1:B2=P2:". Boards
        ' is read as 1-based.
        If ExportBoardNumber = -1 Then
            sSlot = "  Instructions: "
            For iPosition = 1 To Boards.Count
                sSlot = sSlot & "B" & iPosition & "=" & Boards.Item(iPosition).RefDes & ":"
            Next iPosition
        Else
            sSlot = "  Instructions: "
        End If

        tsTopLog.WriteLine(sSlot)

        Return bReturn

' If the error happens after AddSequence, the sequence record is already stored and sTopSequenceID
' is already set, even though the function returns False.
ErrFailed:
        DisplayError("SOLRAZO IMPORT", "SOLRAZO File Create Top Sequence")
        Return False
    End Function

End Class
