''' <summary>
''' Ordered, 1-based list of SOLRAZOPin records for panel holes, held in a VB Collection and enumerated
''' in insertion order.
''' </summary>
Class PanelHoles
    Implements System.Collections.IEnumerable

    Private mCol As Collection
    ''' <summary>
    ''' Fills a new SOLRAZOPin from the given strings and appends it, keyed by sKey when that is not
    ''' empty. A key already in the list raises an error; the handler shows a message and Nothing
    ''' comes back instead of the record.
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
            ' The key does not change the record's position; Item below looks up by position, not
            ' by key.
            mCol.Add(objNewMember, sKey)
        End If
        'return the object created
        Add = objNewMember
        ' Releases only the local reference; the stored record and the returned one are the same
        ' object.
        objNewMember = Nothing
        Exit Function
AllErrors:       DisplayError("SOLRAZO IMPORT", "Panel Holes Add")
    End Function

    ''' <summary>
    ''' Positions start at 1. An index of 0 or above Count shows an error and yields Nothing.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal vntIndexKey As Integer) As SOLRAZOPin
        Get
            On Error GoTo AllErrors
            Item = mCol.Item(vntIndexKey)
            Exit Property
AllErrors:       DisplayError("SOLRAZO IMPORT", "Panel Holes Get Item")
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            On Error GoTo AllErrors
            ' Returns 0 if the handler runs.
            Count = mCol.Count()
            Exit Property
AllErrors:       DisplayError("SOLRAZO IMPORT", "Panel Holes Get Count")
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return mCol.GetEnumerator()
    End Function

    ''' <summary>
    ''' Records after the removed one shift down a position, so stored indices must be refreshed. An
    ''' index out of range shows an error and leaves the list as it was.
    ''' </summary>
    Public Sub Remove(ByRef vntIndexKey As Integer)
        On Error GoTo AllErrors
        mCol.Remove(vntIndexKey)
        Exit Sub
AllErrors:       DisplayError("SOLRAZO IMPORT", "Panel Holes Remove")
    End Sub

    Public Sub New()
        ' Built in the constructor, so no member has to check mCol before use.
        mCol = New Collection
    End Sub

End Class
