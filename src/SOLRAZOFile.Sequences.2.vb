' Builds the bottom-side sequence record and stores it in the workstation database.
' CreateBottomSequence reads the saved sequence options, or built-in defaults when none are
' stored. It fills a value array with those options, export settings, converted alignment
' coordinates and a text summary of the settings, then passes the array to AddSequence. The new
' sequence id and name come back through the ByRef arguments. Progress goes to the supplied log
' stream, and any runtime error ends in a handler that shows a message and returns False.
Option Strict Off
Option Explicit On

Imports System.IO
Partial Friend Class SOLRAZOFile

#Region "Export Variables"

    ''' <summary>
    ''' Used below as the upper bound of the sequence value array, so that array has 39 slots,
    ''' indexes 0 through 38.
    ''' </summary>
    Public Const NumberOfColumnInSequence As Integer = 38
    Public Const NumberOfColumnInComponent As Integer = 34
    Public Const NumberOfColumnInPin As Integer = 26

#End Region

    Public Function CreateBottomSequence(ByRef tsBottomLog As Scripting.TextStream, ByRef sBottomSequenceId As String, ByRef sBottomSequenceName As String, ByVal bComponentSequence As Boolean) As Boolean
        Const ModuleName As String = "CreateBottomSequence"
        On Error GoTo ErrorHandler

        Dim i As Short
        Dim pValues() As String

        ' Upper bound 38 gives slots 0 through 38, one per sequence column filled below.
        Dim aSequenceValue(NumberOfColumnInSequence) As Object

        Dim sValue As String
        Dim dInches As Double = 2

        'Returns a string value
        CreateBottomSequence = True

        'Update log with source being used
        tsBottomLog.WriteLine("Create Bottom Side Sequence Record")

        'GetOptions
        sValue = m_WorkstationDB.GetRegistrySetting("Options\Sequence", "Options")
        ' A stored option string must split into at least 18 tab-separated fields, because indexes
        ' up to 17 are read later. A shorter one raises an index error and goes to ErrorHandler.
        If sValue <> "" Then
            pValues = Split(sValue, vbTab)
        Else
            ' The defaults fill only the indexes read later. Indexes 0, 1, 6, 10 and 18 stay
            ' Nothing.
            ReDim pValues(18)
            pValues(2) = "False"
            pValues(3) = "True"
            pValues(4) = "False"
            pValues(5) = "False"
            pValues(7) = "Same"
            pValues(8) = "False"
            pValues(9) = "Sequence"
            pValues(11) = "0"
            pValues(12) = "True"
            pValues(13) = "False"
            pValues(14) = "False"
            pValues(15) = "False"
            pValues(16) = "False"
            pValues(17) = "False"
        End If


        '###################################################################################
        'Build our sequence insert array
        aSequenceValue(0) = Nothing
        aSequenceValue(1) = 1

        'Put name in field
        aSequenceValue(2) = "BOTTOM"
        ' The name is also returned to the caller through the ByRef argument.
        sBottomSequenceName = "BOTTOM"
        tsBottomLog.WriteLine("  Sequence Name: " & "BOTTOM")

        aSequenceValue(3) = bComponentSequence

        aSequenceValue(4) = False

        ' Only slot numbers 0 to 3 have names. Any other value is stored as "Bad Slot" rather than
        ' raising an error.
        Select Case ExportSlotBottom
            Case 0
                sValue = "Top"
            Case 1
                sValue = "Middle"
            Case 2
                sValue = "Bottom"
            Case 3
                sValue = "Base"
            Case Else
                sValue = "Bad Slot"
        End Select
        aSequenceValue(5) = sValue

        ' CBool turns the option text "True" or "False" into a Boolean. Text it cannot convert
        ' jumps to ErrorHandler.
        aSequenceValue(6) = CBool(pValues(2))
        aSequenceValue(7) = pValues(7)
        aSequenceValue(8) = CBool(pValues(8))


        aSequenceValue(9) = CBool(pValues(4))
        aSequenceValue(10) = pValues(9)
        aSequenceValue(11) = ""
        aSequenceValue(12) = CBool(pValues(5))

        ' The top and bottom alignment points use the same conversion calls. They differ only in
        ' the Boolean third argument to ConvertXPosition: False for top points, True for bottom
        ' points.
        aSequenceValue(13) = ConvertXPosition(ExportTopAlign1X, UnitOfMeasure, False, PanelSizeX)
        aSequenceValue(14) = ConvertYPosition(ExportTopAlign1Y, UnitOfMeasure, PanelSizeY)

        aSequenceValue(15) = ConvertXPosition(ExportTopAlign2X, UnitOfMeasure, False, PanelSizeX)
        aSequenceValue(16) = ConvertYPosition(ExportTopAlign2Y, UnitOfMeasure, PanelSizeY)

        aSequenceValue(17) = ConvertXPosition(ExportBottomAlign1X, UnitOfMeasure, True, PanelSizeX)
        aSequenceValue(18) = ConvertYPosition(ExportBottomAlign1Y, UnitOfMeasure, PanelSizeY)

        aSequenceValue(19) = ConvertXPosition(ExportBottomAlign2X, UnitOfMeasure, True, PanelSizeX)
        aSequenceValue(20) = ConvertYPosition(ExportBottomAlign2Y, UnitOfMeasure, PanelSizeY)

        aSequenceValue(21) = 0 '(board sequence section)
        aSequenceValue(22) = 0

        aSequenceValue(23) = 0
        aSequenceValue(24) = 0
        aSequenceValue(25) = System.DBNull.Value
        aSequenceValue(26) = System.DBNull.Value
        aSequenceValue(27) = System.DBNull.Value
        aSequenceValue(28) = System.DBNull.Value

        aSequenceValue(29) = CBool(pValues(3))

        ' This text, with the optional net-priority and side parts and the slot, spacer and
        ' optimize parts, becomes column 30.
        sValue = "Align 1 = " & ExportBottomAlign1RefDes & "." & ExportBottomAlign1Pin & "    Align 2 = " & ExportBottomAlign2RefDes & "." & ExportBottomAlign2Pin
        ' Net priority and preferred side are described only for SOLRAZONet output.
        If FileOutputType = OutputTypes.SOLRAZONet Then
            'Fix net priority settings
            sValue &= "    Net Priority: "
            ' A priority outside 0 to 3 leaves only the "Net Priority: " label.
            Select Case ExportNetPriority
                Case 0 'Probes, Testpoints, Pins, Vias
                    sValue &= "Probes->Testpoints->Pins->Vias "
                Case 1 'Probes, Testpoints, Vias, Pins
                    sValue &= "Probes->Testpoints->Vias->Pins "
                Case 2 'Testpoints, Probes, Pins, Vias
                    sValue &= "Testpoints->Probes->Pins->Vias "
                Case 3 ' Pins, Vias, Probes, Testpoints
                    sValue &= "Pins->Vias->Probes->Testpoints "
            End Select

            sValue &= "    Prefered Side: "
            ' Any nonzero side value is reported as BOTTOM.
            If ExportSide = 0 Then
                sValue &= "TOP "
            Else
                sValue &= "BOTTOM "
            End If

        End If

        sValue &= "    Bottom Side Slot: "
        Select Case ExportSlotBottom
            Case 0
                sValue &= "Top "
            Case 1
                sValue &= "Middle "
            Case 2
                sValue &= "Bottom "
            Case 3
                sValue &= "Base "
        End Select

        sValue &= "    Board Spacers: "
        Select Case ExportBoardSpacers
            Case 0
                sValue &= "No Walls "
            Case 1
                sValue &= "Back Wall "
            Case 2
                sValue &= "Right Wall "
            Case 3
                sValue &= "Back and Right Walls "
        End Select

        sValue &= "    Optimize Method: "
        ' Any nonzero method value is reported as ZigZag.
        If ExportOptomizeMethod = 0 Then
            sValue &= "None"
        Else
            sValue &= "ZigZag"
        End If
        aSequenceValue(30) = sValue
        ' The order number is fetched before the insert, so it is part of the array handed to
        ' AddSequence.
        aSequenceValue(31) = m_WorkstationDB.GetNextSequenceOrderNumber 'Order Number

        ' These six columns receive the raw option strings, unlike columns 6 to 12, which are
        ' converted with CBool.
        aSequenceValue(32) = pValues(12)         '(Component/Pin)Hide Comps
        aSequenceValue(33) = pValues(13)         '(Component/Pin)Vision System
        aSequenceValue(34) = pValues(14)         '(Component/Pin)Collision Check
        aSequenceValue(35) = pValues(15)         '(Component/Pin) Force 2 Step PlaceOnly
        aSequenceValue(36) = pValues(16)         '(Component/Pin) End of Stick Comp
        aSequenceValue(37) = pValues(17)         '(Component/Pin) Skip Placing
        aSequenceValue(38) = ""                  '(Component/Pin) InspectionServiceID

        ' The id returned by AddSequence is handed back through the ByRef argument.
        sBottomSequenceId = m_WorkstationDB.AddSequence(aSequenceValue)

        'Creation of the sequence information has been completed go back and put in the board links
        If Me.ExportBoardNumber = -1 Then  'Single Board
            sValue = "  Instructions: "
            For i = 1 To Me.Boards.Count
                sValue = sValue & "B" & i & "=" & Me.Boards.Item(i).RefDes & ":"
            Next i
        Else
            sValue = "  Instructions: "
        End If
        tsBottomLog.WriteLine(sValue)
        ' Leaving here keeps the True result set at the start and skips the error handler.
        Exit Function

ErrorHandler:
        DisplayError("SOLRAZO IMPORT", "SOLRAZO File Create Bottom Sequence")
        ' If the error happened before AddSequence returned, the ByRef sequence id is left
        ' unassigned.
        CreateBottomSequence = False
    End Function

End Class
