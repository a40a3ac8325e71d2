Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Imports VB = Microsoft.VisualBasic

Partial Friend Class SOLRAZOFile

    ''' <summary>
    ''' Maps a voltage code to a number and its text. The two groups of codes are not on one scale:
    ''' codes below one (".2" to ".8") become hundreds, so ".4" gives 400, while whole codes 1 to 20
    ''' and 60 keep their own value, so "4" gives 4. The text output is always the code itself and
    ''' never depends on the registry mode.
    ''' </summary>
    Private Sub GetRangeVoltage(ByVal sVoltageLookup As String, ByRef lVoltage As Integer, ByRef sVoltage As String)

        ' Matching is on the exact string, so a code with surrounding spaces or another spelling
        ' such as "0.2" falls to Case Else.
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
            ' Unknown codes, including an empty string, overwrite both ByRef outputs, so values
            ' the caller passed in never survive a failed lookup.
            Case Else
                lVoltage = 0
                sVoltage = ""
        End Select


    End Sub


    ''' <summary>
    ''' Maps a resistance code to an Integer and a display string. The Integer is the code with K
    ''' read as times 1000, so "20K" gives 20000, and it does not depend on mode. The display string
    ''' is chosen after reading the mode. In mode "M" it is the value divided by 1000, so "20K"
    ''' shows "20" and "50" shows ".05"; otherwise it is the code text.
    ''' </summary>
    Private Sub GetRangeResistance(ByVal sResistanceLookup As String, ByRef lResistance As Integer, ByRef sResistance As String)
        Dim lRetCode As Integer
        Dim hKey As Integer
        Dim sExeName As String
        Dim ExeNamelen As Integer
        Dim sMode As String

        ' Starting with a zero handle and an empty mode means that, when the key cannot be opened,
        ' every case below takes its non-"M" branch.
        hKey = 0

        sMode = ""

        ' The key is opened, queried and closed on every call, so a change to the mode value
        ' affects the next lookup without a restart, at the cost of a registry round trip per
        ' code. A nonzero return means the key could not be opened, and the query and close are
        ' skipped because no handle was obtained.
        lRetCode = RegOpenKeyEx(HKEY_LOCAL_MACHINE, "Software\Dorrovel", 0, KEY_QUERY_VALUE, hKey)
        If lRetCode = ERROR_SUCCESS Then
            ' The query writes into a preallocated buffer; 256 spaces set its capacity, and
            ' ExeNamelen passes that size in and receives the count actually written back.
            sExeName = Space(256)
            ExeNamelen = Len(sExeName)
            lRetCode = RegQueryValueEx(hKey, "Software Mode", 0, REG_SZ, sExeName, ExeNamelen)

            If lRetCode = ERROR_SUCCESS Then
                ' For string data the returned length includes the terminating null character, so
                ' one is subtracted; for a stored value of "M" the count is 2 and Left keeps just
                ' "M". Stored text such as "M " with a trailing space does not equal "M" and
                ' selects the normal display.
                sMode = Left(sExeName, ExeNamelen - 1)
            Else
                sMode = ""
            End If
            ' The close result is stored but not acted on, so a failed close does not change the
            ' mode already read.
            lRetCode = RegCloseKey(hKey)
        End If

        ' Matching is exact, so "1000" or "1 K" fall to Case Else even though they name a listed
        ' value.
        Select Case sResistanceLookup
            Case "10"
                lResistance = 10
                'If verifying WinBatch, display appropriate resistance value
                If sMode = "M" Then
                    sResistance = ".01"
                Else
                    sResistance = "10"
                End If
            Case "20"
                lResistance = 20
                'If verifying WinBatch, display appropriate resistance value
                If sMode = "M" Then
                    sResistance = ".02"
                Else
                    sResistance = "20"
                End If
            Case "50"
                lResistance = 50
                'If verifying WinBatch, display appropriate resistance value
                If sMode = "M" Then
                    sResistance = ".05"
                Else
                    sResistance = "50"
                End If
            Case "100"
                lResistance = 100
                'If verifying WinBatch, display appropriate resistance value
                If sMode = "M" Then
                    sResistance = ".1"
                Else
                    sResistance = "100"
                End If
            Case "200"
                lResistance = 200
                'If verifying WinBatch, display appropriate resistance value
                If sMode = "M" Then
                    sResistance = ".2"
                Else
                    sResistance = "200"
                End If
            Case "500"
                lResistance = 500
                'If verifying WinBatch, display appropriate resistance value
                If sMode = "M" Then
                    sResistance = ".5"
                Else
                    sResistance = "500"
                End If
            Case "1K"
                lResistance = 1 * 1000
                'If verifying WinBatch, display appropriate resistance value
                If sMode = "M" Then
                    sResistance = "1"
                Else
                    sResistance = "1K"
                End If
            Case "2K"
                lResistance = 2 * 1000
                'If verifying WinBatch, display appropriate resistance value
                If sMode = "M" Then
                    sResistance = "2"
                Else
                    sResistance = "2K"
                End If
            Case "5K"
                lResistance = 5 * 1000
                'If verifying WinBatch, display appropriate resistance value
                If sMode = "M" Then
                    sResistance = "5"
                Else
                    sResistance = "5K"
                End If
            Case "10K"
                lResistance = 10 * 1000
                'If verifying WinBatch, display appropriate resistance value
                If sMode = "M" Then
                    sResistance = "10"
                Else
                    sResistance = "10K"
                End If
            Case "20K"
                lResistance = 20 * 1000
                'If verifying WinBatch, display appropriate resistance value
                If sMode = "M" Then
                    sResistance = "20"
                Else
                    sResistance = "20K"
                End If
            Case "50K"
                lResistance = 50 * 1000
                'If verifying WinBatch, display appropriate resistance value
                If sMode = "M" Then
                    sResistance = "50"
                Else
                    sResistance = "50K"
                End If
            Case "100K"
                lResistance = 100 * 1000
                'If verifying WinBatch, display appropriate resistance value
                If sMode = "M" Then
                    sResistance = "100"
                Else
                    sResistance = "100K"
                End If
            ' The DS codes keep the same label in either mode; only their Integer values differ
            ' from one another.
            Case "DS Low"
                lResistance = 54
                If sMode = "M" Then
                    sResistance = "DS Low"
                Else
                    sResistance = "DS Low"
                End If
            Case "DS Med1"
                ' 1.2 * 1000 is a Double. Option Strict Off lets it convert implicitly to Integer,
                ' which rounds to the nearest whole number and gives 1200.
                lResistance = 1.2 * 1000
                If sMode = "M" Then
                    sResistance = "DS Med1"
                Else
                    sResistance = "DS Med1"
                End If
            Case "DS Med2"
                lResistance = 27 * 1000
                If sMode = "M" Then
                    sResistance = "DS Med2"
                Else
                    sResistance = "DS Med2"
                End If
            Case "DS High"
                lResistance = 74 * 1000
                If sMode = "M" Then
                    sResistance = "DS High"
                Else
                    sResistance = "DS High"
                End If

            Case "54"
                lResistance = 54
                'If verifying WinBatch, display appropriate resistance value
                If sMode = "M" Then
                    sResistance = ".054"
                Else
                    sResistance = "54"
                End If
            ' In normal mode this case shows "1200" rather than the code text, and in mode "M" it
            ' shows "1.2".
            Case "1.2K"
                lResistance = 1.2 * 1000
                'If verifying WinBatch, display appropriate resistance value
                If sMode = "M" Then
                    sResistance = "1.2"
                Else
                    sResistance = "1200"
                End If

            Case "27K"
                lResistance = 27 * 1000
                'If verifying WinBatch, display appropriate resistance value
                If sMode = "M" Then
                    sResistance = "27"
                Else
                    sResistance = "27K"
                End If

            Case "74K"
                lResistance = 74 * 1000
                'If verifying WinBatch, display appropriate resistance value
                If sMode = "M" Then
                    sResistance = "74"
                Else
                    sResistance = "74K"
                End If
            ' Resets both outputs so a caller can detect an unknown code by either a 0 value or an
            ' empty string.
            Case Else
                lResistance = 0
                sResistance = ""

        End Select

    End Sub

    ''' <summary>
    ''' Maps a frequency code to an Integer and display text, using the same registry mode test as
    ''' the resistance lookup. The listed codes run in steps of 10 from 20 to 190, steps of 100 from
    ''' 200 to 900, steps of 0.1K from 1.0K to 1.9K, and then 2K to 5K, where K multiplies by 1000.
    ''' In mode "M" the text is the value divided by 1000, so "150" shows ".15" and "1.3K" shows
    ''' "1.3"; otherwise it is the code text.
    ''' </summary>
    Private Sub GetRangeFrequency(ByVal sFrequencyLookup As String, ByRef lFrequency As Integer, ByRef sFrequency As String)
        Dim lRetCode As Integer
        Dim hKey As Integer
        Dim sExeName As String
        Dim ExeNamelen As Integer
        Dim sMode As String

        hKey = 0

        sMode = ""

        ' This registry read repeats the one in the resistance lookup. Both must agree on key,
        ' value name and the one-character trim, or the two lookups will disagree about the mode.
        lRetCode = RegOpenKeyEx(HKEY_LOCAL_MACHINE, "Software\Dorrovel", 0, KEY_QUERY_VALUE, hKey)
        If lRetCode = ERROR_SUCCESS Then
            sExeName = Space(256)
            ExeNamelen = Len(sExeName)
            lRetCode = RegQueryValueEx(hKey, "Software Mode", 0, REG_SZ, sExeName, ExeNamelen)

            If lRetCode = ERROR_SUCCESS Then
                sMode = Left(sExeName, ExeNamelen - 1)
            Else
                sMode = ""
            End If
            lRetCode = RegCloseKey(hKey)
        End If

        ' Codes below 20, and values between the listed steps such as "950" or "2.5K", reach Case
        ' Else.
        Select Case sFrequencyLookup

            Case "20"
                lFrequency = 20
                If sMode = "M" Then
                    sFrequency = ".02"
                Else
                    sFrequency = "20"
                End If
            Case "30"
                lFrequency = 30
                If sMode = "M" Then
                    sFrequency = ".03"
                Else
                    sFrequency = "30"
                End If
            Case "40"
                lFrequency = 40
                If sMode = "M" Then
                    sFrequency = ".04"
                Else
                    sFrequency = "40"
                End If
            Case "50"
                lFrequency = 50
                If sMode = "M" Then
                    sFrequency = ".05"
                Else
                    sFrequency = "50"
                End If
            Case "60"
                lFrequency = 60
                If sMode = "M" Then
                    sFrequency = ".06"
                Else
                    sFrequency = "60"
                End If
            Case "70"
                lFrequency = 70
                If sMode = "M" Then
                    sFrequency = ".07"
                Else
                    sFrequency = "70"
                End If
            Case "80"
                lFrequency = 80
                If sMode = "M" Then
                    sFrequency = ".08"
                Else
                    sFrequency = "80"
                End If
            Case "90"
                lFrequency = 90
                If sMode = "M" Then
                    sFrequency = ".09"
                Else
                    sFrequency = "90"
                End If
            Case "100"
                lFrequency = 100
                If sMode = "M" Then
                    sFrequency = ".1"
                Else
                    sFrequency = "100"
                End If
            Case "110"
                lFrequency = 110
                If sMode = "M" Then
                    sFrequency = ".11"
                Else
                    sFrequency = "110"
                End If
            Case "120"
                lFrequency = 120
                If sMode = "M" Then
                    sFrequency = ".12"
                Else
                    sFrequency = "120"
                End If
            Case "130"
                lFrequency = 130
                If sMode = "M" Then
                    sFrequency = ".13"
                Else
                    sFrequency = "130"
                End If
            Case "140"
                lFrequency = 140
                If sMode = "M" Then
                    sFrequency = ".14"
                Else
                    sFrequency = "140"
                End If
            Case "150"
                lFrequency = 150
                If sMode = "M" Then
                    sFrequency = ".15"
                Else
                    sFrequency = "150"
                End If
            Case "160"
                lFrequency = 160
                If sMode = "M" Then
                    sFrequency = ".16"
                Else
                    sFrequency = "160"
                End If
            Case "170"
                lFrequency = 170
                If sMode = "M" Then
                    sFrequency = ".17"
                Else
                    sFrequency = "170"
                End If
            Case "180"
                lFrequency = 180
                If sMode = "M" Then
                    sFrequency = ".18"
                Else
                    sFrequency = "180"
                End If
            Case "190"
                lFrequency = 190
                If sMode = "M" Then
                    sFrequency = ".19"
                Else
                    sFrequency = "190"
                End If
            Case "200"
                lFrequency = 200
                If sMode = "M" Then
                    sFrequency = ".2"
                Else
                    sFrequency = "200"
                End If
            Case "300"
                lFrequency = 300
                If sMode = "M" Then
                    sFrequency = ".3"
                Else
                    sFrequency = "300"
                End If
            Case "400"
                lFrequency = 400
                If sMode = "M" Then
                    sFrequency = ".4"
                Else
                    sFrequency = "400"
                End If
            Case "500"
                lFrequency = 500
                If sMode = "M" Then
                    sFrequency = ".5"
                Else
                    sFrequency = "500"
                End If
            Case "600"
                lFrequency = 600
                If sMode = "M" Then
                    sFrequency = ".6"
                Else
                    sFrequency = "600"
                End If
            Case "700"
                lFrequency = 700
                If sMode = "M" Then
                    sFrequency = ".7"
                Else
                    sFrequency = "700"
                End If
            Case "800"
                lFrequency = 800
                If sMode = "M" Then
                    sFrequency = ".8"
                Else
                    sFrequency = "800"
                End If
            Case "900"
                lFrequency = 900
                If sMode = "M" Then
                    sFrequency = ".9"
                Else
                    sFrequency = "900"
                End If
            ' This code is written "1.0K", so a plain "1K" is not matched here, unlike the
            ' resistance lookup where "1K" is the listed form.
            Case "1.0K"
                lFrequency = 1 * 1000
                If sMode = "M" Then
                    sFrequency = "1"
                Else
                    sFrequency = "1.0K"
                End If
            Case "1.1K"
                ' 1.1 * 1000 is computed as a Double and may not be exactly 1100, but the implicit
                ' conversion to Integer rounds to the nearest value, so lFrequency becomes 1100.
                ' The same holds for 1.3K through 1.9K.
                lFrequency = 1.1 * 1000
                If sMode = "M" Then
                    sFrequency = "1.1"
                Else
                    sFrequency = "1.1K"
                End If
            Case "1.2K"
                lFrequency = 1.2 * 1000
                If sMode = "M" Then
                    sFrequency = "1.2"
                Else
                    sFrequency = "1.2K"
                End If
            Case "1.3K"
                lFrequency = 1.3 * 1000
                If sMode = "M" Then
                    sFrequency = "1.3"
                Else
                    sFrequency = "1.3K"
                End If
            Case "1.4K"
                lFrequency = 1.4 * 1000
                If sMode = "M" Then
                    sFrequency = "1.4"
                Else
                    sFrequency = "1.4K"
                End If
            Case "1.5K"
                lFrequency = 1.5 * 1000
                If sMode = "M" Then
                    sFrequency = "1.5"
                Else
                    sFrequency = "1.5K"
                End If
            Case "1.6K"
                lFrequency = 1.6 * 1000
                If sMode = "M" Then
                    sFrequency = "1.6"
                Else
                    sFrequency = "1.6K"
                End If
            Case "1.7K"
                lFrequency = 1.7 * 1000
                If sMode = "M" Then
                    sFrequency = "1.7"
                Else
                    sFrequency = "1.7K"
                End If
            Case "1.8K"
                lFrequency = 1.8 * 1000
                If sMode = "M" Then
                    sFrequency = "1.8"
                Else
                    sFrequency = "1.8K"
                End If
            Case "1.9K"
                lFrequency = 1.9 * 1000
                If sMode = "M" Then
                    sFrequency = "1.9"
                Else
                    sFrequency = "1.9K"
                End If
            Case "2K"
                lFrequency = 2 * 1000
                'If verifying WinBatch, display appropriate frequency value
                If sMode = "M" Then
                    sFrequency = "2"
                Else
                    sFrequency = "2K"
                End If
            Case "3K"
                lFrequency = 3 * 1000
                'If verifying WinBatch, display appropriate frequency value
                If sMode = "M" Then
                    sFrequency = "3"
                Else
                    sFrequency = "3K"
                End If
            Case "4K"
                lFrequency = 4 * 1000
                'If verifying WinBatch, display appropriate frequency value
                If sMode = "M" Then
                    sFrequency = "4"
                Else
                    sFrequency = "4K"
                End If
            Case "5K"
                lFrequency = 5 * 1000
                'If verifying WinBatch, display appropriate frequency value
                If sMode = "M" Then
                    sFrequency = "5"
                Else
                    sFrequency = "5K"
                End If

            ' Resets both outputs, as in the other lookups, so an unknown code yields 0 and an
            ' empty string.
            Case Else
                lFrequency = 0
                sFrequency = ""
        End Select

    End Sub

    ''' <summary>
    ''' Returns the distance of a point from the origin as the square root of x squared plus y
    ''' squared; for (3, -4) that is 5. Squaring removes the sign, so the result does not depend on
    ''' which quadrant the pin lies in.
    ''' </summary>
    Private Function AlignDistance(ByVal dPinX As Double, ByVal dPinY As Double) As Double
        On Error GoTo PROC_ERR

        'align distance should be positive

        AlignDistance = Math.Sqrt((dPinX ^ 2) + (dPinY ^ 2))
        Exit Function

