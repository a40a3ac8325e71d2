' Turns parsed SOLRAZO components, probes, test points and pins into workstation records and net
' entries for the top or bottom side of a panel. ConvertXPosition and ConvertYPosition take a
' source coordinate into m_BoardUnitOfMeasure, measure it from the panel edge where required, and
' add alignment offsets chosen by ExportBoardSpacers. Every other method sends its locations
' through these two. CreateComponent fills a 35-slot field array from the component and the
' registry options, logs it, and hands it to m_WorkstationDB.AddComponent. The three Create...Nets
' methods add entries to TopNets or BottomNets, keeping only those that match the sSide argument.
' The per-side order counters and m_PinOrderNumber are class state that CreateComponent advances
' and resets.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports System.IO

Partial Friend Class SOLRAZOFile

	''' <summary>
	''' Upper bound of the component field array: vFields(NumberOfColumnInComponent) declares 35
	''' slots, 0 through 34, and CreateComponent fills every one of them.
	''' </summary>
	Public Const NumberOfColumnInComponent As Integer = 34
    Public Const NumberOfColumnInPin As Integer = 26
	
	
    ''' <summary>
    ''' Returns an X coordinate in m_BoardUnitOfMeasure. With bMirror True the converted dValue is
    ''' used as it is. With bMirror False the value is subtracted from the converted panel width, so
    ''' a 10-unit panel and a value of 3 give 7. On a runtime error DisplayError is shown and the
    ''' unset return value makes the function return 0.
    ''' </summary>
    Public Function ConvertXPosition(ByRef dValue As Double, ByRef sUnitofMeasure As String, ByRef bMirror As Boolean, ByRef dPanelX As Double) As Double
		
		On Error GoTo ErrorHandler
		
		Dim dX As Double
        Dim dLeftTopOffset As Double
        Dim dSpacerOffset As Double
		
        If bMirror Then
            dX = ConvertCoordnate(sUnitofMeasure, m_BoardUnitOfMeasure, dValue)
        Else
            dX = ConvertCoordnate(sUnitofMeasure, m_BoardUnitOfMeasure, dPanelX) - ConvertCoordnate(sUnitofMeasure, m_BoardUnitOfMeasure, dValue)
        End If

        ' Both offsets are held in mils and converted to the board unit so they can be added to dX
        ' directly.
        dSpacerOffset = ConvertCoordnate("MILS", m_BoardUnitOfMeasure, gcBoardSpacerOffset) 'Between Boards
        dLeftTopOffset = ConvertCoordnate("MILS", m_BoardUnitOfMeasure, gcAlignCameraOffsetX) 'Between Panels (Left and Top)
        ' Modes 0 and 1 add only the camera offset, and modes 2 and 3 also add the spacer offset.
        ' For example, if dX is 7 with a camera offset of 100 and a spacer offset of 50 in the
        ' board unit, mode 3 gives 157. Any other mode returns dX unshifted.
        Select Case ExportBoardSpacers
            Case 0, 1
                ConvertXPosition = dX + dLeftTopOffset
            Case 2, 3
                ConvertXPosition = dX + dLeftTopOffset + dSpacerOffset
            Case Else
                ConvertXPosition = dX
        End Select

        Exit Function

