Imports System.Globalization

Partial Friend Class SOLRAZOFile

    ''' <summary>
    ''' Groups a net name, an ID text and a pin count; the Int16 count can hold at most 32767.
    ''' </summary>
    Private Structure NetNameID
        Dim sNetName As String
        Dim sId As String
        Dim iNumberOfPins As Int16
    End Structure

    Public Enum OutputTypes
        SOLRAZOComponent
        SOLRAZONet
    End Enum

    ''' <summary>
    ''' Numbering starts at 1 and rises by one per member, so eNetName is 22 and eComment is 33;
    ''' inserting or reordering a member shifts every value after it.
    ''' </summary>
    Public Enum RecordFields
        eRecordID = 1
        eBoardID
        eRefDes
        eComponentType
        eGeometryName
        ePartNumber
        eBoundaryScan
        eComponentPackage
        eComponentValue
        eComponentPTol
        eComponentNTol
        eNumberOfPins
        eCenterX
        eCenterY
        eRotation
        eComponentside
        eComponentHeight
        eComponentTest
        ePinNumber
        ePinName
        ePinAccessSurface
        eNetName
        eNetPotential
        ePinFunction
        ePinDirection
        ePinX
        ePinY
        ePadX
        ePadY
        ePadShape
        ePinTechnology
        eDrillSize
        eComment
    End Enum

    ''' <summary>
    ''' Also 1-based and sequential, running from eFileType = 1 to eUnits = 10.
    ''' </summary>
    Public Enum InfoFields
        eFileType = 1
        eProgram
        eVersion
        ePanelName
        eSourceFileName
        ePanelLength
        ePanelWidth
        eFileDate
        eFileTime
        eUnits
    End Enum

    ''' <summary>
    ''' With no explicit values, SOLRAZOTop is 0, SOLRAZOBottom 1, SOLRAZONone 2 and SOLRAZOBoth 3, so SOLRAZOTop is
    ''' also the default value of any BoardSides variable.
    ''' </summary>
    Public Enum BoardSides
        SOLRAZOTop
        SOLRAZOBottom
        SOLRAZONone
        SOLRAZOBoth
    End Enum

    ''' <summary>
    ''' Appends the text to the results list box and selects the new last entry so the list scrolls
    ''' to it. It repaints at once so the message shows during long loops, and writes the same line
    ''' to each text stream that is supplied.
    ''' </summary>
    Private Sub OutputStatus(ByVal sText As String, ByVal lbResults As ListBox,
                             Optional ByVal tsTop As Scripting.TextStream = Nothing,
                             Optional ByVal tsBottom As Scripting.TextStream = Nothing)
        ResultsObject.Items.Add(sText)
        ResultsObject.SelectedIndex = ResultsObject.Items.Count - 1
        ResultsObject.Refresh()

        If tsTop IsNot Nothing Then tsTop.WriteLine(sText)
        If tsBottom IsNot Nothing Then tsBottom.WriteLine(sText)
    End Sub

    ''' <summary>
    ''' Case-insensitive decision table keyed on component side, then pin side, then pin technology.
    ''' Example: a TOP component with a THRU pin on BOTTOM gives SOLRAZOBottom, while an SMD pin there
    ''' gives SOLRAZONone. BURIED always gives SOLRAZONone, and a BOTH component gives SOLRAZOBoth only when the
    ''' pin side is empty. Anything not listed gives SOLRAZONone. The ByRef arguments are read but
    ''' never changed.
    ''' </summary>
    Public Function SideToProbe(ByRef sComponentSide As String, ByRef sPinSide As String, ByRef sPinTechnology As String) As BoardSides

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
                            Case "BURIED"
                                SideToProbe = SOLRAZOFile.BoardSides.SOLRAZONone
                        End Select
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
                    ' On a top component with pin side BOTH, SMD and THRU pins are probed from the
                    ' bottom, and BLIND and BURIED pins are not probed at all.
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
                    ' Unlike the top-component case, a THRU pin here maps to SOLRAZOTop, while SMD
                    ' still maps to SOLRAZOBottom.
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

    ''' <summary>
    ''' Returns through nCommonNet the first net in TopNets named mvarCommonNet that is not within
    ''' gMinimumSpacing of the current net on both axes. It is Nothing when no net qualifies or when
    ''' mvarCommonLead is set. The function always returns True, so callers must test nCommonNet
    ''' instead.
    ''' </summary>
    Private Function FindTopCommonNet(ByVal nCurrentNet As SOLRAZONet, ByRef nCommonNet As SOLRAZONet) As Boolean

        Dim oNet As SOLRAZONet
        nCommonNet = Nothing

        If Not mvarCommonLead Then

            For Each oNet In TopNets
                ' Processes pending window messages on each pass so the form stays responsive over
                ' long net lists.
                System.Windows.Forms.Application.DoEvents()
                If oNet.NetName = mvarCommonNet Then
                    nCommonNet = oNet
                    ' A candidate is rejected only when both offsets are under the spacing. With a
                    ' spacing of 50 and the current net at (100, 100), a net at (120, 130) is
                    ' skipped, but one at (200, 110) is taken because its X offset of 100 is not
                    ' under 50.
                    If Math.Abs(nCommonNet.XLocation - nCurrentNet.XLocation) < gMinimumSpacing _
                             And Math.Abs(nCommonNet.YLocation - nCurrentNet.YLocation) < gMinimumSpacing Then
                        ' Clearing here keeps a rejected candidate from being returned if the loop
                        ' ends without a later match.
                        nCommonNet = Nothing
                    Else
                        Exit For
                    End If
                End If
            Next oNet

        End If

        FindTopCommonNet = True

    End Function

    ''' <summary>
    ''' Same search and spacing rule over BottomNets, but it runs whether or not mvarCommonLead is
    ''' set.
    ''' </summary>
    Private Function FindBottomCommonNet(ByVal nCurrentNet As SOLRAZONet, ByRef nCommonNet As SOLRAZONet) As Boolean

        Dim oNet As SOLRAZONet
        nCommonNet = Nothing

        For Each oNet In BottomNets
            System.Windows.Forms.Application.DoEvents()
            If oNet.NetName = mvarCommonNet Then
                nCommonNet = oNet
                If Math.Abs(nCommonNet.XLocation - nCurrentNet.XLocation) < gMinimumSpacing _
                         And Math.Abs(nCommonNet.YLocation - nCurrentNet.YLocation) < gMinimumSpacing Then
                    nCommonNet = Nothing
                Else
                    Exit For
                End If
            End If
        Next oNet

        FindBottomCommonNet = True

    End Function

    ''' <summary>
    ''' Parses the text as a Double using the invariant culture, so a period is the decimal
    ''' separator whatever the regional settings. Nothing or empty text returns 0, and non-numeric
    ''' text raises a FormatException to the caller.
    ''' </summary>
    Private Function GetStringValue(ByVal sNumber As String) As Double

        If sNumber Is Nothing Or sNumber = "" Then Return 0
        Return Convert.ToDouble(sNumber, CultureInfo.InvariantCulture)

    End Function

End Class
