' Declares the enums and a structure the import uses for record layout and board sides, plus three
' helpers. SideToProbe turns a component side, a pin side and a pin technology, all given as text,
' into a BoardSides value through nested Select Case blocks. FindTopCommonNet and
' FindBottomCommonNet search TopNets or BottomNets for an entry named like the class field
' mvarCommonNet that is not too close to a given net, using the shared gMinimumSpacing.
' GetStringValue turns numeric text that may use a comma as the decimal mark into a Double.
Partial Friend Class SOLRAZOFile

#Region " Component Class "
    ''' <summary>
    ''' With no explicit values, the members take 0 and 1 in the order listed.
    ''' </summary>
    Public Enum OutputTypes
        SOLRAZOComponent
        SOLRAZONet
    End Enum

    ''' <summary>
    ''' Members take implicit values 0 to 3 in the order listed, starting with SOLRAZOTop. SideToProbe
    ''' returns one of them.
    ''' </summary>
    Public Enum BoardSides
        SOLRAZOTop
        SOLRAZOBottom
        SOLRAZONone
        SOLRAZOBoth
    End Enum

    ''' <summary>
    ''' Values run from 1 to 33 with no gaps, so each member's value equals its position in the
    ''' list; adding a field in the middle means renumbering every member after it.
    ''' </summary>
    Public Enum RecordFields
        eRecordID = 1
        eBoardID = 2
        eRefDes = 3
        eComponentType = 4
        eGeometryName = 5
        ePartNumber = 6
        eBoundaryScan = 7
        eComponentPackage = 8
        eComponentValue = 9
        eComponentPTol = 10
        eComponentNTol = 11
        eNumberOfPins = 12
        eCenterX = 13
        eCenterY = 14
        eRotation = 15
        eComponentside = 16
        eComponentHeight = 17
        eComponentTest = 18
        ePinNumber = 19
        ePinName = 20
        ePinAccessSurface = 21
        eNetName = 22
        eNetPotential = 23
        ePinFunction = 24
        ePinDirection = 25
        ePinX = 26
        ePinY = 27
        ePadX = 28
        ePadY = 29
        ePadShape = 30
        ePinTechnology = 31
        eDrillSize = 32
        eComment = 33
    End Enum

    ''' <summary>
    ''' Numbered from 1 to 10 with no gaps, following the same rule as RecordFields.
    ''' </summary>
    Public Enum InfoFields
        eFileType = 1
        eProgram = 2
        eVersion = 3
        ePanelName = 4
        eSourceFileName = 5
        ePanelLength = 6
        ePanelWidth = 7
        eFileDate = 8
        eFileTime = 9
        eUnits = 10
    End Enum

    ''' <summary>
    ''' Members declared with Dim inside a Structure are public. iNumberOfPins is an Int16, so it
    ''' holds at most 32767.
    ''' </summary>
    Private Structure NetNameID
        Dim sNetName As String
        Dim sId As String
        Dim iNumberOfPins As Int16
    End Structure

#End Region