ErrorHandler:
        DisplayError("SOLRAZO IMPORT", "SOLRAZO File Convert X Position")
        Exit Function

    End Function

    ''' <summary>
    ''' Returns a Y coordinate in m_BoardUnitOfMeasure, always measured down from the converted
    ''' panel height, so a panel of 8 and a value of 2 give 6 on either side. Like ConvertXPosition,
    ''' it returns 0 after an error.
    ''' </summary>
    Public Function ConvertYPosition(ByRef dValue As Double, ByRef sUnitofMeasure As String, ByRef dPanelSizeY As Double) As Double

        On Error GoTo ErrorHandler
		
        Dim dY As Double
        Dim dOffset As Double
        Dim dSpacerOffset As Double

        'Always mirror
        dY = ConvertCoordnate(sUnitofMeasure, m_BoardUnitOfMeasure, dPanelSizeY) - ConvertCoordnate(sUnitofMeasure, m_BoardUnitOfMeasure, dValue)

        dSpacerOffset = ConvertCoordnate("MILS", m_BoardUnitOfMeasure, gcBoardSpacerOffset) 'Between Boards
        dOffset = ConvertCoordnate("MILS", m_BoardUnitOfMeasure, gcAlignCameraOffsetY) 'Between Panels (Bottom and Top)
        ' The spacer rule differs from X: here modes 1 and 3 add the spacer, while X adds it for 2
        ' and 3. Mode 3 therefore shifts both axes, 1 shifts only Y, 2 shifts only X and 0 shifts
        ' neither, and all four add the camera offset.
        Select Case ExportBoardSpacers
            Case 0
                ConvertYPosition = dY + dOffset
            Case 1
                ConvertYPosition = dY + dOffset + dSpacerOffset
            Case 2
                ConvertYPosition = dY + dOffset
            Case 3
                ConvertYPosition = dY + dOffset + dSpacerOffset
            Case Else
                ConvertYPosition = dY
        End Select

        Exit Function

ErrorHandler:
        DisplayError("SOLRAZO IMPORT", "SOLRAZO File Convert Y Position")
        Exit Function

    End Function
	
    ''' <summary>
    ''' Builds and stores one workstation component record only when cComponent.Test is set;
    ''' otherwise it returns True without writing to the logs or the database. The new record ID
    ''' comes back through sComponentId. An sSide of "TOP" selects the top log, the top sequence ID
    ''' and alignment point 1. Any other sSide is handled as bottom. The result is False only when a
    ''' runtime error reaches the handler.
    ''' </summary>
    Public Function CreateComponent(ByRef iBoardNumber As Short, ByRef sTopSequenceName As String, ByRef sBottomSequenceName As String, ByRef cComponent As SOLRAZOComponent, ByRef tsTopLog As Scripting.TextStream, ByRef tsBottomLog As Scripting.TextStream, ByRef sTopSequenceID As String, ByRef sBottomSequenceId As String, ByRef sSide As String, ByRef sComponentId As String) As Boolean

        On Error GoTo ErrorHandler
		
		Dim dDiameter As Double
		Dim sOptions As String
		Dim sArray() As String
		Dim sStrDiameter As String
		Dim tsTemp As Scripting.TextStream
        Dim vFields(NumberOfColumnInComponent) As Object
        Dim cCompSOLRAZO As SOLRAZOComponent
        Dim dTempXLoc As Double
        Dim sTempUOM As String
        Dim bTempBoolean As Boolean
        Dim dTempYLoc As Double

        CreateComponent = True

        If cComponent.Test Then

            ' The stored options are one tab-separated string. Indexes 3 to 7, 9 and 10 are read
            ' below, so a saved string with fewer than 11 fields raises an index error and the
            ' method returns False.
            sOptions = m_WorkstationDB.GetRegistrySetting("Options\Component", "Options")
            If sOptions <> "" Then
                sArray = Split(sOptions, vbTab)
            Else
                ' Defaults used when nothing is stored: 3 picks the diameter, 4 the inspection
                ' method, 5 the default process, 6 and 7 the pin-1 and pad-mask flags, and 9 and
                ' 10 the overlap and confidence percentages. Indexes that are not assigned stay
                ' Nothing.
                ReDim sArray(10)
                sArray(3) = "0"
                sArray(4) = "Recheck"
                sArray(5) = "None"
                sArray(6) = "True"
                sArray(7) = "False"
                sArray(9) = "3"
                sArray(10) = "100"
            End If

            ' Slot 0 gets vbNullString, while slots 2 and 30 to 34 get DBNull so the database
            ' receives nulls there.
            vFields(0) = vbNullString
            If sSide = "TOP" Then
                tsTemp = tsTopLog 'Log File
                ' CLng raises an error on a sequence ID that is not numeric, and the handler then
                ' returns False.
                vFields(1) = CLng(sTopSequenceID) 'sSeq File ID
            Else
                tsTemp = tsBottomLog 'Log File
                vFields(1) = CLng(sBottomSequenceId) 'sSeq File ID
            End If
            vFields(2) = System.DBNull.Value  'Process Option 1
            ' A board number of -1 keeps the plain RefDes. Any other number is put in front, so
            ' board 2 and R5 give B2R5. The log line and the stored name use the same text.
            If iBoardNumber <> -1 Then
                'Create component name with board amount
                tsTemp.WriteLine("Component: B" & iBoardNumber & cComponent.RefDes)
                vFields(3) = "B" & iBoardNumber & cComponent.RefDes  'Component Name
            Else
                'Create component name without board amount
                tsTemp.WriteLine("Component: " & cComponent.RefDes)
                vFields(3) = cComponent.RefDes  'Component Name
            End If
            ' The part number fills both the replacement column (slot 5) and the part number
            ' column (slot 8).
            vFields(4) = cComponent.DeviceClass 'Component Type
            tsTemp.WriteLine("  Type: " & cComponent.DeviceClass)
            vFields(5) = cComponent.PartNumber 'Component Replacement (Frontline Only)
            tsTemp.WriteLine("  Replacement: " & cComponent.PartNumber)
            vFields(6) = "" 'Component Package
            ' Every imported component gets the fixed family group Multi and, in slot 12, the
            ' fixed technology Prober.
            vFields(7) = "Multi" 'Family Group
            vFields(8) = cComponent.PartNumber 'Component Part Number
            tsTemp.WriteLine("  Part Number: " & cComponent.PartNumber)
            vFields(9) = cComponent.Package 'Component Package
            tsTemp.WriteLine("  Part Package: " & cComponent.Package)
            vFields(10) = sArray(5) 'Defalut Process
            vFields(11) = cComponent.NumberOfPins 'Number of pins
            tsTemp.WriteLine("  Number Of Pins: " & cComponent.NumberOfPins)
            vFields(12) = "Prober" 'Component Technology
            vFields(13) = sArray(4) 'Component Inspection Method
            ' The stored option picks a probe diameter in mils: 0 gives 8, 1 gives 16, 2 gives 24,
            ' 3 gives 48, and anything else gives 0. Option "2" therefore stores 24 mils converted
            ' to the board unit, written with at most five decimals.
            Select Case sArray(3)
                Case 0
                    dDiameter = 8
                Case 1
                    dDiameter = 16
                Case 2
                    dDiameter = 24
                Case 3
                    dDiameter = 48
                Case Else
                    dDiameter = 0
            End Select
            dDiameter = ConvertCoordnate("MILS", m_BoardUnitOfMeasure, dDiameter)
            sStrDiameter = Format(dDiameter, "0.#####")
            vFields(14) = sStrDiameter 'Diameter
            ' CBool raises an error on text it cannot read as a Boolean, which ends the method
            ' with False.
            vFields(15) = CBool(sArray(7)) 'PadMaskProbe
            vFields(16) = CBool(sArray(6)) 'Mark Pin 1
            vFields(17) = cComponent.Value 'Component Value
            tsTemp.WriteLine("  Value: " & cComponent.Value)
            ' sStrDiameter is reused here to build the tolerance text. It gives "+Tol: 5 -Tol: 10"
            ' when both tolerances are set and an empty string when neither is.
            sStrDiameter = ""
            If cComponent.PTol <> vbNullString Then
                sStrDiameter = "+Tol: " & cComponent.PTol & " "
            End If
            If cComponent.NTol <> vbNullString Then
                sStrDiameter = sStrDiameter & "-Tol: " & cComponent.NTol
            End If
            vFields(18) = sStrDiameter 'Component Tolerance
            ' Val reads only a leading number and gives 0 for text that starts with none, so a
            ' blank option stores 0 percent.
            vFields(19) = CInt(Val(sArray(10))) 'Confidence Level (%)
            vFields(20) = CInt(Val(sArray(9))) 'Overlap Of Repeated Part (%)
            vFields(21) = 0 'Marking
            vFields(22) = 0 'Orientation Difficulty
            ' A top component uses its own location as alignment point 1 and leaves point 2 at
            ' zero. A bottom component does the reverse and takes point 2 from ExportBottomAlign2X
            ' and ExportBottomAlign2Y.
            If sSide = "TOP" Then
                'Align 1X
                cCompSOLRAZO = cComponent
                ' The values are copied into locals, passed to the ByRef parameters of
                ' ConvertXPosition, and written back afterwards. Whatever the call leaves in those
                ' parameters therefore ends up on the component and in UnitOfMeasure.
                dTempXLoc = cCompSOLRAZO.XLoc
                sTempUOM = UnitOfMeasure
                bTempBoolean = False
                ' Passing False means X is taken as PanelSizeX minus the location, the same rule
                ' the net methods use for top items.
                vFields(23) = ConvertXPosition(dTempXLoc, sTempUOM, bTempBoolean, PanelSizeX)
                UnitOfMeasure = sTempUOM
                cCompSOLRAZO.XLoc = dTempXLoc
                'Align 1Y
                cCompSOLRAZO = cComponent
                dTempYLoc = cCompSOLRAZO.YLoc
                sTempUOM = UnitOfMeasure
                ' Y needs no mirror flag because ConvertYPosition always measures from PanelSizeY.
                vFields(24) = ConvertYPosition(dTempYLoc, sTempUOM, PanelSizeY)
                UnitOfMeasure = sTempUOM
                cCompSOLRAZO.YLoc = dTempYLoc
                vFields(25) = 0  'Align1 CCW(-360/360)
                'Align 2X
                vFields(26) = 0
                'Align 2Y
                vFields(27) = 0
                'Align2 CCW(-360/360)
                vFields(28) = 0
            Else
                vFields(23) = 0 'Align1X
                vFields(24) = 0 'Align1Y
                vFields(25) = 0  'Align1 CCW(-360/360)
                'Align 2X
                dTempXLoc = ExportBottomAlign2X
                sTempUOM = UnitOfMeasure
                bTempBoolean = False
                vFields(26) = ConvertXPosition(dTempXLoc, sTempUOM, bTempBoolean, PanelSizeX)
                UnitOfMeasure = sTempUOM
                ExportBottomAlign2X = dTempXLoc
                'Align 2Y
                dTempYLoc = ExportBottomAlign2Y
                sTempUOM = UnitOfMeasure
                vFields(27) = ConvertYPosition(dTempYLoc, sTempUOM, PanelSizeY)
                UnitOfMeasure = sTempUOM
                ExportBottomAlign2Y = dTempYLoc
                'Align2 CCW(-360/360)
                vFields(28) = 0
            End If
			
            ' Top and bottom have separate counters that persist in the class between calls, so
            ' the first tested component on each side gets 1.
            If sSide = "TOP" Then
                'Tested componenet order number
                m_TopComponentOrderNumber = m_TopComponentOrderNumber + 1
                vFields(29) = m_TopComponentOrderNumber
            Else
                m_BottomComponentOrderNumber = m_BottomComponentOrderNumber + 1
                'Tested componenet order number
                vFields(29) = m_BottomComponentOrderNumber
            End If
            vFields(30) = System.DBNull.Value  'Repair layer order number
            vFields(31) = System.DBNull.Value  'Bad mark order number
            vFields(32) = True                   'Active
            vFields(33) = System.DBNull.Value  'Reference Name
            vFields(NumberOfColumnInComponent) = System.DBNull.Value  'Reference Name
            ' AddComponent receives all 35 slots, and its return value becomes the component ID
            ' handed back to the caller.
            sComponentId = m_WorkstationDB.AddComponent(vFields)
            ' m_PinOrderNumber goes back to 0 after each stored component.
            m_PinOrderNumber = 0

        End If

        Exit Function

