''' <summary>
''' Holds SOLRAZOPin records in a VB Collection, so positions start at 1 and enumeration follows
''' insertion order.
''' </summary>
Friend Class Holes
    Implements System.Collections.IEnumerable
    Private mCol As Collection

    ''' <summary>
    ''' Builds a SOLRAZOPin from the raw field strings and stores it. An empty sKey adds the pin without
    ''' a key. A key already in use makes Collection.Add raise an error: the handler reports it, the
    ''' pin is not stored, and Add returns Nothing.
    ''' </summary>
    Public Function Add(ByRef PinNumber As String, ByRef GeometryName As String, ByRef Rotation As String, ByRef Side As String, ByRef PinName As String, ByRef AccessSurface As String, ByRef NetName As String, ByRef NetPotential As String, ByRef PinFunction As String, ByRef PinDirection As String, ByRef XLoc As String, ByRef YLoc As String, ByRef XSize As String, ByRef YSize As String, ByRef PadShape As String, ByRef Technology As String, ByRef DrillSize As String, ByRef Comment As String, ByRef RefDes As String, Optional ByRef sKey As String = "") As SOLRAZOPin

        On Error GoTo ErrorHandler
        ' create a new object
        Dim objNewMember As SOLRAZOPin
        objNewMember = New SOLRAZOPin
        ' set the properties passed into the method
        objNewMember.RefDes = RefDes
        objNewMember.GeometryName = GeometryName
        objNewMember.XLoc = XLoc
        objNewMember.YLoc = YLoc
        objNewMember.Rotation = Rotation
        objNewMember.Side = Side
        objNewMember.Comment = Comment
        objNewMember.PinNumber = PinNumber
        objNewMember.Rotation = Rotation
        objNewMember.Side = Side
        objNewMember.PinName = PinName
        objNewMember.AccessSurface = AccessSurface
        objNewMember.NetName = NetName
        objNewMember.NetPotential = NetPotential
        objNewMember.PinFunction = PinFunction
        objNewMember.PinDirection = PinDirection
        objNewMember.XLoc = XLoc
        objNewMember.YLoc = YLoc
        objNewMember.XSize = XSize
        objNewMember.YSize = YSize
        objNewMember.PadShape = PadShape
        objNewMember.Technology = Technology
        objNewMember.DrillSize = DrillSize
        objNewMember.Comment = Comment

        If Len(sKey) = 0 Then
            mCol.Add(objNewMember)
        Else
            mCol.Add(objNewMember, sKey)
        End If

        ' return the object created
        Add = objNewMember
        ' This clears only the local reference; the returned pin stays in mCol.
        objNewMember = Nothing

        Exit Function

ErrorHandler:
        ' declare and set value
        Dim sErrFunction As String
        sErrFunction = "Holes Add"
        Call DisplayError("SOLRAZO IMPORT", sErrFunction)

        Exit Function
    End Function

    Public Overloads Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return CType(mCol, System.Collections.IEnumerable).GetEnumerator()
    End Function

    ''' <summary>
    ''' Lookup is by Integer position only, from 1 to Count. A position outside that range is
    ''' reported through DisplayError and returns Nothing.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal vntIndexKey As Integer) As SOLRAZOPin
        Get
            On Error GoTo ErrorHandler
            ' return the object requested
            Item = mCol.Item(vntIndexKey)
            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "Holes Get Item"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)

            Exit Property

        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            On Error GoTo ErrorHandler
            ' count to the calling function
            Count = mCol.Count

            Exit Property

ErrorHandler:
            ' declare and set value
            Dim sErrFunction As String
            sErrFunction = "Holes Get Count"
            Call DisplayError("SOLRAZO IMPORT", sErrFunction)

            Exit Property

        End Get
    End Property

    ''' <summary>
    ''' Removing a pin shifts every later pin down one position, so positions read before the call
    ''' may now point to a different pin.
    ''' </summary>
    Public Sub Remove(ByRef vntIndexKey As Integer)
        On Error GoTo ErrorHandler

        mCol.Remove(vntIndexKey)

        Exit Sub

ErrorHandler:
        ' declare and set value
        Dim sErrFunction As String
        sErrFunction = "Holes Remove"
        Call DisplayError("SOLRAZO IMPORT", sErrFunction)

    End Sub

    Public Sub New()
        MyBase.New()
        ' mCol has to exist before Add, Item, Count, Remove or enumeration can work.
        mCol = New Collection
    End Sub
End Class
