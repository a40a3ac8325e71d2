''' <summary>
''' Stores every field of one pin record as the raw text it was given, with no parsing, trimming or
''' validation, so numeric fields such as XLoc, YLoc, XSize and DrillSize must be converted by the
''' caller. Each accessor traps runtime errors with On Error GoTo and passes a tag to DisplayError.
''' A failed read returns Nothing, and a failed write leaves the field unchanged.
''' </summary>
Friend Class SOLRAZOPin

    'local variable(s) to hold property value(s)
    Private mvarPinNumber As String
    ''' <summary>
    ''' Backing field for the GeometryName property.
    ''' </summary>
    Private mvarDeviceClass As String 'Geometry Name
    Private mvarRotation As String
    ''' <summary>
    ''' Kept in whatever case it arrives in; SideToProbe upper-cases side and technology texts
    ''' before comparing, so mixed case is acceptable there.
    ''' </summary>
    Private mvarSide As String
    Private mvarPinName As String
    Private mvarAccessSurface As String
    Private mvarNetName As String
    Private mvarNetPotential As String
    Private mvarPinFunction As String
    Private mvarPinDirection As String
    Private mvarXLoc As String
    Private mvarYLoc As String
    Private mvarXSize As String
    Private mvarYSize As String
    Private mvarPadShape As String
    ''' <summary>
    ''' SideToProbe recognises SMD, THRU, BLIND and BURIED in any case.
    ''' </summary>
    Private mvarTechnology As String
    Private mvarDrillSize As String
    Private mvarComment As String
    Private mvarRefDes As String

    ''' <summary>
    ''' Holes.Add fills this, like every other property, from its matching argument before the pin
    ''' enters the collection.
    ''' </summary>
    Public Property RefDes() As String
        Get
            On Error GoTo EH

            RefDes = mvarRefDes

            ' Leaving here keeps a successful read from falling into the handler below and raising
            ' a report.
            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Get Ref Des")
            ' After reporting, the Get returns normally with Nothing, so the caller sees no
            ' exception and must cope with a missing value.
            Exit Property
        End Get
        Set(ByVal val As String)
            On Error GoTo EH

            mvarRefDes = val

            ' Same guard for the setter; without it every assignment would also run DisplayError.
            Exit Property