' After DisplayError the function ends without assigning a result, so the caller receives the
' Double default of 0.
PROC_ERR:
        DisplayError("SOLRAZO IMPORT", "SOLRAZO File Align Distance")
    End Function

    ''' <summary>
    ''' Returns the straight-line distance between a start pin and another pin. The differences are
    ''' squared before they are summed, so the order of the two points does not matter. From (1, 1)
    ''' to (4, 5) the differences are 3 and 4, the sum of squares is 25, and the result is 5.
    ''' </summary>
    Private Function DistancePointToPoint(ByVal dStartPinX As Double, ByVal dStartPinY As Double, ByVal dPinX As Double, ByVal dPinY As Double) As Double
        On Error GoTo PROC_ERR
        Dim x As Double
        Dim y As Double
        Dim xSquare As Double
        Dim ySquare As Double
        Dim xPlusySquare As Double

        x = dPinX - dStartPinX
        y = dPinY - dStartPinY
        xSquare = x ^ 2
        ySquare = y ^ 2
        xPlusySquare = xSquare + ySquare

        DistancePointToPoint = Math.Sqrt(xPlusySquare)
        Exit Function

' As in AlignDistance, the result stays 0 after the error is reported.
PROC_ERR:
        DisplayError("SOLRAZO IMPORT", "SOLRAZO File Distance Point To Point")
    End Function

    ''' <summary>
    ''' Splits one line into fields stored from index 1 upward; the parser never fills index 0 of
    ''' the returned array. Each field must be either a double-quoted value or empty, marked by a
    ''' bare comma; any other character stops parsing with a message box. Two passes apply the same
    ''' rules: the first counts fields to size the array and the second copies the text. A change to
    ''' one pass must be mirrored in the other, or the second pass will index past the array. For
    ''' example, "a",,"b" gives 1="a", 2="" and 3="b".
    ''' </summary>
    Public Sub SplitLine(ByRef sLine As String, ByRef saReturnFields() As String)
        ' Positions and counts are Short, so a line longer than 32767 characters overflows and
        ' ends in the error handler.
        Dim iNbrOfComma As Short
        Dim iPosInLine As Short
        Dim iEndQuote As Short
        Dim saTemp() As String

        On Error GoTo PROC_ERR

        iNbrOfComma = 0

        iPosInLine = 1
        ' The test is at the bottom of the loop, so the body runs once even for an empty line. Mid
        ' then returns an empty string, the Else branch shows the message, and the result holds
        ' only the unfilled slot 0.
        Do
            ' A bare comma stands for an empty field and advances one character.
            If Mid(sLine, iPosInLine, 1) = "," Then
                iNbrOfComma = iNbrOfComma + 1
                iPosInLine = iPosInLine + 1
            ElseIf Mid(sLine, iPosInLine, 1) = Chr(34) Then
                iNbrOfComma = iNbrOfComma + 1
                ' The closing quote is the next quote after the opening one, so a quote inside a
                ' value ends that value early; there is no escape for embedded quotes.
                iEndQuote = InStr(iPosInLine + 1, sLine, Chr(34))
                ' Jumping two past the closing quote steps over the quote and the separator after
                ' it, so the comma that follows a quoted field is not counted as another field.
                ' Whatever character sits in that position is skipped without a check.
                iPosInLine = iEndQuote + 2
            Else
                MsgBox("Field Count, Invalid next character", MsgBoxStyle.OkOnly, "Split Line")
                ' Moving past the end stops the loop, and the fields counted so far are kept.
                iPosInLine = sLine.Length + 1
            End If
        Loop Until iPosInLine > sLine.Length

        ' A trailing comma marks one more empty field after it. For "a", the loop counts 1 because
        ' the comma after the quoted field was skipped, and this check raises the count to 2. A
        ' line holding only "," also gives two empty fields.
        If VB.Right(sLine, 1) = "," Then
            iNbrOfComma = iNbrOfComma + 1
        End If

        ' ReDim takes the upper bound, so the array has count + 1 elements and slot 0 stays
        ' Nothing.
        ReDim saTemp(iNbrOfComma)

        ' Both counters are reset so the second pass revisits the same positions and numbers the
        ' fields exactly as the first pass counted them.
        iNbrOfComma = 0
        iPosInLine = 1
        Do
            If Mid(sLine, iPosInLine, 1) = "," Then
                iNbrOfComma = iNbrOfComma + 1
                ' Empty fields are set to an empty string rather than left as Nothing.
                saTemp(iNbrOfComma) = ""
                iPosInLine = iPosInLine + 1
            ElseIf Mid(sLine, iPosInLine, 1) = Chr(34) Then
                iNbrOfComma = iNbrOfComma + 1
                iEndQuote = InStr(iPosInLine + 1, sLine, Chr(34))
                ' The length is the gap between the quotes. For "ab" with the opening quote at
                ' position 1 and the closing quote at 4, it copies 4 - 1 - 1 = 2 characters
                ' starting at position 2.
                saTemp(iNbrOfComma) = Mid(sLine, iPosInLine + 1, iEndQuote - iPosInLine - 1)
                iPosInLine = iEndQuote + 2
            Else
                ' This branch is reached only for lines that already failed the first pass, so the
                ' user sees a second message for the same line.
                MsgBox("Field Value, Invalid next character", MsgBoxStyle.OkOnly, "Split Line")
                iPosInLine = sLine.Length + 1
            End If
        Loop Until iPosInLine > sLine.Length

        ' Same trailing-comma rule as the first pass, this time filling the extra slot that pass
        ' reserved.
        If VB.Right(sLine, 1) = "," Then
            iNbrOfComma = iNbrOfComma + 1
            saTemp(iNbrOfComma) = ""
        End If


        ' The caller's array is redimensioned to the same length, discarding its previous
        ' contents, and every element, including the empty slot 0, is copied in.
        ReDim saReturnFields(saTemp.Length - 1)
        Array.Copy(saTemp, saReturnFields, saTemp.Length)
        Exit Sub

' Errors land here, for example an unclosed quote, where InStr returns 0 and the Mid length
' becomes negative in the second pass. saReturnFields keeps whatever it held before, because it is
' assigned only at the end.
PROC_ERR:
        DisplayError("SOLRAZO IMPORT", "SOLRAZO File Split Line")
    End Sub

End Class
