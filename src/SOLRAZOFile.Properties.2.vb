' Holds the settings and data for one SOLRAZO board file in a single object, with each value kept
' in its own backing field. These values include paths, names, panel sizes, alignment points,
' export flags and net, hole, fiducial and board-type collections. Every property except
' ExportBoardCurrentPath wraps its read and write in an On Error GoTo handler that reports through
' DisplayError under the "SOLRAZO IMPORT" heading instead of raising to the caller. The collection
' properties create their object on first read, so repeated reads share one instance. No setter
' checks or converts its value, and none updates another property, so calls can come in any order.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System
Partial Friend Class SOLRAZOFile
    ''' <summary>
    ''' Const members are implicitly Shared, so callers read these as
    ''' SOLRAZOFile.NumberOfColumnInSequence and the others without an instance; the values are
    ''' fixed when compiled and cannot be changed at run time.
    ''' </summary>
    Public Const NumberOfColumnInSequence As Integer = 38
    Public Const NumberOfColumnInComponent As Integer = 34
    Public Const NumberOfColumnInPin As Integer = 26
    Public Const NumberOfColumnInRange As Integer = 56

    ''' <summary>
    ''' Uses the ANSI entry point through the Alias. A return of 0 means the key opened and its
    ''' handle was written to phkResult through ByRef; any other return is a Win32 error code, and
    ''' phkResult should then not be used.
    ''' </summary>
    Private Declare Function RegOpenKeyEx Lib "advapi32.dll" Alias "RegOpenKeyExA" (ByVal hKey As Integer, ByVal lpSubKey As String, ByVal ulOptions As Integer, ByVal samDesired As Integer, ByRef phkResult As Integer) As Integer
    ''' <summary>
    ''' Every handle obtained from RegOpenKeyEx must be passed here once it is no longer needed,
    ''' including on a caller's error path, or the key handle stays open for the life of the
    ''' process.
    ''' </summary>
    Private Declare Function RegCloseKey Lib "advapi32.dll" (ByVal hKey As Integer) As Integer
    ''' <summary>
    ''' lpData is the buffer the API writes into, so the caller must pre-size the string, for
    ''' example to 255 spaces, and set lpcbData to that length. On return lpcbData holds the bytes
    ''' written, and lpType holds the value's registry type code.
    ''' </summary>
    Private Declare Function RegQueryValueEx Lib "advapi32.dll" Alias "RegQueryValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByVal lpData As String, ByRef lpcbData As Integer) As Integer

    Const KEY_READ As Boolean = True

    'Holds the import *.solrazo file path
    'Holds the individual export record ID


    Public Property ExportBoardCurrentPath() As String
        Get
            ' This property has no error trap, unlike the rest of the class, so any exception in
            ' either accessor reaches the caller directly rather than going to DisplayError.
            ExportBoardCurrentPath = mvarExportBoardCurrentPath
        End Get
        Set(ByVal Value As String)
            ' Stored exactly as given, with no trimming or existence check, and Nothing is
            ' accepted; it is a separate field from ExportBoardPath, and setting one leaves the
            ' other untouched.
            mvarExportBoardCurrentPath = Value
        End Set
    End Property


    ''' <summary>
    ''' Because the type is Short, a caller assigning 40000 fails in the caller's own conversion
    ''' under VB's default overflow checking, before this setter is entered, so its handler never
    ''' sees that error.
    ''' </summary>
    Public Property ExportBoardSpacers() As Short
        Get
            ' Any run-time error after this point jumps to ErrHandler; the same pattern repeats in
            ' nearly every accessor below.
            On Error GoTo ErrHandler
            ExportBoardSpacers = mvarExportBoardSpacers
            ' Exit Property keeps the normal path from falling through into ErrHandler; without it
            ' DisplayError would run on every successful read.
            Exit Property
ErrHandler:
            ' After DisplayError returns, the Get ends without assigning the property name again,
            ' so a caller receives whatever that name already held, which is 0 for a Short if the
            ' failure came first.
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Export Board Spacers")
        End Get
        Set(ByVal Value As Short)
            ' If the assignment raises, the field keeps its earlier value and the caller gets no
            ' exception, only the DisplayError report.
            On Error GoTo ErrHandler
            mvarExportBoardSpacers = Value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Export Board Spacers")
        End Set
    End Property


    ''' <summary>
    ''' Kept as a plain string; nothing here checks that it names a file or that the file exists.
    ''' </summary>
    Public Property CCFile() As String
        Get
            On Error GoTo ErrHandler
            CCFile = mvarCCFile
            Exit Property
