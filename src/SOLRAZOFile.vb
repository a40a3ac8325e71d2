Imports VB = Microsoft.VisualBasic

Partial Friend Class SOLRAZOFile
    ''' <summary>
    ''' Fixed column counts for five record kinds. As Public Const they are compile-time values
    ''' shared by every SOLRAZOFile and can be read through the class name, for example
    ''' SOLRAZOFile.NumberOfColumnInPin, without an instance.
    ''' </summary>
    Public Const NumberOfColumnInBoard As Integer = 22
    Public Const NumberOfColumnInSequence As Integer = 92
    Public Const NumberOfColumnInComponent As Integer = 39
    Public Const NumberOfColumnInPin As Integer = 30
    Public Const NumberOfColumnInRange As Integer = 64

    ''' <summary>
    ''' Backing fields for the properties below. Each property reads or writes exactly one of them,
    ''' with no cross-checks between fields, so a field keeps its type's default (Nothing, 0 or
    ''' False) until its own setter runs.
    ''' </summary>
    Private mvarFilePath As String
    Private mvarTwoHeadedProber As Boolean
    Private mvarCommonLead As Boolean
    Private mvarCommonNet As String
    Private mvarPinToPin As Boolean
    Private mvarPinToGround As Boolean
    ''' <summary>
    ''' Record and feature counters are plain Integers that start at 0 on every new instance; they
    ''' are kept separate per record kind and per board side.
    ''' </summary>
    Private mvarBoardRecordCount As Integer
    Private mvarComponentRecordCount As Integer
    Private mvarPinRecordCount As Integer
    Private mvarTestPointRecordCount As Integer
    Private mvarFiducialRecordCount As Integer
    Private mvarProbeRecordCount As Integer
    Private mvarTotalFeatures As Integer 'PanelFeatureCount
    Private mvarBottomSideFeatureCount As Integer
    Private mvarTopSideFeatureCount As Integer
    Private mvarBothSideFeatureCount As Integer
    Private mvarAlignPin1 As String
    Private mvarAlignPin2 As String
    Private mvarPreScanResultsFilePath As String
    Private mvarScanResultsFilePath As String
    ''' <summary>
    ''' Typed as the OutputTypes enum, so on a new instance it holds that enum's member with value 0
    ''' until assigned.
    ''' </summary>
    Private mvarFileOutputType As OutputTypes
    Private mvarViaRecordCount As Integer
    ''' <summary>
    ''' Typed As Object, so it can hold a reference of any type, and any member called on it is
    ''' resolved late, at run time.
    ''' </summary>
    Private mvarResultsObject As Object
    Private mvarExportRecordID As String
    Private mvarExportBoardType As String
    Private mvarExportBoardRefDes As String
    ''' <summary>
    ''' Short fields hold -32768 to 32767. A wider Integer such as 40000 cannot be converted into
    ''' them, so the overflow is raised at the caller's conversion, before any setter or its handler
    ''' runs.
    ''' </summary>
    Private mvarExportSide As Short
    Private mvarExportOneNode As Short
    Private mvarExportSlotBottom As Short
    ''' <summary>
    ''' The only alignment reference-designator field typed As Object rather than String; the
    ''' ExportTopAlign1RefDes property converts it back to String with CStr on every read.
    ''' </summary>
    Private mvarExportTopAlign1RefDes As Object
    Private mvarExportTopAlign1Pin As String
    Private mvarExportTopAlign1X As Double
    Private mvarExportTopAlign1Y As Double
    Private mvarExportTopAlign2RefDes As String
    Private mvarExportTopAlign2Pin As String
    Private mvarExportTopAlign2X As Double
    Private mvarExportTopAlign2Y As Double
    Private mvarExportBottomAlign1RefDes As String
    Private mvarExportBottomAlign1Pin As String
    Private mvarExportBottomAlign1X As Double
    Private mvarExportBottomAlign1Y As Double
    Private mvarExportBottomAlign2RefDes As String
    Private mvarExportBottomAlign2Pin As String
    Private mvarExportBottomAlign2X As Double
    Private mvarExportBottomAlign2Y As Double
    Private mvarExportNetPriority As Short
    Private mvarExportOptomizeMethod As Short
    Private mvarExportBoardNumber As Short
    Private mvarExportPins As Boolean
    Private mvarExportVias As Boolean
    Private mvarExportTestPoints As Boolean
    Private mvarExportProbes As Boolean
    Private mvarPanelSizeX As Double
    Private mvarPanelSizeY As Double
    Private mvarBoards As Boards
    Private mvarUnitOfMeasure As String
    Private mvarSourceFile As String
    Private mvarPanelName As String
    Private mvarExportSlotTop As Short
    Private mvarBoardTypes As BoardTypes
    Private mvarPanelFiducials As PanelFiducials
    Private mvarPanelHoles As PanelHoles
    Private mvarExportBoardPath As String
    Private mvarExportCADPath As String
    Private mvarProcessed As Boolean
    Private mvarExportSystemName As String
    Private mvarExportBoardName As String
    Private mvarExportRevision As String
    Private mvarCCFile As String
    Private mvarExportBoardSpacers As Short
    Private mvarExportBoardCurrentPath As String

    ''' <summary>
    ''' Kept apart from mvarUnitOfMeasure; the UnitOfMeasure property below reads and writes only
    ''' mvarUnitOfMeasure, so changing one leaves the other as it was.
    ''' </summary>
    Private m_BoardUnitOfMeasure As String

    Private m_TopNetOrderNumber As Integer
    Private m_BottomNetOrderNumber As Integer
    Private m_PinOrderNumber As Integer

    ''' <summary>
    ''' One flag per alignment point, all False until assigned. The ExportTopAlign and
    ''' ExportBottomAlign properties below neither read nor set them, so storing a coordinate there
    ''' leaves these flags unchanged.
    ''' </summary>
    Private m_TopAlign1Set As Boolean
    Private m_TopAlign2Set As Boolean
    Private m_BottomAlign1Set As Boolean
    Private m_BottomAlign2Set As Boolean

    ''' <summary>
    ''' The TopNets and BottomNets getters create these on first read, so they stay Nothing only
    ''' until the first Get.
    ''' </summary>
    Private mvarTopNets As TopNets
    Private mvarBottomNets As BottomNets

    'Registry Ranges
    Dim gbRange1Enabled As Boolean
    ''' <summary>
    ''' Dim at class level declares Private instance fields. The four groups share one layout: an
    ''' enabled flag, a name, and voltage, resistance and frequency values, all starting as False,
    ''' Nothing or 0.
    ''' </summary>
    Dim gsRange1Name As String
    Dim glRange1Voltage As Integer
    Dim glRange1Resistance As Integer
    Dim glRange1Frequency As Integer

    Dim gbRange2Enabled As Boolean
    Dim gsRange2Name As String
    Dim glRange2Voltage As Integer
    Dim glRange2Resistance As Integer
    Dim glRange2Frequency As Integer

    Dim gbRange3Enabled As Boolean
    Dim gsRange3Name As String
    Dim glRange3Voltage As Integer
    Dim glRange3Resistance As Integer
    Dim glRange3Frequency As Integer

    Dim gbRange4Enabled As Boolean
    Dim gsRange4Name As String
    Dim glRange4Voltage As Integer
    Dim glRange4Resistance As Integer
    Dim glRange4Frequency As Integer

    'Registry Keys (Constants )
    Private Const HKEY_CLASSES_ROOT As Integer = &H80000000
    ''' <summary>
    ''' Predefined root key handles, declared As Integer to match the hKey parameter of
    ''' RegOpenKeyEx; a hex literal with its top bit set, like these, is a negative Integer in VB.
    ''' </summary>
    Private Const HKEY_CURRENT_USER As Integer = &H80000001
    Private Const HKEY_LOCAL_MACHINE As Integer = &H80000002
    Private Const HKEY_USERS As Integer = &H80000003

    ''' <summary>
    ''' Return code of all three registry functions on success; any other value returned means the
    ''' call failed.
    ''' </summary>
    Private Const ERROR_SUCCESS As Short = 0

    ''' <summary>
    ''' Access-right bits that are combined with Or to build the samDesired mask passed to
    ''' RegOpenKeyEx.
    ''' </summary>
    Private Const SYNCHRONIZE As Integer = &H100000
    Private Const STANDARD_RIGHTS_READ As Integer = &H20000
    Private Const STANDARD_RIGHTS_WRITE As Integer = &H20000
    Private Const STANDARD_RIGHTS_EXECUTE As Integer = &H20000
    Private Const STANDARD_RIGHTS_REQUIRED As Integer = &HF0000
    Private Const STANDARD_RIGHTS_ALL As Integer = &H1F0000

    ''' <summary>
    ''' Declared As Short with the S suffix; combining them with the Integer constants above widens
    ''' them to Integer before the Or is applied.
    ''' </summary>
    Private Const KEY_QUERY_VALUE As Short = &H1S
    Private Const KEY_SET_VALUE As Short = &H2S
    Private Const KEY_CREATE_SUB_KEY As Short = &H4S
    Private Const KEY_ENUMERATE_SUB_KEYS As Short = &H8S
    Private Const KEY_NOTIFY As Short = &H10S
    Private Const KEY_CREATE_LINK As Short = &H20S
    Private Const KEY_READ As Boolean = ((STANDARD_RIGHTS_READ Or KEY_QUERY_VALUE Or KEY_ENUMERATE_SUB_KEYS Or KEY_NOTIFY) And (Not SYNCHRONIZE))

    'Values types for enumeration Enum ValueTypes
    Private Const REG_DWORD As Short = 4
    ''' <summary>
    ''' Type codes to compare with the lpType value that RegQueryValueEx writes back, so string,
    ''' binary and DWORD data can be told apart before lpData is read.
    ''' </summary>
    Private Const REG_BINARY As Short = 3
    Private Const REG_SZ As Short = 1

    'The RegOpenKeyEx function opens a registry key and returns a handle to it.
    'The returned handle can be used by other registry functions.
    '@param hKey  Key Constant. Identifies a currently open key or any of the
    '       predefined reserved handle values. See Key Contants.
    '@param lpSubKey  Pointer to a null-terminated string containing the name of
    '       the subkey to open. If lpszSubKey points to an empty string, will be
    '       opened an additional handle to the key identified by the hKey parameter.
    '@param ulOptions  Option value. Specifies the option to apply when opening
    '       the key. See Options Contants.
    '@param SamDesired Security Access Mask. Specifies a mask that describes
    '       the desired security access for the new key. The system checks the
    '       requested access with the key's discretionary security descriptor
    '       to determine whether the requested access can be granted. See Access Contants.
    '@param phkResult  Pointer to handle of opened Key. Returns a Handle to Key
    '@return Returns ERROR_SUCCESS if successful, or a nonzero error code if not successful.
    Private Declare Function RegOpenKeyEx Lib "ADVAPI32.DLL" Alias "RegOpenKeyExA" (ByVal hKey As Integer, ByVal lpSubKey As String, ByVal ulOptions As Integer, ByVal samDesired As Integer, ByRef phkResult As Integer) As Integer

    'The RegCloseKey function closes a handle to the specified registry key.
    '@param hKey  Key Constant. Identifies a currently open key or any of the
    '       predefined reserved handle values. See Key Contants.
    '@return Returns ERROR_SUCCESS if successful, or a nonzero error code if not successful.
    Private Declare Function RegCloseKey Lib "ADVAPI32.DLL" (ByVal hKey As Integer) As Integer

    'The RegQueryValueEx function retrieves the type and data for a specified value name
    'asociated with an open registry key.
    '@param hKey  Key Constant. Identifies a currently open key or any of the
    '        predefined reserved handle values. See Key Contants.
    '@param lpValueName Pointer to a string containing the name of the value to query.
    '@param lpReserved  This parameter is reserved for future use; set it to null.
    '@param lpType  Pointer to a variable that receives a code indicating the type
    '        of data stored in the specified value. See Type of Data Contants.
    '@param lpData  Pointer to a buffer that receives the value's data.
    '@param nSize   Points to a variable that specifies the size, in bytes, of the
    '        buffer pointed to by the lpData parameter.
    '@return Returns ERROR_SUCCESS if successful, or a nonzero error code if not successful.
    Private Declare Function RegQueryValueEx Lib "ADVAPI32.DLL" Alias "RegQueryValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByVal lpData As String, ByRef lpcbData As Integer) As Integer

    '--------------------------------------
    '           File Publics
    '--------------------------------------

    Public Property ExportBoardCurrentPath() As String
        Get

            ' Plain pass-through with no On Error handler, unlike most properties below, so a
            ' run-time error here reaches the caller instead of DisplayError.
            ExportBoardCurrentPath = mvarExportBoardCurrentPath

        End Get
        Set(ByVal Value As String)

            mvarExportBoardCurrentPath = Value

        End Set
    End Property

    ''' <summary>
    ''' Declared without an access modifier, which for a property in a class means Public; the
    ''' Export properties further down that omit Public are public in the same way.
    ''' </summary>
    Property NetNodeLimit() As Integer
        Get

            ' Returns 0 until a value is stored; nothing here applies the limit to any net.
            NetNodeLimit = mvarNetNodeLimit

        End Get
        Set(ByVal Value As Integer)

            ' Stored as given, including zero or negative numbers, with no range check.
            mvarNetNodeLimit = Value

        End Set
    End Property

    Public Property ExportBoardSpacers() As Short
        Get
            ' The accessors from here on share one pattern. On Error GoTo sends any run-time error
            ' to ErrorHandler, which passes the caption "SOLRAZO IMPORT" and an action label to
            ' DisplayError.
            On Error GoTo ErrorHandler

            ExportBoardSpacers = mvarExportBoardSpacers

            ' Leaves before the label; without this exit, every successful read would fall into
            ' ErrorHandler and report an error.
            Exit Property

ErrorHandler:
            ' After DisplayError, control reaches End Get, so the caller receives whatever the
            ' property-name variable holds: 0 if the assignment had not finished. No exception
            ' propagates.
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Get Export Board Spacers")
        End Get
        Set(ByVal Value As Short)
            On Error GoTo ErrorHandler

            ' Any Short is accepted; a negative spacer count is stored unchanged.
            mvarExportBoardSpacers = Value

            Exit Property

ErrorHandler:
            ' The error is reported and then swallowed, so the caller cannot tell a failed
            ' assignment from a successful one.
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Let Export Board Spacers")
        End Set
    End Property

    Public Property CCFile() As String
        Get
            On Error GoTo ErrorHandler

            ' Returns Nothing until the setter has stored a string.
            CCFile = mvarCCFile

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Get CC File")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler

            ' Only the text is stored; the file is not opened, created or checked for existence
            ' here.
            mvarCCFile = Value

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Let CC File")
        End Set
    End Property

    Public Property ExportRevision() As String
        Get
            On Error GoTo ErrorHandler

            ' Returned exactly as stored, with no trimming or case change.
            ExportRevision = mvarExportRevision

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Get Export Revision")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler

            mvarExportRevision = Value

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Let Export Revision")
        End Set
    End Property

    Public Property ExportBoardName() As String
        Get
            On Error GoTo ErrorHandler

            ' Independent of PanelName; setting one does not update the other.
            ExportBoardName = mvarExportBoardName

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Get Export Board Name")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler

            mvarExportBoardName = Value

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Let Export Board Name")
        End Set
    End Property

    Public Property ExportSystemName() As String
        Get
            On Error GoTo ErrorHandler

            ' Returns Nothing until assigned; there is no default system name.
            ExportSystemName = mvarExportSystemName

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Get Export System Name")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler

            mvarExportSystemName = Value

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Let Export System Name")
        End Set
    End Property

    Public Property BottomNets() As BottomNets
        Get
            On Error GoTo ErrorHandler

            ' Lazy creation: the first read finds Nothing and builds an empty BottomNets. Later
            ' reads find the field set and return that same object, so nets added through it stay
            ' attached to this file object.
            If (mvarBottomNets Is Nothing) Then
                mvarBottomNets = New BottomNets
            End If

            ' For example, two reads in a row return one object: the first read creates it and the
            ' second finds it already stored.
            BottomNets = mvarBottomNets

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Get Bottom Nets")
        End Get
        Set(ByVal Value As BottomNets)
            On Error GoTo ErrorHandler

            ' Nothing is accepted. The next Get then sees Nothing and substitutes a fresh, empty
            ' BottomNets, so assigning Nothing works as a reset to empty.
            mvarBottomNets = Value

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Set Bottom Nets")
        End Set
    End Property

    Public Property TopNets() As TopNets
        Get
            On Error GoTo ErrorHandler

            ' Same lazy creation as BottomNets. Top and bottom nets live in separate fields, so
            ' filling one leaves the other empty.
            If (mvarTopNets Is Nothing) Then
                mvarTopNets = New TopNets
            End If

            TopNets = mvarTopNets

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Get Top Nets")
        End Get
        Set(ByVal Value As TopNets)
            On Error GoTo ErrorHandler

            ' Assigning Nothing here likewise produces a new, empty TopNets on the next read.
            mvarTopNets = Value

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Set Top Nets")
        End Set
    End Property

    Public Property Processed() As Boolean
        Get
            On Error GoTo ErrorHandler

            ' False on a new instance; only the setter changes it.
            Processed = mvarProcessed

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Get Processed")
        End Get
        Set(ByVal Value As Boolean)
            On Error GoTo ErrorHandler

            ' Only the flag is stored; setting it starts no processing or export.
            mvarProcessed = Value

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Let Processed")
        End Set
    End Property

    Public Property ExportBoardPath() As String
        Get
            On Error GoTo ErrorHandler

            ' The text is kept exactly as assigned, so a trailing backslash or a relative path
            ' comes back unchanged.
            ExportBoardPath = mvarExportBoardPath

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Get Export Board Path")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler

            ' Separate from ExportCADPath and ExportBoardCurrentPath; each path has its own field,
            ' and setting one leaves the others as they were.
            mvarExportBoardPath = Value

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Let Export Board Path")
        End Set
    End Property

    Public Property ExportCADPath() As String
        Get
            On Error GoTo ErrorHandler

            ' Returns Nothing until assigned; there is no fallback to ExportBoardPath.
            ExportCADPath = mvarExportCADPath

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Get Export CAD Path")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler

            mvarExportCADPath = Value

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Let Export CAD Path")
        End Set
    End Property

    Public Property PanelHoles() As PanelHoles
        Get
            On Error GoTo ErrorHandler

            ' Created empty on first read, like the net collections, so a caller can add holes
            ' without assigning a PanelHoles first.
            If (mvarPanelHoles Is Nothing) Then
                mvarPanelHoles = New PanelHoles
            End If

            PanelHoles = mvarPanelHoles

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Get Panel Holes")
        End Get
        Set(ByVal Value As PanelHoles)
            On Error GoTo ErrorHandler

            ' After Nothing is assigned, the next Get builds a new, empty PanelHoles in its place.
            mvarPanelHoles = Value

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Set Panel Holes")
        End Set
    End Property

    Public Property PanelFiducials() As PanelFiducials
        Get
            On Error GoTo ErrorHandler

            ' Lazily created on first read and then reused, so every caller works with the same
            ' fiducial collection until the setter replaces it.
            If (mvarPanelFiducials Is Nothing) Then
                mvarPanelFiducials = New PanelFiducials
            End If

            PanelFiducials = mvarPanelFiducials

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Get Panel Fiducials")
        End Get
        Set(ByVal Value As PanelFiducials)
            On Error GoTo ErrorHandler

            ' Assigning Nothing resets the fiducials to an empty collection on the next read.
            mvarPanelFiducials = Value

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Set Panel Fiducials")
        End Set
    End Property

    Public Property BoardTypes() As BoardTypes
        Get
            On Error GoTo ErrorHandler

            ' Lazily created the same way; the getter never returns Nothing while no error is
            ' raised.
            If (mvarBoardTypes Is Nothing) Then
                mvarBoardTypes = New BoardTypes
            End If

            BoardTypes = mvarBoardTypes

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Get Board Types")
        End Get
        Set(ByVal Value As BoardTypes)
            On Error GoTo ErrorHandler

            ' A replacement BoardTypes takes effect for all later reads; Nothing is turned into a
            ' new, empty BoardTypes on the next Get.
            mvarBoardTypes = Value

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Set Board Types")
        End Set
    End Property

    Public Property ExportSlotTop() As Short
        Get
            On Error GoTo ErrorHandler

            ' Top and bottom slots are separate fields, ExportSlotTop and ExportSlotBottom, and
            ' both are 0 until set.
            ExportSlotTop = mvarExportSlotTop

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Get Export Slot Top")
        End Get
        Set(ByVal Value As Short)
            On Error GoTo ErrorHandler

            mvarExportSlotTop = Value

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Let Export Slot Top")
        End Set
    End Property

    Public Property PanelName() As String
        Get
            On Error GoTo ErrorHandler

            ' Returns Nothing until assigned.
            PanelName = mvarPanelName

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Get Panel Name")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler

            ' Stored without checks, so an empty string is kept as the panel name.
            mvarPanelName = Value

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Let Panel Name")
        End Set
    End Property

    Public Property SourceFile() As String
        Get
            On Error GoTo ErrorHandler

            ' Returns Nothing until assigned.
            SourceFile = mvarSourceFile

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Get Source File")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler

            ' Only the path text is kept; the source file is neither read nor validated here.
            mvarSourceFile = Value

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Let Source File")
        End Set
    End Property

    Public Property UnitOfMeasure() As String
        Get
            On Error GoTo ErrorHandler

            ' Free text; no value is checked against a list of units.
            UnitOfMeasure = mvarUnitOfMeasure

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Get Unit Of Measure")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler

            ' Changing the unit does not rescale PanelSizeX, PanelSizeY or the alignment
            ' coordinates; they keep the numbers already stored.
            mvarUnitOfMeasure = Value

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Let Unit Of Measure")
        End Set
    End Property

    Public Property PanelSizeY() As Double
        Get
            On Error GoTo ErrorHandler

            ' For example, after PanelSizeY is set to 12.5 and UnitOfMeasure is changed, this
            ' still returns 12.5.
            PanelSizeY = mvarPanelSizeY

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Get Panel Size Y")
        End Get
        Set(ByVal Value As Double)
            On Error GoTo ErrorHandler

            ' No check for zero or negative sizes.
            mvarPanelSizeY = Value

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Let Panel Size Y")
        End Set
    End Property

    Public Property PanelSizeX() As Double
        Get
            On Error GoTo ErrorHandler

            ' Returns 0 on a new instance, so an unset size reads the same as a size of zero.
            PanelSizeX = mvarPanelSizeX

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Get Panel Size X")
        End Get
        Set(ByVal Value As Double)
            On Error GoTo ErrorHandler

            ' A value of -3 is stored and returned as -3; no limit is applied.
            mvarPanelSizeX = Value

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Let Panel Size X")
        End Set
    End Property

    Public Property ExportBoardNumber() As Short
        Get
            On Error GoTo ErrorHandler

            ' Returns 0 until set.
            ExportBoardNumber = mvarExportBoardNumber

            Exit Property

ErrorHandler:
            DisplayError( _
                "SOLRAZO IMPORT", _
                "SOLRAZO File Let Export Board Number")
        End Get
        Set(ByVal Value As Short)
            On Error GoTo ErrorHandler

            ' Any Short is accepted, and there is no comparison with the number of boards.
            mvarExportBoardNumber = Value

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Let Export Board Number")
        End Set
    End Property

    Property ExportPins() As Boolean
        Get
            On Error GoTo ErrorHandler

            ' ExportPins, ExportVias, ExportTestPoints and ExportProbes are four independent
            ' Boolean switches, all False on a new instance, so none of these kinds is selected
            ' until its switch is set.
            ExportPins = mvarExportPins

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Get Export Pins")
        End Get
        Set(ByVal Value As Boolean)
            On Error GoTo ErrorHandler

            ' Setting one switch leaves the other three unchanged.
            mvarExportPins = Value

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Let Export Pins")
        End Set
    End Property

    Property ExportVias() As Boolean
        Get
            On Error GoTo ErrorHandler

            ExportVias = mvarExportVias

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Get Export Vias")
        End Get
        Set(ByVal Value As Boolean)
            On Error GoTo ErrorHandler

            mvarExportVias = Value

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Let Export Vias")
        End Set
    End Property

    Property ExportTestPoints() As Boolean
        Get
            On Error GoTo ErrorHandler

            ' False until set, like the other export switches.
            ExportTestPoints = mvarExportTestPoints

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Get Export TestPoints")
        End Get
        Set(ByVal Value As Boolean)
            On Error GoTo ErrorHandler

            mvarExportTestPoints = Value

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Let Export TestPoints")
        End Set
    End Property

    Property ExportProbes() As Boolean
        Get
            On Error GoTo ErrorHandler

            ' False until set, like the other export switches.
            ExportProbes = mvarExportProbes

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Get Export Probes")
        End Get
        Set(ByVal Value As Boolean)
            On Error GoTo ErrorHandler

            mvarExportProbes = Value

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Let Export Probes")
        End Set
    End Property

    Property ExportOptomizeMethod() As Short
        Get
            On Error GoTo ErrorHandler

            ' Holds a Short code under the property's own name; the value is stored without
            ' checking it against any set of methods.
            ExportOptomizeMethod = mvarExportOptomizeMethod

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Get Export Optimize Method")
        End Get
        Set(ByVal Value As Short)
            On Error GoTo ErrorHandler

            mvarExportOptomizeMethod = Value

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Let Export Optimize Method")
        End Set
    End Property

    Property ExportNetPriority() As Short
        Get
            On Error GoTo ErrorHandler

            ' A Short code, 0 until set, stored and returned unchanged.
            ExportNetPriority = mvarExportNetPriority

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Get Export Net Priority")
        End Get
        Set(ByVal Value As Short)
            On Error GoTo ErrorHandler

            ' No range or uniqueness check is made.
            mvarExportNetPriority = Value

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Let Export Net Priority")
        End Set
    End Property

    Property ExportBottomAlign2Y() As Double
        Get
            On Error GoTo ErrorHandler

            ' Each of the four alignment points, top 1 and 2 and bottom 1 and 2, keeps its RefDes,
            ' Pin, X and Y in four separate fields, so updating one part leaves the other three as
            ' they were.
            ExportBottomAlign2Y = mvarExportBottomAlign2Y

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Get Export Bottom Align 2 Y")
        End Get
        Set(ByVal Value As Double)
            On Error GoTo ErrorHandler

            ' 0.0 is both the default and a legal coordinate, so a read of 0 cannot show whether
            ' this value was ever assigned.
            mvarExportBottomAlign2Y = Value

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Let Export Bottom Align 2 Y")
        End Set
    End Property

    Property ExportBottomAlign2X() As Double
        Get
            On Error GoTo ErrorHandler

            ' Returns 0 until set; no unit conversion is applied.
            ExportBottomAlign2X = mvarExportBottomAlign2X

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Get Export Bottom Align 2 X")
        End Get
        Set(ByVal Value As Double)
            On Error GoTo ErrorHandler

            mvarExportBottomAlign2X = Value

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Let Export Bottom Align 2 X")
        End Set
    End Property

    Public Property ExportBottomAlign2Pin() As String
        Get
            On Error GoTo ErrorHandler

            ' Returns Nothing until assigned.
            ExportBottomAlign2Pin = mvarExportBottomAlign2Pin

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Get Export Bottom Align 2 Pin")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler

            mvarExportBottomAlign2Pin = Value

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Let Export Bottom Align 2 Pin")
        End Set
    End Property

    Property ExportBottomAlign2RefDes() As String
        Get
            On Error GoTo ErrorHandler

            ' Plain String field, unlike the Object-typed field behind ExportTopAlign1RefDes.
            ExportBottomAlign2RefDes = mvarExportBottomAlign2RefDes

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Get Export Bottom Align 2 Ref Des")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler

            mvarExportBottomAlign2RefDes = Value

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Let Export Bottom Align 2 Ref Des")
        End Set
    End Property

    Property ExportBottomAlign1Y() As Double
        Get
            On Error GoTo ErrorHandler

            ' Independent of alignment point 2; setting point 1 does not copy or move point 2.
            ExportBottomAlign1Y = mvarExportBottomAlign1Y

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Get Export Bottom Align 1 Y")
        End Get
        Set(ByVal Value As Double)
            On Error GoTo ErrorHandler

            mvarExportBottomAlign1Y = Value

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Let Export Bottom Align 1 Y")
        End Set
    End Property

    Property ExportBottomAlign1X() As Double
        Get
            On Error GoTo ErrorHandler

            ' Returns 0 until set.
            ExportBottomAlign1X = mvarExportBottomAlign1X

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Get Export Bottom Align 1 X")
        End Get
        Set(ByVal Value As Double)
            On Error GoTo ErrorHandler

            mvarExportBottomAlign1X = Value

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Let Export Bottom Align 1 X")
        End Set
    End Property

    Public Property ExportBottomAlign1Pin() As String
        Get
            On Error GoTo ErrorHandler

            ' Returns Nothing until assigned.
            ExportBottomAlign1Pin = mvarExportBottomAlign1Pin

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Get Export Bottom Align 1 Pin")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler

            mvarExportBottomAlign1Pin = Value

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Let Export Bottom Align 1 Pin")
        End Set
    End Property

    Property ExportBottomAlign1RefDes() As String
        Get
            On Error GoTo ErrorHandler

            ' Returns Nothing until assigned; no lookup checks that the designator exists.
            ExportBottomAlign1RefDes = mvarExportBottomAlign1RefDes

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Get Export Bottom Align 1 Ref Des")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler

            mvarExportBottomAlign1RefDes = Value

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Let Export Bottom Align 1 Ref Des")
        End Set
    End Property

    Property ExportTopAlign2Y() As Double
        Get
            On Error GoTo ErrorHandler

            ' Top and bottom alignment coordinates are separate fields, so a top value never
            ' changes a bottom one.
            ExportTopAlign2Y = mvarExportTopAlign2Y

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Get Export Top Align 2 Y")
        End Get
        Set(ByVal Value As Double)
            On Error GoTo ErrorHandler

            mvarExportTopAlign2Y = Value

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Let Export Top Align 2 Y")
        End Set
    End Property

    Property ExportTopAlign2X() As Double
        Get
            On Error GoTo ErrorHandler

            ' Returns 0 until set.
            ExportTopAlign2X = mvarExportTopAlign2X

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Get Export Top Align 2 X")
        End Get
        Set(ByVal Value As Double)
            On Error GoTo ErrorHandler

            mvarExportTopAlign2X = Value

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Let Export Top Align 2 X")
        End Set
    End Property

    Property ExportTopAlign2Pin() As String
        Get
            On Error GoTo ErrorHandler

            ' Returns Nothing until assigned.
            ExportTopAlign2Pin = mvarExportTopAlign2Pin

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Get Export Top Align 2 Pin")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler

            mvarExportTopAlign2Pin = Value

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Let Export Top Align 2 Pin")
        End Set
    End Property

    Property ExportTopAlign2RefDes() As String
        Get
            On Error GoTo ErrorHandler

            ' Stored and returned as plain String text.
            ExportTopAlign2RefDes = mvarExportTopAlign2RefDes

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Get Export Top Align 2 Ref Des")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler

            mvarExportTopAlign2RefDes = Value

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Let Export Top Align 2 Ref Des")
        End Set
    End Property

    Property ExportTopAlign1Y() As Double
        Get
            On Error GoTo ErrorHandler

            ' Returns 0 until set.
            ExportTopAlign1Y = mvarExportTopAlign1Y

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Get Export Top Align 1 Y")
        End Get
        Set(ByVal Value As Double)
            On Error GoTo ErrorHandler

            mvarExportTopAlign1Y = Value

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Let Export Top Align 1 Y")
        End Set
    End Property

    Property ExportTopAlign1X() As Double
        Get
            On Error GoTo ErrorHandler

            ' Returns 0 until set, the same as an explicit coordinate of zero.
            ExportTopAlign1X = mvarExportTopAlign1X

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Get Export Top Align 1 X")
        End Get
        Set(ByVal Value As Double)
            On Error GoTo ErrorHandler

            mvarExportTopAlign1X = Value

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Let Export Top Align 1 X")
        End Set
    End Property

    Public Property ExportTopAlign1Pin() As String
        Get
            On Error GoTo ErrorHandler

            ' Returns Nothing until assigned.
            ExportTopAlign1Pin = mvarExportTopAlign1Pin

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Get Export Top Align 1 Pin")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler

            mvarExportTopAlign1Pin = Value

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Let Export Top Align 1 Pin")
        End Set
    End Property

    Property ExportTopAlign1RefDes() As String
        Get
            On Error GoTo ErrorHandler

            ' CStr turns the Object field back into a String. Because the setter only ever stores
            ' a String, reading returns the same text that was assigned.
            ExportTopAlign1RefDes = CStr(mvarExportTopAlign1RefDes)

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Get Export Top Align 1 Ref Des")
        End Get
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler

            ' The String reference is placed in the Object-typed field; nothing else is done to
            ' the value.
            mvarExportTopAlign1RefDes = Value

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Set Export Top Align 1 Ref Des")
        End Set
    End Property

    Property ExportSlotBottom() As Short
        Get
            On Error GoTo ErrorHandler

            ' Returns 0 until set.
            ExportSlotBottom = mvarExportSlotBottom

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Get Export Slot Bottom")
        End Get
        Set(ByVal Value As Short)
            On Error GoTo ErrorHandler

            ' Any Short is stored, and it has no link to ExportSlotTop.
            mvarExportSlotBottom = Value

            Exit Property

ErrorHandler:
            DisplayError( _
                            "SOLRAZO IMPORT", _
                            "SOLRAZO File Let Export Slot Bottom")
        End Set
    End Property

End Class
