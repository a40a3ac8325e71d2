Option Strict Off
Option Explicit On
Partial Friend Class SOLRAZOFile

    ''' <summary>
    ''' Every property in this class uses the same pattern: On Error sends any failure to
    ''' DisplayError with a label naming the property and whether it was a get or a set. A failed
    ''' getter then returns its type's default value (0, False or Nothing), because the property's
    ''' return variable was never assigned.
    ''' </summary>
    Public Property ExportSide() As Short
        Get
            On Error GoTo ErrHandler

            ' The value comes back exactly as it was stored; no side value is checked against the
            ' BoardSides enumeration here.
            ExportSide = mvarExportSide

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Export Side")
        End Get
        Set(ByVal Value As Short)
            On Error GoTo ErrHandler

            ' Any Short is accepted with no range check, so callers must pass only values that the
            ' export code understands.
            mvarExportSide = Value

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Export Side")
        End Set
    End Property

    ''' <summary>
    ''' A Short setting that is stored and returned unchanged; neither optimizing method below reads
    ''' it.
    ''' </summary>
    Public Property ExportOneNode() As Short
        Get
            On Error GoTo ErrHandler

            ExportOneNode = mvarExportOneNode

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Export One Node")
        End Get
        Set(ByVal Value As Short)
            On Error GoTo ErrHandler

            ' The value is stored as given, with no range check and no link to the ExportSide
            ' value.
            mvarExportOneNode = Value

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Export One Node")
        End Set
    End Property

    ''' <summary>
    ''' A plain string store; Nothing and empty strings are kept as they are, with no trimming and
    ''' no check against the Boards collection.
    ''' </summary>
    Public Property ExportBoardRefDes() As String
        Get
            On Error GoTo ErrHandler

            ExportBoardRefDes = mvarExportBoardRefDes

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Export Board Ref Des")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrHandler

            mvarExportBoardRefDes = Value

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Export Board Ref Des")
        End Set
    End Property

    ''' <summary>
    ''' A plain string store; the board-type matching in OptomizeComponents compares Boards entries
    ''' with BoardTypes and does not use this value.
    ''' </summary>
    Public Property ExportBoardType() As String
        Get
            On Error GoTo ErrHandler

            ExportBoardType = mvarExportBoardType

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Export Board Type")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrHandler

            mvarExportBoardType = Value

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Export Board Type")
        End Set
    End Property

    ''' <summary>
    ''' A plain string store for an export record identifier; nothing here parses or validates it.
    ''' </summary>
    Public Property ExportRecordID() As String
        Get
            On Error GoTo ErrHandler

            ExportRecordID = mvarExportRecordID

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Export Record ID")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrHandler

            mvarExportRecordID = Value

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Export Record ID")
        End Set
    End Property

    ''' <summary>
    ''' The collection of boards on the panel. OptomizeComponents walks it by 1-based index, and
    ''' each board's BoardType is matched against a BoardID in BoardTypes.
    ''' </summary>
    Public Property Boards() As Boards
        Get
            On Error GoTo ErrHandler

            ' Creating the collection on first read lets callers use Boards.Count and Boards.Item
            ' at once, as OptomizeComponents does, without assigning a collection first.
            If mvarBoards Is Nothing Then
                mvarBoards = New Boards
            End If

            Boards = mvarBoards

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Boards")
        End Get
        Set(ByVal Value As Boards)
            On Error GoTo ErrHandler

            ' Nothing may be assigned here; the next read of Boards then builds a new empty
            ' collection instead of returning Nothing.
            mvarBoards = Value

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Set Boards")
        End Set
    End Property

    ''' <summary>
    ''' The list box that shows progress messages. OptomizeNets writes to its own lbResults argument
    ''' but reads this list box's item count, so this property must be set before that method runs.
    ''' </summary>
    Public Property ResultsObject() As System.Windows.Forms.ListBox
        Get
            On Error GoTo ErrHandler

            ' CType turns the stored Object back into a ListBox; a field holding Nothing gives
            ' Nothing.
            ResultsObject = CType(mvarResultsObject, System.Windows.Forms.ListBox)

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Results Object")
        End Get
        Set(ByVal Value As System.Windows.Forms.ListBox)
            On Error GoTo ErrHandler

            ' The setter takes only a ListBox, which is what keeps the cast in the getter valid.
            mvarResultsObject = Value

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Set Results Object")
        End Set
    End Property

    ''' <summary>
    ''' The output type is stored as given and is not used by the optimizing methods below.
    ''' </summary>
    Public Property FileOutputType() As OutputTypes
        Get
            On Error GoTo ErrHandler

            FileOutputType = mvarFileOutputType

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get File Output Type")
        End Get
        Set(ByVal Value As OutputTypes)
            On Error GoTo ErrHandler

            mvarFileOutputType = Value

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let File Output Type")
        End Set
    End Property

    ''' <summary>
    ''' The path is stored as text only; the class does not open it, check that it exists or
    ''' normalise it.
    ''' </summary>
    Public Property ScanResultsFilePath() As String
        Get
            On Error GoTo ErrHandler

            ScanResultsFilePath = mvarScanResultsFilePath

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Scan Results File Path")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrHandler

            mvarScanResultsFilePath = Value

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Scan Results File Path")
        End Set
    End Property

    ''' <summary>
    ''' The path is stored as text only, in the same way as ScanResultsFilePath, with no check on
    ''' the file.
    ''' </summary>
    Public Property PreScanResultsFilePath() As String
        Get
            On Error GoTo ErrHandler

            PreScanResultsFilePath = mvarPreScanResultsFilePath

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Pre Scan Results File Path")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrHandler

            mvarPreScanResultsFilePath = Value

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Pre Scan Results File Path")
        End Set
    End Property

    ''' <summary>
    ''' A record tally stored as given; negative or stale values are not rejected.
    ''' </summary>
    Public Property ViaRecordCount() As Integer
        Get
            On Error GoTo ErrHandler

            ViaRecordCount = mvarViaRecordCount

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Via Record Count")
        End Get
        Set(ByVal Value As Integer)
            On Error GoTo ErrHandler

            mvarViaRecordCount = Value

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Via Record Count")
        End Set

    End Property

    ''' <summary>
    ''' Stored as given; nothing checks that the string follows the reference-designator-and-number
    ''' form that the field's note describes.
    ''' </summary>
    Public Property AlignPin2() As String
        Get
            On Error GoTo ErrHandler

            AlignPin2 = mvarAlignPin2

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Align Pin 2")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrHandler

            mvarAlignPin2 = Value

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Align Pin 2")
        End Set
    End Property

    ''' <summary>
    ''' Stored as given, like AlignPin2; neither this class's setters nor the optimizing methods
    ''' parse the pin reference.
    ''' </summary>
    Public Property AlignPin1() As String
        Get
            On Error GoTo ErrHandler

            AlignPin1 = mvarAlignPin1

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Align Pin 1")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrHandler

            mvarAlignPin1 = Value

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Align Pin 1")
        End Set
    End Property

    ''' <summary>
    ''' The three per-side counts and TotalFeatures are separate fields, so a caller that changes
    ''' one must update the others itself.
    ''' </summary>
    Public Property BothSideFeatureCount() As Integer
        Get
            On Error GoTo ErrHandler

            BothSideFeatureCount = mvarBothSideFeatureCount

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Both Side Feature Count")
        End Get
        Set(ByVal Value As Integer)
            On Error GoTo ErrHandler

            mvarBothSideFeatureCount = Value

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Both Side Feature Count")
        End Set
    End Property

    Public Property TopSideFeatureCount() As Integer
        Get
            On Error GoTo ErrHandler

            TopSideFeatureCount = mvarTopSideFeatureCount

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Top Side Feature Count")
        End Get
        Set(ByVal Value As Integer)
            On Error GoTo ErrHandler

            mvarTopSideFeatureCount = Value

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Top Side Feature Count")
        End Set
    End Property

    Public Property BottomSideFeatureCount() As Integer
        Get
            On Error GoTo ErrHandler

            BottomSideFeatureCount = mvarBottomSideFeatureCount

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Bottom Side Feature Count")
        End Get
        Set(ByVal Value As Integer)
            On Error GoTo ErrHandler

            mvarBottomSideFeatureCount = Value

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Bottom Side Feature Count")
        End Set
    End Property

    ''' <summary>
    ''' A count set from outside; it is not recomputed from the three side counts.
    ''' </summary>
    Public Property TotalFeatures() As Integer
        Get
            On Error GoTo ErrHandler

            TotalFeatures = mvarTotalFeatures

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Total Features")
        End Get
        Set(ByVal Value As Integer)
            On Error GoTo ErrHandler

            mvarTotalFeatures = Value

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Total Features")
        End Set

    End Property

    ''' <summary>
    ''' Probe record tally with no validation; negative values are stored as given.
    ''' </summary>
    Public Property ProbeRecordCount() As Integer
        Get
            On Error GoTo ErrHandler

            ProbeRecordCount = mvarProbeRecordCount

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Probe Record Count")
        End Get
        Set(ByVal Value As Integer)
            On Error GoTo ErrHandler

            mvarProbeRecordCount = Value

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Probe Record Count")
        End Set

    End Property

    ''' <summary>
    ''' Fiducial record tally, stored and returned unchanged.
    ''' </summary>
    Public Property FiducialRecordCount() As Integer
        Get
            On Error GoTo ErrHandler

            FiducialRecordCount = mvarFiducialRecordCount

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Fiducial Record Count")
        End Get
        Set(ByVal Value As Integer)
            On Error GoTo ErrHandler

            mvarFiducialRecordCount = Value

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Fiducial Record Count")
        End Set
    End Property

    ''' <summary>
    ''' Test point record tally, stored and returned unchanged.
    ''' </summary>
    Public Property TestPointRecordCount() As Integer
        Get
            On Error GoTo ErrHandler

            TestPointRecordCount = mvarTestPointRecordCount

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Test Point Record Count")
        End Get
        Set(ByVal Value As Integer)
            On Error GoTo ErrHandler

            mvarTestPointRecordCount = Value

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Test Point Record Count")
        End Set
    End Property

    ''' <summary>
    ''' Pin record tally, stored and returned unchanged; it is not checked against the pins held by
    ''' the components.
    ''' </summary>
    Public Property PinRecordCount() As Integer
        Get
            On Error GoTo ErrHandler

            PinRecordCount = mvarPinRecordCount

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Pin Record Count")
        End Get
        Set(ByVal Value As Integer)
            On Error GoTo ErrHandler

            mvarPinRecordCount = Value

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Pin Record Count")
        End Set
    End Property

    ''' <summary>
    ''' Component record tally; the optimizer counts components from BoardTypes itself and does not
    ''' use this value.
    ''' </summary>
    Public Property ComponentRecordCount() As Integer
        Get
            On Error GoTo ErrHandler

            ComponentRecordCount = mvarComponentRecordCount

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Component Record Count")
        End Get
        Set(ByVal Value As Integer)
            On Error GoTo ErrHandler

            mvarComponentRecordCount = Value

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Component Record Count")
        End Set
    End Property

    ''' <summary>
    ''' Board record tally; it is not compared with Boards.Count.
    ''' </summary>
    Public Property BoardRecordCount() As Integer
        Get
            On Error GoTo ErrHandler

            BoardRecordCount = mvarBoardRecordCount

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Board Record Count")
        End Get
        Set(ByVal Value As Integer)
            On Error GoTo ErrHandler

            mvarBoardRecordCount = Value

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Board Record Count")
        End Set
    End Property

    'Used to hold the path to the input file
    Public Property FilePath() As String
        Get
            ' The stored path is returned exactly as it was set, including Nothing if it was never
            ' set.
            On Error GoTo ErrHandler

            FilePath = mvarFilePath

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get File Path")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrHandler

            mvarFilePath = Value

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let File Path")
        End Set
    End Property

    'Used to set or retreive if the tester is a two headed prober
    Public Property TwoHeadedProber() As Boolean
        Get
            On Error GoTo ErrHandler

            TwoHeadedProber = mvarTwoHeadedProber

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Two Headed Prober")
        End Get
        Set(ByVal Value As Boolean)
            On Error GoTo ErrHandler

            ' A plain flag store; the optimizing methods below do not consult it.
            mvarTwoHeadedProber = Value

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Two Headed Prober")
        End Set
    End Property

    'Used to set or retreive wether this file is configured for a common lead
    Public Property CommonLead() As Boolean
        Get
            On Error GoTo ErrHandler

            CommonLead = mvarCommonLead

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Common Lead")
        End Get
        Set(ByVal Value As Boolean)
            On Error GoTo ErrHandler

            ' The flag is stored without checking that CommonNet holds a net name.
            mvarCommonLead = Value

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Common Lead")
        End Set
    End Property

    'Used to set or retreive the common lead net
    Public Property CommonNet() As String
        Get
            On Error GoTo ErrHandler

            CommonNet = mvarCommonNet

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Common Net")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrHandler

            ' The net name is stored as given, whatever the CommonLead flag is.
            mvarCommonNet = Value

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let File Path")
        End Set
    End Property

    'Used to set or retreive if the file is pin to pin or board to panel directed
    Public Property PinToPin() As Boolean
        Get
            On Error GoTo ErrHandler

            PinToPin = mvarPinToPin

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Pin To Pin")
        End Get
        Set(ByVal Value As Boolean)
            On Error GoTo ErrHandler

            ' A plain flag; False means board-to-panel directed, according to the field's note.
            mvarPinToPin = Value

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Pin To Pin")
        End Set
    End Property

    'Used to set or retreive if the file is tested to ground
    Public Property PinToGround() As Boolean
        Get
            On Error GoTo ErrHandler

            PinToGround = mvarPinToGround

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Pin To Ground")
        End Get
        Set(ByVal Value As Boolean)
            On Error GoTo ErrHandler

            ' A plain flag, stored without affecting PinToPin.
            mvarPinToGround = Value

            Exit Property
