' Holds the settings, record counts and board and net collections for a SOLRAZO import, and
' assigns each component and net a probing order. Both optimizing functions use the same greedy
' pass. Each pass scans the items whose OptomizeSequence is still 0, keeps the one nearest the
' origin (0,0), breaks exact ties by distance from a reference point, and stamps the winner with
' the pass number. OptomizeComponents works per board type: it numbers top-probed components first
' and bottom-probed ones after them. OptomizeNets numbers TopNets and BottomNets separately. Both
' show a wait cursor and report runtime errors through DisplayError with a False result.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.IO
Partial Friend Class SOLRAZOFile

#Region "Variables and Properties"
    ''' <summary>
    ''' OptomizeNets numbers the entries of this collection and of TopNets, reading each entry's
    ''' NetName, XLocation, YLocation and OptomizeSequence.
    ''' </summary>
    Public Property BottomNets As BottomNets
    Public Property TopNets As TopNets
    ''' <summary>
    ''' OptomizeComponents matches each board's BoardType against a BoardID in this collection and
    ''' numbers the components of the matched type, so boards sharing a type share one numbering.
    ''' </summary>
    Public Property BoardTypes As BoardTypes
    ''' <summary>
    ''' Passed with the panel sizes to ConvertXPosition and ConvertYPosition when component pin
    ''' positions are turned into the coordinates used for distance comparison.
    ''' </summary>
    Public Property UnitOfMeasure As String
    Public Property PanelSizeY As Double
    Public Property PanelSizeX As Double
    ''' <summary>
    ''' -1 makes OptomizeComponents process every board; any other value selects only
    ''' Boards(ExportBoardNumber + 1), so the value acts as a zero-based board index.
    ''' </summary>
    Public Property ExportBoardNumber As Short

    ''' <summary>
    ''' Like the wrapped properties that follow, each accessor only copies to or from its backing
    ''' field. On Error sends a runtime error to DisplayError, in which case the getter returns the
    ''' type's default value.
    ''' </summary>
    Public Property FilePath() As String
        Get
            On Error GoTo ErrorHandler
            FilePath = mvarFilePath
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get File Path")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler
            mvarFilePath = Value
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let File Path")
        End Set
    End Property
    Public Property TwoHeadedProber() As Boolean
        Get
            On Error GoTo ErrorHandler
            TwoHeadedProber = mvarTwoHeadedProber
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Two Headed Prober")
        End Get
        Set(ByVal Value As Boolean)
            On Error GoTo ErrorHandler
            mvarTwoHeadedProber = Value
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Two Headed Prober")
        End Set
    End Property
    Public Property CommonLead() As Boolean
        Get
            On Error GoTo ErrorHandler
            CommonLead = mvarCommonLead
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Common Lead")
        End Get
        Set(ByVal Value As Boolean)
            On Error GoTo ErrorHandler
            mvarCommonLead = Value
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Common Lead")
        End Set
    End Property
    Public Property CommonNet() As String
        Get
            On Error GoTo ErrorHandler
            CommonNet = mvarCommonNet
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Common Net")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler
            mvarCommonNet = Value
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let File Path")
        End Set
    End Property
    Public Property PinToPin() As Boolean
        Get
            On Error GoTo ErrorHandler
            PinToPin = mvarPinToPin
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Pin To Pin")
        End Get
        Set(ByVal Value As Boolean)
            On Error GoTo ErrorHandler
            mvarPinToPin = Value
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Pin To Pin")
        End Set
    End Property
    Public Property PinToGround() As Boolean
        Get
            On Error GoTo ErrorHandler
            PinToGround = mvarPinToGround
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Pin To Ground")
        End Get
        Set(ByVal Value As Boolean)
            On Error GoTo ErrorHandler
            mvarPinToGround = Value
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Pin To Ground")
        End Set
    End Property
    Public Property BoardRecordCount() As Integer
        Get
            On Error GoTo ErrorHandler
            BoardRecordCount = mvarBoardRecordCount
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Board Record Count")
        End Get
        Set(ByVal Value As Integer)
            On Error GoTo ErrorHandler
            mvarBoardRecordCount = Value
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Board Record Count")
        End Set
    End Property
    Public Property ComponentRecordCount() As Integer
        Get
            On Error GoTo ErrorHandler
            ComponentRecordCount = mvarComponentRecordCount
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Component Record Count")
        End Get
        Set(ByVal Value As Integer)
            On Error GoTo ErrorHandler
            mvarComponentRecordCount = Value
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Component Record Count")
        End Set
    End Property
    Public Property PinRecordCount() As Integer
        Get
            On Error GoTo ErrorHandler
            PinRecordCount = mvarPinRecordCount
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Pin Record Count")
        End Get
        Set(ByVal Value As Integer)
            On Error GoTo ErrorHandler
            mvarPinRecordCount = Value
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Pin Record Count")
        End Set
    End Property
    Public Property TestPointRecordCount() As Integer
        Get
            On Error GoTo ErrorHandler
            TestPointRecordCount = mvarTestPointRecordCount
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Test Point Record Count")
        End Get
        Set(ByVal Value As Integer)
            On Error GoTo ErrorHandler
            mvarTestPointRecordCount = Value
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Test Point Record Count")
        End Set
    End Property
    Public Property FiducialRecordCount() As Integer
        Get
            On Error GoTo ErrorHandler
            FiducialRecordCount = mvarFiducialRecordCount
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Fiducial Record Count")
        End Get
        Set(ByVal Value As Integer)
            On Error GoTo ErrorHandler
            mvarFiducialRecordCount = Value
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Fiducial Record Count")
        End Set
    End Property
    Public Property ProbeRecordCount() As Integer
        Get
            On Error GoTo ErrorHandler
            ProbeRecordCount = mvarProbeRecordCount
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Probe Record Count")
        End Get
        Set(ByVal Value As Integer)
            On Error GoTo ErrorHandler
            mvarProbeRecordCount = Value
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Probe Record Count")
        End Set
    End Property
    Public Property TotalFeatures() As Integer
        Get
            On Error GoTo ErrorHandler
            TotalFeatures = mvarTotalFeatures
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Total Features")
        End Get
        Set(ByVal Value As Integer)
            On Error GoTo ErrorHandler
            mvarTotalFeatures = Value
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Total Features")
        End Set
    End Property
    Public Property BottomSideFeatureCount() As Integer
        Get
            On Error GoTo ErrorHandler
            BottomSideFeatureCount = mvarBottomSideFeatureCount
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Bottom Side Feature Count")
        End Get
        Set(ByVal Value As Integer)
            On Error GoTo ErrorHandler
            mvarBottomSideFeatureCount = Value
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Bottom Side Feature Count")
        End Set
    End Property
    Public Property TopSideFeatureCount() As Integer
        Get
            On Error GoTo ErrorHandler
            TopSideFeatureCount = mvarTopSideFeatureCount
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Top Side Feature Count")
        End Get
        Set(ByVal Value As Integer)
            On Error GoTo ErrorHandler
            mvarTopSideFeatureCount = Value
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Top Side Feature Count")
        End Set
    End Property
    Public Property BothSideFeatureCount() As Integer
        Get
            On Error GoTo ErrorHandler
            BothSideFeatureCount = mvarBothSideFeatureCount
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Both Side Feature Count")
        End Get
        Set(ByVal Value As Integer)
            On Error GoTo ErrorHandler
            mvarBothSideFeatureCount = Value
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Both Side Feature Count")
        End Set
    End Property
    Public Property AlignPin1() As String
        Get
            On Error GoTo ErrorHandler
            AlignPin1 = mvarAlignPin1
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Align Pin 1")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler
            mvarAlignPin1 = Value
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Align Pin 1")
        End Set
    End Property
    Public Property AlignPin2() As String
        Get
            On Error GoTo ErrorHandler
            AlignPin2 = mvarAlignPin2
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Align Pin 2")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler
            mvarAlignPin2 = Value
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Align Pin 2")
        End Set
    End Property
    Public Property PreScanResultsFilePath() As String
        Get
            On Error GoTo ErrorHandler
            PreScanResultsFilePath = mvarPreScanResultsFilePath
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Pre Scan Results File Path")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler
            mvarPreScanResultsFilePath = Value
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Pre Scan Results File Path")
        End Set
    End Property
    Public Property ScanResultsFilePath() As String
        Get
            On Error GoTo ErrorHandler
            ScanResultsFilePath = mvarScanResultsFilePath
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Scan Results File Path")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler
            mvarScanResultsFilePath = Value
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Scan Results File Path")
        End Set
    End Property
    Public Property FileOutputType() As OutputTypes
        Get
            On Error GoTo ErrorHandler
            FileOutputType = mvarFileOutputType
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get File Output Type")
        End Get
        Set(ByVal Value As OutputTypes)
            On Error GoTo ErrorHandler
            mvarFileOutputType = Value
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let File Output Type")
        End Set
    End Property
    Public Property ViaRecordCount() As Integer
        Get
            On Error GoTo ErrorHandler
            ViaRecordCount = mvarViaRecordCount
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Via Record Count")
        End Get
        Set(ByVal Value As Integer)
            On Error GoTo ErrorHandler
            mvarViaRecordCount = Value
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Via Record Count")
        End Set
    End Property
    ''' <summary>
    ''' OptomizeNets reads this list's item count to choose which row of its lbResults argument to
    ''' select after each progress message.
    ''' </summary>
    Public Property ResultsObject() As System.Windows.Forms.ListBox
        Get
            On Error GoTo ErrorHandler
            ResultsObject = mvarResultsObject
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Results Object")
        End Get
        Set(ByVal Value As System.Windows.Forms.ListBox)
            On Error GoTo ErrorHandler
            mvarResultsObject = Value
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Set Results Object")
        End Set
    End Property
    Public Property ExportRecordID() As String
        Get
            On Error GoTo ErrorHandler
            ExportRecordID = mvarExportRecordID
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Export Record ID")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler
            mvarExportRecordID = Value
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Export Record ID")
        End Set
    End Property
    Public Property ExportBoardType() As String
        Get
            On Error GoTo ErrorHandler
            ExportBoardType = mvarExportBoardType
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Export Board Type")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler
            mvarExportBoardType = Value
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Export Board Type")
        End Set
    End Property
    Public Property ExportBoardRefDes() As String
        Get
            On Error GoTo ErrorHandler
            ExportBoardRefDes = mvarExportBoardRefDes
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Export Board Ref Des")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler
            mvarExportBoardRefDes = Value
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Export Board Ref Des")
        End Set
    End Property
    Public Property ExportOneNode() As Short
        Get
            On Error GoTo ErrorHandler
            ExportOneNode = mvarExportOneNode
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Export One Node")
        End Get
        Set(ByVal Value As Short)
            On Error GoTo ErrorHandler
            mvarExportOneNode = Value
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Export One Node")
        End Set
    End Property

    ''' <summary>
    ''' OptomizeComponents indexes this collection from 1 to Count, and from ExportBoardNumber + 1
    ''' when a single board is exported.
    ''' </summary>
    Public Property Boards() As Boards
        Get
            On Error GoTo ErrorHandler
            ' Creating the collection on first read lets callers use Count on a fresh object; a
            ' value set to Nothing is replaced by a new empty collection on the next read.
            If mvarBoards Is Nothing Then mvarBoards = New Boards
            Boards = mvarBoards
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Boards")
        End Get
        Set(ByVal Value As Boards)
            On Error GoTo ErrorHandler
            mvarBoards = Value
            Exit Property
ErrorHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Set Boards")
        End Set
    End Property

#End Region
    ''' <summary>
    ''' Numbers the components of each board type in probing order through OptomizeSequence.
    ''' Top-probed components get 1 up to the top count and bottom-probed ones follow, so 3 top and
    ''' 2 bottom components end with the bottom ones at 4 and 5. Components that SideToProbe
    ''' resolves to SOLRAZOBoth stay at 0. Returns True unless a runtime error reaches the handler.
    ''' </summary>
    Public Function OptomizeComponents(ByRef tsTopLog As Scripting.TextStream, ByRef tsBottomLog As Scripting.TextStream) As Boolean
        ' Both counters are Short, which caps component counts and sequence numbers at 32767.
        Dim lngTotalPoints, lngClosePoint As Short
        ' Distances are Double, and ties are detected by exact equality, so only identical
        ' computed distances count as a tie.
        Dim sngDistance, sngOriginDistance, sngClosestDistance, sngOriginClosestDistance As Double
        Dim sngLastXLoc, sngLastYLoc, sngXLoc, sngYLoc As Double
        Dim lngBoardLoop, lngComponentLoop, lngBoardIndex As Short
        Dim lngTopSideComponentCount, lngBottomSideComponentCount As Short
        ' Set to TOP or BOTTOM per component and left empty for SOLRAZOBoth, so those components
        ' are never picked by either side's passes.
        Dim strODBSide As String = ""
        On Error GoTo ErrorHandler
        ' Set first so every path reaching Exit Function reports success; only the error handler
        ' turns it to False.
        OptomizeComponents = True
        ' The scans are quadratic: each sequenced component costs one full pass over the board
        ' type's components, hence the wait cursor.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' -1 processes every board in Boards; otherwise only the one board selected by
        ' ExportBoardNumber is processed.
        If Me.ExportBoardNumber = -1 Then
            For lngBoardLoop = 1 To Me.Boards.Count
                ' Finds the board type whose BoardID equals this board's BoardType. When none
                ' matches, the loop ends with the index at Count + 1 and the test below skips the
                ' board.
                For lngBoardIndex = 1 To Me.BoardTypes.Count
                    If Me.Boards(lngBoardLoop).BoardType = Me.BoardTypes(lngBoardIndex).BoardID Then Exit For
                Next lngBoardIndex
                ' Several boards may share one board type. On later boards every counted component
                ' of that type already has a non-zero sequence, so each pass finds nothing and the
                ' lngClosePoint guard leaves the numbering unchanged.
                If lngBoardIndex <= Me.BoardTypes.Count Then
                    ' Reset per board so the previous board's side counts don't carry into this
                    ' board's pass counts or bottom-side offset.
                    lngTopSideComponentCount = 0
                    lngBottomSideComponentCount = 0
                    For lngComponentLoop = 1 To Me.BoardTypes(lngBoardIndex).Components.Count
                        ' The side to probe comes from SideToProbe, using the component's side and
                        ' the side and technology of its first pin. Components that resolve to
                        ' SOLRAZOBoth add to neither count.
                        Select Case Me.SideToProbe(Me.BoardTypes(lngBoardIndex).Components.Item(lngComponentLoop).Side, Me.BoardTypes(lngBoardIndex).Components.Item(lngComponentLoop).Pins.Item(1).Side, Me.BoardTypes(lngBoardIndex).Components.Item(lngComponentLoop).Pins.Item(1).Technology)
                            Case BoardSides.SOLRAZOTop
                                lngTopSideComponentCount = lngTopSideComponentCount + 1
                            Case BoardSides.SOLRAZOBottom
                                lngBottomSideComponentCount = lngBottomSideComponentCount + 1
                            Case BoardSides.SOLRAZOBoth
                        End Select
                    Next lngComponentLoop
                    ' The tie-break reference point starts at the origin for the top side.
                    sngLastXLoc = 0
                    sngLastYLoc = 0
                    ' One pass per top-probed component. Each pass picks one still-unsequenced top
                    ' component, so the top components end up holding distinct numbers from 1 to
                    ' the count.
                    For lngTotalPoints = 1 To lngTopSideComponentCount
                        ' Sentinels larger than any expected distance, so the first candidate
                        ' examined becomes the current best.
                        sngClosestDistance = 9999999
                        sngOriginClosestDistance = 9999999
                        ' Zero means no candidate found yet; if it stays 0 the guard after the
                        ' scan assigns nothing.
                        lngClosePoint = 0
                        For lngComponentLoop = 1 To Me.BoardTypes(lngBoardIndex).Components.Count
                            ' Zero marks a component not yet sequenced, so the function relies on
                            ' all sequences being 0 on entry; a component already holding a number
                            ' is never renumbered.
                            If Me.BoardTypes(lngBoardIndex).Components.Item(lngComponentLoop).OptomizeSequence = 0 Then
                                strODBSide = ""
                                ' The side is recomputed for every candidate in every pass, from
                                ' the same component side and first-pin data used in the counting
                                ' loop, so the counts and the candidates agree.
                                Select Case Me.SideToProbe(Me.BoardTypes(lngBoardIndex).Components.Item(lngComponentLoop).Side, Me.BoardTypes(lngBoardIndex).Components.Item(lngComponentLoop).Pins.Item(1).Side, Me.BoardTypes(lngBoardIndex).Components.Item(lngComponentLoop).Pins.Item(1).Technology)
                                    Case BoardSides.SOLRAZOTop
                                        strODBSide = "TOP"
                                    Case BoardSides.SOLRAZOBottom
                                        strODBSide = "BOTTOM"
                                    Case BoardSides.SOLRAZOBoth
                                End Select
                                ' A component's position is taken from its first pin, as its side
                                ' is, so every component is read through Pins.Item(1).
                                If strODBSide = "TOP" Then
                                    ' Top-side X is converted with False as the third argument and
                                    ' bottom-side X with True, so each side's distances are
                                    ' compared in that side's converted coordinates.
                                    sngXLoc = ConvertXPosition(GetStringValue(Me.BoardTypes(lngBoardIndex).Components.Item(lngComponentLoop).Pins.Item(1).XLoc), Me.UnitOfMeasure, False, Me.PanelSizeX)
                                    sngYLoc = ConvertYPosition(GetStringValue(Me.BoardTypes(lngBoardIndex).Components.Item(lngComponentLoop).Pins.Item(1).YLoc), Me.UnitOfMeasure, Me.PanelSizeY)
                                    sngDistance = DistancePointToPoint(sngLastXLoc, sngLastYLoc, sngXLoc, sngYLoc)
                                    ' The origin distance is the main key, so components are
                                    ' chosen in ascending distance from (0,0).
                                    sngOriginDistance = DistancePointToPoint(0, 0, sngXLoc, sngYLoc)
                                    ' For unsequenced top components at origin distances 5, 3 and
                                    ' 4, pass 1 keeps 5, replaces it with 3 and ignores 4, so the
                                    ' 3 gets sequence 1. Pass 2 then picks the 4 and pass 3 the 5.
                                    If sngOriginDistance < sngOriginClosestDistance Then
                                        sngClosestDistance = sngDistance
                                        sngOriginClosestDistance = sngOriginDistance
                                        lngClosePoint = lngComponentLoop
                                        ' The reference point moves to the new best candidate, so
                                        ' equal-distance ties met later in this scan are measured
                                        ' from it.
                                        sngLastXLoc = sngXLoc
                                        sngLastYLoc = sngYLoc
                                    ElseIf sngOriginDistance = sngOriginClosestDistance Then
                                        If sngDistance < sngClosestDistance Then
                                            sngClosestDistance = sngDistance
                                            sngOriginClosestDistance = sngOriginDistance
                                            lngClosePoint = lngComponentLoop
                                            sngLastXLoc = sngXLoc
                                            sngLastYLoc = sngYLoc
                                        End If
                                    End If
                                End If
                            End If
                        Next lngComponentLoop
                        ' Writing the pass number as the sequence also removes the component from
                        ' all later scans.
                        If lngClosePoint > 0 Then Me.BoardTypes(lngBoardIndex).Components.Item(lngClosePoint).OptomizeSequence = lngTotalPoints
                    Next lngTotalPoints
                    ' Bottom-side numbering measures tie-breaks from the origin again rather than
                    ' from the last top pick.
                    sngLastXLoc = 0
                    sngLastYLoc = 0
                    ' One pass per bottom-probed component, with the same selection as the top
                    ' passes.
                    For lngTotalPoints = 1 To lngBottomSideComponentCount
                        sngClosestDistance = 9999999
                        sngOriginClosestDistance = 9999999
                        lngClosePoint = 0
                        For lngComponentLoop = 1 To Me.BoardTypes(lngBoardIndex).Components.Count
                            If Me.BoardTypes(lngBoardIndex).Components.Item(lngComponentLoop).OptomizeSequence = 0 Then
                                strODBSide = ""
                                Select Case Me.SideToProbe(Me.BoardTypes(lngBoardIndex).Components.Item(lngComponentLoop).Side, Me.BoardTypes(lngBoardIndex).Components.Item(lngComponentLoop).Pins.Item(1).Side, Me.BoardTypes(lngBoardIndex).Components.Item(lngComponentLoop).Pins.Item(1).Technology)
                                    Case BoardSides.SOLRAZOTop
                                        strODBSide = "TOP"
                                    Case BoardSides.SOLRAZOBottom
                                        strODBSide = "BOTTOM"
                                    Case BoardSides.SOLRAZOBoth
                                End Select
                                If strODBSide = "BOTTOM" Then
                                    ' The same pin-based position as on the top side, but
                                    ' converted with the bottom-side X option.
                                    sngXLoc = ConvertXPosition(GetStringValue(Me.BoardTypes(lngBoardIndex).Components.Item(lngComponentLoop).Pins.Item(1).XLoc), Me.UnitOfMeasure, True, Me.PanelSizeX)
                                    sngYLoc = ConvertYPosition(GetStringValue(Me.BoardTypes(lngBoardIndex).Components.Item(lngComponentLoop).Pins.Item(1).YLoc), Me.UnitOfMeasure, Me.PanelSizeY)
                                    sngDistance = DistancePointToPoint(sngLastXLoc, sngLastYLoc, sngXLoc, sngYLoc)
                                    sngOriginDistance = DistancePointToPoint(0, 0, sngXLoc, sngYLoc)
                                    If sngOriginDistance < sngOriginClosestDistance Then
                                        sngClosestDistance = sngDistance
                                        sngOriginClosestDistance = sngOriginDistance
                                        lngClosePoint = lngComponentLoop
                                        sngLastXLoc = sngXLoc
                                        sngLastYLoc = sngYLoc
                                    ElseIf sngOriginDistance = sngOriginClosestDistance Then
                                        If sngDistance < sngClosestDistance Then
                                            sngClosestDistance = sngDistance
                                            sngOriginClosestDistance = sngOriginDistance
                                            lngClosePoint = lngComponentLoop
                                            sngLastXLoc = sngXLoc
                                            sngLastYLoc = sngYLoc
                                        End If
                                    End If
                                End If
                            End If
                        Next lngComponentLoop
                        ' Offset by the top count so bottom sequences follow the top ones: with 3
                        ' top components the first bottom pick gets 4.
                        If lngClosePoint > 0 Then Me.BoardTypes(lngBoardIndex).Components.Item(lngClosePoint).OptomizeSequence = lngTopSideComponentCount + lngTotalPoints
                    Next lngTotalPoints
                End If
            Next lngBoardLoop
        Else
            ' Single-board export: the board type is looked up for the selected board only, and
            ' the counting and numbering below match the all-boards branch.
            For lngBoardIndex = 1 To Me.BoardTypes.Count
                ' Boards is indexed from 1, so ExportBoardNumber 0 selects the first board.
                If Me.Boards(Me.ExportBoardNumber + 1).BoardType = Me.BoardTypes(lngBoardIndex).BoardID Then Exit For
            Next lngBoardIndex
            If lngBoardIndex <= Me.BoardTypes.Count Then
                ' The side counters start at 0 from their declaration, since this branch runs only
                ' once per call.
                For lngComponentLoop = 1 To Me.BoardTypes(lngBoardIndex).Components.Count
                    Select Case Me.SideToProbe(Me.BoardTypes(lngBoardIndex).Components.Item(lngComponentLoop).Side, Me.BoardTypes(lngBoardIndex).Components.Item(lngComponentLoop).Pins.Item(1).Side, Me.BoardTypes(lngBoardIndex).Components.Item(lngComponentLoop).Pins.Item(1).Technology)
                        Case BoardSides.SOLRAZOTop
                            lngTopSideComponentCount = lngTopSideComponentCount + 1
                        Case BoardSides.SOLRAZOBottom
                            lngBottomSideComponentCount = lngBottomSideComponentCount + 1
                        Case BoardSides.SOLRAZOBoth
                    End Select
                Next lngComponentLoop
                sngLastXLoc = 0
                sngLastYLoc = 0
                ' Top-probed components of the selected board type get sequences 1 to the top
                ' count.
                For lngTotalPoints = 1 To lngTopSideComponentCount
                    sngClosestDistance = 9999999
                    sngOriginClosestDistance = 9999999
                    lngClosePoint = 0
                    For lngComponentLoop = 1 To Me.BoardTypes(lngBoardIndex).Components.Count
                        If Me.BoardTypes(lngBoardIndex).Components.Item(lngComponentLoop).OptomizeSequence = 0 Then
                            strODBSide = ""
                            Select Case Me.SideToProbe(Me.BoardTypes(lngBoardIndex).Components.Item(lngComponentLoop).Side, Me.BoardTypes(lngBoardIndex).Components.Item(lngComponentLoop).Pins.Item(1).Side, Me.BoardTypes(lngBoardIndex).Components.Item(lngComponentLoop).Pins.Item(1).Technology)
                                Case BoardSides.SOLRAZOTop
                                    strODBSide = "TOP"
                                Case BoardSides.SOLRAZOBottom
                                    strODBSide = "BOTTOM"
                                Case BoardSides.SOLRAZOBoth
                            End Select
                            If strODBSide = "TOP" Then
                                sngXLoc = ConvertXPosition(GetStringValue(Me.BoardTypes(lngBoardIndex).Components.Item(lngComponentLoop).Pins.Item(1).XLoc), Me.UnitOfMeasure, False, Me.PanelSizeX)
                                sngYLoc = ConvertYPosition(GetStringValue(Me.BoardTypes(lngBoardIndex).Components.Item(lngComponentLoop).Pins.Item(1).YLoc), Me.UnitOfMeasure, Me.PanelSizeY)
                                sngDistance = DistancePointToPoint(sngLastXLoc, sngLastYLoc, sngXLoc, sngYLoc)
                                sngOriginDistance = DistancePointToPoint(0, 0, sngXLoc, sngYLoc)
                                If sngOriginDistance < sngOriginClosestDistance Then
                                    sngClosestDistance = sngDistance
                                    sngOriginClosestDistance = sngOriginDistance
                                    lngClosePoint = lngComponentLoop
                                    sngLastXLoc = sngXLoc
                                    sngLastYLoc = sngYLoc
                                ElseIf sngOriginDistance = sngOriginClosestDistance Then
                                    If sngDistance < sngClosestDistance Then
                                        sngClosestDistance = sngDistance
                                        sngOriginClosestDistance = sngOriginDistance
                                        lngClosePoint = lngComponentLoop
                                        sngLastXLoc = sngXLoc
                                        sngLastYLoc = sngYLoc
                                    End If
                                End If
                            End If
                        End If
                    Next lngComponentLoop
                    ' The pass number becomes the sequence and excludes the component from later
                    ' passes.
                    If lngClosePoint > 0 Then Me.BoardTypes(lngBoardIndex).Components.Item(lngClosePoint).OptomizeSequence = lngTotalPoints
                Next lngTotalPoints
                ' The reference point returns to the origin before the bottom-side passes.
                sngLastXLoc = 0
                sngLastYLoc = 0
                For lngTotalPoints = 1 To lngBottomSideComponentCount
                    sngClosestDistance = 9999999
                    sngOriginClosestDistance = 9999999
                    lngClosePoint = 0
                    For lngComponentLoop = 1 To Me.BoardTypes(lngBoardIndex).Components.Count
                        If Me.BoardTypes(lngBoardIndex).Components.Item(lngComponentLoop).OptomizeSequence = 0 Then
                            strODBSide = ""
                            Select Case Me.SideToProbe(Me.BoardTypes(lngBoardIndex).Components.Item(lngComponentLoop).Side, Me.BoardTypes(lngBoardIndex).Components.Item(lngComponentLoop).Pins.Item(1).Side, Me.BoardTypes(lngBoardIndex).Components.Item(lngComponentLoop).Pins.Item(1).Technology)
                                Case BoardSides.SOLRAZOTop
                                    strODBSide = "TOP"
                                Case BoardSides.SOLRAZOBottom
                                    strODBSide = "BOTTOM"
                                Case BoardSides.SOLRAZOBoth
                            End Select
                            If strODBSide = "BOTTOM" Then
                                sngXLoc = ConvertXPosition(GetStringValue(Me.BoardTypes(lngBoardIndex).Components.Item(lngComponentLoop).Pins.Item(1).XLoc), Me.UnitOfMeasure, True, Me.PanelSizeX)
                                sngYLoc = ConvertYPosition(GetStringValue(Me.BoardTypes(lngBoardIndex).Components.Item(lngComponentLoop).Pins.Item(1).YLoc), Me.UnitOfMeasure, Me.PanelSizeY)
                                sngDistance = DistancePointToPoint(sngLastXLoc, sngLastYLoc, sngXLoc, sngYLoc)
                                sngOriginDistance = DistancePointToPoint(0, 0, sngXLoc, sngYLoc)
                                If sngOriginDistance < sngOriginClosestDistance Then
                                    sngClosestDistance = sngDistance
                                    sngOriginClosestDistance = sngOriginDistance
                                    lngClosePoint = lngComponentLoop
                                    sngLastXLoc = sngXLoc
                                    sngLastYLoc = sngYLoc
                                ElseIf sngOriginDistance = sngOriginClosestDistance Then
                                    If sngDistance < sngClosestDistance Then
                                        sngClosestDistance = sngDistance
                                        sngOriginClosestDistance = sngOriginDistance
                                        lngClosePoint = lngComponentLoop
                                        sngLastXLoc = sngXLoc
                                        sngLastYLoc = sngYLoc
                                    End If
                                End If
                            End If
                        End If
                    Next lngComponentLoop
                    ' Bottom-side sequences continue after the top count, as in the all-boards
                    ' branch.
                    If lngClosePoint > 0 Then Me.BoardTypes(lngBoardIndex).Components.Item(lngClosePoint).OptomizeSequence = lngTopSideComponentCount + lngTotalPoints
                Next lngTotalPoints
            End If
        End If
        ' Restores the normal cursor once every side of every processed board has been numbered.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Function
' The user sees DisplayError and the caller gets False. Sequences already assigned before the
' error stay in place.
ErrorHandler:
        Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Optimize Components")
        OptomizeComponents = False
    End Function
    ''' <summary>
    ''' Numbers TopNets from 1 to their count and, independently, BottomNets from 1 to theirs. It
    ''' uses each net's stored XLocation and YLocation with no unit or panel conversion, and writes
    ''' one progress line to lbResults per pass. Returns True unless a runtime error reaches the
    ''' handler.
    ''' </summary>
    Public Function OptomizeNets(ByRef tsTopLog As Scripting.TextStream, ByRef tsBottomLog As Scripting.TextStream, ByVal lbResults As System.Windows.Forms.ListBox) As Boolean
        Dim lngClosePoint As Short
        Dim sngDistance, sngOriginDistance, sngClosestDistance, sngOriginClosestDistance As Double
        Dim sngLastXLoc, sngLastYLoc, sngXLoc, sngYLoc As Double
        Dim objObject As SOLRAZONet
        Dim lngNetLoop, lngFeatureLoop As Short
        On Error GoTo ErrorHandler
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' Set first so the normal exit reports success; only the error handler turns it to False.
        OptomizeNets = True
        ' The tie-break reference starts at the origin for the top nets and again for the bottom
        ' nets.
        sngLastXLoc = 0
        sngLastYLoc = 0
        For lngNetLoop = 1 To Me.TopNets.Count
            ' Reset every pass so the first unsequenced net seen becomes the current best.
            sngClosestDistance = 9999999
            sngOriginClosestDistance = 9999999
            ' The message names the net at the pass index, which need not be the net this pass
            ' selects.
            lbResults.Items.Add("Optimizing Top Net: " & Me.TopNets.Item(lngNetLoop).NetName)
            ' The row index comes from ResultsObject's item count, so the highlight lands on the
            ' newest message when lbResults is that same list.
            lbResults.SelectedIndex = Me.ResultsObject.Items.Count - 1
            ' Repaints the list inside the long-running loop so progress shows before the function
            ' returns.
            lbResults.Refresh()
            ' Every pass scans all top nets; nets with a non-zero OptomizeSequence are skipped, so
            ' nets are expected to start at 0.
            For lngFeatureLoop = 1 To Me.TopNets.Count
                objObject = Me.TopNets.Item(lngFeatureLoop)
                If objObject.OptomizeSequence = 0 Then
                    sngXLoc = objObject.XLocation
                    sngYLoc = objObject.YLocation
                    sngDistance = DistancePointToPoint(sngLastXLoc, sngLastYLoc, sngXLoc, sngYLoc)
                    sngOriginDistance = DistancePointToPoint(0, 0, sngXLoc, sngYLoc)
                    ' The same greedy rule as for components: the smallest distance from (0,0)
                    ' wins, and exact ties go to the net nearer the reference point.
                    If sngOriginDistance < sngOriginClosestDistance Then
                        sngClosestDistance = sngDistance
                        sngOriginClosestDistance = sngOriginDistance
                        lngClosePoint = lngFeatureLoop
                        sngLastXLoc = sngXLoc
                        sngLastYLoc = sngYLoc
                    ElseIf sngOriginDistance = sngOriginClosestDistance Then
                        If sngDistance < sngClosestDistance Then
                            sngClosestDistance = sngDistance
                            sngOriginClosestDistance = sngOriginDistance
                            lngClosePoint = lngFeatureLoop
                            sngLastXLoc = sngXLoc
                            sngLastYLoc = sngYLoc
                        End If
                    End If
                End If
            Next lngFeatureLoop
            ' Stamps the pass number and takes the net out of later scans. For three nets at
            ' origin distances 2, 7 and 4, the sequences become 1, 3 and 2.
            Me.TopNets.Item(lngClosePoint).OptomizeSequence = lngNetLoop
        Next lngNetLoop
        sngLastXLoc = 0
        sngLastYLoc = 0
        ' Bottom nets are numbered from 1 on their own, not offset by the top net count.
        For lngNetLoop = 1 To Me.BottomNets.Count
            sngClosestDistance = 9999999
            sngOriginClosestDistance = 9999999
            lbResults.Items.Add("Optimizing Bottom Net: " & Me.BottomNets.Item(lngNetLoop).NetName)
            lbResults.SelectedIndex = Me.ResultsObject.Items.Count - 1
            lbResults.Refresh()
            ' Scans all bottom nets each pass, skipping those already holding a sequence.
            For lngFeatureLoop = 1 To Me.BottomNets.Count
                objObject = Me.BottomNets.Item(lngFeatureLoop)
                If objObject.OptomizeSequence = 0 Then
                    sngXLoc = objObject.XLocation
                    sngYLoc = objObject.YLocation
                    sngDistance = DistancePointToPoint(sngLastXLoc, sngLastYLoc, sngXLoc, sngYLoc)
                    sngOriginDistance = DistancePointToPoint(0, 0, sngXLoc, sngYLoc)
                    ' Ascending origin distance decides the order; the reference point only
                    ' settles exact ties.
                    If sngOriginDistance < sngOriginClosestDistance Then
                        sngClosestDistance = sngDistance
                        sngOriginClosestDistance = sngOriginDistance
                        lngClosePoint = lngFeatureLoop
                        sngLastXLoc = sngXLoc
                        sngLastYLoc = sngYLoc
                    ElseIf sngOriginDistance = sngOriginClosestDistance Then
                        If sngDistance < sngClosestDistance Then
                            sngClosestDistance = sngDistance
                            sngOriginClosestDistance = sngOriginDistance
                            lngClosePoint = lngFeatureLoop
                            sngLastXLoc = sngXLoc
                            sngLastYLoc = sngYLoc
                        End If
                    End If
                End If
            Next lngFeatureLoop
            ' objObject holds the selected bottom net, and its sequence is set through it.
            objObject = Me.BottomNets.Item(lngClosePoint)
            objObject.OptomizeSequence = lngNetLoop
        Next lngNetLoop
        ' Restores the normal cursor after both net lists are numbered.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Function
' Any runtime error in either net loop lands here; numbering done before the error is kept and the
' caller gets False.
ErrorHandler:
        Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Optimize Nets")
        OptomizeNets = False
    End Function
End Class
