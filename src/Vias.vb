''' <summary>
''' Ordered, 1-based list of vias as SOLRAZOPin records, held in a VB Collection and enumerated in
''' insertion order.
''' </summary>
Class Vias
    Implements System.Collections.IEnumerable

    Private mCol As Collection
    ''' <summary>
    ''' Builds a SOLRAZOPin from the given strings and appends it, keyed by sKey when that is not empty.
    ''' A key already present raises an error in Collection.Add; the handler shows a message, and
    ''' Nothing is returned instead of the via.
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
        'add to the collection
        If Len(sKey) = 0 Then
            mCol.Add(objNewMember)
        Else
            ' The keyed via still takes the next position; Item looks up by position only.
            mCol.Add(objNewMember, sKey)
        End If
        'return the object created
        Add = objNewMember
        ' Only the local reference is dropped; the via stays in the collection and is the returned
        ' object.
        objNewMember = Nothing
        Exit Function
AllErrors:       DisplayError("SOLRAZO IMPORT", "Vias Add")
    End Function

    ''' <summary>
    ''' Positions start at 1 and end at Count. Any other value shows an error and returns Nothing.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal vntIndexKey As Integer) As SOLRAZOPin
        Get
            On Error GoTo AllErrors
            Item = mCol.Item(vntIndexKey)
            Exit Property
AllErrors:       DisplayError("SOLRAZO IMPORT", "Vias Get Item")
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            On Error GoTo AllErrors
            ' Returns 0 if the count cannot be read.
            Count = mCol.Count()
            Exit Property
AllErrors:       DisplayError("SOLRAZO IMPORT", "Vias Get Count")
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return mCol.GetEnumerator()
    End Function

    ''' <summary>
    ''' Later vias move down one position after a removal, so indices held from before are off by
    ''' one. An out-of-range index shows an error and removes nothing.
    ''' </summary>
    Public Sub Remove(ByRef vntIndexKey As Integer)
        On Error GoTo AllErrors
        mCol.Remove(vntIndexKey)
        Exit Sub
AllErrors:       DisplayError("SOLRAZO IMPORT", "Vias Remove")
    End Sub

    Public Sub New()
        ' Created in the constructor so every member can use mCol without a check.
        mCol = New Collection
    End Sub

End Class
