Option Strict Off
Option Explicit On

Imports System.Math

Partial Friend Class SOLRAZOFile

#Region "Create Sequence"

    '*******************************************************
    'Create Top Side Sequence Record
    '*******************************************************
    Public Function CreateTopSequence(ByRef tsTopLog As Scripting.TextStream, ByRef sTopSequenceID As String, ByRef sTopSequenceName As String, ByVal bComponentSequence As Boolean) As Boolean
        ' Builds the TOP sequence row from the saved sequence options, or from fixed defaults when
        ' none are saved, and inserts it. On success it adds one RTF instructions record and two
        ' alignment points, Top1 and Top2, all keyed to the new sequence. The new key and the name
        ' go back to the caller through the ByRef parameters so more child records can be
        ' attached. It returns False when the insert reports an error code or anything throws, and
        ' the reason is written to tsTopLog.
        Dim sSetupValues() As String
        Dim iDatabaseID As Integer
        Dim iError As Integer
        Dim sError As String
        Dim iBoardID As Integer
        ' iLoop is a Short, so the clearing loops and the board log loop are limited to 32767
        ' entries.
        Dim iLoop As Short
        Dim vValues() As Object
        Dim sTitle As String

        Try
            tsTopLog.WriteLine("Create Top Side Sequence Record")
            ' The result is set to True at the start; only the failed-insert branch and the
            ' exception handler change it to False.
            CreateTopSequence = True
            'Get Sequence Settings
            Dim pString = m_WorkstationDB.GetRegistrySetting("Options\Sequence", "Options")
            If pString <> "" Then
                sSetupValues = Split(pString, vbTab)
            Else
                ' ReDim (18) gives indexes 0 to 18, and the defaults fill only the indexes read
                ' below, so index 17 is always in range on this path; a saved string with fewer
                ' than 18 tab-separated fields makes the index 17 write throw and fall to the
                ' Catch.
                ReDim sSetupValues(18)
                sSetupValues(2) = "False"
                sSetupValues(3) = "True"
                sSetupValues(4) = "False"
                sSetupValues(5) = "False"
                sSetupValues(7) = "Same"
                sSetupValues(8) = "False"
                sSetupValues(9) = "Sequence"
                sSetupValues(11) = "0"
                sSetupValues(12) = "True"
                sSetupValues(13) = "False"
                sSetupValues(14) = "False"
                sSetupValues(15) = "False"
                sSetupValues(16) = "False"
            End If
            ' Index 17 is always overwritten from TwoHeadedProber, so any saved value there never
            ' reaches the Use Second Prober column.
            If SOLRAZOFileClass.TwoHeadedProber Then
                sSetupValues(17) = "True"
            Else
                sSetupValues(17) = "False"
            End If
            ' ReDim takes an upper bound, hence the minus one; indexes up to 24 are written, so
            ' the Sequences table must report at least 25 columns or a write throws.
            ReDim vValues(m_WorkstationDB.GetColumnCount("Sequences") - 1)                     'Get Column Count
            ' The key slot is left empty because AddSequence returns the new key through
            ' iDatabaseID.
            vValues(0) = Nothing                'Primary Key
            vValues(1) = 1                      'Panel Group Reference
            vValues(2) = "TOP"             'Sequence Name 
            sTopSequenceName = "TOP"
            tsTopLog.WriteLine("  Sequence Name: TOP")

            If bComponentSequence = True Then
                vValues(3) = "Components"
            Else
                vValues(3) = "Nets"
            End If
            tsTopLog.WriteLine("  Side: TOP")
            'Write all four slot types.
            Select Case ExportSlotTop
                Case 0
                    sTitle = "Top"
                Case 1
                    sTitle = "Middle"
                Case 2
                    sTitle = "Bottom"
                Case 3
                    sTitle = "Base"
                Case Else
                    sTitle = "Bad Slot"
            End Select
            vValues(4) = sTitle
            vValues(5) = "Top"       'Panel Side
            ' CBool turns the option text "True" or "False" into a Boolean; text that isn't
            ' boolean throws InvalidCastException, which the Catch logs before returning False.
            vValues(6) = CBool(sSetupValues(2))  'Coordinate Relative
            vValues(7) = sSetupValues(7)         'Reference Board
            vValues(8) = CBool(sSetupValues(8))  'Limit Reference Board
            vValues(9) = CBool(sSetupValues(4))  'Board Tolerance Enable
            vValues(10) = "" 'BoardTolerance ???
            vValues(11) = sSetupValues(9)        'Tolerance Save Mode
            vValues(12) = CBool(sSetupValues(5))     'Ordered for Benching 
            ' An ExportBoardNumber of -1 means all boards are imported, and board 1 is then used
            ' to convert the alignment points; otherwise the zero-based number is shifted by one
            ' because Boards is indexed from 1. For example, ExportBoardNumber 2 selects
            ' Boards(3).
            If ExportBoardNumber = -1 Then
                iBoardID = 1
            Else
                iBoardID = ExportBoardNumber + 1
            End If
            vValues(13) = 0    'JumpLine = 0 
            vValues(14) = 0
            vValues(15) = 0   'SpaceRange = 0
            vValues(16) = 0   'RangeDensity = 0 
            vValues(17) = CBool(sSetupValues(3))   'Enable Ranges
            ' The order number is requested from the workstation database for each new sequence,
            ' not taken from the options.
            vValues(18) = m_WorkstationDB.GetNextSequenceOrderNumber
            vValues(19) = CBool(sSetupValues(12))   'Parallel Try New Board
            vValues(20) = CBool(sSetupValues(13))   'Parallel Try New Sequence Alignment
            vValues(21) = CBool(sSetupValues(14))    'Parallel Retry Alignment Tolerance Limit
            vValues(22) = CBool(sSetupValues(15))    'Parallel Retry Board Tolerance Limit
            vValues(23) = CBool(sSetupValues(16))  'Use First Net Pad Start
            vValues(24) = CBool(sSetupValues(17))  'Use Second Prober if Available
            ' AddSequence returns 0 on success; any other value is used as the key into the
            ' database error-message collection in the Else branch.
            iError = m_WorkstationDB.AddSequence(vValues, iDatabaseID)

            'Add a new sequence instructions record
            If iError = 0 Then
                ' The key is kept as a string for the caller and turned back into an integer with
                ' CInt for the child rows below.
                sTopSequenceID = iDatabaseID.ToString         'Save for child records

                For iLoop = 0 To vValues.Length - 1             'Clear the Collection
                    vValues(iLoop) = Nothing
                Next

                ' This array is sized to the column count itself, without the minus one; only
                ' slots 1 and 2 are filled, and slot 0 stays Nothing for the database key.
                ReDim vValues(m_WorkstationDB.GetColumnCount("SequenceInstructions"))
                ' When all boards are imported, each alignment reference designator gets a B1
                ' prefix, matching board 1 used for the conversion below. For example, RefDes U5
                ' with pin 3 gives "Align 1 = B1U5.3".
                If SOLRAZOFileClass.ExportBoardNumber = -1 Then
                    sTitle = "Align 1 = B1" & ExportTopAlign1RefDes & "." & ExportTopAlign1Pin & "    Align 2 = B1" & ExportTopAlign2RefDes & "." & ExportTopAlign2Pin
                Else
                    sTitle = "Align 1 = " & ExportTopAlign1RefDes & "." & ExportTopAlign1Pin & "    Align 2 = " & ExportTopAlign2RefDes & "." & ExportTopAlign2Pin
                End If
                ' Net priority and preferred side appear only for net output. A priority code
                ' outside 0 to 3 leaves the label with nothing after it.
                If FileOutputType = OutputTypes.SOLRAZONet Then
                    sTitle = sTitle & "    Net Priority: "
                    Select Case ExportNetPriority
                        Case 0
                            sTitle = sTitle & "Probes->Testpoints->Pins->Vias "
                        Case 1
                            sTitle = sTitle & "Probes->Testpoints->Vias->Pins "
                        Case 2
                            sTitle = sTitle & "Testpoints->Probes->Pins->Vias "
                        Case 3
                            sTitle = sTitle & "Pins->Vias->Probes->Testpoints "
                    End Select
                    sTitle = sTitle & "    Prefered Side: "
                    If ExportSide = 0 Then
                        sTitle = sTitle & "TOP "
                    Else
                        sTitle = sTitle & "BOTTOM "
                    End If
                End If
                ' Slot, spacer and optimize text is added for every output type; an unknown slot
                ' or spacer code leaves only its label.
                sTitle = sTitle & "    Top Side Slot: "
                Select Case ExportSlotTop
                    Case 0
                        sTitle = sTitle & "Top "
                    Case 1
                        sTitle = sTitle & "Middle "
                    Case 2
                        sTitle = sTitle & "Bottom "
                    Case 3
                        sTitle = sTitle & "Base "
                End Select
                sTitle = sTitle & "    Board Spacers: "
                Select Case ExportBoardSpacers
                    Case 0
                        sTitle = sTitle & "No Walls "
                    Case 1
                        sTitle = sTitle & "Back Wall "
                    Case 2
                        sTitle = sTitle & "Right Wall "
                    Case 3
                        sTitle = sTitle & "Back and Right Walls "
                End Select
                sTitle = sTitle & "    Optomize Method: "
                ' Any optimize method other than 0 is described as ZigZag.
                If ExportOptomizeMethod = 0 Then
                    sTitle = sTitle & "None"
                Else
                    sTitle = sTitle & "ZigZag"
                End If
                ' The braces and the \rtf1 header turn the text into a minimal RTF document, which
                ' is stored as UTF-16 bytes. A 10-character string becomes 20 bytes.
                sTitle = "{\rtf1" & vbCrLf & sTitle & "}"
                vValues(1) = CInt(sTopSequenceID)
                vValues(2) = System.Text.Encoding.Unicode.GetBytes(sTitle)
                tsTopLog.WriteLine("  Instructions: " & sTitle)
                ' iDatabaseID now receives the instruction row's key, so from here the sequence
                ' key exists only in sTopSequenceID, which is why it was saved earlier.
                m_WorkstationDB.AddSequenceInstructions(vValues, iDatabaseID)

                For iLoop = 0 To vValues.Length - 1             'Clear the Collection
                    vValues(iLoop) = Nothing
                Next

                ' One array serves both alignment rows; slots 1 to 4 are overwritten for Top2
                ' before the second insert.
                ReDim vValues(m_WorkstationDB.GetColumnCount("SequenceAlignments")) 'Get Column Count
                'Add Top1 Alignment
                vValues(1) = CInt(sTopSequenceID)
                vValues(2) = "Top1"
                ' The third argument is False here and True in CreateBottomSequence; both
                ' coordinates are converted using the panel size and the selected board's X and Y
                ' location and rotation.
                vValues(3) = ConvertXPosition(ExportTopAlign1X, UnitOfMeasure, False, PanelSizeX, Boards(iBoardID).XLocation, Boards(iBoardID).YLocation, Boards(iBoardID).Rotation)
                vValues(4) = ConvertYPosition(ExportTopAlign1Y, UnitOfMeasure, PanelSizeY, Boards(iBoardID).XLocation, Boards(iBoardID).YLocation, Boards(iBoardID).Rotation)
                m_WorkstationDB.AddSequenceAlignment(vValues, iDatabaseID)

                'Add Top2 Alignment
                vValues(1) = CInt(sTopSequenceID)
                vValues(2) = "Top2"
                vValues(3) = ConvertXPosition(ExportTopAlign2X, UnitOfMeasure, False, PanelSizeX, Boards(iBoardID).XLocation, Boards(iBoardID).YLocation, Boards(iBoardID).Rotation)
                vValues(4) = ConvertYPosition(ExportTopAlign2Y, UnitOfMeasure, PanelSizeY, Boards(iBoardID).XLocation, Boards(iBoardID).YLocation, Boards(iBoardID).Rotation)
                m_WorkstationDB.AddSequenceAlignment(vValues, iDatabaseID)

                'Add Board Out To Log
                If ExportBoardNumber = -1 Then 'Import all boards
                    ' Example: two boards with RefDes A and B give "  Boards Imported:
                    ' B1=A:B2=B:". When a single board is selected this block is skipped, so the
                    ' next line writes sTitle, which still holds the instructions text.
                    sTitle = "  Boards Imported: "
                    For iLoop = 1 To Boards.Count
                        sTitle = sTitle & "B" & CInt(iLoop) & "=" & Boards(iLoop).RefDes & ":"
                    Next
                End If
                tsTopLog.WriteLine(sTitle)

                CreateTopSequence = True
            Else 'Else If Not Found
                ' The error text is looked up by the code AddSequence returned, and sTopSequenceID
                ' is left unchanged on this path.
                sError = m_WorkstationDB.ErrorMessage(iError)
                tsTopLog.WriteLine("Error: " & sError & " Create Top Side Sequence Record FAILED***")
                CreateTopSequence = False
            End If 'iError = 0
        Catch excep As Exception
            ' Any exception ends here, whether from a failed CBool, a board index missing from
            ' Boards or a short options array, and it can happen after some records have already
            ' been added.
            tsTopLog.WriteLine("SOLRAZO File Create Top Sequence: " & excep.Message)
            CreateTopSequence = False
        End Try
    End Function

    '*******************************************************
    'Create Bottom Side Sequence Record
    '*******************************************************
    Public Function CreateBottomSequence(ByRef tsBottomLog As Scripting.TextStream, ByRef sBottomSequenceId As String, ByRef sBottomSequenceName As String, ByVal bComponentSequence As Boolean) As Boolean
        ' Works like CreateTopSequence for the BOTTOM side, with the same options and the same row
        ' layout. It uses the bottom slot and the bottom alignment settings, names the points
        ' Bottom1 and Bottom2, and passes True as the third ConvertXPosition argument; the new key
        ' and the name go back through the ByRef parameters.
        Dim sSetupValues() As String
        Dim iDatabaseID As Integer
        Dim iError As Integer
        Dim sError As String
        Dim iBoardID As Integer
        Dim iLoop As Short
        Dim vValues() As Object
        Dim dUnitMultiplier As Double = 2.0
        Dim sBotSeq As String
        Dim sSetting As String

        Try

            ' The result isn't set at the start here, so it stays at the function's default of
            ' False unless the success path at the end sets it to True.
            tsBottomLog.WriteLine("Create Bottom Side Sequence Record")

            'Get Sequence Settings
            sSetting = m_WorkstationDB.GetRegistrySetting("Options\Sequence", "Options")
            If sSetting <> "" Then
                sSetupValues = Split(sSetting, vbTab)
            Else
                ReDim sSetupValues(18)
                sSetupValues(2) = "False"
                sSetupValues(3) = "True"
                sSetupValues(4) = "False"
                sSetupValues(5) = "False"
                sSetupValues(7) = "Same"
                sSetupValues(8) = "False"
                sSetupValues(9) = "Sequence"
                sSetupValues(11) = "0"
                sSetupValues(12) = "True"
                sSetupValues(13) = "False"
                sSetupValues(14) = "False"
                sSetupValues(15) = "False"
                sSetupValues(16) = "False"
            End If
            If SOLRAZOFileClass.TwoHeadedProber Then
                sSetupValues(17) = "True"
            Else
                sSetupValues(17) = "False"
            End If
            ' The row has the same layout as the top one, except for the name BOTTOM, the panel
            ' side Bottom and the slot taken from ExportSlotBottom.
            ReDim vValues(m_WorkstationDB.GetColumnCount("Sequences") - 1)                     'Get Column Count
            vValues(0) = Nothing                'Primary Key
            vValues(1) = 1                      'Panel Group Reference
            vValues(2) = "BOTTOM"             'Sequence Name 
            sBottomSequenceName = "BOTTOM"
            tsBottomLog.WriteLine("  Sequence Name: BOTTOM")

            If bComponentSequence = True Then
                vValues(3) = "Components"
            Else
                vValues(3) = "Nets"
            End If
            Select Case ExportSlotBottom
                Case 0
                    sBotSeq = "Top"
                Case 1
                    sBotSeq = "Middle"
                Case 2
                    sBotSeq = "Bottom"
                Case 3
                    sBotSeq = "Base"
                Case Else
                    sBotSeq = "Bad Slot"
            End Select
            vValues(4) = sBotSeq
            vValues(5) = "Bottom"       'Panel Side
            vValues(6) = CBool(sSetupValues(2))  'Coordinate Relative
            vValues(7) = sSetupValues(7)         'Reference Board
            vValues(8) = CBool(sSetupValues(8))  'Limit Reference Board
            vValues(9) = CBool(sSetupValues(4))  'Board Tolerance Enable
            vValues(10) = "" 'BoardTolerance ???
            vValues(11) = sSetupValues(9)        'Tolerance Save Mode
            vValues(12) = CBool(sSetupValues(5))     'Ordered for Benching
            ' The board is chosen as in the top sequence: board 1 when all boards are imported,
            ' otherwise ExportBoardNumber plus one.
            If ExportBoardNumber = -1 Then
                iBoardID = 1
            Else
                iBoardID = ExportBoardNumber + 1
            End If
            vValues(13) = 0    'JumpLine = 0 
            vValues(14) = 0
            vValues(15) = 0   'SpaceRange = 0
            vValues(16) = 0   'RangeDensity = 0 
            vValues(17) = CBool(sSetupValues(3))   'Enable Ranges
            vValues(18) = m_WorkstationDB.GetNextSequenceOrderNumber
            vValues(19) = CBool(sSetupValues(12))   'Parallel Try New Board
            vValues(20) = CBool(sSetupValues(13))   'Parallel Try New Sequence Alignment
            vValues(21) = CBool(sSetupValues(14))    'Parallel Retry Alignment Tolerance Limit
            vValues(22) = CBool(sSetupValues(15))    'Parallel Retry Board Tolerance Limit
            vValues(23) = CBool(sSetupValues(16))  'Use First Net Pad Start
            vValues(24) = CBool(sSetupValues(17))  'Use Second Prober if Available
            ' A return of 0 means the row was inserted and iDatabaseID holds its key; any other
            ' value selects the error text logged in the Else branch.
            iError = m_WorkstationDB.AddSequence(vValues, iDatabaseID)

            'Add a new sequence instructions record
            If iError = 0 Then
                ' The key must be saved here because the instructions and alignment inserts below
                ' overwrite iDatabaseID.
                sBottomSequenceId = iDatabaseID.ToString         'Save for child records

                For iLoop = 0 To vValues.Length - 1             'Clear the Collection
                    vValues(iLoop) = Nothing
                Next

                ReDim vValues(m_WorkstationDB.GetColumnCount("SequenceInstructions"))
                ' As on the top side, the B1 prefix is added only when all boards are imported.
                If SOLRAZOFileClass.ExportBoardNumber = -1 Then
                    sBotSeq = "Align 1 = B1" & ExportBottomAlign1RefDes & "." & ExportBottomAlign1Pin & "    Align 2 = B1" & ExportBottomAlign2RefDes & "." & ExportBottomAlign2Pin
                Else
                    sBotSeq = "Align 1 = " & ExportBottomAlign1RefDes & "." & ExportBottomAlign1Pin & "    Align 2 = " & ExportBottomAlign2RefDes & "." & ExportBottomAlign2Pin
                End If
                ' ExportSide is shared by both sequences, so the top and bottom instructions show
                ' the same preferred side.
                If FileOutputType = OutputTypes.SOLRAZONet Then
                    sBotSeq = sBotSeq & "    Net Priority: "
                    Select Case ExportNetPriority
                        Case 0
                            sBotSeq = sBotSeq & "Probes->Testpoints->Pins->Vias "
                        Case 1
                            sBotSeq = sBotSeq & "Probes->Testpoints->Vias->Pins "
                        Case 2
                            sBotSeq = sBotSeq & "Testpoints->Probes->Pins->Vias "
                        Case 3
                            sBotSeq = sBotSeq & "Pins->Vias->Probes->Testpoints "
                    End Select
                    sBotSeq = sBotSeq & "    Prefered Side: "
                    If ExportSide = 0 Then
                        sBotSeq = sBotSeq & "TOP "
                    Else
                        sBotSeq = sBotSeq & "BOTTOM "
                    End If
                End If
                sBotSeq = sBotSeq & "    Bottom Side Slot: "
                Select Case ExportSlotBottom
                    Case 0
                        sBotSeq = sBotSeq & "Top "
                    Case 1
                        sBotSeq = sBotSeq & "Middle "
                    Case 2
                        sBotSeq = sBotSeq & "Bottom "
                    Case 3
                        sBotSeq = sBotSeq & "Base "
                End Select
                sBotSeq = sBotSeq & "    Board Spacers: "
                Select Case ExportBoardSpacers
                    Case 0
                        sBotSeq = sBotSeq & "No Walls "
                    Case 1
                        sBotSeq = sBotSeq & "Back Wall "
                    Case 2
                        sBotSeq = sBotSeq & "Right Wall "
                    Case 3
                        sBotSeq = sBotSeq & "Back and Right Walls "
                End Select
                sBotSeq = sBotSeq & "    Optimize Method: "
                If ExportOptomizeMethod = 0 Then
                    sBotSeq = sBotSeq & "None"
                Else
                    sBotSeq = sBotSeq & "ZigZag"
                End If
                ' As on the top side, the text is wrapped in a minimal RTF header and stored as
                ' UTF-16 bytes.
                sBotSeq = "{\rtf1" & vbCrLf & sBotSeq & "}"
                vValues(1) = CInt(sBottomSequenceId)
                vValues(2) = System.Text.Encoding.Unicode.GetBytes(sBotSeq)
                tsBottomLog.WriteLine("  Instructions: " & sBotSeq)

                m_WorkstationDB.AddSequenceInstructions(vValues, iDatabaseID)

                For iLoop = 0 To vValues.Length - 1             'Clear the Collection
                    vValues(iLoop) = Nothing
                Next

                ReDim vValues(m_WorkstationDB.GetColumnCount("SequenceAlignments")) 'Get Column Count
                'Add bottom1 Alignment
                vValues(1) = sBottomSequenceId
                vValues(2) = "Bottom1"
                ' True as the third argument is what separates the bottom X conversion from the
                ' top one; Y is converted the same way on both sides.
                vValues(3) = ConvertXPosition(ExportBottomAlign1X, UnitOfMeasure, True, PanelSizeX, Boards(iBoardID).XLocation, Boards(iBoardID).YLocation, Boards(iBoardID).Rotation)
                vValues(4) = ConvertYPosition(ExportBottomAlign1Y, UnitOfMeasure, PanelSizeY, Boards(iBoardID).XLocation, Boards(iBoardID).YLocation, Boards(iBoardID).Rotation)
                m_WorkstationDB.AddSequenceAlignment(vValues, iDatabaseID)

                'Add bottom2 Alignment
                vValues(1) = sBottomSequenceId
                vValues(2) = "Bottom2"
                vValues(3) = ConvertXPosition(ExportBottomAlign2X, UnitOfMeasure, True, PanelSizeX, Boards(iBoardID).XLocation, Boards(iBoardID).YLocation, Boards(iBoardID).Rotation)
                vValues(4) = ConvertYPosition(ExportBottomAlign2Y, UnitOfMeasure, PanelSizeY, Boards(iBoardID).XLocation, Boards(iBoardID).YLocation, Boards(iBoardID).Rotation)
                m_WorkstationDB.AddSequenceAlignment(vValues, iDatabaseID)

                'Add Board Out To Log
                If ExportBoardNumber = -1 Then 'Import all boards
                    ' With a single board selected, this is skipped and the next line logs the
                    ' instructions text still held in sBotSeq.
                    sBotSeq = "  Boards Imported: "
                    For iLoop = 1 To Boards.Count
                        sBotSeq = sBotSeq & "B" & CInt(iLoop) & "=" & Boards(iLoop).RefDes & ":"
                    Next
                End If
                tsBottomLog.WriteLine(sBotSeq)

                ' This is the only place the function's result becomes True.
                CreateBottomSequence = True
            Else 'Else If Not Found
                ' No assignment is made on this path, so the function returns its default False
                ' after logging the error.
                sError = m_WorkstationDB.ErrorMessage(iError)
                tsBottomLog.WriteLine("Error: " & sError & " Create Bottom Side Sequence Record FAILED***")
            End If 'iError = 0
        Catch excep As Exception
            tsBottomLog.WriteLine("SOLRAZO File Create Bottom Sequence: " & excep.Message)
            CreateBottomSequence = False
        End Try
    End Function