#Region " Side to Probe Methods "
    Public Function SideToProbe(ByRef sComponentSide As String, ByRef sPinSide As String, ByRef sPinTechnology As String) As BoardSides

        ' All three inputs go through UCase, so case does not matter. For example, component
        ' "top", pin side "Both" and technology "thru" gives SOLRAZOBottom. Anything not listed
        ' gives SOLRAZONone.
        SideToProbe = SOLRAZOFile.BoardSides.SOLRAZONone
        Select Case UCase(sComponentSide)
            Case "TOP"
                Select Case UCase(sPinSide)
                    Case "TOP"
                        Select Case UCase(sPinTechnology)
                            Case "SMD"
                                SideToProbe = SOLRAZOFile.BoardSides.SOLRAZOTop
                            Case "THRU"
                                SideToProbe = SOLRAZOFile.BoardSides.SOLRAZOTop
                            Case "BLIND"
                                SideToProbe = SOLRAZOFile.BoardSides.SOLRAZOTop
                            ' A buried pin never reaches a surface, so every side combination maps
                            ' it to SOLRAZONone.
                            Case "BURIED"
                                SideToProbe = SOLRAZOFile.BoardSides.SOLRAZONone
                        End Select
                    ' A top component with a bottom pin gives SOLRAZOBottom only for THRU and
                    ' BLIND. An SMD pin on the far side gives SOLRAZONone.
                    Case "BOTTOM"
                        Select Case UCase(sPinTechnology)
                            Case "SMD"
                                SideToProbe = SOLRAZOFile.BoardSides.SOLRAZONone
                            Case "THRU"
                                SideToProbe = SOLRAZOFile.BoardSides.SOLRAZOBottom
                            Case "BLIND"
                                SideToProbe = SOLRAZOFile.BoardSides.SOLRAZOBottom
                            Case "BURIED"
                                SideToProbe = SOLRAZOFile.BoardSides.SOLRAZONone
                        End Select
                    ' Here SMD and THRU both give SOLRAZOBottom, and BLIND gives SOLRAZONone. A
                    ' technology not listed matches no case, so the default set before the outer
                    ' Select stays in place.
                    Case "BOTH"
                        Select Case UCase(sPinTechnology)
                            Case "SMD"
                                SideToProbe = SOLRAZOFile.BoardSides.SOLRAZOBottom
                            Case "THRU"
                                SideToProbe = SOLRAZOFile.BoardSides.SOLRAZOBottom
                            Case "BLIND"
                                SideToProbe = SOLRAZOFile.BoardSides.SOLRAZONone
                            Case "BURIED"
                                SideToProbe = SOLRAZOFile.BoardSides.SOLRAZONone
                        End Select
                    Case "NONE"
                        SideToProbe = SOLRAZOFile.BoardSides.SOLRAZONone
                    Case Else
                        SideToProbe = SOLRAZOFile.BoardSides.SOLRAZONone
                End Select
            Case "BOTTOM"
                Select Case UCase(sPinSide)
                    ' This mirrors the top-component case. THRU and BLIND on a top pin give
                    ' SOLRAZOTop, and SMD gives SOLRAZONone.
                    Case "TOP"
                        Select Case UCase(sPinTechnology)
                            Case "SMD"
                                SideToProbe = SOLRAZOFile.BoardSides.SOLRAZONone
                            Case "THRU"
                                SideToProbe = SOLRAZOFile.BoardSides.SOLRAZOTop
                            Case "BLIND"
                                SideToProbe = SOLRAZOFile.BoardSides.SOLRAZOTop
                            Case "BURIED"
                                SideToProbe = SOLRAZOFile.BoardSides.SOLRAZONone
                        End Select
                    Case "BOTTOM"
                        Select Case UCase(sPinTechnology)
                            Case "SMD"
                                SideToProbe = SOLRAZOFile.BoardSides.SOLRAZOBottom
                            Case "THRU"
                                SideToProbe = SOLRAZOFile.BoardSides.SOLRAZOBottom
                            Case "BLIND"
                                SideToProbe = SOLRAZOFile.BoardSides.SOLRAZOBottom
                            Case "BURIED"
                                SideToProbe = SOLRAZOFile.BoardSides.SOLRAZONone
                        End Select
                    ' Unlike the top-component branch, THRU here gives SOLRAZOTop. For example,
                    ' "bottom", "both" and "thru" gives SOLRAZOTop, while "top", "both" and "thru"
                    ' gives SOLRAZOBottom.
                    Case "BOTH"
                        Select Case UCase(sPinTechnology)
                            Case "SMD"
                                SideToProbe = SOLRAZOFile.BoardSides.SOLRAZOBottom
                            Case "THRU"
                                SideToProbe = SOLRAZOFile.BoardSides.SOLRAZOTop
                            Case "BLIND"
                                SideToProbe = SOLRAZOFile.BoardSides.SOLRAZONone
                            Case "BURIED"
                                SideToProbe = SOLRAZOFile.BoardSides.SOLRAZONone
                        End Select
                    Case "NONE"
                        SideToProbe = SOLRAZOFile.BoardSides.SOLRAZONone
                    Case Else
                        SideToProbe = SOLRAZOFile.BoardSides.SOLRAZONone
                End Select
            ' A component on both sides gives SOLRAZOBoth only when the pin side is empty. Any other
            ' pin side gives SOLRAZONone, and the technology is never read.
            Case "BOTH"
                Select Case UCase(sPinSide)
                    Case ""
                        SideToProbe = SOLRAZOFile.BoardSides.SOLRAZOBoth
                    Case Else
                        SideToProbe = SOLRAZOFile.BoardSides.SOLRAZONone
                End Select
            Case "NONE"
                SideToProbe = SOLRAZOFile.BoardSides.SOLRAZONone
        End Select

    End Function
