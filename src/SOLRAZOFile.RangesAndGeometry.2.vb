' Turns range codes into a number plus a display string, measures straight-line distances, and
' splits comma-separated lines whose fields are either quoted or empty. Before choosing, the
' resistance and frequency lookups read a "Software Mode" value from the registry. When that value
' is "M", their display strings are the plain numbers divided by a thousand. The voltage lookup
' ignores the registry. SplitLine makes two passes over the same text, first counting fields to
' size the array and then filling it, so both passes must apply identical parsing rules.
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class SOLRAZOFile
	
	' Windows Registry Constants
	
	' Range Lookups
	Private Sub GetRangeVoltage(ByVal sVoltageLookup As String, ByRef lVoltage As Integer, ByRef sVoltage As String)
		' The codes ".2" to ".8" give integers 200 to 800, a thousand times their written value.
		' The codes "1" to "20" and "60" give the number itself. In every matched case the display
		' string equals the lookup code.
		Select Case sVoltageLookup
			Case ".2"
				lVoltage = 200
				sVoltage = ".2"
			Case ".4"
				lVoltage = 400
				sVoltage = ".4"
			Case ".6"
				lVoltage = 600
				sVoltage = ".6"
			Case ".8"
				lVoltage = 800
				sVoltage = ".8"
			Case "1"
				lVoltage = 1
				sVoltage = "1"
			Case "2"
				lVoltage = 2
				sVoltage = "2"
			Case "3"
				lVoltage = 3
				sVoltage = "3"
			Case "4"
				lVoltage = 4
				sVoltage = "4"
			Case "5"
				lVoltage = 5
				sVoltage = "5"
			Case "6"
				lVoltage = 6
				sVoltage = "6"
			Case "7"
				lVoltage = 7
				sVoltage = "7"
			Case "8"
				lVoltage = 8
				sVoltage = "8"
			Case "9"
				lVoltage = 9
				sVoltage = "9"
			Case "10"
				lVoltage = 10
				sVoltage = "10"
			Case "11"
				lVoltage = 11
				sVoltage = "11"
			Case "12"
				lVoltage = 12
				sVoltage = "12"
			Case "13"
				lVoltage = 13
				sVoltage = "13"
			Case "14"
				lVoltage = 14
				sVoltage = "14"
			Case "15"
				lVoltage = 15
				sVoltage = "15"
			Case "16"
				lVoltage = 16
				sVoltage = "16"
			Case "17"
				lVoltage = 17
				sVoltage = "17"
			Case "18"
				lVoltage = 18
				sVoltage = "18"
			Case "19"
				lVoltage = 19
				sVoltage = "19"
			Case "20"
				lVoltage = 20
				sVoltage = "20"
			Case "60"
				lVoltage = 60
				sVoltage = "60"
			' Any other code, including an empty string, leaves 0 and an empty display string for
			' the caller to test.
			Case Else
				lVoltage = 0
				sVoltage = ""
		End Select
	End Sub
	
	Private Sub GetRangeResistance(ByVal sResistanceLookup As String, ByRef lResistance As Integer, ByRef sResistance As String)
		' Windows Registry Variables
		Dim hKey As Integer
		Dim sTmpString As String
		Dim sSOMode As String ' Software Mode
		Dim lLength As Integer
		Dim lType As Integer
		Dim lError As Integer
		' Initialize Variables
		sSOMode = ""
		' Get Current Software Mode
		lError = RegOpenKeyEx(HKEY_LOCAL_MACHINE, "Software\Dorrovel", 0, 1, hKey)
		' If the key cannot be opened, sSOMode stays empty and every case below takes its non-"M"
		' branch.
		If (lError = 0) Then
			' The 256-space buffer is passed in with its length, and the call overwrites lLength
			' with the number of bytes it actually wrote.
			sTmpString = Space(256)
			lLength = Len(sTmpString)
			lError = RegQueryValueEx(hKey, "Software Mode", 0, 1, sTmpString, lLength)
			If (lError = 0) Then
				' The written length includes the string's terminating null, so one character is
				' dropped. For example, a stored "M" returns lLength 2, and Left(..., 1) gives
				' "M".
				sSOMode = Left(sTmpString, lLength - 1)
			Else
				sSOMode = ""
			End If
			' The key is closed whatever the query result, because the handle was opened only for
			' this single read.
			lError = RegCloseKey(hKey)
		End If
		' Range Lookups
		Select Case sResistanceLookup
			' The numeric result never depends on the mode; only the display string does. For
			' example, "10K" gives 10000 in both modes, shown as "10" in mode "M" and "10K"
			' otherwise.
			Case "10"
				lResistance = 10
				If (sSOMode = "M") Then
					sResistance = ".01"
				Else
					sResistance = "10"
				End If
			Case "20"
				lResistance = 20
				If (sSOMode = "M") Then
					sResistance = ".02"
				Else
					sResistance = "20"
				End If
			Case "50"
				lResistance = 50
				If (sSOMode = "M") Then
					sResistance = ".05"
				Else
					sResistance = "50"
				End If
			Case "100"
				lResistance = 100
				If (sSOMode = "M") Then
					sResistance = ".1"
				Else
					sResistance = "100"
				End If
			Case "200"
				lResistance = 200
				If (sSOMode = "M") Then
					sResistance = ".2"
				Else
					sResistance = "200"
				End If
			Case "500"
				lResistance = 500
				If (sSOMode = "M") Then
					sResistance = ".5"
				Else
					sResistance = "500"
				End If
			Case "1K"
				lResistance = 1000
				If (sSOMode = "M") Then
					sResistance = "1"
				Else
					sResistance = "1K"
				End If
			Case "2K"
				lResistance = 2000
				If (sSOMode = "M") Then
					sResistance = "2"
				Else
					sResistance = "2K"
				End If
			Case "5K"
				lResistance = 5000
				If (sSOMode = "M") Then
					sResistance = "5"
				Else
					sResistance = "5K"
				End If
			Case "10K"
				lResistance = 10000
				If (sSOMode = "M") Then
					sResistance = "10"
				Else
					sResistance = "10K"
				End If
			Case "20K"
				lResistance = 20000
				If (sSOMode = "M") Then
					sResistance = "20"
				Else
					sResistance = "20K"
				End If
			Case "50K"
				lResistance = 50000
				If (sSOMode = "M") Then
					sResistance = "50"
				Else
					sResistance = "50K"
				End If
			Case "100K"
				lResistance = 100000
				If (sSOMode = "M") Then
					sResistance = "100"
				Else
					sResistance = "100K"
				End If
			' The "DS" codes give the same numbers as "54", "1.2K", "27K" and "74K" further down,
			' but they keep their own label in both modes.
			Case "DS Low"
				lResistance = 54
				If (sSOMode = "M") Then
					sResistance = "DS Low"
				Else
					sResistance = "DS Low"
				End If
			Case "DS Med1"
				lResistance = 1200
				If (sSOMode = "M") Then
					sResistance = "DS Med1"
				Else
					sResistance = "DS Med1"
				End If
			Case "DS Med2"
				lResistance = 27000
				If (sSOMode = "M") Then
					sResistance = "DS Med2"
				Else
					sResistance = "DS Med2"
				End If
			Case "DS High"
				lResistance = 74000
				If (sSOMode = "M") Then
					sResistance = "DS High"
				Else
					sResistance = "DS High"
				End If
			Case "54"
				lResistance = 54
				If (sSOMode = "M") Then
					sResistance = ".054"
				Else
					sResistance = "54"
				End If
			' In the non-"M" branch this case shows "1200" rather than the lookup code "1.2K".
			Case "1.2K"
				lResistance = 1200
				If (sSOMode = "M") Then
					sResistance = "1.2"
				Else
					sResistance = "1200"
				End If
			Case "27K"
				lResistance = 27000
				If (sSOMode = "M") Then
					sResistance = "27"
				Else
					sResistance = "27K"
				End If
			Case "74K"
				lResistance = 74000
				If (sSOMode = "M") Then
					sResistance = "74"
				Else
					sResistance = "74K"
				End If
			' Unknown codes give 0 and an empty string, and the registry read above has still
			' taken place.
			Case Else
				lResistance = 0
				sResistance = ""
		End Select
	End Sub
	
	''' <summary>
	''' The registry read here repeats the one in GetRangeResistance, so the mode is read again on
	''' every call and is not cached.
	''' </summary>
	Private Sub GetRangeFrequency(ByVal sFrequencyLookup As String, ByRef lFrequency As Integer, ByRef sFrequency As String)
		' Windows Registry Variables
		Dim hKey As Integer
		Dim sTmpString As String
		Dim sSOMode As String ' Software Mode
		Dim lLength As Integer
		Dim lType As Integer
		Dim lError As Integer
		' Initialize Variables
		sSOMode = ""
		' Get Current Software Mode
		lError = RegOpenKeyEx(HKEY_LOCAL_MACHINE, "Software\Dorrovel", 0, 1, hKey)
		If (lError = 0) Then
			sTmpString = Space(256)
			lLength = Len(sTmpString)
			lError = RegQueryValueEx(hKey, "Software Mode", 0, 1, sTmpString, lLength)
			If (lError = 0) Then
				sSOMode = Left(sTmpString, lLength - 1)
			Else
				sSOMode = ""
			End If
			lError = RegCloseKey(hKey)
		End If
		' Range Lookups
		Select Case sFrequencyLookup
			' The codes step by 10 from 20 to 200, by 100 from 300 to 900, by 100 from "1.0K" to
			' "1.9K", and by 1000 from "2K" to "5K". Any other spelling, such as "1K", falls to
			' Case Else.
			Case "20"
				lFrequency = 20
				If (sSOMode = "M") Then
					sFrequency = ".02"
				Else
					sFrequency = "20"
				End If
			Case "30"
				lFrequency = 30
				If (sSOMode = "M") Then
					sFrequency = ".03"
				Else
					sFrequency = "30"
				End If
			Case "40"
				lFrequency = 40
				If (sSOMode = "M") Then
					sFrequency = ".04"
				Else
					sFrequency = "40"
				End If
			Case "50"
				lFrequency = 50
				If (sSOMode = "M") Then
					sFrequency = ".05"
				Else
					sFrequency = "50"
				End If
			Case "60"
				lFrequency = 60
				If (sSOMode = "M") Then
					sFrequency = ".06"
				Else
					sFrequency = "60"
				End If
			Case "70"
				lFrequency = 70
				If (sSOMode = "M") Then
					sFrequency = ".07"
				Else
					sFrequency = "70"
				End If
			Case "80"
				lFrequency = 80
				If (sSOMode = "M") Then
					sFrequency = ".08"
				Else
					sFrequency = "80"
				End If
			Case "90"
				lFrequency = 90
				If (sSOMode = "M") Then
					sFrequency = ".09"
				Else
					sFrequency = "90"
				End If
			Case "100"
				lFrequency = 100
				If (sSOMode = "M") Then
					sFrequency = ".1"
				Else
					sFrequency = "100"
				End If
			Case "110"
				lFrequency = 110
				If (sSOMode = "M") Then
					sFrequency = ".11"
				Else
					sFrequency = "110"
				End If
			Case "120"
				lFrequency = 120
				If (sSOMode = "M") Then
					sFrequency = ".12"
				Else
					sFrequency = "120"
				End If
			Case "130"
				lFrequency = 130
				If (sSOMode = "M") Then
					sFrequency = ".13"
				Else
					sFrequency = "130"
				End If
			Case "140"
				lFrequency = 140
				If (sSOMode = "M") Then
					sFrequency = ".14"
				Else
					sFrequency = "140"
				End If
			Case "150"
				lFrequency = 150
				If (sSOMode = "M") Then
					sFrequency = ".15"
				Else
					sFrequency = "150"
				End If
			Case "160"
				lFrequency = 160
				If (sSOMode = "M") Then
					sFrequency = ".16"
				Else
					sFrequency = "160"
				End If
			Case "170"
				lFrequency = 170
				If (sSOMode = "M") Then
					sFrequency = ".17"
				Else
					sFrequency = "170"
				End If
			Case "180"
				lFrequency = 180
				If (sSOMode = "M") Then
					sFrequency = ".18"
				Else
					sFrequency = "180"
				End If
			Case "190"
				lFrequency = 190
				If (sSOMode = "M") Then
					sFrequency = ".19"
				Else
					sFrequency = "190"
				End If
			Case "200"
				lFrequency = 200
				If (sSOMode = "M") Then
					sFrequency = ".2"
				Else
					sFrequency = "200"
				End If
			Case "300"
				lFrequency = 300
				If (sSOMode = "M") Then
					sFrequency = ".3"
				Else
					sFrequency = "300"
				End If
			Case "400"
				lFrequency = 400
				If (sSOMode = "M") Then
					sFrequency = ".4"
				Else
					sFrequency = "400"
				End If
			Case "500"
				lFrequency = 500
				If (sSOMode = "M") Then
					sFrequency = ".5"
				Else
					sFrequency = "500"
				End If
			Case "600"
				lFrequency = 600
				If (sSOMode = "M") Then
					sFrequency = ".6"
				Else
					sFrequency = "600"
				End If
			Case "700"
				lFrequency = 700
				If (sSOMode = "M") Then
					sFrequency = ".7"
				Else
					sFrequency = "700"
				End If
			Case "800"
				lFrequency = 800
				If (sSOMode = "M") Then
					sFrequency = ".8"
				Else
					sFrequency = "800"
				End If
			Case "900"
				lFrequency = 900
				If (sSOMode = "M") Then
					sFrequency = ".9"
				Else
					sFrequency = "900"
				End If
			' The text must be "1.0K" exactly. In mode "M" it shows as "1", a thousand times
			' smaller than lFrequency 1000.
			Case "1.0K"
				lFrequency = 1000
				If (sSOMode = "M") Then
					sFrequency = "1"
				Else
					sFrequency = "1.0K"
				End If
			Case "1.1K"
				lFrequency = 1100
				If (sSOMode = "M") Then
					sFrequency = "1.1"
				Else
					sFrequency = "1.1K"
				End If
			Case "1.2K"
				lFrequency = 1200
				If (sSOMode = "M") Then
					sFrequency = "1.2"
				Else
					sFrequency = "1.2K"
				End If
			Case "1.3K"
				lFrequency = 1300
				If (sSOMode = "M") Then
					sFrequency = "1.3"
				Else
					sFrequency = "1.3K"
				End If
			Case "1.4K"
				lFrequency = 1400
				If (sSOMode = "M") Then
					sFrequency = "1.4"
				Else
					sFrequency = "1.4K"
				End If
			Case "1.5K"
				lFrequency = 1500
				If (sSOMode = "M") Then
					sFrequency = "1.5"
				Else
					sFrequency = "1.5K"
				End If
			Case "1.6K"
				lFrequency = 1600
				If (sSOMode = "M") Then
					sFrequency = "1.6"
				Else
					sFrequency = "1.6K"
				End If
			Case "1.7K"
				lFrequency = 1700
				If (sSOMode = "M") Then
					sFrequency = "1.7"
				Else
					sFrequency = "1.7K"
				End If
			Case "1.8K"
				lFrequency = 1800
				If (sSOMode = "M") Then
					sFrequency = "1.8"
				Else
					sFrequency = "1.8K"
				End If
			Case "1.9K"
				lFrequency = 1900
				If (sSOMode = "M") Then
					sFrequency = "1.9"
				Else
					sFrequency = "1.9K"
				End If
			Case "2K"
				lFrequency = 2000
				If (sSOMode = "M") Then
					sFrequency = "2"
				Else
					sFrequency = "2K"
				End If
			Case "3K"
				lFrequency = 3000
				If (sSOMode = "M") Then
					sFrequency = "3"
				Else
					sFrequency = "3K"
				End If
			Case "4K"
				lFrequency = 4000
				If (sSOMode = "M") Then
					sFrequency = "4"
				Else
					sFrequency = "4K"
				End If
			Case "5K"
				lFrequency = 5000
				If (sSOMode = "M") Then
					sFrequency = "5"
				Else
					sFrequency = "5K"
				End If
			' Unmatched codes give 0 and an empty string.
			Case Else
				lFrequency = 0
				sFrequency = ""
		End Select
	End Sub
	
	''' <summary>
	''' Measures the distance from the origin to the point. For example, (3, 4) gives Sqrt(9 + 16) =
	''' 5.
	''' </summary>
	Private Function AlignDistance(ByVal dPinX As Double, ByVal dPinY As Double) As Double
		On Error GoTo ErrorHandler
		AlignDistance = System.Math.Sqrt((dPinX ^ 2) + (dPinY ^ 2))
		Exit Function