#End Region


#Region "Create Ranges"

    '*******************************************************
    'Create the ranges for the GetRanges function
    'Range settings were taken from workstation defaults
    '*******************************************************
    Private Function CreateRanges(ByVal sPinId As String, ByRef tsStream As Scripting.TextStream) As Boolean
        ' Inserts up to four measurement-range rows for one pin, built from the saved range and
        ' tracker options or from defaults, and logs each outcome. Each enabled range gets the
        ' next Id column number starting at 1. The function returns True after the loop even if
        ' some adds failed, and False on a returned key of -1 or on any exception.
        Dim iRange, i As Integer
        Dim iDefaultCol As Integer
        Dim iError As Integer
        Dim iDatabaseId As Integer
        Dim sSetupValues() As String
        Dim sTrackerValues() As String
        Dim vValues() As Object


        Try
            ' There are eight fields per range at offset range*8, for indexes 0 to 31: enabled,
            ' minimum, nominal, maximum, short flag, short percent, long percent and method. These
            ' are followed by four per-range delay entries at 32 to 35 and four capacitance flags
            ' at 36 to 39.
            Dim pString = m_WorkstationDB.GetRegistrySetting("Options\Range", "Options")
            If pString <> "" Then
                sSetupValues = Split(pString, vbTab) 'Get Range from Registry
            Else
                ' By default ranges 1 and 2 are enabled and ranges 3 and 4 are off; values such as
                ' "10K" stay text and are stored as given.
                ReDim sSetupValues(39)
                sSetupValues(0) = "True"
                sSetupValues(1) = "3"
                sSetupValues(2) = "100"
                sSetupValues(3) = "200"
                sSetupValues(4) = "True"
                sSetupValues(5) = "5"
                sSetupValues(6) = "5"
                sSetupValues(7) = "0"
                sSetupValues(8) = "True"
                sSetupValues(9) = "3"
                sSetupValues(10) = "10K"
                sSetupValues(11) = "200"
                sSetupValues(12) = "True"
                sSetupValues(13) = "5"
                sSetupValues(14) = "5"
                sSetupValues(15) = "0"
                sSetupValues(16) = "False"
                sSetupValues(17) = "3"
                sSetupValues(18) = "1K"
                sSetupValues(19) = "200"
                sSetupValues(20) = "True"
                sSetupValues(21) = "5"
                sSetupValues(22) = "5"
                sSetupValues(23) = "0"
                sSetupValues(24) = "False"
                sSetupValues(25) = "3"
                sSetupValues(26) = "100K"
                sSetupValues(27) = "200"
                sSetupValues(28) = "True"
                sSetupValues(29) = "5"
                sSetupValues(30) = "5"
                sSetupValues(31) = "0"
                sSetupValues(32) = "Tracker"
                sSetupValues(33) = "Tracker"
                sSetupValues(34) = "Tracker"
                sSetupValues(35) = "Tracker"
                sSetupValues(36) = "False"
                sSetupValues(37) = "False"
                sSetupValues(38) = "False"
                sSetupValues(39) = "False"
            End If

            ' Only tracker indexes 0 to 3 are read below, and the same four flags are applied to
            ' every range.
            Dim qString = m_WorkstationDB.GetRegistrySetting("Options\RangeTHP", "Options") 'Get Tracker Range from Registry
            If qString <> "" Then
                sTrackerValues = Split(qString, vbTab)
            Else
                ' The defaults fill indexes 0 to 15 and leave 16 to 23 as Nothing; only 0 to 3 are
                ' read.
                ReDim sTrackerValues(23)
                sTrackerValues(0) = "False"
                sTrackerValues(1) = "False"
                sTrackerValues(2) = "False"
                sTrackerValues(3) = "False"
                sTrackerValues(4) = "False"
                sTrackerValues(5) = "False"
                sTrackerValues(6) = "False"
                sTrackerValues(7) = "False"
                sTrackerValues(8) = "False"
                sTrackerValues(9) = "False"
                sTrackerValues(10) = "False"
                sTrackerValues(11) = "False"
                sTrackerValues(12) = "False"
                sTrackerValues(13) = "False"
                sTrackerValues(14) = "False"
                sTrackerValues(15) = "False"
            End If

            'Get the default index and add those values to the database
            iDefaultCol = 1 'Id column for ranges
            ' Slots up to 45 are written, so the Ranges table must report at least 46 columns or a
            ' write throws.
            ReDim vValues(m_WorkstationDB.GetColumnCount("Ranges") - 1)   'Get Column Count

            For iRange = 0 To 3                  'Up to 4 ranges
                ' For example, iRange 2 reads indexes 16 to 23; with the defaults, index 16 is
                ' "False", so range 3 is skipped and nothing is logged for it.
                If sSetupValues(iRange * 8 + 0) = "True" Then     'If active
                    Call tsStream.WriteLine("  Range " & (iRange + 1).ToString & ": Enabled")

                    'Set database values for the range
                    vValues(0) = Nothing
                    vValues(1) = sPinId
                    vValues(2) = iDefaultCol
                    vValues(3) = CBool(sSetupValues(iRange * 8 + 0))  'Enabled
                    ' Minimum, nominal and maximum are stored as the raw option text, so suffixed
                    ' values such as "10K" reach the database unchanged.
                    vValues(4) = sSetupValues(iRange * 8 + 1) 'MinRange
                    vValues(5) = sSetupValues(iRange * 8 + 2) 'Nominal
                    vValues(6) = sSetupValues(iRange * 8 + 3) 'MaxRange
                    vValues(7) = CBool(sSetupValues(iRange * 8 + 4))  'Short
                    vValues(8) = 0                              'Capacitance
                    vValues(9) = 0                              'Candidate
                    vValues(10) = 0                             'Farads
                    vValues(11) = 0                             'Henrys
                    vValues(12) = 0                             'SeriesPosition
                    vValues(13) = 0                             'MinCapacitance
                    ' Val reads the leading number in the text and CInt rounds it to an integer,
                    ' so "5" gives 5, "7.5" gives 8 and text with no leading digits gives 0.
                    vValues(14) = CInt(Val(sSetupValues(iRange * 8 + 5))) 'ShortPercent
                    vValues(15) = CInt(Val(sSetupValues(iRange * 8 + 6))) 'LongPercent
                    vValues(16) = sSetupValues(iRange * 8 + 7)    'Method
                    ' Each group of four flags gets a tracker value only in its first column:
                    ' tracker flags 0 to 3 go to columns 17, 21, 25 and 29, and the other three in
                    ' each group are False.
                    vValues(17) = CBool(sTrackerValues(0))
                    vValues(18) = False
                    vValues(19) = False
                    vValues(20) = False
                    vValues(21) = CBool(sTrackerValues(1))
                    vValues(22) = False
                    vValues(23) = False
                    vValues(24) = False
                    vValues(25) = CBool(sTrackerValues(2))
                    vValues(26) = False
                    vValues(27) = False
                    vValues(28) = False
                    vValues(29) = CBool(sTrackerValues(3))
                    vValues(30) = False
                    vValues(31) = False
                    vValues(32) = False
                    vValues(33) = ""
                    vValues(34) = ""
                    ' Delay and capacitance have one field per range, so they are read at iRange +
                    ' 32 and iRange + 36 instead of the stride of eight; range 2 (iRange 1) reads
                    ' indexes 33 and 37.
                    vValues(35) = sSetupValues(iRange + 32) 'Delay Pwr
                    vValues(36) = CBool(sSetupValues(iRange + 36))  'Enable Capact
                    vValues(37) = 1024                           'SeriesPrecentage
                    vValues(38) = 786                           'Kelvin
                    vValues(39) = 320                           'LawnMower
                    vValues(40) = 240                           '2WireTestPoint
                    vValues(41) = 800                           'ConnectorPin
                    vValues(42) = 0                             'GuardExtended
                    vValues(43) = False
                    vValues(44) = ""
                    vValues(45) = "0"
                    ' A return of 0 means the range row was added and iDatabaseId holds its new
                    ' key.
                    iError = m_WorkstationDB.AddRange(vValues, iDatabaseId)
                    If iError = 0 Then 'If the ranges was added successfully
                        ' After a successful add the array is cleared, so the next enabled range
                        ' starts from empty slots.
                        For i = 0 To vValues.Length - 1 'Clear the Collection
                            vValues(i) = Nothing
                        Next

                        ' A key of -1 stops the whole loop and returns False at once; ranges added
                        ' earlier in this call are not removed here.
                        If iDatabaseId = -1 Then
                            Call tsStream.WriteLine("  Range " & (iRange + 1).ToString & ": Id Error***")
                            CreateRanges = False
                            Exit Function
                        End If   'If iDatabaseID

                        ' The Id column moves on only after a successful add, so a failed range's
                        ' number goes to the next enabled range. For example, if range 1 fails and
                        ' range 2 succeeds, range 2 is stored with Id 1.
                        iDefaultCol = iDefaultCol + 1

                        Call tsStream.WriteLine("  Range " & (iRange + 1).ToString & ": Added")
                    Else 'Else if range was not added
                        ' A failed add is logged using ErrorMessage and the loop goes on to the
                        ' next range without changing the result.
                        Call tsStream.WriteLine("  Range " & (iRange + 1).ToString & ": Add Error " & m_WorkstationDB.ErrorMessage(iError) & "***")
                    End If 'iError = 0
                End If 'If sSetup.Values...
            Next 'Next if range
            ' True is returned even if some ranges failed to add; those failures show only in the
            ' log.
            CreateRanges = True

        Catch excep As Exception
            ' Exceptions such as an option string too short for the indexes read, or non-boolean
            ' text given to CBool, end the call here with False.
            tsStream.WriteLine("SOLRAZO File Create Ranges: " & excep.Message)
            CreateRanges = False
        End Try

    End Function

#End Region

End Class
