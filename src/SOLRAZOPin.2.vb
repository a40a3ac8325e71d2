''' <summary>
''' One pin record from the board file. Every field is kept as the raw String, including
''' coordinates, pad sizes and drill size, so any numeric use needs parsing, for example through
''' GetStringValue, which accepts a comma as the decimal mark.
''' </summary>
Friend Class SOLRAZOPin
    Private mvarPinNumber As String
    Private mvarDeviceClass As String
    Private mvarRotation As String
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
    Private mvarTechnology As String
    Private mvarDrillSize As String
    Private mvarComment As String
    Private mvarRefDes As String
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' property RefDes - property get
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Property RefDes() As String
        Get
            ' This uses the same error pattern as SOLRAZONet. Any runtime error goes to DisplayError
            ' with a label, and a getter then returns Nothing.
            On Error GoTo ErrorHandler
            ' return result of property to the calling function
            RefDes = mvarRefDes

            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "SOLRAZO Net Get Ref Des"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)
            ' return value
            RefDes = Nothing

            Exit Property

        End Get

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' property RefDes - property let
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler
            ' Setters store the value without checks, so an empty string or Nothing is kept as
            ' given.
            mvarRefDes = Value
            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "SOLRAZO Net Let Ref Des"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)

            Exit Property

        End Set
    End Property

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' property Comment - property get
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Property Comment() As String
        Get
            On Error GoTo ErrorHandler
            ' return result of property to the calling function
            Comment = mvarComment

            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "SOLRAZO Net Get Comment"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)
            ' return value
            Comment = Nothing

            Exit Property

        End Get

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' property Comment - property let
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler
            mvarComment = Value
            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "SOLRAZO Net Let Comment"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)

            Exit Property

        End Set
    End Property

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' property DrillSize - property get
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Property DrillSize() As String
        Get
            ' The drill size is stored unparsed. Through GetStringValue, empty or non-numeric text
            ' becomes 0.
            On Error GoTo ErrorHandler
            ' return result of property to the calling function
            DrillSize = mvarDrillSize

            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "SOLRAZO Net Get Drill Size"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)
            ' return value
            DrillSize = Nothing

            Exit Property

        End Get

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' property DrillSize - property let
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler
            mvarDrillSize = Value
            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "SOLRAZO Net Let Drill Size"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)

            Exit Property

        End Set
    End Property

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' property Technology - property get
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Property Technology() As String
        Get
            ' As a technology argument, SideToProbe recognises SMD, THRU, BLIND and BURIED in any
            ' case. Other text matches none of its cases.
            On Error GoTo ErrorHandler
            ' return result of property to the calling function
            Technology = mvarTechnology

            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "SOLRAZO Net Get Technology"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)
            ' return value
            Technology = Nothing

            Exit Property

        End Get

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' property Technology - property let
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler
            mvarTechnology = Value
            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "SOLRAZO Net Let Technology"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)
            Exit Property

        End Set
    End Property

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' property PadShape - property get
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Property PadShape() As String
        Get
            On Error GoTo ErrorHandler
            ' return result of property to the calling function
            PadShape = mvarPadShape

            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "SOLRAZO Net Get Pad Shape"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)
            ' return value
            PadShape = Nothing

            Exit Property

        End Get

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' property PadShape - property let
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler
            mvarPadShape = Value
            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "SOLRAZO Net Let Pad Shape"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)

            Exit Property

        End Set
    End Property

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' property YSize - property get
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Property YSize() As String
        Get
            ' The pad height is stored as text, like the other dimensions in this class.
            On Error GoTo ErrorHandler
            ' return result of property to the calling function
            YSize = mvarYSize
            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "SOLRAZO Net Get Y Size"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)
            ' return value
            YSize = Nothing

            Exit Property

        End Get

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' property YSize - property let
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler
            mvarYSize = Value
            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "SOLRAZO Net Let Y Size"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)

            Exit Property

        End Set
    End Property

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' property XSize - property get
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Property XSize() As String
        Get
            On Error GoTo ErrorHandler
            ' return result of property to the calling function
            XSize = mvarXSize

            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "SOLRAZO Net Get X Size"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)
            ' return value
            XSize = Nothing

            Exit Property

        End Get

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' property XSize - property let
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler
            mvarXSize = Value
            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "SOLRAZO Net Let X Size"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)

            Exit Property

        End Set
    End Property

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' property YLoc - property get
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Property YLoc() As String
        Get
            ' The position is stored as text. SOLRAZONet keeps its coordinates as Double, so moving a
            ' value there needs a parse such as GetStringValue.
            On Error GoTo ErrorHandler
            ' return result of property to the calling function
            YLoc = mvarYLoc

            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "SOLRAZO Net Get Y Loc"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)
            ' return value
            YLoc = Nothing

            Exit Property

        End Get

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' property YLoc - property let
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler
            mvarYLoc = Value
            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "SOLRAZO Net Let Y Loc"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)

            Exit Property

        End Set
    End Property

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' property XLoc - property get
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Property XLoc() As String
        Get
            On Error GoTo ErrorHandler
            ' return result of property to the calling function
            XLoc = mvarXLoc

            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "SOLRAZO Net Get X Loc"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)
            ' return value
            XLoc = Nothing

            Exit Property

        End Get

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' property XLoc - property let
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler
            mvarXLoc = Value
            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "SOLRAZO Net Let X Loc"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)

            Exit Property

        End Set
    End Property

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' property PinDirection - property get
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Property PinDirection() As String
        Get
            On Error GoTo ErrorHandler
            ' return result of property to the calling function
            PinDirection = mvarPinDirection

            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "SOLRAZO Net Get Pin Direction"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)
            ' return value
            PinDirection = Nothing

            Exit Property

        End Get

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' property PinDirection - property let
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler
            mvarPinDirection = Value
            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "SOLRAZO Net Let Pin Direction"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)

            Exit Property

        End Set
    End Property

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' property PinFunction - property get
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Property PinFunction() As String
        Get
            On Error GoTo ErrorHandler
            ' return result of property to the calling function
            PinFunction = mvarPinFunction

            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "SOLRAZO Net Get Pin Function"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)
            ' return value
            PinFunction = Nothing

            Exit Property

        End Get

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' property PinFunction - property let
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler
            mvarPinFunction = Value
            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "SOLRAZO Net Let Pin Function"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)

            Exit Property

        End Set
    End Property

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' property NetPotential - property get
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Property NetPotential() As String
        Get
            On Error GoTo ErrorHandler
            ' return result of property to the calling function
            NetPotential = mvarNetPotential

            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "SOLRAZO Net Get Net Potential"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)
            ' return value
            NetPotential = Nothing

            Exit Property

        End Get

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' property NetPotential - property let
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler
            mvarNetPotential = Value
            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "SOLRAZO Net Let Net Potential"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)

            Exit Property

        End Set
    End Property

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' property NetName - property get
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Property NetName() As String
        Get
            On Error GoTo ErrorHandler
            ' return result of property to the calling function
            NetName = mvarNetName

            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "SOLRAZO Net Get Net Name"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)
            ' return value
            NetName = Nothing

            Exit Property

        End Get

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' property NetName - property let
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler
            mvarNetName = Value
            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "SOLRAZO Net Let Net Name"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)

            Exit Property

        End Set
    End Property

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' property AccessSurface - property get
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Property AccessSurface() As String
        Get
            ' If passed to SideToProbe as the pin side, the recognised values are TOP, BOTTOM,
            ' BOTH and NONE in any case. An empty value matters only for a component on both
            ' sides.
            On Error GoTo ErrorHandler
            ' return result of property to the calling function
            AccessSurface = mvarAccessSurface

            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "SOLRAZO Net Get Access Surface"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)
            ' return value
            AccessSurface = Nothing

            Exit Property

        End Get

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' property AccessSurface - property let
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler
            mvarAccessSurface = Value
            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "SOLRAZO Net Let Access Surface"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)

            Exit Property

        End Set
    End Property

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' property PinName - property get
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Property PinName() As String
        Get
            On Error GoTo ErrorHandler
            ' return result of property to the calling function
            PinName = mvarPinName

            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "SOLRAZO Net Get Pin Name"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)
            ' return value
            PinName = Nothing

            Exit Property

        End Get

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' property PinName - property let
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler
            mvarPinName = Value
            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "SOLRAZO Net Let Pin Name"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)

            Exit Property

        End Set
    End Property

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' property Side - property get
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Property Side() As String
        Get
            ' If passed to SideToProbe as the component side, the recognised values are TOP,
            ' BOTTOM, BOTH and NONE in any case.
            On Error GoTo ErrorHandler
            ' return result of property to the calling function
            Side = mvarSide

            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "SOLRAZO Net Get Side"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)
            ' return value
            Side = Nothing

            Exit Property

        End Get

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' property Side - property let
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler
            mvarSide = Value
            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "SOLRAZO Net Let Side"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)

            Exit Property

        End Set
    End Property

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' property Rotation - property get
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Property Rotation() As String
        Get
            On Error GoTo ErrorHandler
            ' return result of property to the calling function
            Rotation = mvarRotation

            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "SOLRAZO Net Get Rotation"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)
            ' return value
            Rotation = Nothing

            Exit Property

        End Get

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' property Rotation - property let
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler
            mvarRotation = Value
            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "SOLRAZO Net Let Rotation"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)

            Exit Property

        End Set
    End Property

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' property GeometryName - property get
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Property GeometryName() As String
        Get
            ' GeometryName reads and writes mvarDeviceClass. There is no separate geometry field,
            ' so both names refer to one value.
            On Error GoTo ErrorHandler
            ' return result of property to the calling function
            GeometryName = mvarDeviceClass

            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "SOLRAZO Net Get Geometry Name"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)
            ' return value
            GeometryName = Nothing

            Exit Property

        End Get

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' property GeometryName - property let
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler
            ' set value
            mvarDeviceClass = Value
            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "SOLRAZO Net Let Geometry Name"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)

            Exit Property

        End Set
    End Property

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' property PinNumber - property get
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Property PinNumber() As String
        Get
            On Error GoTo ErrorHandler
            ' return result of property to the calling function
            PinNumber = mvarPinNumber

            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "SOLRAZO Net Get Pin Number"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)
            ' return value
            PinNumber = Nothing

            Exit Property

        End Get

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' property PinNumber - property let
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Set(ByVal Value As String)
            On Error GoTo ErrorHandler
            mvarPinNumber = Value
            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "SOLRAZO Net Let Pin Number"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)

            Exit Property

        End Set
    End Property

End Class