ErrorHandler:
		' After the error is shown, the function returns the Double default of 0, because nothing
		' was assigned.
		Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Align Distance")
	End Function
	
	''' <summary>
	''' Measures the straight-line distance between the two points. For example, from (1, 1) to (4,
	''' 5): Dx1 = 3, Dy1 = 4, giving Sqrt(25) = 5. Swapping the two points gives the same result.
	''' </summary>
	Private Function DistancePointToPoint(ByVal dStartPinX As Double, ByVal dStartPinY As Double, ByVal dPinX As Double, ByVal dPinY As Double) As Double
		On Error GoTo ErrorHandler
		Dim Dist As Double
		Dim Dx1, Dy1 As Double
		Dx1 = dPinX - dStartPinX
		Dy1 = dPinY - dStartPinY
		Dist = (Dx1 ^ 2) + (Dy1 ^ 2)
		DistancePointToPoint = System.Math.Sqrt(Dist)
		Exit Function
ErrorHandler:
		Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Distance Point To Point")
		' Returns 0 on error, so callers cannot tell a failure apart from two identical points.
		DistancePointToPoint = 0
	End Function
	
	''' <summary>
	''' Fields go into indices 1 to n and index 0 is left unassigned. For example, "a",,"b" (each
	''' letter in quotes) gives a(1) = a, a(2) empty and a(3) = b. A quoted field may contain
	''' commas, because the scan jumps straight to the next quote, but it cannot contain a quote
	''' character.
	''' </summary>
	Public Function SplitLine(ByRef sLine As String) As String()
		On Error GoTo ErrorHandler
		Dim sTmpLine() As String
		Dim i As Short
		Dim iPosition As Short
		Dim iQuoteEnd As Short
		i = 0 ' counter for tmp fields
		iPosition = 1 ' Current position in sLine
		' The first pass only counts fields, so the array can be sized before anything is stored.
		Do 
			Select Case Mid(sLine, iPosition, 1)
				Case ","
					i = i + 1
					iPosition = iPosition + 1
				Case """"
					i = i + 1
					iQuoteEnd = InStr(iPosition + 1, sLine, """")
					' Adding 2 steps past the closing quote and over the comma assumed to follow
					' it. When that comma is followed by another comma, the next iteration counts
					' an empty field.
					iPosition = iQuoteEnd + 2
				Case Else
					' Unquoted text, or an empty line, shows this message and ends the scan. The
					' fields counted so far are kept, so an empty line yields a one-element array.
					MsgBox("Field Count, Invalid next character", MsgBoxStyle.OkOnly, "Split Line")
					iPosition = Len(sLine) + 1
			End Select
		Loop Until iPosition > Len(sLine)
		' A trailing comma leaves no character for the loop to see after it, so the empty last
		' field is added here.
		If Right(sLine, 1) = "," Then i = i + 1
		' ReDim gives bounds 0 to i, one more slot than the field count, which keeps the fields
		' 1-based.
		ReDim sTmpLine(i)
		i = 0
		iPosition = 1
		' This pass must follow the same branch rules as the counting pass, or i would run past
		' the bound set by ReDim.
		Do 
			Select Case Mid(sLine, iPosition, 1)
				Case ","
					i = i + 1
					sTmpLine(i) = ""
					iPosition = iPosition + 1
				Case """"
					i = i + 1
					iQuoteEnd = InStr(iPosition + 1, sLine, """")
					' Takes the text between the quotes. For example, with "ab" starting at
					' position 1, iQuoteEnd is 4, so Mid(sLine, 2, 2) gives ab.
					sTmpLine(i) = Mid(sLine, iPosition + 1, iQuoteEnd - iPosition - 1)
					iPosition = iQuoteEnd + 2
				Case Else
					MsgBox("Field Value, Invalid next character", MsgBoxStyle.OkOnly, "Split Line")
					iPosition = Len(sLine) + 1
			End Select
		Loop Until iPosition > Len(sLine)
		' Stores the empty last field that was counted after the trailing comma.
		If Right(sLine, 1) = "," Then
			i = i + 1
			sTmpLine(i) = ""
		End If
		' The returned array keeps the same bounds, 0 to i.
		SplitLine = VB6.CopyArray(sTmpLine)
		Exit Function
		
ErrorHandler: 
		' The error is displayed and the function returns Nothing, because no array was assigned.
		Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Split Line")
	End Function
End Class