EH:
            ' No Exit Property follows the report, but End Set comes directly after, so control
            ' returns to the caller with mvarRefDes unchanged.
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Let Ref Des")
        End Set
    End Property

    Public Property Comment() As String
        Get
            On Error GoTo EH

            Comment = mvarComment

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Get Comment")
            Exit Property
        End Get
        Set(ByVal val As String)
            On Error GoTo EH

            mvarComment = val

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Let Comment")
        End Set
    End Property

    ''' <summary>
    ''' Kept as text, so a blank drill size and a value of zero are stored differently.
    ''' </summary>
    Public Property DrillSize() As String
        Get
            On Error GoTo EH

            DrillSize = mvarDrillSize

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Get Drill Size")
            Exit Property
        End Get
        Set(ByVal val As String)
            On Error GoTo EH

            mvarDrillSize = val

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Let Drill Size")
        End Set
    End Property

    Public Property Technology() As String
        Get
            On Error GoTo EH

            Technology = mvarTechnology

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Get Technology")
            Exit Property
        End Get
        Set(ByVal val As String)
            On Error GoTo EH

            mvarTechnology = val

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Let Technology")
        End Set
    End Property

    ''' <summary>
    ''' Shape name as given; it is not checked against any list of shapes.
    ''' </summary>
    Public Property PadShape() As String
        Get
            On Error GoTo EH

            PadShape = mvarPadShape

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Get Pad Shape")
            Exit Property
        End Get
        Set(ByVal val As String)
            On Error GoTo EH

            mvarPadShape = val

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Let Pad Shape")
        End Set
    End Property

    ''' <summary>
    ''' YSize and XSize hold the pad dimensions as text; nothing here converts or checks them.
    ''' </summary>
    Public Property YSize() As String
        Get
            On Error GoTo EH

            YSize = mvarYSize

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Get Y Size")
            Exit Property
        End Get
        Set(ByVal val As String)
            On Error GoTo EH

            mvarYSize = val

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Let Y Size")
        End Set
    End Property

    Public Property XSize() As String
        Get
            On Error GoTo EH

            XSize = mvarXSize

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Get X Size")
            Exit Property
        End Get
        Set(ByVal val As String)
            On Error GoTo EH

            mvarXSize = val

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Let X Size")
        End Set
    End Property

    ''' <summary>
    ''' YLoc and XLoc are text coordinates, separate from the Double XLocation and YLocation on
    ''' SOLRAZONet; converting one into the other is left to callers.
    ''' </summary>
    Public Property YLoc() As String
        Get
            On Error GoTo EH

            YLoc = mvarYLoc

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Get Y Loc")
            Exit Property
        End Get
        Set(ByVal val As String)
            On Error GoTo EH

            mvarYLoc = val

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Let Y Loc")
        End Set
    End Property

    Public Property XLoc() As String
        Get
            On Error GoTo EH

            XLoc = mvarXLoc

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Get X Loc")
            Exit Property
        End Get
        Set(ByVal val As String)
            On Error GoTo EH

            mvarXLoc = val

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Let X Loc")
        End Set
    End Property

    ''' <summary>
    ''' PinDirection, PinFunction and NetPotential accept any text, and no set of allowed values is
    ''' enforced.
    ''' </summary>
    Public Property PinDirection() As String
        Get
            On Error GoTo EH

            PinDirection = mvarPinDirection

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Get Pin Direction")
            Exit Property
        End Get
        Set(ByVal val As String)
            On Error GoTo EH

            mvarPinDirection = val

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Let Pin Direction")
        End Set
    End Property

    Public Property PinFunction() As String
        Get
            On Error GoTo EH

            PinFunction = mvarPinFunction

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Get Pin Function")
            Exit Property
        End Get
        Set(ByVal val As String)
            On Error GoTo EH

            mvarPinFunction = val

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Let Pin Function")
        End Set
    End Property

    Public Property NetPotential() As String
        Get
            On Error GoTo EH

            NetPotential = mvarNetPotential

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Get Net Potential")
            Exit Property
        End Get
        Set(ByVal val As String)
            On Error GoTo EH


            mvarNetPotential = val

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Let Net Potential")
        End Set
    End Property

    ''' <summary>
    ''' Stored verbatim, so names that differ only in spaces are different text under the =
    ''' operator.
    ''' </summary>
    Public Property NetName() As String
        Get
            On Error GoTo EH

            NetName = mvarNetName

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Get Net Name")
            Exit Property
        End Get
        Set(ByVal val As String)
            On Error GoTo EH

            mvarNetName = val

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Let Net Name")
        End Set
    End Property

    ''' <summary>
    ''' Held separately from Side; nothing here checks that the two agree.
    ''' </summary>
    Public Property AccessSurface() As String

        Get
            On Error GoTo EH

            AccessSurface = mvarAccessSurface

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Get Access Surface")
            Exit Property
        End Get
        Set(ByVal val As String)
            On Error GoTo EH

            mvarAccessSurface = val

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Let Access Surface")
        End Set

    End Property


    ''' <summary>
    ''' Separate from PinNumber; either may be empty, and neither is checked for uniqueness.
    ''' </summary>
    Public Property PinName() As String

        Get
            On Error GoTo EH

            PinName = mvarPinName

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Get Pin Name")
            Exit Property
        End Get
        Set(ByVal val As String)
            On Error GoTo EH


            mvarPinName = val

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Let Pin Name")
        End Set

    End Property

    Public Property Side() As String

        Get
            On Error GoTo EH

            Side = mvarSide

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Get Side")
            Exit Property
        End Get
        Set(ByVal val As String)
            On Error GoTo EH


            mvarSide = val

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Let Side")
        End Set

    End Property

    ''' <summary>
    ''' Kept as text, not as an angle, so no normalisation happens: "0" and "360" stay different
    ''' strings.
    ''' </summary>
    Public Property Rotation() As String

        Get
            On Error GoTo EH

            Rotation = mvarRotation

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Get Rotation")
            Exit Property
        End Get
        Set(ByVal val As String)
            On Error GoTo EH


            mvarRotation = val

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Let Rotation")
        End Set

    End Property


    ''' <summary>
    ''' Reads and writes mvarDeviceClass; there is no separate device-class property.
    ''' </summary>
    Public Property GeometryName() As String

        Get
            On Error GoTo EH

            GeometryName = mvarDeviceClass

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Get Geometry Name")
            Exit Property
        End Get
        Set(ByVal val As String)
            On Error GoTo EH

            mvarDeviceClass = val

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Let Geometry Name")
        End Set
    End Property

    ''' <summary>
    ''' Text rather than a number, so values with letters are kept, and sorting them as strings puts
    ''' "10" before "2".
    ''' </summary>
    Public Property PinNumber() As String
        Get
            On Error GoTo EH

            PinNumber = mvarPinNumber

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Get Pin Number")
            Exit Property
        End Get
        Set(ByVal val As String)
            On Error GoTo EH

            mvarPinNumber = val

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Let Pin Number")
        End Set
    End Property

End Class
