''' <summary>
''' Ordered, 1-based list of probe records stored as SOLRAZOPin objects in a VB Collection and
''' enumerated in insertion order.
''' </summary>
Class Probes
    Implements System.Collections.IEnumerable

    Private mCol As Collection
    ''' <summary>
    ''' Unlike the other pin lists, the PinName argument is not stored; the probe's name comes from
    ''' RefDes instead. A duplicate non-empty sKey makes the add fail with an error message and a
    ''' return of Nothing.
    ''' </summary>
    Public Function Add(ByRef PinNumber As String, ByRef GeometryName As String, ByRef Rotation As String, ByRef Side As String, ByRef PinName As String, ByRef AccessSurface As String, ByRef NetName As String, ByRef NetPotential As String, ByRef PinFunction As String, ByRef PinDirection As String, ByRef XLoc As String, ByRef YLoc As String, ByRef XSize As String, ByRef YSize As String, ByRef PadShape As String, ByRef Technology As String, ByRef DrillSize As String, ByRef Comment As String, ByRef RefDes As String, Optional ByRef sKey As String = "") As SOLRAZOPin
        'create a new object
        On Error GoTo AllErrors
        Dim objNewMember As SOLRAZOPin
        objNewMember = New SOLRAZOPin
        'set the properties passed into the method
        objNewMember.PinNumber = PinNumber
        objNewMember.GeometryName = GeometryName
        objNewMember.Rotation = Rotation
        objNewMember.Side = Side
        ' Example: RefDes 12 gives the name Probe12.
        objNewMember.PinName = "Probe" & RefDes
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
        objNewMember.RefDes = RefDes
        'add to the collection
        If Len(sKey) = 0 Then
            mCol.Add(objNewMember)
        Else
            ' Keyed probes still sit in insertion order; Item reads by position only.
            mCol.Add(objNewMember, sKey)
        End If
        'return the object created
        Add = objNewMember
        ' Drops just the local reference; the probe stays in the list and is returned.
        objNewMember = Nothing
        Exit Function
AllErrors:       DisplayError("SOLRAZO IMPORT", "Probes Add")
    End Function

    ''' <summary>
    ''' Positions run from 1 to Count. Out-of-range values show an error and return Nothing.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal vntIndexKey As Integer) As SOLRAZOPin
        Get
            On Error GoTo AllErrors
            Item = mCol.Item(vntIndexKey)
            Exit Property
AllErrors:       DisplayError("SOLRAZO IMPORT", "Probes Get Item")
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            On Error GoTo AllErrors
            Count = mCol.Count()
            Exit Property
AllErrors:       DisplayError("SOLRAZO IMPORT", "Probes Get Count")
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return mCol.GetEnumerator()
    End Function

    ''' <summary>
    ''' Probes after the removed one shift down a position, so saved indices go stale. A bad index
    ''' shows an error and changes nothing.
    ''' </summary>
    Public Sub Remove(ByRef vntIndexKey As Integer)
        On Error GoTo AllErrors
        mCol.Remove(vntIndexKey)
        Exit Sub
AllErrors:       DisplayError("SOLRAZO IMPORT", "Probes Remove")
    End Sub

    Public Sub New()
        ' Created here so the other members never meet an empty mCol reference.
        mCol = New Collection
    End Sub

End Class