ErrorHandler:
        DisplayError("SOLRAZO IMPORT", "SOLRAZO File Create Component")
        CreateComponent = False
        Exit Function

    End Function
	
    ''' <summary>
    ''' Adds one net entry per probe whose Side, compared in upper case, matches the requested
    ''' sSide. A TOP probe is added to TopNets only when sSide is "TOP", and a BOTTOM probe to
    ''' BottomNets only when sSide is "BOTTOM". A BOTH probe goes to whichever list sSide names,
    ''' while NONE and unknown sides add nothing. sSide is compared exactly, so lower-case text
    ''' selects no list. After an error it returns False, and the entries added before the error
    ''' stay.
    ''' </summary>
    Public Function CreateProbeNets(ByRef iBoardNumber As Short, ByRef solrazoProbes As Probes, ByRef sSide As String) As Boolean

        On Error GoTo ErrorHandler

        Dim dXLoc As Double

        Dim dYLoc As Double

        CreateProbeNets = True

        ' The collection is read from index 1 to Count, so an empty collection skips the loop and
        ' the method returns True.
        For i As Short = 1 To solrazoProbes.Count
            Dim sTempCompName As String
            ' Names follow the same board rule as components: -1 keeps the RefDes, and board 3
            ' with TP1 gives B3TP1.
            If iBoardNumber = -1 Then
                sTempCompName = solrazoProbes(i).RefDes
            Else
                sTempCompName = "B" & iBoardNumber & solrazoProbes(i).RefDes
            End If

            Select Case UCase(solrazoProbes(i).Side)
                Case "TOP"
                    If sSide = "TOP" Then
                        'Export TOP probes
                        'Locations
                        If solrazoProbes(i).XLoc = "" Then
                            dXLoc = 0
                        Else
                            dXLoc = ConvertXPosition(GetStringValue(solrazoProbes(i).XLoc), UnitOfMeasure, False, PanelSizeX)
                        End If
                        If solrazoProbes(i).YLoc = "" Then
                            dYLoc = 0
                        Else
                            dYLoc = ConvertYPosition(GetStringValue(solrazoProbes(i).YLoc), UnitOfMeasure, PanelSizeY)
                        End If
                        ' The wait cursor is shown only while Add runs and is set back to default
                        ' right after it.
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                        TopNets.Add(solrazoProbes(i).NetName, sTempCompName, dXLoc, dYLoc, "")
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    End If
                Case "BOTTOM"
                    If sSide = "BOTTOM" Then
                        'Export Bottom probes
                        'Locations
                        If solrazoProbes(i).XLoc = "" Then
                            dXLoc = 0
                        Else
                            ' Bottom entries pass True, so X keeps the converted location instead
                            ' of being measured from PanelSizeX.
                            dXLoc = ConvertXPosition(GetStringValue(solrazoProbes(i).XLoc), UnitOfMeasure, True, PanelSizeX)
                        End If
                        If solrazoProbes(i).YLoc = "" Then
                            dYLoc = 0
                        Else
                            dYLoc = ConvertYPosition(GetStringValue(solrazoProbes(i).YLoc), UnitOfMeasure, PanelSizeY)
                        End If
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                        BottomNets.Add(solrazoProbes(i).NetName, sTempCompName, dXLoc, dYLoc, "")
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    End If
                ' BOTH runs the same code as the single-side branches, so a BOTH probe is added
                ' once per call, to the list that sSide names.
                Case "BOTH"
                    'Export TOP probes
                    If sSide = "TOP" Then
                        'Locations
                        If solrazoProbes(i).XLoc = "" Then
                            dXLoc = 0
                        Else
                            dXLoc = ConvertXPosition(GetStringValue(solrazoProbes(i).XLoc), UnitOfMeasure, False, PanelSizeX)
                        End If
                        If solrazoProbes(i).YLoc = "" Then
                            dYLoc = 0
                        Else
                            dYLoc = ConvertYPosition(GetStringValue(solrazoProbes(i).YLoc), UnitOfMeasure, PanelSizeY)
                        End If
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                        TopNets.Add(solrazoProbes(i).NetName, sTempCompName, dXLoc, dYLoc, "")
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    End If
                    If sSide = "BOTTOM" Then
                        'Export Bottom probes
                        'Locations
                        If solrazoProbes(i).XLoc = "" Then
                            dXLoc = 0
                        Else
                            dXLoc = ConvertXPosition(GetStringValue(solrazoProbes(i).XLoc), UnitOfMeasure, True, PanelSizeX)
                        End If
                        If solrazoProbes(i).YLoc = "" Then
                            dYLoc = 0
                        Else
                            dYLoc = ConvertYPosition(GetStringValue(solrazoProbes(i).YLoc), UnitOfMeasure, PanelSizeY)
                        End If
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                        BottomNets.Add(solrazoProbes(i).NetName, sTempCompName, dXLoc, dYLoc, "")
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    End If
                Case "NONE"
                    ' Do Nothing
            End Select
        Next i

        Exit Function