#End Region

#Region " Check Stragglers Method "

    ''' <summary>
    ''' Returns True on every path, so the caller must test nCommonNet for Nothing. The loop walks
    ''' TopNets from position 1. It keeps the first net named mvarCommonNet whose X or Y distance
    ''' from nCurrentNet is at least gMinimumSpacing. A same-named net closer than that on both axes
    ''' is cleared, and the search goes on.
    ''' </summary>
    Private Function FindTopCommonNet(ByVal nCurrentNet As SOLRAZONet, ByRef nCommonNet As SOLRAZONet) As Boolean

        nCommonNet = Nothing
        For i As Int32 = 1 To Me.TopNets.Count Step 1
            ' Runs once per pass, so pending window messages, including event handlers, are
            ' processed while the scan is still going.
            Application.DoEvents()
            If TopNets(i).NetName = mvarCommonNet Then
                nCommonNet = TopNets(i)
                ' With gMinimumSpacing 0.5 and the current net at (0, 0), a common net at (0.2,
                ' 0.3) is rejected because both differences are under 0.5. A net at (0.2, 0.7) is
                ' kept because the Y difference of 0.7 is not under 0.5.
                If Not (Math.Abs(nCommonNet.XLocation - nCurrentNet.XLocation) < gMinimumSpacing And Math.Abs(nCommonNet.YLocation - nCurrentNet.YLocation) < gMinimumSpacing) Then
                    Exit For
                Else
                    nCommonNet = Nothing
                End If
            End If
        Next
        Return True

    End Function

    ''' <summary>
    ''' Matches FindTopCommonNet but scans BottomNets, so a change to the search rule has to be made
    ''' in both.
    ''' </summary>
    Private Function FindBottomCommonNet(ByVal nCurrentNet As SOLRAZONet, ByRef nCommonNet As SOLRAZONet) As Boolean

        nCommonNet = Nothing
        For i As Int32 = 1 To Me.BottomNets.Count Step 1
            Application.DoEvents()
            If BottomNets(i).NetName = mvarCommonNet Then
                nCommonNet = BottomNets(i)
                If Not (Math.Abs(nCommonNet.XLocation - nCurrentNet.XLocation) < gMinimumSpacing And Math.Abs(nCommonNet.YLocation - nCurrentNet.YLocation) < gMinimumSpacing) Then
                    Exit For
                Else
                    nCommonNet = Nothing
                End If
            End If
        Next
        Return True

    End Function
#End Region

#Region " Get String Value "
    ''' <summary>
    ''' Every comma becomes a period before Val parses the text, because Val reads only a period as
    ''' the decimal mark. For example, "12,5" becomes "12.5", which gives 12.5. Val skips spaces,
    ''' stops at the first character it cannot read, and returns 0 when nothing can be read,
    ''' including for empty text.
    ''' </summary>
    Private Function GetStringValue(ByVal sNumber As String) As Double
        Dim sString As String
        sString = sNumber
        ' InStr gives the 1-based position of the comma, or 0 when there is none, and the If
        ' treats 0 as False, so the Replace is skipped.
        If InStr(sString, ",") Then
            sString = sString.Replace(",", ".")
        End If
        Return Val(sString)
    End Function
#End Region


End Class
