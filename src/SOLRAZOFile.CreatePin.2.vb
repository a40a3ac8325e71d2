' Builds one pin record and up to four range records in the workstation database for a component
' pin, using option lists read from workstation settings. CreatePin first loads seven
' tab-separated option lists and falls back to built-in default arrays when a setting comes back
' empty. It then converts the pin's coordinates, and those of an optional second pin, into
' positions for the given side. The pin row goes to m_WorkstationDB.AddPin, and the id it returns
' links every range row sent afterwards to AddRange. Each step is logged to the top or bottom
' stream chosen by the side, and any exception is reported through DisplayError and makes the
' result False.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class SOLRAZOFile

#Region "Private Functions"

    ''' <summary>
    ''' Returns True once the pin and every enabled range have been written, and False after any
    ''' exception. sPinId is an output that receives the id returned by AddPin. pPin2 may be
    ''' Nothing, in which case the second coordinate pair stays at 0.0. sSide is compared with "TOP"
    ''' exactly, so any other value, including lowercase "top", takes the bottom path for both
    ''' coordinate conversion and log selection. iPinNumber is only read here.
    ''' </summary>
    Public Function CreatePin(ByVal sComponentId As String, ByRef iPinNumber As Short, ByRef pPin As SOLRAZOPin, ByRef tsTopLog As Scripting.TextStream, ByRef tsBottomLog As Scripting.TextStream, ByRef sSide As String, ByRef sPinId As String, ByRef pPin2 As SOLRAZOPin) As Boolean

        '**************************************************************
        'This procedure creats the pin record and ranges for the
        'indicated item number

        'Parameters Passed
        'sComponentId - Unique number identifying component in database (Pin.ComponentID)
        'tsTopLog - handle for log file for top 
        'tsBottomLog - handle for log file bottom
        '**************************************************************

        'variables
        Dim bPTHFlag As Boolean
        ' Three pin options: index 0 goes through CBool into vPin(6), index 1 is copied as text
        ' into vPin(12), and index 2 becomes an integer for vPin(25).
        Dim sOptionsPin() As String
        ' Range options come in four blocks of eight starting at 8 * (range - 1). Each block holds
        ' an enable flag, three text values, one CBool flag and three integers. The four range
        ' type names follow at indexes 32 to 35.
        Dim sOptionsRange() As String
        ' Read only for a range whose type is "NFSA"; the per-range layout is described at its
        ' defaults.
        Dim sOptionsRangeExternal1() As String
        ' Read only for a range whose type is "L3 Scope", using the same eight-per-range layout as
        ' sOptionsRangeExternal1.
        Dim sOptionsRangeExternal2() As String
        Dim sOptionsRangeExternal3() As String
        Dim sOptionsRangeExternal4() As String
        ' Six flags per range, starting at 6 * (range - 1). Each goes through CBool into range
        ' slots 37, 38, 39, 43, 47 and 50.
        Dim sOptionsRangeTHP() As String
        Dim sOptions As String
        Dim iCntr As Integer
        Dim iCntr2 As Integer
        ' Indexes 0 to 26 give 27 slots. Slot 26 is never assigned below, so AddPin receives it as
        ' Nothing.
        Dim vPin(26) As Object
        ' Sized once to 57 slots and reused for each range. Every slot from 0 to 56 is reassigned
        ' in each range block, so no value carries over from one range to the next.
        Dim vRange() As Object
        Dim sRangeId As String
        ' Counts only ranges that were actually added, so stored range numbers stay consecutive
        ' even when a range is disabled.
        Dim iRangeNumber As Integer
        ' Set to either tsTopLog or tsBottomLog from sSide before the first log write. Every later
        ' line for this pin and its ranges goes to that one stream.
        Dim tsLog As Scripting.TextStream
        Dim dPinX As Double
        Dim dPinY As Double
        Dim dPinX2 As Double
        Dim dPinY2 As Double
        Dim dTemp As Double
        Dim bResult As Boolean

        ' Starting at 0.0 means a pin without a second pin is stored with 0,0 as its second point.
        dPinX = 0.0#
        dPinY = 0.0#
        dPinX2 = 0.0#
        dPinY2 = 0.0#
        bPTHFlag = True

        Try

            ' GetRegistrySetting returns a whole option list as one tab-separated string, and an
            ' empty result selects the built-in defaults. A stored string is used as split. If it
            ' has fewer fields than the indexes read later, the indexing throws and the Catch
            ' block returns False.
            sOptions = m_WorkstationDB.GetRegistrySetting("Options\Pin", "Options")
            If sOptions <> "" Then
                sOptionsPin = Split(sOptions, vbTab)
            Else
                ' ReDim (2) gives three elements, one for each pin option index read when the pin
                ' row is built.
                ReDim sOptionsPin(2)
                sOptionsPin(0) = "False"
                sOptionsPin(1) = "A"
                sOptionsPin(2) = "0"
            End If

            sOptions = m_WorkstationDB.GetRegistrySetting("Options\Range", "Options")
            If sOptions <> "" Then
                sOptionsRange = Split(sOptions, vbTab)
            Else
                ' These defaults enable ranges 1 and 2 and disable ranges 3 and 4. All four get
                ' the type "Tracker", which the Select Case blocks handle in their fallback case.
                ReDim sOptionsRange(39)
                sOptionsRange(0) = "True"
                sOptionsRange(1) = "3"
                sOptionsRange(2) = "100"
                sOptionsRange(3) = "200"
                sOptionsRange(4) = "True"
                sOptionsRange(5) = "5"
                sOptionsRange(6) = "5"
                sOptionsRange(7) = "0"
                sOptionsRange(8) = "True"
                sOptionsRange(9) = "3"
                sOptionsRange(10) = "10K"
                sOptionsRange(11) = "200"
                sOptionsRange(12) = "True"
                sOptionsRange(13) = "5"
                sOptionsRange(14) = "5"
                sOptionsRange(15) = "0"
                sOptionsRange(16) = "False"
                sOptionsRange(17) = "3"
                sOptionsRange(18) = "1K"
                sOptionsRange(19) = "200"
                sOptionsRange(20) = "True"
                sOptionsRange(21) = "5"
                sOptionsRange(22) = "5"
                sOptionsRange(23) = "0"
                sOptionsRange(24) = "False"
                sOptionsRange(25) = "3"
                sOptionsRange(26) = "100K"
                sOptionsRange(27) = "200"
                sOptionsRange(28) = "True"
                sOptionsRange(29) = "5"
                sOptionsRange(30) = "5"
                sOptionsRange(31) = "0"
                sOptionsRange(32) = "Tracker"
                sOptionsRange(33) = "Tracker"
                sOptionsRange(34) = "Tracker"
                sOptionsRange(35) = "Tracker"
                sOptionsRange(36) = "False"
                sOptionsRange(37) = "False"
                sOptionsRange(38) = "False"
                sOptionsRange(39) = "False"
            End If

            sOptions = m_WorkstationDB.GetRegistrySetting("Options\RangeExternal1", "Options")
            If sOptions <> "" Then
                sOptionsRangeExternal1 = Split(sOptions, vbTab)
            Else
                ' The layout is eight fields per range, starting at 8 * (range - 1), read only
                ' when that range's type is "NFSA". Fields 6 and 7 of each block go through CBool,
                ' so their defaults are "False".
                ReDim sOptionsRangeExternal1(31)
                sOptionsRangeExternal1(0) = "0"
                sOptionsRangeExternal1(1) = "0"
                sOptionsRangeExternal1(2) = ""
                sOptionsRangeExternal1(3) = ""
                sOptionsRangeExternal1(4) = ""
                sOptionsRangeExternal1(5) = ""
                sOptionsRangeExternal1(6) = "False"
                sOptionsRangeExternal1(7) = "False"
                sOptionsRangeExternal1(8) = "0"
                sOptionsRangeExternal1(9) = "0"
                sOptionsRangeExternal1(10) = ""
                sOptionsRangeExternal1(11) = ""
                sOptionsRangeExternal1(12) = ""
                sOptionsRangeExternal1(13) = ""
                sOptionsRangeExternal1(14) = "False"
                sOptionsRangeExternal1(15) = "False"
                sOptionsRangeExternal1(16) = "0"
                sOptionsRangeExternal1(17) = "0"
                sOptionsRangeExternal1(18) = ""
                sOptionsRangeExternal1(19) = ""
                sOptionsRangeExternal1(20) = ""
                sOptionsRangeExternal1(21) = ""
                sOptionsRangeExternal1(22) = "False"
                sOptionsRangeExternal1(23) = "False"
                sOptionsRangeExternal1(24) = "0"
                sOptionsRangeExternal1(25) = "0"
                sOptionsRangeExternal1(26) = ""
                sOptionsRangeExternal1(27) = ""
                sOptionsRangeExternal1(28) = ""
                sOptionsRangeExternal1(29) = ""
                sOptionsRangeExternal1(30) = "False"
                sOptionsRangeExternal1(31) = "False"
            End If

            ' Uses the same 32-slot, eight-per-range layout as sOptionsRangeExternal1.
            sOptions = m_WorkstationDB.GetRegistrySetting("Options\RangeExternal2", "Options")
            If sOptions <> "" Then
                sOptionsRangeExternal2 = Split(sOptions, vbTab)
            Else
                ReDim sOptionsRangeExternal2(31)
                sOptionsRangeExternal2(0) = "0"
                sOptionsRangeExternal2(1) = "0"
                sOptionsRangeExternal2(2) = ""
                sOptionsRangeExternal2(3) = ""
                sOptionsRangeExternal2(4) = ""
                sOptionsRangeExternal2(5) = ""
                sOptionsRangeExternal2(6) = "False"
                sOptionsRangeExternal2(7) = "False"
                sOptionsRangeExternal2(8) = "0"
                sOptionsRangeExternal2(9) = "0"
                sOptionsRangeExternal2(10) = ""
                sOptionsRangeExternal2(11) = ""
                sOptionsRangeExternal2(12) = ""
                sOptionsRangeExternal2(13) = ""
                sOptionsRangeExternal2(14) = "False"
                sOptionsRangeExternal2(15) = "False"
                sOptionsRangeExternal2(16) = "0"
                sOptionsRangeExternal2(17) = "0"
                sOptionsRangeExternal2(18) = ""
                sOptionsRangeExternal2(19) = ""
                sOptionsRangeExternal2(20) = ""
                sOptionsRangeExternal2(21) = ""
                sOptionsRangeExternal2(22) = "False"
                sOptionsRangeExternal2(23) = "False"
                sOptionsRangeExternal2(24) = "0"
                sOptionsRangeExternal2(25) = "0"
                sOptionsRangeExternal2(26) = ""
                sOptionsRangeExternal2(27) = ""
                sOptionsRangeExternal2(28) = ""
                sOptionsRangeExternal2(29) = ""
                sOptionsRangeExternal2(30) = "False"
                sOptionsRangeExternal2(31) = "False"
            End If

            sOptions = m_WorkstationDB.GetRegistrySetting("Options\RangeExternal3", "Options")
            If sOptions <> "" Then
                sOptionsRangeExternal3 = Split(sOptions, vbTab)
            Else
                ' Loaded like the other external lists, but this default leaves fields 6 and 7 of
                ' each block empty rather than "False".
                ReDim sOptionsRangeExternal3(31)
                sOptionsRangeExternal3(0) = "0"
                sOptionsRangeExternal3(1) = "0"
                sOptionsRangeExternal3(2) = ""
                sOptionsRangeExternal3(3) = ""
                sOptionsRangeExternal3(4) = ""
                sOptionsRangeExternal3(5) = ""
                sOptionsRangeExternal3(6) = ""
                sOptionsRangeExternal3(7) = ""
                sOptionsRangeExternal3(8) = "0"
                sOptionsRangeExternal3(9) = "0"
                sOptionsRangeExternal3(10) = ""
                sOptionsRangeExternal3(11) = ""
                sOptionsRangeExternal3(12) = ""
                sOptionsRangeExternal3(13) = ""
                sOptionsRangeExternal3(14) = ""
                sOptionsRangeExternal3(15) = ""
                sOptionsRangeExternal3(16) = "0"
                sOptionsRangeExternal3(17) = "0"
                sOptionsRangeExternal3(18) = ""
                sOptionsRangeExternal3(19) = ""
                sOptionsRangeExternal3(20) = ""
                sOptionsRangeExternal3(21) = ""
                sOptionsRangeExternal3(22) = ""
                sOptionsRangeExternal3(23) = ""
                sOptionsRangeExternal3(24) = "0"
                sOptionsRangeExternal3(25) = "0"
                sOptionsRangeExternal3(26) = ""
                sOptionsRangeExternal3(27) = ""
                sOptionsRangeExternal3(28) = ""
                sOptionsRangeExternal3(29) = ""
                sOptionsRangeExternal3(30) = ""
                sOptionsRangeExternal3(31) = ""
            End If

            sOptions = m_WorkstationDB.GetRegistrySetting("Options\RangeExternal4", "Options")
            If sOptions <> "" Then
                sOptionsRangeExternal4 = Split(sOptions, vbTab)
            Else
                ReDim sOptionsRangeExternal4(31)
                sOptionsRangeExternal4(0) = "0"
                sOptionsRangeExternal4(1) = "0"
                sOptionsRangeExternal4(2) = ""
                sOptionsRangeExternal4(3) = ""
                sOptionsRangeExternal4(4) = ""
                sOptionsRangeExternal4(5) = ""
                sOptionsRangeExternal4(6) = ""
                sOptionsRangeExternal4(7) = ""
                sOptionsRangeExternal4(8) = "0"
                sOptionsRangeExternal4(9) = "0"
                sOptionsRangeExternal4(10) = ""
                sOptionsRangeExternal4(11) = ""
                sOptionsRangeExternal4(12) = ""
                sOptionsRangeExternal4(13) = ""
                sOptionsRangeExternal4(14) = ""
                sOptionsRangeExternal4(15) = ""
                sOptionsRangeExternal4(16) = "0"
                sOptionsRangeExternal4(17) = "0"
                sOptionsRangeExternal4(18) = ""
                sOptionsRangeExternal4(19) = ""
                sOptionsRangeExternal4(20) = ""
                sOptionsRangeExternal4(21) = ""
                sOptionsRangeExternal4(22) = ""
                sOptionsRangeExternal4(23) = ""
                sOptionsRangeExternal4(24) = "0"
                sOptionsRangeExternal4(25) = "0"
                sOptionsRangeExternal4(26) = ""
                sOptionsRangeExternal4(27) = ""
                sOptionsRangeExternal4(28) = ""
                sOptionsRangeExternal4(29) = ""
                sOptionsRangeExternal4(30) = ""
                sOptionsRangeExternal4(31) = ""
            End If

            sOptions = m_WorkstationDB.GetRegistrySetting("Options\RangeTHP", "Options")
            If sOptions <> "" Then
                sOptionsRangeTHP = Split(sOptions, vbTab)
            Else
                ' The default sets all 24 flags to "False", six for each of the four ranges.
                ReDim sOptionsRangeTHP(23)
                sOptionsRangeTHP(0) = "False"
                sOptionsRangeTHP(1) = "False"
                sOptionsRangeTHP(2) = "False"
                sOptionsRangeTHP(3) = "False"
                sOptionsRangeTHP(4) = "False"
                sOptionsRangeTHP(5) = "False"
                sOptionsRangeTHP(6) = "False"
                sOptionsRangeTHP(7) = "False"
                sOptionsRangeTHP(8) = "False"
                sOptionsRangeTHP(9) = "False"
                sOptionsRangeTHP(10) = "False"
                sOptionsRangeTHP(11) = "False"
                sOptionsRangeTHP(12) = "False"
                sOptionsRangeTHP(13) = "False"
                sOptionsRangeTHP(14) = "False"
                sOptionsRangeTHP(15) = "False"
                sOptionsRangeTHP(16) = "False"
                sOptionsRangeTHP(17) = "False"
                sOptionsRangeTHP(18) = "False"
                sOptionsRangeTHP(19) = "False"
                sOptionsRangeTHP(20) = "False"
                sOptionsRangeTHP(21) = "False"
                sOptionsRangeTHP(22) = "False"
                sOptionsRangeTHP(23) = "False"
            End If

            'Get offset location
            If sSide = "TOP" Then
                ' ConvertXPosition gets False as its third argument for the top side and True for
                ' any other side. The Y conversion below takes no side argument, so only X depends
                ' on the side. Both conversions use the class's UnitOfMeasure and panel size.
                dPinX = ConvertXPosition(GetStringValue(pPin.XLoc), UnitOfMeasure, False, PanelSizeX)
                ' The second pin is optional; when it is Nothing, its coordinates keep their 0.0
                ' start values.
                If Not pPin2 Is Nothing Then
                    dPinX2 = ConvertXPosition(GetStringValue(pPin2.XLoc), UnitOfMeasure, False, PanelSizeX)
                End If
            Else
                dPinX = ConvertXPosition(GetStringValue(pPin.XLoc), UnitOfMeasure, True, PanelSizeX)
                If Not pPin2 Is Nothing Then
                    dPinX2 = ConvertXPosition(GetStringValue(pPin2.XLoc), UnitOfMeasure, True, PanelSizeX)
                End If
            End If
            dPinY = ConvertYPosition(GetStringValue(pPin.YLoc), UnitOfMeasure, PanelSizeY)
            If Not pPin2 Is Nothing Then
                dPinY2 = ConvertYPosition(GetStringValue(pPin2.YLoc), UnitOfMeasure, PanelSizeY)
            End If
            'Swap if needed - ProtoPin expects X1 to be lower
            If Not pPin2 Is Nothing Then
                ' Each Y moves with its X, so both points stay whole. For example, X1 = 5, Y1 = 1
                ' and X2 = 2, Y2 = 4 become X1 = 2, Y1 = 4 and X2 = 5, Y2 = 1. Equal X values are
                ' left in place.
                If dPinX > dPinX2 Then
                    bPTHFlag = False
                    dTemp = dPinX
                    dPinX = dPinX2
                    dPinX2 = dTemp
                    dTemp = dPinY
                    dPinY = dPinY2
                    dPinY2 = dTemp
                End If
            End If

            'Create pin record
            vPin(0) = Nothing
            ' The stream is picked after the coordinate work but before any WriteLine, so nothing
            ' is logged until the pin row is being filled.
            If sSide = "TOP" Then
                tsLog = tsTopLog
            Else
                tsLog = tsBottomLog
            End If
            ' vPin goes to AddPin as a plain array with no field names, so each value is
            ' identified only by its index. Moving a value to another index changes the field it
            ' fills.
            vPin(1) = sComponentId
            vPin(2) = pPin.NetName
            tsLog.WriteLine("  Net Name: " + pPin.NetName)
            vPin(3) = iPinNumber
            tsLog.WriteLine("  Pin Number: " + CStr(iPinNumber))
            vPin(4) = pPin.PinName
            tsLog.WriteLine("  Pin Name: " + pPin.PinName)
            vPin(5) = "50"
            ' CBool accepts "True" and "False" text. A stored value it cannot convert throws, and
            ' the call ends with False.
            vPin(6) = CBool(sOptionsPin(0))
            vPin(7) = True
            vPin(8) = False
            vPin(9) = "+"
            vPin(10) = "Off"
            vPin(11) = "0.0"
            vPin(12) = sOptionsPin(1)
            ' m_PinOrderNumber is class state shared across calls, so each pin built gets the next
            ' number after whatever the counter held. It advances before AddPin runs, so a failing
            ' AddPin still uses up a number.
            m_PinOrderNumber = m_PinOrderNumber + 1
            vPin(13) = m_PinOrderNumber
            vPin(14) = 0
            vPin(15) = 0
            ' Slots 16 and 17 take the first point and slots 20 and 21 the second, after any swap
            ' above.
            vPin(16) = CDbl(dPinX)
            tsLog.WriteLine("  Pin X: " & vPin(16))
            vPin(17) = CDbl(dPinY)
            tsLog.WriteLine("  Pin Y: " & vPin(17))
            vPin(18) = 0
            vPin(19) = 0
            vPin(20) = CDbl(dPinX2)
            vPin(21) = CDbl(dPinY2)
            vPin(22) = 0
            ' Slots 23 and 24 are passed as database null rather than Nothing.
            vPin(23) = DBNull.Value
            vPin(24) = DBNull.Value
            ' Val reads the leading number of the text and gives 0 when there is none, so both "0"
            ' and non-numeric text produce 0 here. CInt then rounds the result to an integer.
            vPin(25) = CInt(Val(sOptionsPin(2)))

            ' AddPin must run before any range is built, because its returned id goes into slot 1
            ' of every range row as the link back to this pin.
            sPinId = m_WorkstationDB.AddPin(vPin)


            'Create ranges
            ReDim vRange(56)
            ' Range numbers start at 1 and advance only after a range is added. For example, with
            ' ranges 1 and 3 enabled and range 2 disabled, option range 3 is stored as range
            ' number 2.
            iRangeNumber = 1

            'Range 1
            If sOptionsRange(0) = "True" Then
                ' The enable test is a case-sensitive text compare with "True", while slot 3 below
                ' uses CBool. A stored "true" therefore skips the range, and inside the block slot
                ' 3 is always True.
                tsLog.WriteLine("  Range 1: Enabled")
                vRange(0) = Nothing
                vRange(1) = sPinId
                vRange(2) = iRangeNumber
                vRange(3) = CBool(sOptionsRange(0))
                ' Range 1 reads indexes 0 to 7 of sOptionsRange. Three values are copied as text
                ' into slots 4 to 6, one flag into slot 7, and three integers into slots 14 to 16.
                vRange(4) = sOptionsRange(1)
                vRange(5) = sOptionsRange(2)
                vRange(6) = sOptionsRange(3)
                vRange(7) = CBool(sOptionsRange(4))
                ' Slots 8 to 13 are 0 in every range row.
                vRange(8) = 0
                vRange(9) = 0
                vRange(10) = 0
                vRange(11) = 0
                vRange(12) = 0
                vRange(13) = 0
                vRange(14) = CInt(Val(sOptionsRange(5)))
                vRange(15) = CInt(Val(sOptionsRange(6)))
                vRange(16) = CInt(Val(sOptionsRange(7)))
                ' The type at sOptionsRange(32) decides where slots 17 to 36 come from. "NFSA"
                ' reads sOptionsRangeExternal1, "L3 Scope" reads sOptionsRangeExternal2, and any
                ' other text, including "Tracker", uses fixed "0", blank and False values. The
                ' match is exact, so a different spelling falls into Case Else.
                Select Case sOptionsRange(32)
                    Case "NFSA"
                        tsLog.WriteLine("  Range 1: NFSA")
                        ' External block 1 maps its indexes 0 to 3 to slots 17 to 20, and 4 and 5
                        ' to slots 25 and 26. Indexes 6 and 7 go through CBool to slots 31 and 32.
                        ' Slots 21 to 24, 27 to 30 and 33 to 36 are always blank or False.
                        vRange(17) = sOptionsRangeExternal1(0)
                        vRange(18) = sOptionsRangeExternal1(1)
                        vRange(19) = sOptionsRangeExternal1(2)
                        vRange(20) = sOptionsRangeExternal1(3)
                        vRange(21) = ""
                        vRange(22) = ""
                        vRange(23) = ""
                        vRange(24) = ""
                        vRange(25) = sOptionsRangeExternal1(4)
                        vRange(26) = sOptionsRangeExternal1(5)
                        vRange(27) = ""
                        vRange(28) = ""
                        vRange(29) = ""
                        vRange(30) = ""
                        vRange(31) = CBool(sOptionsRangeExternal1(6))
                        vRange(32) = CBool(sOptionsRangeExternal1(7))
                        vRange(33) = False
                        vRange(34) = False
                        vRange(35) = False
                        vRange(36) = False
                    Case "L3 Scope"
                        tsLog.WriteLine("  Range 1: L3 Scope")
                        ' Uses the same slot mapping as the NFSA case, taken from block 1 of
                        ' sOptionsRangeExternal2.
                        vRange(17) = sOptionsRangeExternal2(0)
                        vRange(18) = sOptionsRangeExternal2(1)
                        vRange(19) = sOptionsRangeExternal2(2)
                        vRange(20) = sOptionsRangeExternal2(3)
                        vRange(21) = ""
                        vRange(22) = ""
                        vRange(23) = ""
                        vRange(24) = ""
                        vRange(25) = sOptionsRangeExternal2(4)
                        vRange(26) = sOptionsRangeExternal2(5)
                        vRange(27) = ""
                        vRange(28) = ""
                        vRange(29) = ""
                        vRange(30) = ""
                        vRange(31) = CBool(sOptionsRangeExternal2(6))
                        vRange(32) = CBool(sOptionsRangeExternal2(7))
                        vRange(33) = False
                        vRange(34) = False
                        vRange(35) = False
                        vRange(36) = False
                    Case Else
                        tsLog.WriteLine("  Range 1: Tracker")
                        ' Without an external source, slots 17 and 18 still get the text "0",
                        ' which matches the external defaults at those positions. Every other
                        ' external slot is blank or False.
                        vRange(17) = "0"
                        vRange(18) = "0"
                        vRange(19) = ""
                        vRange(20) = ""
                        vRange(21) = ""
                        vRange(22) = ""
                        vRange(23) = ""
                        vRange(24) = ""
                        vRange(25) = ""
                        vRange(26) = ""
                        vRange(27) = ""
                        vRange(28) = ""
                        vRange(29) = ""
                        vRange(30) = ""
                        vRange(31) = False
                        vRange(32) = False
                        vRange(33) = False
                        vRange(34) = False
                        vRange(35) = False
                        vRange(36) = False
                End Select
                tsLog.WriteLine("  Range 1: THP")
                ' Range 1 uses flags 0 to 5 of sOptionsRangeTHP, mapped to slots 37, 38, 39, 43,
                ' 47 and 50. The slots between them are always False.
                vRange(37) = CBool(sOptionsRangeTHP(0))
                vRange(38) = CBool(sOptionsRangeTHP(1))
                vRange(39) = CBool(sOptionsRangeTHP(2))
                vRange(40) = False
                vRange(41) = False
                vRange(42) = False
                vRange(43) = CBool(sOptionsRangeTHP(3))
                vRange(44) = False
                vRange(45) = False
                vRange(46) = False
                vRange(47) = CBool(sOptionsRangeTHP(4))
                vRange(48) = False
                vRange(49) = False
                vRange(50) = CBool(sOptionsRangeTHP(5))
                vRange(51) = False
                vRange(52) = False
                ' Slots 53 and 54 are blank in every range row.
                vRange(53) = ""
                vRange(54) = ""
                ' The raw type text is stored even when it matched no case. An unknown type name
                ' is therefore saved as-is while its external slots hold the fallback values.
                vRange(55) = sOptionsRange(32)
                vRange(56) = False
                ' Each range is written as soon as its array is complete, so the same array can be
                ' refilled for the next range.
                sRangeId = m_WorkstationDB.AddRange(vRange)
                ' Incremented only after AddRange returns; if AddRange throws, the Catch block
                ' ends the call before the number changes.
                iRangeNumber = iRangeNumber + 1
                tsLog.WriteLine("  Range 1: Added")
            End If

            'Range 2
            If sOptionsRange(8) = "True" Then
                ' Range 2 follows the range 1 pattern with every index shifted. Its option block
                ' starts at 8, its type is at 33, its external values start at 8, and its flags
                ' start at 6.
                tsLog.WriteLine("  Range 2: Enabled")
                vRange(0) = Nothing
                vRange(1) = sPinId
                ' This is 1 if range 1 was not added, and 2 otherwise.
                vRange(2) = iRangeNumber
                vRange(3) = CBool(sOptionsRange(8))
                vRange(4) = sOptionsRange(9)
                vRange(5) = sOptionsRange(10)
                vRange(6) = sOptionsRange(11)
                vRange(7) = CBool(sOptionsRange(12))
                vRange(8) = 0
                vRange(9) = 0
                vRange(10) = 0
                vRange(11) = 0
                vRange(12) = 0
                vRange(13) = 0
                vRange(14) = CInt(Val(sOptionsRange(13)))
                vRange(15) = CInt(Val(sOptionsRange(14)))
                vRange(16) = CInt(Val(sOptionsRange(15)))
                ' Range 2's type is read from index 33, with the same exact-match rule as range 1.
                Select Case sOptionsRange(33)
                    Case "NFSA"
                        tsLog.WriteLine("  Range 2: NFSA")
                        ' External block 2 covers indexes 8 to 15 and uses the range 1 slot
                        ' mapping.
                        vRange(17) = sOptionsRangeExternal1(8)
                        vRange(18) = sOptionsRangeExternal1(9)
                        vRange(19) = sOptionsRangeExternal1(10)
                        vRange(20) = sOptionsRangeExternal1(11)
                        vRange(21) = ""
                        vRange(22) = ""
                        vRange(23) = ""
                        vRange(24) = ""
                        vRange(25) = sOptionsRangeExternal1(12)
                        vRange(26) = sOptionsRangeExternal1(13)
                        vRange(27) = ""
                        vRange(28) = ""
                        vRange(29) = ""
                        vRange(30) = ""
                        vRange(31) = CBool(sOptionsRangeExternal1(14))
                        vRange(32) = CBool(sOptionsRangeExternal1(15))
                        vRange(33) = False
                        vRange(34) = False
                        vRange(35) = False
                        vRange(36) = False
                    Case "L3 Scope"
                        tsLog.WriteLine("  Range 2: L3 Scope")
                        ' Uses block 2 of sOptionsRangeExternal2, indexes 8 to 15, mapped the same
                        ' way.
                        vRange(17) = sOptionsRangeExternal2(8)
                        vRange(18) = sOptionsRangeExternal2(9)
                        vRange(19) = sOptionsRangeExternal2(10)
                        vRange(20) = sOptionsRangeExternal2(11)
                        vRange(21) = ""
                        vRange(22) = ""
                        vRange(23) = ""
                        vRange(24) = ""
                        vRange(25) = sOptionsRangeExternal2(12)
                        vRange(26) = sOptionsRangeExternal2(13)
                        vRange(27) = ""
                        vRange(28) = ""
                        vRange(29) = ""
                        vRange(30) = ""
                        vRange(31) = CBool(sOptionsRangeExternal2(14))
                        vRange(32) = CBool(sOptionsRangeExternal2(15))
                        vRange(33) = False
                        vRange(34) = False
                        vRange(35) = False
                        vRange(36) = False
                    Case Else
                        tsLog.WriteLine("  Range 2: Tracker")
                        vRange(17) = "0"
                        vRange(18) = "0"
                        vRange(19) = ""
                        vRange(20) = ""
                        vRange(21) = ""
                        vRange(22) = ""
                        vRange(23) = ""
                        vRange(24) = ""
                        vRange(25) = ""
                        vRange(26) = ""
                        vRange(27) = ""
                        vRange(28) = ""
                        vRange(29) = ""
                        vRange(30) = ""
                        vRange(31) = False
                        vRange(32) = False
                        vRange(33) = False
                        vRange(34) = False
                        vRange(35) = False
                        vRange(36) = False
                End Select
                tsLog.WriteLine("  Range 2: THP")
                ' Range 2 uses sOptionsRangeTHP indexes 6 to 11 for the same six slots.
                vRange(37) = CBool(sOptionsRangeTHP(6))
                vRange(38) = CBool(sOptionsRangeTHP(7))
                vRange(39) = CBool(sOptionsRangeTHP(8))
                vRange(40) = False
                vRange(41) = False
                vRange(42) = False
                vRange(43) = CBool(sOptionsRangeTHP(9))
                vRange(44) = False
                vRange(45) = False
                vRange(46) = False
                vRange(47) = CBool(sOptionsRangeTHP(10))
                vRange(48) = False
                vRange(49) = False
                vRange(50) = CBool(sOptionsRangeTHP(11))
                vRange(51) = False
                vRange(52) = False
                vRange(53) = ""
                vRange(54) = ""
                ' Stores the raw text from index 33, even when it matched no case.
                vRange(55) = sOptionsRange(33)
                vRange(56) = False
                sRangeId = m_WorkstationDB.AddRange(vRange)
                iRangeNumber = iRangeNumber + 1
                tsLog.WriteLine("  Range 2: Added")
            End If

            'Range 3
            If sOptionsRange(16) = "True" Then
                ' Range 3 is disabled in the built-in defaults, so this block is skipped when no
                ' range options are stored. It reads option indexes 16 to 23, type 34, external
                ' indexes 16 to 23 and flags 12 to 17.
                tsLog.WriteLine("  Range 3: Enabled")
                vRange(0) = Nothing
                vRange(1) = sPinId
                ' This can be 1, 2 or 3, depending on how many earlier ranges were added.
                vRange(2) = iRangeNumber
                vRange(3) = CBool(sOptionsRange(16))
                vRange(4) = sOptionsRange(17)
                vRange(5) = sOptionsRange(18)
                vRange(6) = sOptionsRange(19)
                vRange(7) = CBool(sOptionsRange(20))
                vRange(8) = 0
                vRange(9) = 0
                vRange(10) = 0
                vRange(11) = 0
                vRange(12) = 0
                vRange(13) = 0
                vRange(14) = CInt(Val(sOptionsRange(21)))
                vRange(15) = CInt(Val(sOptionsRange(22)))
                vRange(16) = CInt(Val(sOptionsRange(23)))
                ' The type at index 34 chooses the source of slots 17 to 36, with the same
                ' exact-match rule.
                Select Case sOptionsRange(34)
                    Case "NFSA"
                        tsLog.WriteLine("  Range 3: NFSA")
                        ' External block 3 covers indexes 16 to 23 and uses the same slot mapping.
                        vRange(17) = sOptionsRangeExternal1(16)
                        vRange(18) = sOptionsRangeExternal1(17)
                        vRange(19) = sOptionsRangeExternal1(18)
                        vRange(20) = sOptionsRangeExternal1(19)
                        vRange(21) = ""
                        vRange(22) = ""
                        vRange(23) = ""
                        vRange(24) = ""
                        vRange(25) = sOptionsRangeExternal1(20)
                        vRange(26) = sOptionsRangeExternal1(21)
                        vRange(27) = ""
                        vRange(28) = ""
                        vRange(29) = ""
                        vRange(30) = ""
                        vRange(31) = CBool(sOptionsRangeExternal1(22))
                        vRange(32) = CBool(sOptionsRangeExternal1(23))
                        vRange(33) = False
                        vRange(34) = False
                        vRange(35) = False
                        vRange(36) = False
                    Case "L3 Scope"
                        tsLog.WriteLine("  Range 3: L3 Scope")
                        vRange(17) = sOptionsRangeExternal2(16)
                        vRange(18) = sOptionsRangeExternal2(17)
                        vRange(19) = sOptionsRangeExternal2(18)
                        vRange(20) = sOptionsRangeExternal2(19)
                        vRange(21) = ""
                        vRange(22) = ""
                        vRange(23) = ""
                        vRange(24) = ""
                        vRange(25) = sOptionsRangeExternal2(20)
                        vRange(26) = sOptionsRangeExternal2(21)
                        vRange(27) = ""
                        vRange(28) = ""
                        vRange(29) = ""
                        vRange(30) = ""
                        vRange(31) = CBool(sOptionsRangeExternal2(22))
                        vRange(32) = CBool(sOptionsRangeExternal2(23))
                        vRange(33) = False
                        vRange(34) = False
                        vRange(35) = False
                        vRange(36) = False
                    Case Else
                        tsLog.WriteLine("  Range 3: Tracker")
                        vRange(17) = "0"
                        vRange(18) = "0"
                        vRange(19) = ""
                        vRange(20) = ""
                        vRange(21) = ""
                        vRange(22) = ""
                        vRange(23) = ""
                        vRange(24) = ""
                        vRange(25) = ""
                        vRange(26) = ""
                        vRange(27) = ""
                        vRange(28) = ""
                        vRange(29) = ""
                        vRange(30) = ""
                        vRange(31) = False
                        vRange(32) = False
                        vRange(33) = False
                        vRange(34) = False
                        vRange(35) = False
                        vRange(36) = False
                End Select
                tsLog.WriteLine("  Range 3: THP")
                ' Range 3 uses sOptionsRangeTHP indexes 12 to 17.
                vRange(37) = CBool(sOptionsRangeTHP(12))
                vRange(38) = CBool(sOptionsRangeTHP(13))
                vRange(39) = CBool(sOptionsRangeTHP(14))
                vRange(40) = False
                vRange(41) = False
                vRange(42) = False
                vRange(43) = CBool(sOptionsRangeTHP(15))
                vRange(44) = False
                vRange(45) = False
                vRange(46) = False
                vRange(47) = CBool(sOptionsRangeTHP(16))
                vRange(48) = False
                vRange(49) = False
                vRange(50) = CBool(sOptionsRangeTHP(17))
                vRange(51) = False
                vRange(52) = False
                vRange(53) = ""
                vRange(54) = ""
                vRange(55) = sOptionsRange(34)
                vRange(56) = False
                sRangeId = m_WorkstationDB.AddRange(vRange)
                iRangeNumber = iRangeNumber + 1
                tsLog.WriteLine("  Range 3: Added")
            End If

            'Range 4
            If sOptionsRange(24) = "True" Then
                ' Range 4 reads option indexes 24 to 31, type 35, external indexes 24 to 31 and
                ' flags 18 to 23. It is also off in the built-in defaults.
                tsLog.WriteLine("  Range 4: Enabled")
                vRange(0) = Nothing
                vRange(1) = sPinId
                ' This can be 1 to 4, and it is 4 only when all three earlier ranges were added.
                vRange(2) = iRangeNumber
                vRange(3) = CBool(sOptionsRange(24))
                vRange(4) = sOptionsRange(25)
                vRange(5) = sOptionsRange(26)
                vRange(6) = sOptionsRange(27)
                vRange(7) = CBool(sOptionsRange(28))
                vRange(8) = 0
                vRange(9) = 0
                vRange(10) = 0
                vRange(11) = 0
                vRange(12) = 0
                vRange(13) = 0
                vRange(14) = CInt(Val(sOptionsRange(29)))
                vRange(15) = CInt(Val(sOptionsRange(30)))
                vRange(16) = CInt(Val(sOptionsRange(31)))
                ' The type at index 35 chooses the source of slots 17 to 36, with the same
                ' exact-match rule.
                Select Case sOptionsRange(35)
                    Case "NFSA"
                        tsLog.WriteLine("  Range 4: NFSA")
                        ' External block 4 covers indexes 24 to 31, the last eight slots of the
                        ' 32-slot list.
                        vRange(17) = sOptionsRangeExternal1(24)
                        vRange(18) = sOptionsRangeExternal1(25)
                        vRange(19) = sOptionsRangeExternal1(26)
                        vRange(20) = sOptionsRangeExternal1(27)
                        vRange(21) = ""
                        vRange(22) = ""
                        vRange(23) = ""
                        vRange(24) = ""
                        vRange(25) = sOptionsRangeExternal1(28)
                        vRange(26) = sOptionsRangeExternal1(29)
                        vRange(27) = ""
                        vRange(28) = ""
                        vRange(29) = ""
                        vRange(30) = ""
                        vRange(31) = CBool(sOptionsRangeExternal1(30))
                        vRange(32) = CBool(sOptionsRangeExternal1(31))
                        vRange(33) = False
                        vRange(34) = False
                        vRange(35) = False
                        vRange(36) = False
                    Case "L3 Scope"
                        tsLog.WriteLine("  Range 4: L3 Scope")
                        vRange(17) = sOptionsRangeExternal2(24)
                        vRange(18) = sOptionsRangeExternal2(25)
                        vRange(19) = sOptionsRangeExternal2(26)
                        vRange(20) = sOptionsRangeExternal2(27)
                        vRange(21) = ""
                        vRange(22) = ""
                        vRange(23) = ""
                        vRange(24) = ""
                        vRange(25) = sOptionsRangeExternal2(28)
                        vRange(26) = sOptionsRangeExternal2(29)
                        vRange(27) = ""
                        vRange(28) = ""
                        vRange(29) = ""
                        vRange(30) = ""
                        vRange(31) = CBool(sOptionsRangeExternal2(30))
                        vRange(32) = CBool(sOptionsRangeExternal2(31))
                        vRange(33) = False
                        vRange(34) = False
                        vRange(35) = False
                        vRange(36) = False
                    Case Else
                        tsLog.WriteLine("  Range 4: Tracker")
                        vRange(17) = "0"
                        vRange(18) = "0"
                        vRange(19) = ""
                        vRange(20) = ""
                        vRange(21) = ""
                        vRange(22) = ""
                        vRange(23) = ""
                        vRange(24) = ""
                        vRange(25) = ""
                        vRange(26) = ""
                        vRange(27) = ""
                        vRange(28) = ""
                        vRange(29) = ""
                        vRange(30) = ""
                        vRange(31) = False
                        vRange(32) = False
                        vRange(33) = False
                        vRange(34) = False
                        vRange(35) = False
                        vRange(36) = False
                End Select
                tsLog.WriteLine("  Range 4: THP")
                ' Range 4 uses sOptionsRangeTHP indexes 18 to 23, the last six of the 24 flags.
                vRange(37) = CBool(sOptionsRangeTHP(18))
                vRange(38) = CBool(sOptionsRangeTHP(19))
                vRange(39) = CBool(sOptionsRangeTHP(20))
                vRange(40) = False
                vRange(41) = False
                vRange(42) = False
                vRange(43) = CBool(sOptionsRangeTHP(21))
                vRange(44) = False
                vRange(45) = False
                vRange(46) = False
                vRange(47) = CBool(sOptionsRangeTHP(22))
                vRange(48) = False
                vRange(49) = False
                vRange(50) = CBool(sOptionsRangeTHP(23))
                vRange(51) = False
                vRange(52) = False
                vRange(53) = ""
                vRange(54) = ""
                vRange(55) = sOptionsRange(35)
                vRange(56) = False
                sRangeId = m_WorkstationDB.AddRange(vRange)
                iRangeNumber = iRangeNumber + 1
                tsLog.WriteLine("  Range 4: Added")
            End If
            ' Reached only when the pin and every enabled range were written without an exception.
            ' With all four ranges disabled, only the pin is written and True is still returned.
            bResult = True
            Return bResult
        Catch ex As Exception
            ' Errors from loading options, converting coordinates, logging or database writes all
            ' end up here. The message is shown and False is returned, and rows already added by
            ' AddPin or AddRange are not removed in this method.
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Create Pin: " + ex.Message)
            Return False
        End Try

    End Function

#End Region

End Class