ErrorHandler:
        DisplayError("SOLRAZO IMPORT", "SOLRAZO File Create Probe Nets")
        CreateProbeNets = False
        Exit Function

    End Function

    ''' <summary>
    ''' Applies the same side filter, naming and coordinate rules as CreateProbeNets to test points,
    ''' and adds one TopNets or BottomNets entry for each matching item. It returns False after an
    ''' error, keeping the entries already added.
    ''' </summary>
    Public Function CreateTestpointNets(ByRef iBoardNumber As Short, ByRef solrazoTestPoints As TestPoints, ByRef sSide As String) As Boolean

        On Error GoTo ErrorHandler
		
		Dim bBadMark As Boolean
		Dim dXLoc As Double
		
		Dim dYLoc As Double
		
		
		CreateTestpointNets = True
		
		
		' Items are read from index 1 to Count, and an empty collection returns True at once.
		For i As Short = 1 To solrazoTestPoints.Count
			
			bBadMark = False
			
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            Dim sTempCompName As String
            If iBoardNumber = -1 Then
                sTempCompName = solrazoTestPoints(i).RefDes
            Else
                sTempCompName = "B" & iBoardNumber & solrazoTestPoints(i).RefDes
            End If

            ' Side is upper-cased before the compare, so "top" and "Top" both match TOP. sSide
            ' itself must be exact.
            Select Case UCase(solrazoTestPoints(i).Side)
                Case "TOP"
                    If sSide = "TOP" Then
                        'Export TOP testpoints
                        'Locations
                        If solrazoTestPoints(i).XLoc = "" Then
                            dXLoc = 0
                        Else
                            ' For a top test point, X is taken as PanelSizeX minus the location
                            ' because False is passed.
                            dXLoc = ConvertXPosition(GetStringValue(solrazoTestPoints(i).XLoc), UnitOfMeasure, False, PanelSizeX)
                        End If
                        If solrazoTestPoints(i).YLoc = "" Then
                            dYLoc = 0
                        Else
                            dYLoc = ConvertYPosition(GetStringValue(solrazoTestPoints(i).YLoc), UnitOfMeasure, PanelSizeY)
                        End If
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                        TopNets.Add(solrazoTestPoints(i).NetName, sTempCompName, dXLoc, dYLoc, "")
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    End If
                Case "BOTTOM"
                    If sSide = "BOTTOM" Then
                        'Export Bottom testpoints
                        'Locations
                        If solrazoTestPoints(i).XLoc = "" Then
                            dXLoc = 0
                        Else
                            ' For a bottom test point, True keeps the converted X location, while
                            ' Y is still measured from PanelSizeY.
                            dXLoc = ConvertXPosition(GetStringValue(solrazoTestPoints(i).XLoc), UnitOfMeasure, True, PanelSizeX)
                        End If
                        If solrazoTestPoints(i).YLoc = "" Then
                            dYLoc = 0
                        Else
                            dYLoc = ConvertYPosition(GetStringValue(solrazoTestPoints(i).YLoc), UnitOfMeasure, PanelSizeY)
                        End If
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                        BottomNets.Add(solrazoTestPoints(i).NetName, sTempCompName, dXLoc, dYLoc, "")
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    End If
                Case "BOTH"
                    'Export TOP testpoints
                    If sSide = "TOP" Then
                        'Locations
                        If solrazoTestPoints(i).XLoc = "" Then
                            dXLoc = 0
                        Else
                            dXLoc = ConvertXPosition(GetStringValue(solrazoTestPoints(i).XLoc), UnitOfMeasure, False, PanelSizeX)
                        End If
                        If solrazoTestPoints(i).YLoc = "" Then
                            dYLoc = 0
                        Else
                            dYLoc = ConvertYPosition(GetStringValue(solrazoTestPoints(i).YLoc), UnitOfMeasure, PanelSizeY)
                        End If
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                        TopNets.Add(solrazoTestPoints(i).NetName, sTempCompName, dXLoc, dYLoc, "")
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    End If
                    If sSide = "BOTTOM" Then
                        'Export Bottom testpoints
                        'Locations
                        If solrazoTestPoints(i).XLoc = "" Then
                            dXLoc = 0
                        Else
                            dXLoc = ConvertXPosition(GetStringValue(solrazoTestPoints(i).XLoc), UnitOfMeasure, True, PanelSizeX)
                        End If
                        If solrazoTestPoints(i).YLoc = "" Then
                            dYLoc = 0
                        Else
                            dYLoc = ConvertYPosition(GetStringValue(solrazoTestPoints(i).YLoc), UnitOfMeasure, PanelSizeY)
                        End If
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                        BottomNets.Add(solrazoTestPoints(i).NetName, sTempCompName, dXLoc, dYLoc, "")
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    End If
                Case "NONE"
                    ' Do Nothing
            End Select

        Next

        Exit Function

ErrorHandler:
        DisplayError("SOLRAZO IMPORT", "SOLRAZO File Create Testpoint Nets")
        CreateTestpointNets = False
        Exit Function

    End Function
	
    ''' <summary>
    ''' Adds a net entry for every pin of each tested component. The entry is named with the RefDes,
    ''' a dash and the pin number, so pin 3 of U1 becomes U1-3. The list used is decided by
    ''' SideToProbe and must also match sSide. It returns False after an error, leaving the entries
    ''' already added.
    ''' </summary>
    Public Function CreatePinNets(ByRef iBoardNumber As Short, ByRef solrazoComponents As Components, ByRef sSide As String) As Boolean

        On Error GoTo ErrorHandler
		
		Dim dXLoc As Double
		
		Dim dYLoc As Double
		
		CreatePinNets = True
		
		
		For iComponentCount As Short = 1 To solrazoComponents.Count
			
            ' A component with no pins skips this loop, so Pins(1) below is read only when at
            ' least one pin exists.
            For i As Short = 1 To solrazoComponents(iComponentCount).Pins.Count
				
				System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                Dim sTempPin As String
                sTempPin = solrazoComponents(iComponentCount).RefDes & "-" & solrazoComponents(iComponentCount).Pins(i).PinNumber
                ' Test is compared with the exact text "TRUE", so any other value, including lower
                ' case, adds no pins.
                If solrazoComponents(iComponentCount).Test = "TRUE" Then
                    ' The side is decided once per component from SideToProbe using pin 1, so all
                    ' of its pins go to the same list. SOLRAZOBoth adds none.
                    Select Case SideToProbe(solrazoComponents(iComponentCount).Side, solrazoComponents(iComponentCount).Pins(1).Side, solrazoComponents(iComponentCount).Pins(1).Technology)
                        Case SOLRAZOFile.BoardSides.SOLRAZOTop
                            If sSide = "TOP" Then
                                'Locations
                                If solrazoComponents(iComponentCount).Pins(i).XLoc = "" Then
                                    dXLoc = 0
                                Else
                                    ' Top pins pass False, so X is measured from PanelSizeX, and Y
                                    ' is always measured from PanelSizeY.
                                    dXLoc = ConvertXPosition(GetStringValue(solrazoComponents(iComponentCount).Pins(i).XLoc), UnitOfMeasure, False, PanelSizeX)
                                End If
                                If solrazoComponents(iComponentCount).Pins(i).YLoc = "" Then
                                    dYLoc = 0
                                Else
                                    dYLoc = ConvertYPosition(GetStringValue(solrazoComponents(iComponentCount).Pins(i).YLoc), UnitOfMeasure, PanelSizeY)
                                End If
                                ' Entries are added one per pin, so a 20-pin component adds 20
                                ' entries under its net names.
                                TopNets.Add(solrazoComponents(iComponentCount).Pins(i).NetName, sTempPin, dXLoc, dYLoc, "")
                            End If
                        Case SOLRAZOFile.BoardSides.SOLRAZOBottom
                            If sSide = "BOTTOM" Then
                                'Locations
                                If solrazoComponents(iComponentCount).Pins(i).XLoc = "" Then
                                    dXLoc = 0
                                Else
                                    ' Bottom pins pass True and keep the converted X location, as
                                    ' bottom probes and test points do.
                                    dXLoc = ConvertXPosition(GetStringValue(solrazoComponents(iComponentCount).Pins(i).XLoc), UnitOfMeasure, True, PanelSizeX)
                                End If
                                If solrazoComponents(iComponentCount).Pins(i).YLoc = "" Then
                                    dYLoc = 0
                                Else
                                    dYLoc = ConvertYPosition(GetStringValue(solrazoComponents(iComponentCount).Pins(i).YLoc), UnitOfMeasure, PanelSizeY)
                                End If
                                BottomNets.Add(solrazoComponents(iComponentCount).Pins(i).NetName, sTempPin, dXLoc, dYLoc, "")
                            End If
                        Case SOLRAZOFile.BoardSides.SOLRAZOBoth
                    End Select
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

                End If
            Next
        Next

        Exit Function

ErrorHandler:
        DisplayError("SOLRAZO IMPORT", "SOLRAZO File Create Pin Nets")
        CreatePinNets = False
        Exit Function

    End Function

End Class
