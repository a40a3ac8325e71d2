''' <summary>
''' Ordered, 1-based list of test points as SOLRAZOPin records, held in a VB Collection and enumerated
''' in the order added.
''' </summary>
Class TestPoints
    Implements System.Collections.IEnumerable

    Private mCol As Collection
    ''' <summary>
    ''' Copies the given strings onto a new SOLRAZOPin and appends it, using sKey as the key when it is
    ''' not empty. Reusing a key makes Collection.Add fail; the handler shows an error, and the
    ''' caller gets Nothing instead of the test point.
    ''' </summary>
    Public Function Add(ByRef PinNumber As String, ByRef GeometryName As String, ByRef Rotation As String, ByRef Side As String, ByRef PinName As String, ByRef AccessSurface As String, ByRef NetName As String, ByRef NetPotential As String, ByRef PinFunction As String, ByRef PinDirection As String, ByRef XLoc As String, ByRef YLoc As String, ByRef XSize As String, ByRef YSize As String, ByRef PadShape As String, ByRef Technology As String, ByRef DrillSize As String, ByRef Comment As String, ByRef RefDes As String, Optional ByRef sKey As String = "") As SOLRAZOPin
        'create a new object
        On Error GoTo AllErrors
        Dim objNewMember As SOLRAZOPin
        objNewMember = New SOLRAZOPin
        'set the properties passed into the method
        objNewMember.RefDes = RefDes
        objNewMember.GeometryName = GeometryName
        objNewMember.XLoc = XLoc
        objNewMember.YLoc = YLoc
        objNewMember.Rotation = Rotation
        objNewMember.Side = Side
        objNewMember.Comment = Comment
        objNewMember.PinNumber = PinNumber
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
        'add to the collection
        If Len(sKey) = 0 Then
            mCol.Add(objNewMember)
        Else
            ' A key does not alter position, and Item below does not look records up by key.
            mCol.Add(objNewMember, sKey)
        End If
        'return the object created
        Add = objNewMember
        ' Clears the local variable only; the test point remains stored and is returned.
        objNewMember = Nothing
        Exit Function
AllErrors:       DisplayError("SOLRAZO IMPORT", "TestPoints Add")
    End Function

    ''' <summary>
    ''' Takes a 1-based position. A position outside 1 to Count shows an error and returns Nothing.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal vntIndexKey As Integer) As SOLRAZOPin
        Get
            On Error GoTo AllErrors
            Item = mCol.Item(vntIndexKey)
            Exit Property
AllErrors:       DisplayError("SOLRAZO IMPORT", "TestPoints Get Item")
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            On Error GoTo AllErrors
            ' If the handler runs, 0 is returned.
            Count = mCol.Count()
            Exit Property
AllErrors:       DisplayError("SOLRAZO IMPORT", "TestPoints Get Count")
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return mCol.GetEnumerator()
    End Function

    ''' <summary>
    ''' Removing shifts every later test point down one place, so indices saved earlier may point
    ''' elsewhere. An invalid index shows an error and removes nothing.
    ''' </summary>
    Public Sub Remove(ByRef vntIndexKey As Integer)
        On Error GoTo AllErrors
        mCol.Remove(vntIndexKey)
        Exit Sub
AllErrors:       DisplayError("SOLRAZO IMPORT", "TestPoints Remove")
    End Sub

    Public Sub New()
        ' Set up in the constructor so every member can use mCol directly.
        mCol = New Collection
    End Sub

End Class
