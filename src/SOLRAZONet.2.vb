''' <summary>
''' One probe point: a net name and pin name, X and Y as Double, and a sequence number. The
''' common-net searches compare the X and Y of two instances against gMinimumSpacing, so every
''' instance must use the same units.
''' </summary>
Friend Class SOLRAZONet
    Private mvarNetName As String
    Private mvarPinName As String
    Private mvarXLocation As Double
    Private mvarYLocation As Double
    ''' <summary>
    ''' Holds 0 until it is assigned.
    ''' </summary>
    Private mvarOptomizeSequence As Integer
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' property OptomizeSequence - property get
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Property OptomizeSequence() As Integer
        Get
            ' Every accessor in this class follows the same pattern. A runtime error is sent to
            ' DisplayError with "SOLRAZO IMPORT" and a label naming the accessor, and is not raised to
            ' the caller.
            On Error GoTo ErrorHandler
            ' return result of property to the calling function
            OptomizeSequence = mvarOptomizeSequence

            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "SOLRAZO Net Get Optomize Sequence"
            ' After the report, the getter returns Nothing, which is 0 for an Integer.
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)
            ' return value
            OptomizeSequence = Nothing

            Exit Property

        End Get

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' property OptomizeSequence - property let
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Set(ByVal Value As Integer)
            On Error GoTo ErrorHandler
            ' set value
            mvarOptomizeSequence = Value

            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            ' This label is the only thing in the error report that tells which accessor failed,
            ' so keep each label unique when adding properties.
            sErrFunction = "SOLRAZO Net Let Optomize Sequence"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)

            Exit Property

        End Set
    End Property

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' property YLocation - property get
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Property YLocation() As Double
        Get
            On Error GoTo ErrorHandler
            ' return result of property to the calling function
            YLocation = mvarYLocation

            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "SOLRAZO Net Get Y Location"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)
            ' return value
            YLocation = Nothing

            Exit Property

        End Get

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' property YLocation - property let
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Set(ByVal Value As Double)
            On Error GoTo ErrorHandler
            ' set value
            mvarYLocation = Value
            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "SOLRAZO Net Let Y Location"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)

            Exit Property

        End Set
    End Property

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' property XLocation - property get
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Property XLocation() As Double
        Get
            ' On an error the getter returns 0.0, which reads the same as a point at the origin.
            On Error GoTo ErrorHandler
            ' return result of property to the calling function
            XLocation = mvarXLocation

            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "SOLRAZO Net Get X Location"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)
            ' return value
            XLocation = Nothing

            Exit Property

        End Get

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' property XLocation - property let
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Set(ByVal Value As Double)
            On Error GoTo ErrorHandler
            ' set value
            mvarXLocation = Value
            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "SOLRAZO Net Let X Location"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)

            Exit Property

        End Set
    End Property

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' property PinName - property get
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Property PinName() As String
        Get
            ' On an error, the string getters return Nothing rather than a value from the record.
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
            ' set value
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
    ' property NetName - property get
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Property NetName() As String
        Get
            ' The common-net searches match this value against mvarCommonNet.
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
            ' set value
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

End Class