ErrHandler:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Pin To Ground")
        End Set
    End Property

    ' --------------------------------------------------------------------
    ' Subroutine     : OptomizeComponents
    ' Created        : 1/20/2005
    ' Purpose        : Set the probing sequence of the components
    ' --------------------------------------------------------------------
    Public Function OptomizeComponents(ByRef tsTopLog As Scripting.TextStream, ByRef tsBottomLog As Scripting.TextStream) As Boolean
        ' Gives every component a probing sequence number in OptomizeSequence, working by board
        ' type. Each component's first pin decides both its side, through SideToProbe, and its
        ' position. Top components are numbered first: each pass picks the unsequenced component
        ' whose B value (from DistancePointToPoint to 0,0) is smallest. Bottom components then
        ' continue the numbering after the top count. Components that already have a nonzero
        ' sequence are skipped, so OptomizeSequence must be 0 for any component that is to be
        ' ordered.
        Dim I_Comp As Short
        Dim I_Comp2 As Short
        Dim iTopCount As Short
        Dim iBottomCount As Short
        Dim dblASquared As Double
        Dim dblBSquared As Double
        Dim dblA As Double
        Dim dblB As Double
        Dim lPreviousXLoc As Double
        Dim lPreviousYLoc As Double
        ' sSide is cleared before each SideToProbe call and set only when it returns top or bottom,
        ' so an SOLRAZOBoth or SOLRAZONone component competes on neither side.
        Dim sSide As String = ""
        Dim dblCurrentXLoc As Double
        Dim dblCurrentYLoc As Double
        Dim iTopLoop As Short
        Dim iBottomLoop As Short
        Dim I_Board As Short
        Dim I_BoardType As Short

        On Error GoTo ErrHandler

        ' The function starts as True and becomes False only in the error handler.
        OptomizeComponents = True

        ' The wait cursor stays up for the whole ordering and is reset to Default on the normal
        ' exit.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        'determine how many top probes we'll need
        If ExportBoardNumber = -1 Then 'we are exporting whole panel
            ' An ExportBoardNumber of -1 means the whole panel: every board in Boards is handled
            ' in turn, through its board type.
            For I_Board = 1 To Boards.Count
                ' This is a linear search for the board type whose BoardID matches the board's
                ' BoardType. If there is no match, the For loop ends with I_BoardType equal to
                ' BoardTypes.Count + 1.
                For I_BoardType = 1 To BoardTypes.Count
                    If Boards.Item(I_Board).BoardType = BoardTypes.Item(I_BoardType).BoardID Then Exit For
                Next I_BoardType
                ' This guard skips boards whose type was not found, so BoardTypes.Item is never
                ' indexed past its end.
                If I_BoardType <= BoardTypes.Count Then
                    iTopCount = 0
                    iBottomCount = 0
                    ' The counting pass decides how many top and bottom selection passes will run.
                    ' SOLRAZOBoth results are counted on neither side, so those components are never
                    ' given a sequence.
                    For I_Comp = 1 To BoardTypes.Item(I_BoardType).Components.Count
                        Select Case SideToProbe(BoardTypes.Item(I_BoardType).Components.Item(I_Comp).Side, BoardTypes.Item(I_BoardType).Components.Item(I_Comp).Pins.Item(1).Side, BoardTypes.Item(I_BoardType).Components.Item(I_Comp).Pins.Item(1).Technology)
                            Case SOLRAZOFile.BoardSides.SOLRAZOTop
                                iTopCount = iTopCount + 1
                            Case SOLRAZOFile.BoardSides.SOLRAZOBottom
                                iBottomCount = iBottomCount + 1
                            Case SOLRAZOFile.BoardSides.SOLRAZOBoth
                                'System never uses 
                        End Select
                    Next I_Comp
                    ' The previous point starts at the origin, so the first tie-break for each
                    ' side measures A from 0,0.
                    lPreviousXLoc = 0
                    lPreviousYLoc = 0
                    'For each top probe, run through the list of components and find the next closest component
                    '   Add it to the optomize list by setting the sequence number in the SOLRAZO Component Type list
                    For iTopLoop = 1 To iTopCount
                        ' The value 9999999 acts as the starting best for A and B. The first
                        ' candidate whose B is below it becomes the current choice.
                        I_Comp2 = 0
                        dblASquared = 9999999
                        dblBSquared = 9999999
                        'run through the comp list
                        For I_Comp = 1 To BoardTypes.Item(I_BoardType).Components.Count
                            'if the component hasn't been optomized yet
                            If BoardTypes.Item(I_BoardType).Components.Item(I_Comp).OptomizeSequence = 0 Then
                                'Must be a top component
                                sSide = ""
                                Select Case SideToProbe(BoardTypes.Item(I_BoardType).Components.Item(I_Comp).Side, BoardTypes.Item(I_BoardType).Components.Item(I_Comp).Pins.Item(1).Side, BoardTypes.Item(I_BoardType).Components.Item(I_Comp).Pins.Item(1).Technology)
                                    ' The component's side, pin 1's side and pin 1's technology
                                    ' together choose the side to probe. This is the same
                                    ' SideToProbe call that was used in the counting pass.
                                    Case SOLRAZOFile.BoardSides.SOLRAZOTop
                                        sSide = "TOP"
                                    Case SOLRAZOFile.BoardSides.SOLRAZOBottom
                                        sSide = "BOTTOM"
                                    Case SOLRAZOFile.BoardSides.SOLRAZOBoth
                                        'System never uses 
                                End Select
                                ' Only top components compete in this pass; bottom components keep
                                ' a sequence of 0 until the bottom pass.
                                If sSide = "TOP" Then
                                    'get the this XY from the pin
                                    dblCurrentXLoc = ConvertXPosition(GetStringValue(BoardTypes.Item(I_BoardType).Components.Item(I_Comp).Pins.Item(1).XLoc), UnitOfMeasure, False, PanelSizeX, 0, 0, 0)
                                    ' The top X conversion passes False as its third argument, and
                                    ' the bottom pass passes True. The Y conversion call is the
                                    ' same for both sides.
                                    dblCurrentYLoc = ConvertYPosition(GetStringValue(BoardTypes.Item(I_BoardType).Components.Item(I_Comp).Pins.Item(1).YLoc), UnitOfMeasure, PanelSizeY, 0, 0, 0)
                                    'A is the distance between this XY and the last XY
                                    dblA = DistancePointToPoint(lPreviousXLoc, lPreviousYLoc, dblCurrentXLoc, dblCurrentYLoc)
                                    'B is the distance from 0,0 to this XY
                                    dblB = DistancePointToPoint(0, 0, dblCurrentXLoc, dblCurrentYLoc)
                                    'look for the point closest to 0,0.
                                    If dblB < dblBSquared Then
                                        ' Taking a strictly smaller B makes the pass favour the
                                        ' component nearest the origin. The previous point moves
                                        ' to each newly accepted candidate.
                                        dblASquared = dblA
                                        dblBSquared = dblB
                                        I_Comp2 = I_Comp
                                        'reassign lPreviousXloc
                                        lPreviousXLoc = dblCurrentXLoc
                                        lPreviousYLoc = dblCurrentYLoc
                                    'if B is equal to the current closest,
                                    'set the new point based on the closest from the last point
                                    ElseIf dblB = dblBSquared Then
                                        ' Tie-break: for equal B values, the candidate with the
                                        ' smaller A wins. For example, with B values 12, 7 and 7
                                        ' in list order, 12 is taken first and then replaced by
                                        ' the first 7. The second 7 wins only if its A, measured
                                        ' from the first 7's position, is below the first 7's A.
                                        If dblA < dblASquared Then
                                            dblASquared = dblA
                                            dblBSquared = dblB
                                            I_Comp2 = I_Comp
                                            'reassign lPreviousXloc
                                            lPreviousXLoc = dblCurrentXLoc
                                            lPreviousYLoc = dblCurrentYLoc
                                        End If
                                    End If
                                End If
                            End If
                        Next I_Comp
                        'assign a sequence in the optomize list
                        If I_Comp2 > 0 Then BoardTypes.Item(I_BoardType).Components.Item(I_Comp2).OptomizeSequence = iTopLoop
                    Next iTopLoop
                    ' Resetting to the origin keeps the bottom ordering from starting at the last
                    ' top component's position.
                    lPreviousXLoc = 0
                    lPreviousYLoc = 0 'reset
                    'For each bottom probe, run through the list of components and find the next closest component
                    '   Add it to the optomize list by setting the sequence number in the SOLRAZO Component Type list
                    For iBottomLoop = 1 To iBottomCount
                        ' The best values are reset so that candidates from the previous pass
                        ' cannot carry over into this one.
                        I_Comp2 = 0
                        dblASquared = 9999999
                        dblBSquared = 9999999
                        ' Each bottom pass rescans the whole component list, so the work grows
                        ' with the bottom count times the number of components.
                        For I_Comp = 1 To BoardTypes.Item(I_BoardType).Components.Count
                            ' Components that are already numbered, including every top component
                            ' sequenced above, are left out of the bottom search.
                            If BoardTypes.Item(I_BoardType).Components.Item(I_Comp).OptomizeSequence = 0 Then
                                ' The side is evaluated again here rather than being kept from the
                                ' counting pass.
                                sSide = ""
                                Select Case SideToProbe(BoardTypes.Item(I_BoardType).Components.Item(I_Comp).Side, BoardTypes.Item(I_BoardType).Components.Item(I_Comp).Pins.Item(1).Side, BoardTypes.Item(I_BoardType).Components.Item(I_Comp).Pins.Item(1).Technology)
                                    Case SOLRAZOFile.BoardSides.SOLRAZOTop
                                        sSide = "TOP"
                                    Case SOLRAZOFile.BoardSides.SOLRAZOBottom
                                        sSide = "BOTTOM"
                                    Case SOLRAZOFile.BoardSides.SOLRAZOBoth
                                        'System never uses 
                                End Select
                                ' Only bottom components compete in this pass.
                                If sSide = "BOTTOM" Then
                                    ' Here the X conversion passes True as its third argument,
                                    ' where the top pass passes False. This is the only difference
                                    ' between the two sides' position conversions.
                                    dblCurrentXLoc = ConvertXPosition(GetStringValue(BoardTypes.Item(I_BoardType).Components.Item(I_Comp).Pins.Item(1).XLoc), UnitOfMeasure, True, PanelSizeX, 0, 0, 0)
                                    dblCurrentYLoc = ConvertYPosition(GetStringValue(BoardTypes.Item(I_BoardType).Components.Item(I_Comp).Pins.Item(1).YLoc), UnitOfMeasure, PanelSizeY, 0, 0, 0)
                                    ' A is the distance from the last accepted point; it is used
                                    ' only to break ties in B.
                                    dblA = DistancePointToPoint(lPreviousXLoc, lPreviousYLoc, dblCurrentXLoc, dblCurrentYLoc)
                                    dblB = DistancePointToPoint(0, 0, dblCurrentXLoc, dblCurrentYLoc)
                                    ' Same rule as the top pass: the smallest B wins, and the
                                    ' previous point follows each accepted candidate.
                                    If dblB < dblBSquared Then
                                        dblASquared = dblA
                                        dblBSquared = dblB
                                        I_Comp2 = I_Comp
                                        'reassign lPreviousXloc
                                        lPreviousXLoc = dblCurrentXLoc
                                        lPreviousYLoc = dblCurrentYLoc
                                    ElseIf dblB = dblBSquared Then
                                        ' When B ties, the smaller A keeps or replaces the current
                                        ' choice.
                                        If dblA < dblASquared Then
                                            dblASquared = dblA
                                            dblBSquared = dblB
                                            I_Comp2 = I_Comp
                                            lPreviousXLoc = dblCurrentXLoc
                                            lPreviousYLoc = dblCurrentYLoc
                                        End If
                                    End If
                                End If
                            End If
                        Next I_Comp
                        ' Bottom numbers continue after the top ones. For example, with iTopCount
                        ' 4 and iBottomCount 2, top components get 1 to 4 and bottom components
                        ' get 5 and 6.
                        If I_Comp2 > 0 Then BoardTypes.Item(I_BoardType).Components.Item(I_Comp2).OptomizeSequence = iTopCount + iBottomLoop
                    Next iBottomLoop
                End If
            Next I_Board
        Else 'we are exporting a single board
            'Step 1 determine how many probes we will need
            For I_BoardType = 1 To BoardTypes.Count
                ' ExportBoardNumber counts from 0 while Boards counts from 1, so an
                ' ExportBoardNumber of 0 selects Boards.Item(1).
                If Boards.Item(ExportBoardNumber + 1).BoardType = BoardTypes.Item(I_BoardType).BoardID Then Exit For
            Next I_BoardType
            ' If the board's type is not found in BoardTypes, this branch makes no change and the
            ' function still returns True.
            If I_BoardType <= BoardTypes.Count Then
                ' Counts the top and bottom probes for the single board's type, in the same way as
                ' the whole-panel branch.
                For I_Comp = 1 To BoardTypes.Item(I_BoardType).Components.Count
                    Select Case SideToProbe(BoardTypes.Item(I_BoardType).Components.Item(I_Comp).Side, BoardTypes.Item(I_BoardType).Components.Item(I_Comp).Pins.Item(1).Side, BoardTypes.Item(I_BoardType).Components.Item(I_Comp).Pins.Item(1).Technology)
                        Case SOLRAZOFile.BoardSides.SOLRAZOTop
                            iTopCount = iTopCount + 1
                        Case SOLRAZOFile.BoardSides.SOLRAZOBottom
                            iBottomCount = iBottomCount + 1
                        Case SOLRAZOFile.BoardSides.SOLRAZOBoth
                            'System never uses 
                    End Select
                Next I_Comp
                ' The ordering for each side starts measuring from the origin.
                lPreviousXLoc = 0 'reset
                lPreviousYLoc = 0
                ' One pass runs for each top component counted, and each pass assigns exactly one
                ' sequence number, from 1 up to iTopCount.
                For iTopLoop = 1 To iTopCount
                    I_Comp2 = 0
                    dblASquared = 9999999
                    dblBSquared = 9999999
                    For I_Comp = 1 To BoardTypes.Item(I_BoardType).Components.Count
                        ' A sequence of 0 marks a component that is still unordered; every other
                        ' value takes it out of the search.
                        If BoardTypes.Item(I_BoardType).Components.Item(I_Comp).OptomizeSequence = 0 Then
                            sSide = ""
                            Select Case SideToProbe(BoardTypes.Item(I_BoardType).Components.Item(I_Comp).Side, BoardTypes.Item(I_BoardType).Components.Item(I_Comp).Pins.Item(1).Side, BoardTypes.Item(I_BoardType).Components.Item(I_Comp).Pins.Item(1).Technology)
                                Case SOLRAZOFile.BoardSides.SOLRAZOTop
                                    sSide = "TOP"
                                Case SOLRAZOFile.BoardSides.SOLRAZOBottom
                                    sSide = "BOTTOM"
                                Case SOLRAZOFile.BoardSides.SOLRAZOBoth
                                    'System never uses 
                            End Select
                            ' Only components resolved to the top side are considered in this
                            ' pass.
                            If sSide = "TOP" Then
                                ' False is the top-side setting of ConvertXPosition's third
                                ' argument, as in the whole-panel branch.
                                dblCurrentXLoc = ConvertXPosition(GetStringValue(BoardTypes.Item(I_BoardType).Components.Item(I_Comp).Pins.Item(1).XLoc), UnitOfMeasure, False, PanelSizeX, 0, 0, 0)
                                dblCurrentYLoc = ConvertYPosition(GetStringValue(BoardTypes.Item(I_BoardType).Components.Item(I_Comp).Pins.Item(1).YLoc), UnitOfMeasure, PanelSizeY, 0, 0, 0)
                                dblA = DistancePointToPoint(lPreviousXLoc, lPreviousYLoc, dblCurrentXLoc, dblCurrentYLoc)
                                dblB = DistancePointToPoint(0, 0, dblCurrentXLoc, dblCurrentYLoc)
                                ' The candidate nearest the origin is preferred, and its position
                                ' becomes the reference for A.
                                If dblB < dblBSquared Then
                                    dblASquared = dblA
                                    dblBSquared = dblB
                                    I_Comp2 = I_Comp
                                    'reassign lPreviousXloc
                                    lPreviousXLoc = dblCurrentXLoc
                                    lPreviousYLoc = dblCurrentYLoc
                                ElseIf dblB = dblBSquared Then
                                    ' Ties in B go to the candidate closer to the last accepted
                                    ' point.
                                    If dblA < dblASquared Then
                                        dblASquared = dblA
                                        dblBSquared = dblB
                                        I_Comp2 = I_Comp
                                        lPreviousXLoc = dblCurrentXLoc
                                        lPreviousYLoc = dblCurrentYLoc
                                    End If
                                End If
                            End If
                        End If
                    Next I_Comp
                    ' The chosen component's sequence number is the number of the pass that picked
                    ' it.
                    If I_Comp2 > 0 Then BoardTypes.Item(I_BoardType).Components.Item(I_Comp2).OptomizeSequence = iTopLoop
                Next iTopLoop
                ' The origin is again the reference point for the bottom side.
                lPreviousXLoc = 0
                lPreviousYLoc = 0 'reset
                ' One pass runs for each bottom component counted.
                For iBottomLoop = 1 To iBottomCount
                    I_Comp2 = 0
                    dblASquared = 9999999
                    dblBSquared = 9999999
                    For I_Comp = 1 To BoardTypes.Item(I_BoardType).Components.Count
                        ' Top components numbered above are already nonzero, so only bottom
                        ' candidates that are still unordered remain.
                        If BoardTypes.Item(I_BoardType).Components.Item(I_Comp).OptomizeSequence = 0 Then
                            sSide = ""
                            Select Case SideToProbe(BoardTypes.Item(I_BoardType).Components.Item(I_Comp).Side, BoardTypes.Item(I_BoardType).Components.Item(I_Comp).Pins.Item(1).Side, BoardTypes.Item(I_BoardType).Components.Item(I_Comp).Pins.Item(1).Technology)
                                Case SOLRAZOFile.BoardSides.SOLRAZOTop
                                    sSide = "TOP"
                                Case SOLRAZOFile.BoardSides.SOLRAZOBottom
                                    sSide = "BOTTOM"
                                Case SOLRAZOFile.BoardSides.SOLRAZOBoth
                                    'System never uses 
                            End Select
                            ' Only components resolved to the bottom side compete in this pass.
                            If sSide = "BOTTOM" Then
                                ' True is the bottom-side setting of ConvertXPosition's third
                                ' argument.
                                dblCurrentXLoc = ConvertXPosition(GetStringValue(BoardTypes.Item(I_BoardType).Components.Item(I_Comp).Pins.Item(1).XLoc), UnitOfMeasure, True, PanelSizeX, 0, 0, 0)
                                dblCurrentYLoc = ConvertYPosition(GetStringValue(BoardTypes.Item(I_BoardType).Components.Item(I_Comp).Pins.Item(1).YLoc), UnitOfMeasure, PanelSizeY, 0, 0, 0)
                                dblA = DistancePointToPoint(lPreviousXLoc, lPreviousYLoc, dblCurrentXLoc, dblCurrentYLoc)
                                dblB = DistancePointToPoint(0, 0, dblCurrentXLoc, dblCurrentYLoc)
                                ' The smaller B wins, as on the top side.
                                If dblB < dblBSquared Then
                                    dblASquared = dblA
                                    dblBSquared = dblB
                                    I_Comp2 = I_Comp
                                    'reassign lPreviousXloc
                                    lPreviousXLoc = dblCurrentXLoc
                                    lPreviousYLoc = dblCurrentYLoc
                                ElseIf dblB = dblBSquared Then
                                    ' For equal B values, the smaller A decides.
                                    If dblA < dblASquared Then
                                        dblASquared = dblA
                                        dblBSquared = dblB
                                        I_Comp2 = I_Comp
                                        lPreviousXLoc = dblCurrentXLoc
                                        lPreviousYLoc = dblCurrentYLoc
                                    End If
                                End If
                            End If
                        End If
                    Next I_Comp
                    ' The offset by iTopCount keeps bottom sequence numbers from repeating top
                    ' ones.
                    If I_Comp2 > 0 Then BoardTypes.Item(I_BoardType).Components.Item(I_Comp2).OptomizeSequence = iTopCount + iBottomLoop
                Next iBottomLoop
            End If
        End If

        ' Restores the normal cursor on the successful path.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        Exit Function