ErrHandler:
            ' Each handler passes its own label naming the property and whether it was the Get or
            ' the Let, so the message shows which accessor failed.
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get CC File")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrHandler
            mvarCCFile = Value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let CC File")
        End Set
    End Property


    ''' <summary>
    ''' Held as a String rather than a number, so a revision such as "02" keeps its leading zero and
    ''' a letter revision such as "B" is accepted.
    ''' </summary>
    Public Property ExportRevision() As String
        Get
            On Error GoTo ErrHandler
            ExportRevision = mvarExportRevision
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Export Revision")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrHandler
            mvarExportRevision = Value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Export Revision")
        End Set
    End Property


    ''' <summary>
    ''' Independent of ExportSystemName, ExportBoardNumber and the path properties; changing the
    ''' name does not update any of them.
    ''' </summary>
    Public Property ExportBoardName() As String
        Get
            On Error GoTo ErrHandler
            ExportBoardName = mvarExportBoardName
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Export Board Name")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrHandler
            mvarExportBoardName = Value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Export Board Name")
        End Set
    End Property


    ''' <summary>
    ''' Stored verbatim with the same trap-and-report handling as the other string properties.
    ''' </summary>
    Public Property ExportSystemName() As String
        Get
            On Error GoTo ErrHandler
            ExportSystemName = mvarExportSystemName
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Export System Name")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrHandler
            mvarExportSystemName = Value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Export System Name")
        End Set
    End Property


    ''' <summary>
    ''' Collection property with lazy creation: the first Get builds the object, and later Gets
    ''' return that same reference.
    ''' </summary>
    Public Property BottomNets() As BottomNets
        Get
            On Error GoTo ErrHandler
            ' The Is Nothing test both proves the type is a reference type and ensures a caller
            ' can use the result at once without a separate initialization step.
            If mvarBottomNets Is Nothing Then
                mvarBottomNets = New BottomNets
            End If
            ' Returning the stored reference means changes a caller makes through the returned
            ' object remain in this file object and are seen by every later reader.
            BottomNets = mvarBottomNets
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Bottom Nets")
        End Get
        Set(ByVal value As BottomNets)
            On Error GoTo ErrHandler
            ' The setter stores the caller's reference, not a copy, so both hold the same object;
            ' assigning Nothing makes the next Get create a fresh instance and drop the earlier
            ' contents.
            mvarBottomNets = value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Set Bottom Nets")
        End Set
    End Property


    ''' <summary>
    ''' Works like BottomNets but through its own field; top and bottom share an object only if a
    ''' caller assigns the same instance to both.
    ''' </summary>
    Public Property TopNets() As TopNets
        Get
            On Error GoTo ErrHandler
            If mvarTopNets Is Nothing Then
                mvarTopNets = New TopNets
            End If
            TopNets = mvarTopNets
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Top Nets")
        End Get
        Set(ByVal Value As TopNets)
            On Error GoTo ErrHandler
            mvarTopNets = Value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Set Top Nets")
        End Set
    End Property


    ''' <summary>
    ''' A plain flag with no side effects; reading it does not change it, and setting it triggers no
    ''' other work in this class.
    ''' </summary>
    Public Property Processed() As Boolean
        Get
            On Error GoTo ErrHandler
            Processed = mvarProcessed
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Processed")
        End Get
        Set(ByVal Value As Boolean)
            On Error GoTo ErrHandler
            mvarProcessed = Value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Processed")
        End Set
    End Property


    ''' <summary>
    ''' Separate from ExportBoardCurrentPath and ExportCADPath; these paths are stored independently
    ''' and never derived from one another here.
    ''' </summary>
    Public Property ExportBoardPath() As String
        Get
            On Error GoTo ErrHandler
            ExportBoardPath = mvarExportBoardPath
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Export Board Path")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrHandler
            mvarExportBoardPath = Value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Export Board Path")
        End Set
    End Property


    ''' <summary>
    ''' Stored as given, with no normalization of separators or trailing backslash, so callers
    ''' joining it with a file name must handle that themselves.
    ''' </summary>
    Public Property ExportCADPath() As String
        Get
            On Error GoTo ErrHandler
            ExportCADPath = mvarExportCADPath
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Export CAD Path")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrHandler
            mvarExportCADPath = Value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Export CAD Path")
        End Set
    End Property


    ''' <summary>
    ''' Lazily created like the net collections; if the constructor raises, DisplayError reports it
    ''' and the Get returns Nothing, so the caller's next member access on the result would raise a
    ''' NullReferenceException.
    ''' </summary>
    Public Property PanelHoles() As PanelHoles
        Get
            On Error GoTo ErrHandler
            If mvarPanelHoles Is Nothing Then
                mvarPanelHoles = New PanelHoles
            End If
            PanelHoles = mvarPanelHoles
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Panel Holes")
        End Get
        Set(ByVal Value As PanelHoles)
            On Error GoTo ErrHandler
            mvarPanelHoles = Value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Set Panel Holes")
        End Set
    End Property


    ''' <summary>
    ''' Same lazy pattern as PanelHoles, with a separate backing object, so holes and fiducials
    ''' never share storage.
    ''' </summary>
    Public Property PanelFiducials() As PanelFiducials
        Get
            On Error GoTo ErrHandler
            If mvarPanelFiducials Is Nothing Then
                mvarPanelFiducials = New PanelFiducials
            End If
            PanelFiducials = mvarPanelFiducials
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Panel Fiducials")
        End Get
        Set(ByVal Value As PanelFiducials)
            On Error GoTo ErrHandler
            mvarPanelFiducials = Value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Set Panel Fiducials")
        End Set
    End Property


    ''' <summary>
    ''' The first read creates the BoardTypes object; assigning a new object replaces the whole set
    ''' rather than merging it with the old one.
    ''' </summary>
    Public Property BoardTypes() As BoardTypes
        Get
            On Error GoTo ErrHandler
            If mvarBoardTypes Is Nothing Then
                mvarBoardTypes = New BoardTypes
            End If
            BoardTypes = mvarBoardTypes
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Board Types")
        End Get
        Set(ByVal Value As BoardTypes)
            On Error GoTo ErrHandler
            mvarBoardTypes = Value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Set Board Types")
        End Set
    End Property


    ''' <summary>
    ''' Short value with no range check, paired with ExportSlotBottom; each side's slot is stored
    ''' separately, and neither setter affects the other.
    ''' </summary>
    Public Property ExportSlotTop() As Short
        Get
            On Error GoTo ErrHandler
            ExportSlotTop = mvarExportSlotTop
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Export Slot Top")
        End Get
        Set(ByVal Value As Short)
            On Error GoTo ErrHandler
            mvarExportSlotTop = Value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Export Slot Top")
        End Set
    End Property


    ''' <summary>
    ''' Panel-level name kept apart from ExportBoardName, so a panel and its board can carry
    ''' different names.
    ''' </summary>
    Public Property PanelName() As String
        Get
            On Error GoTo ErrHandler
            PanelName = mvarPanelName
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Panel Name")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrHandler
            mvarPanelName = Value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Panel Name")
        End Set
    End Property


    ''' <summary>
    ''' Plain string setting; changing it does not reload, clear or reset any other data held by
    ''' this object.
    ''' </summary>
    Public Property SourceFile() As String
        Get
            On Error GoTo ErrHandler
            SourceFile = mvarSourceFile
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Source File")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrHandler
            mvarSourceFile = Value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Source File")
        End Set
    End Property


    ''' <summary>
    ''' Only a label stored as text; changing it does not rescale PanelSizeX, PanelSizeY or any
    ''' alignment coordinate, so values already set keep their numbers.
    ''' </summary>
    Public Property UnitOfMeasure() As String
        Get
            On Error GoTo ErrHandler
            UnitOfMeasure = mvarUnitOfMeasure
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Unit Of Measure")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrHandler
            mvarUnitOfMeasure = Value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Unit Of Measure")
        End Set
    End Property


    ''' <summary>
    ''' A Double with no validation, so zero, negative values and NaN are all stored as given; the X
    ''' and Y sizes are set independently.
    ''' </summary>
    Public Property PanelSizeY() As Double
        Get
            On Error GoTo ErrHandler
            PanelSizeY = mvarPanelSizeY
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Panel Size Y")
        End Get
        Set(ByVal Value As Double)
            On Error GoTo ErrHandler
            mvarPanelSizeY = Value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Panel Size Y")
        End Set
    End Property


    ''' <summary>
    ''' Mirrors PanelSizeY; no code here checks that the two sizes use the same unit or form a valid
    ''' rectangle.
    ''' </summary>
    Public Property PanelSizeX() As Double
        Get
            On Error GoTo ErrHandler
            PanelSizeX = mvarPanelSizeX
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Panel Size X")
        End Get
        Set(ByVal Value As Double)
            On Error GoTo ErrHandler
            mvarPanelSizeX = Value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Panel Size X")
        End Set
    End Property


    ''' <summary>
    ''' Short, so board numbers outside -32768 to 32767 cannot be held; a larger value fails in the
    ''' caller's conversion before this setter runs.
    ''' </summary>
    Public Property ExportBoardNumber() As Short
        Get
            On Error GoTo ErrHandler
            ExportBoardNumber = mvarExportBoardNumber
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Export Board Number")
        End Get
        Set(ByVal Value As Short)
            On Error GoTo ErrHandler
            mvarExportBoardNumber = Value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Export Board Number")
        End Set
    End Property


    ''' <summary>
    ''' This and the three following Boolean flags are independent switches; setting one never
    ''' changes the others, and all four may be True at once.
    ''' </summary>
    Public Property ExportPins() As Boolean
        Get
            On Error GoTo ErrHandler
            ExportPins = mvarExportPins
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Export Pins")
        End Get
        Set(ByVal Value As Boolean)
            On Error GoTo ErrHandler
            mvarExportPins = Value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Export Pins")
        End Set
    End Property


    ''' <summary>
    ''' Stored verbatim, with the usual trap-and-report handling.
    ''' </summary>
    Public Property ExportVias() As Boolean
        Get
            On Error GoTo ErrHandler
            ExportVias = mvarExportVias
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Export Vias")
        End Get
        Set(ByVal Value As Boolean)
            On Error GoTo ErrHandler
            mvarExportVias = Value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Export Vias")
        End Set
    End Property


    ''' <summary>
    ''' Independent of ExportProbes; no code here links a test-point setting to a probe setting.
    ''' </summary>
    Public Property ExportTestPoints() As Boolean
        Get
            On Error GoTo ErrHandler
            ExportTestPoints = mvarExportTestPoints
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Export TestPoints")
        End Get
        Set(ByVal Value As Boolean)
            On Error GoTo ErrHandler
            mvarExportTestPoints = Value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Export TestPoints")
        End Set
    End Property


    ''' <summary>
    ''' Last of the four export flags; the getter only reads the field.
    ''' </summary>
    Public Property ExportProbes() As Boolean
        Get
            On Error GoTo ErrHandler
            ExportProbes = mvarExportProbes
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Export Probes")
        End Get
        Set(ByVal Value As Boolean)
            On Error GoTo ErrHandler
            mvarExportProbes = Value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Export Probes")
        End Set
    End Property


    ''' <summary>
    ''' The name is spelled as it stands in the code. The Short value is stored with no check
    ''' against a set of allowed methods, so any value in the Short range is accepted.
    ''' </summary>
    Public Property ExportOptomizeMethod() As Short
        Get
            On Error GoTo ErrHandler
            ExportOptomizeMethod = mvarExportOptomizeMethod
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Export Optimize Method")
        End Get
        Set(ByVal Value As Short)
            On Error GoTo ErrHandler
            mvarExportOptomizeMethod = Value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Export Optimize Method")
        End Set
    End Property


    ''' <summary>
    ''' Short priority value stored without range or ordering checks; how it is interpreted is left
    ''' to the code that reads it.
    ''' </summary>
    Public Property ExportNetPriority() As Short
        Get
            On Error GoTo ErrHandler
            ExportNetPriority = mvarExportNetPriority
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Export Net Priority")
        End Get
        Set(ByVal Value As Short)
            On Error GoTo ErrHandler
            mvarExportNetPriority = Value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Export Net Priority")
        End Set
    End Property


    ''' <summary>
    ''' Each alignment point is held as four separate properties (RefDes, Pin, X, Y), with two
    ''' points per side and both top and bottom, sixteen in all; setting one part never clears or
    ''' updates the other three, so callers must set all four together.
    ''' </summary>
    Public Property ExportBottomAlign2Y() As Double
        Get
            On Error GoTo ErrHandler
            ExportBottomAlign2Y = mvarExportBottomAlign2Y
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Export Bottom Align 2 Y")
        End Get
        Set(ByVal Value As Double)
            On Error GoTo ErrHandler
            mvarExportBottomAlign2Y = Value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Export Bottom Align 2 Y")
        End Set
    End Property


    ''' <summary>
    ''' X of the second bottom point; stored as a raw Double with no unit conversion, so it keeps
    ''' whatever coordinate system the caller used.
    ''' </summary>
    Public Property ExportBottomAlign2X() As Double
        Get
            On Error GoTo ErrHandler
            ExportBottomAlign2X = mvarExportBottomAlign2X
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Export Bottom Align 2 X")
        End Get
        Set(ByVal Value As Double)
            On Error GoTo ErrHandler
            mvarExportBottomAlign2X = Value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Export Bottom Align 2 X")
        End Set
    End Property


    ''' <summary>
    ''' Stored as a String, so a pin such as "A1" or "01" is kept exactly, including letters and
    ''' leading zeros.
    ''' </summary>
    Public Property ExportBottomAlign2Pin() As String
        Get
            On Error GoTo ErrHandler
            ExportBottomAlign2Pin = mvarExportBottomAlign2Pin
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Export Bottom Align 2 Pin")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrHandler
            mvarExportBottomAlign2Pin = Value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Export Bottom Align 2 Pin")
        End Set
    End Property


    ''' <summary>
    ''' Reference designator of the second bottom point; nothing here checks that it matches any
    ''' component in the collections above.
    ''' </summary>
    Public Property ExportBottomAlign2RefDes() As String
        Get
            On Error GoTo ErrHandler
            ExportBottomAlign2RefDes = mvarExportBottomAlign2RefDes
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Export Bottom Align 2 Ref Des")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrHandler
            mvarExportBottomAlign2RefDes = Value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Export Bottom Align 2 Ref Des")
        End Set
    End Property


    ''' <summary>
    ''' First bottom point Y; reading it before any assignment returns the field's current value
    ''' with no computed default.
    ''' </summary>
    Public Property ExportBottomAlign1Y() As Double
        Get
            On Error GoTo ErrHandler
            ExportBottomAlign1Y = mvarExportBottomAlign1Y
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Export Bottom Align 1 Y")
        End Get
        Set(ByVal Value As Double)
            On Error GoTo ErrHandler
            mvarExportBottomAlign1Y = Value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Export Bottom Align 1 Y")
        End Set
    End Property


    ''' <summary>
    ''' X of the first bottom point; kept separate from the second point's X, so the two points may
    ''' coincide, and nothing here detects that.
    ''' </summary>
    Public Property ExportBottomAlign1X() As Double
        Get
            On Error GoTo ErrHandler
            ExportBottomAlign1X = mvarExportBottomAlign1X
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Export Bottom Align 1 X")
        End Get
        Set(ByVal Value As Double)
            On Error GoTo ErrHandler
            mvarExportBottomAlign1X = Value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Export Bottom Align 1 X")
        End Set
    End Property


    ''' <summary>
    ''' Pin text for the first bottom point, held independently of the RefDes stored next to it.
    ''' </summary>
    Public Property ExportBottomAlign1Pin() As String
        Get
            On Error GoTo ErrHandler
            ExportBottomAlign1Pin = mvarExportBottomAlign1Pin
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Export Bottom Align 1 Pin")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrHandler
            mvarExportBottomAlign1Pin = Value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Export Bottom Align 1 Pin")
        End Set
    End Property


    ''' <summary>
    ''' Reference designator of the first bottom point; changing it leaves that point's X, Y and Pin
    ''' as they were.
    ''' </summary>
    Public Property ExportBottomAlign1RefDes() As String
        Get
            On Error GoTo ErrHandler
            ExportBottomAlign1RefDes = mvarExportBottomAlign1RefDes
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Export Bottom Align 1 Ref Des")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrHandler
            mvarExportBottomAlign1RefDes = Value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Export Bottom Align 1 Ref Des")
        End Set
    End Property


    ''' <summary>
    ''' The top-side points mirror the bottom-side ones through their own fields, so setting a top
    ''' value never changes the matching bottom value.
    ''' </summary>
    Public Property ExportTopAlign2Y() As Double
        Get
            On Error GoTo ErrHandler
            ExportTopAlign2Y = mvarExportTopAlign2Y
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Export Top Align 2 Y")
        End Get
        Set(ByVal Value As Double)
            On Error GoTo ErrHandler
            mvarExportTopAlign2Y = Value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Export Top Align 2 Y")
        End Set
    End Property


    ''' <summary>
    ''' X of the second top point, stored as a raw Double with no range check.
    ''' </summary>
    Public Property ExportTopAlign2X() As Double
        Get
            On Error GoTo ErrHandler
            ExportTopAlign2X = mvarExportTopAlign2X
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Export Top Align 2 X")
        End Get
        Set(ByVal Value As Double)
            On Error GoTo ErrHandler
            mvarExportTopAlign2X = Value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Export Top Align 2 X")
        End Set
    End Property


    ''' <summary>
    ''' Pin of the second top point, stored verbatim as text.
    ''' </summary>
    Public Property ExportTopAlign2Pin() As String
        Get
            On Error GoTo ErrHandler
            ExportTopAlign2Pin = mvarExportTopAlign2Pin
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Export Top Align 2 Pin")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrHandler
            mvarExportTopAlign2Pin = Value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Export Top Align 2 Pin")
        End Set
    End Property


    ''' <summary>
    ''' Reference designator of the second top point; it is not checked against any component list
    ''' here.
    ''' </summary>
    Public Property ExportTopAlign2RefDes() As String
        Get
            On Error GoTo ErrHandler
            ExportTopAlign2RefDes = mvarExportTopAlign2RefDes
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Export Top Align 2 Ref Des")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrHandler
            mvarExportTopAlign2RefDes = Value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Export Top Align 2 Ref Des")
        End Set
    End Property


    ''' <summary>
    ''' Y of the first top point, with the same trap-and-report pattern as every other alignment
    ''' coordinate.
    ''' </summary>
    Public Property ExportTopAlign1Y() As Double
        Get
            On Error GoTo ErrHandler
            ExportTopAlign1Y = mvarExportTopAlign1Y
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Export Top Align 1 Y")
        End Get
        Set(ByVal Value As Double)
            On Error GoTo ErrHandler
            mvarExportTopAlign1Y = Value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Export Top Align 1 Y")
        End Set
    End Property


    ''' <summary>
    ''' X of the first top point; values are kept exactly as assigned, with no rounding.
    ''' </summary>
    Public Property ExportTopAlign1X() As Double
        Get
            On Error GoTo ErrHandler
            ExportTopAlign1X = mvarExportTopAlign1X
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Export Top Align 1 X")
        End Get
        Set(ByVal Value As Double)
            On Error GoTo ErrHandler
            mvarExportTopAlign1X = Value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Export Top Align 1 X")
        End Set
    End Property


    ''' <summary>
    ''' Pin of the first top point, independent of the RefDes beside it.
    ''' </summary>
    Public Property ExportTopAlign1Pin() As String
        Get
            On Error GoTo ErrHandler
            ExportTopAlign1Pin = mvarExportTopAlign1Pin
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Export Top Align 1 Pin")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrHandler
            mvarExportTopAlign1Pin = Value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Export Top Align 1 Pin")
        End Set
    End Property


    ''' <summary>
    ''' Reference designator of the first top point; nothing here checks for consistency with the
    ''' point's X, Y or Pin.
    ''' </summary>
    Public Property ExportTopAlign1RefDes() As String
        Get
            On Error GoTo ErrHandler
            ExportTopAlign1RefDes = mvarExportTopAlign1RefDes
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Export Top Align 1 Ref Des")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrHandler
            mvarExportTopAlign1RefDes = Value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Set Export Top Align 1 Ref Des")
        End Set
    End Property


    ''' <summary>
    ''' Bottom counterpart of ExportSlotTop: a Short stored separately and not validated.
    ''' </summary>
    Public Property ExportSlotBottom() As Short
        Get
            On Error GoTo ErrHandler
            ExportSlotBottom = mvarExportSlotBottom
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Export Slot Bottom")
        End Get
        Set(ByVal Value As Short)
            On Error GoTo ErrHandler
            mvarExportSlotBottom = Value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Export Slot Bottom")
        End Set
    End Property


    ''' <summary>
    ''' Side selector held as a Short; no enumeration or allowed range is enforced, so any Short
    ''' value is stored and returned unchanged.
    ''' </summary>
    Public Property ExportSide() As Short
        Get
            On Error GoTo ErrHandler
            ExportSide = mvarExportSide
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Get Export Side")
        End Get
        Set(ByVal Value As Short)
            On Error GoTo ErrHandler
            mvarExportSide = Value
            Exit Property
ErrHandler:
            Call DisplayError("SOLRAZO IMPORT", "SOLRAZO File Let Export Side")
        End Set
    End Property


End Class
