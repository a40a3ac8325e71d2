''' <summary>
''' Ordered, 1-based list of SOLRAZOPin records for panel fiducials, held in a VB Collection. For Each
''' returns them in the order they were added.
''' </summary>
Class PanelFiducials
    Implements System.Collections.IEnumerable

    Private mCol As Collection
    ''' <summary>
    ''' Copies every field onto a new SOLRAZOPin and appends it. A non-empty sKey must be unique in this
    ''' list; a duplicate makes Collection.Add raise an error, the handler shows a message, and the
    ''' function returns Nothing instead of a record.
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
            ' A keyed record still takes the next position. Item below reads by position only, so
            ' the key serves to reject duplicates.
            mCol.Add(objNewMember, sKey)
        End If
        'return the object created
        Add = objNewMember
        ' Clears only the local variable; the record stays in the collection and is still the
        ' return value.
        objNewMember = Nothing
        Exit Function
AllErrors:       DisplayError("SOLRAZO IMPORT", "Panel Fiducials Add")
    End Function

    ''' <summary>
    ''' vntIndexKey runs from 1 to Count. Anything outside that range shows an error and returns
    ''' Nothing.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal vntIndexKey As Integer) As SOLRAZOPin
        Get
            On Error GoTo AllErrors
            Item = mCol.Item(vntIndexKey)
            Exit Property
AllErrors:       DisplayError("SOLRAZO IMPORT", "Panel Fiducials Get Item")
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            On Error GoTo AllErrors
            ' If reading the count fails, the handler runs and the property returns 0.
            Count = mCol.Count()
            Exit Property
AllErrors:       DisplayError("SOLRAZO IMPORT", "Panel Fiducials Get Count")
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return mCol.GetEnumerator()
    End Function

    ''' <summary>
    ''' Later records move down one position, so indices taken before the call shift by one. A bad
    ''' index shows an error and removes nothing.
    ''' </summary>
    Public Sub Remove(ByRef vntIndexKey As Integer)
        On Error GoTo AllErrors
        mCol.Remove(vntIndexKey)
        Exit Sub
AllErrors:       DisplayError("SOLRAZO IMPORT", "Panel Fiducials Remove")
    End Sub

    Public Sub New()
        ' Created here so every member can use mCol without first checking it.
        mCol = New Collection
    End Sub

End Class