ErrHandler:
        ' Any error raised in the loops, including one from a collection lookup or a conversion,
        ' lands here and is reported to the user.
        DisplayError("SOLRAZO IMPORT", "SOLRAZO File Optimize Components")
        ' A False result tells the caller that the ordering may be incomplete.
        OptomizeComponents = False

    End Function

    ' --------------------------------------------------------------------
    ' Subroutine     : OptomizeNets
    ' Created        : 1/20/2005
    ' Purpose        : Set the probing sequence of the top and bottom nets
    ' --------------------------------------------------------------------
    Public Function OptomizeNets(ByRef tsTopLog As Scripting.TextStream, ByRef tsBottomLog As Scripting.TextStream, ByVal lbResults As System.Windows.Forms.ListBox) As Boolean

        ' Gives each top net, and then each bottom net, a sequence number in OptomizeSequence,
        ' using the same nearest-to-origin selection as the component ordering. It works on each
        ' net's stored XLocation and YLocation with no conversion. Top and bottom nets are
        ' numbered separately, each starting at 1. A progress line for each pass goes to
        ' lbResults.
        Dim tNet As MelneTia.SOLRAZONet
        Dim bNet As MelneTia.SOLRAZONet

        On Error GoTo ErrHandler

        ' The function starts as True and becomes False only if an error reaches the handler.
        OptomizeNets = True

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        Dim dblA As Double
        Dim dblB As Double
        Dim dblASquared As Double
        Dim dblBSquared As Double
        Dim dblCurrentXLoc As Double
        Dim dblCurrentYLoc As Double
        Dim lPreviousXLoc As Double
        Dim lPreviousYLoc As Double
        ' Counts the passes on one side; its value at each pass is the sequence number given to
        ' that pass's chosen net.
        Dim lOptCount As Integer
        ' Holds the net picked in the current pass; it is reused for the bottom side.
        Dim pTNet As MelneTia.SOLRAZONet

        Dim lpTempNet As SOLRAZONet

        ' The first tie-break on the top side measures from the origin.
        lPreviousXLoc = 0
        lPreviousYLoc = 0
        lOptCount = 0

        ' The outer loop runs once for each top net, so there are as many passes as nets. Each
        ' pass numbers at most one net.
        For Each tNet In TopNets
            'Keep track of our current optimized nets
            lOptCount = lOptCount + 1
            ' The best values are reset so that every pass starts a fresh search.
            dblASquared = 9999999
            dblBSquared = 9999999
            ' The message names the outer loop's net. The net that actually receives this pass's
            ' number is chosen by the inner scan.
            lbResults.Items.Add("Optimizing Top Net: " & tNet.NetName)
            ' The index comes from ResultsObject's item count, so ResultsObject must be set before
            ' this method is called. If it is not, the read raises an error and the method returns
            ' False.
            lbResults.SelectedIndex = ResultsObject.Items.Count - 1
            ' Refresh repaints the list box straight away so that progress shows while the loop is
            ' still running.
            lbResults.Refresh()

            ' Clearing the choice means that a pass which finds no unsequenced net assigns
            ' nothing.
            pTNet = Nothing

            ' Scans every top net on each pass and keeps only those still at 0.
            For Each lpTempNet In TopNets
                ' Nets that already have a sequence, whether from earlier passes or set before the
                ' call, are skipped.
                If lpTempNet.OptomizeSequence = 0 Then
                    ' Net positions are used as stored, unlike component positions, which go
                    ' through ConvertXPosition and ConvertYPosition.
                    dblCurrentXLoc = lpTempNet.XLocation
                    dblCurrentYLoc = lpTempNet.YLocation
                    ' A is measured from the last accepted point and B from the origin, both taken
                    ' from DistancePointToPoint.
                    dblA = DistancePointToPoint(lPreviousXLoc, lPreviousYLoc, dblCurrentXLoc, dblCurrentYLoc)
                    dblB = DistancePointToPoint(0, 0, dblCurrentXLoc, dblCurrentYLoc)
                    ' The smallest B wins, and the previous point moves to each newly accepted
                    ' net.
                    If dblB < dblBSquared Then
                        dblASquared = dblA
                        dblBSquared = dblB
                        pTNet = lpTempNet
                        lPreviousXLoc = dblCurrentXLoc
                        lPreviousYLoc = dblCurrentYLoc
                    ElseIf dblB = dblBSquared Then
                        ' For equal B values, the smaller A keeps or replaces the current choice.
                        If dblA < dblASquared Then
                            dblASquared = dblA
                            dblBSquared = dblB
                            pTNet = lpTempNet
                            lPreviousXLoc = dblCurrentXLoc
                            lPreviousYLoc = dblCurrentYLoc
                        End If
                    End If
                End If
            Next lpTempNet
            ' Edge case: if three top nets exist but one already had a sequence, the third pass
            ' finds no candidate, pTNet stays Nothing, and the number 3 goes unused.
            If Not pTNet Is Nothing Then pTNet.OptomizeSequence = lOptCount
        Next tNet

        ' Bottom nets restart from the origin and from count 0, so their sequence numbers also
        ' begin at 1 rather than continuing after the top nets.
        lPreviousXLoc = 0
        lPreviousYLoc = 0
        lOptCount = 0

        ' One pass runs for each bottom net, following the same rules as the top loop.
        For Each bNet In BottomNets
            'Keep track of our current optimized nets
            lOptCount = lOptCount + 1
            dblASquared = 9999999
            dblBSquared = 9999999
            ' The progress line names the outer loop's bottom net.
            lbResults.Items.Add("Optimizing Bottom Net: " & bNet.NetName)
            lbResults.SelectedIndex = ResultsObject.Items.Count - 1
            lbResults.Refresh()

            ' Without this reset, a pass that finds no candidate would give the previous pass's
            ' net a second number.
            pTNet = Nothing

            ' The scan is limited to BottomNets, so top and bottom orderings never mix.
            For Each lpTempNet In BottomNets
                ' Only nets with sequence 0 are candidates.
                If lpTempNet.OptomizeSequence = 0 Then
                    dblCurrentXLoc = lpTempNet.XLocation
                    dblCurrentYLoc = lpTempNet.YLocation
                    dblA = DistancePointToPoint(lPreviousXLoc, lPreviousYLoc, dblCurrentXLoc, dblCurrentYLoc)
                    dblB = DistancePointToPoint(0, 0, dblCurrentXLoc, dblCurrentYLoc)
                    ' The bottom net nearest the origin wins.
                    If dblB < dblBSquared Then
                        dblASquared = dblA
                        dblBSquared = dblB
                        pTNet = lpTempNet
                        lPreviousXLoc = dblCurrentXLoc
                        lPreviousYLoc = dblCurrentYLoc
                    ElseIf dblB = dblBSquared Then
                        ' Ties go to the net closer to the last accepted point.
                        If dblA < dblASquared Then
                            dblASquared = dblA
                            dblBSquared = dblB
                            pTNet = lpTempNet
                            lPreviousXLoc = dblCurrentXLoc
                            lPreviousYLoc = dblCurrentYLoc
                        End If
                    End If
                End If
            Next lpTempNet
            ' The chosen net takes this pass's count; if there is no candidate, nothing is
            ' assigned.
            If Not pTNet Is Nothing Then pTNet.OptomizeSequence = lOptCount
        Next bNet

        ' Restores the normal cursor on the successful path.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        Exit Function
ErrHandler:
        ' Errors from either loop, or from the list box calls, are reported here.
        DisplayError("SOLRAZO IMPORT", "SOLRAZO File Optimize Nets")
        ' The False result tells the caller that the net ordering did not finish.
        OptomizeNets = False

    End Function
End Class
