''' <summary>
''' Ordered, 1-based list of the SOLRAZOComponent records of one board type, held in a VB Collection.
''' Each is added under the key BoardID & RefDes, by which the PIN lines find their component.
''' </summary>
Class Components

    Private mCol As Collection

    Public Function Add(ByRef Pins As Pins, ByRef RefDes As String, ByRef DeviceClass As String, ByRef GeometryName As String, ByRef PartNumber As String, ByRef BoundaryScan As String, ByRef Package As String, ByRef Value As String, ByRef PTol As String, ByRef NTol As String, ByRef NumberOfPins As String, ByRef XLoc As String, ByRef YLoc As String, ByRef Rotation As String, ByRef Side As String, ByRef Height As String, ByRef Test As String, ByRef Comment As String, Optional ByRef sKey As String = "") As SOLRAZOComponent
        'create a new object
        On Error GoTo AllErrors
        Dim objNewMember As SOLRAZOComponent
        objNewMember = New SOLRAZOComponent
        'set the properties passed into the method
        objNewMember.Pins = Pins
        objNewMember.RefDes = RefDes
        objNewMember.DeviceClass = DeviceClass
        objNewMember.GeometryName = GeometryName
        objNewMember.PartNumber = PartNumber
        objNewMember.BoundaryScan = BoundaryScan
        objNewMember.Package = Package
        objNewMember.Value = Value
        objNewMember.PTol = PTol
        objNewMember.NTol = NTol
        objNewMember.NumberOfPins = NumberOfPins
        objNewMember.XLoc = XLoc
        objNewMember.YLoc = YLoc
        objNewMember.Rotation = Rotation
        objNewMember.Side = Side
        objNewMember.Height = Height
        objNewMember.Test = Test
        objNewMember.Comment = Comment
        'add to the collection
        If Len(sKey) = 0 Then
            mCol.Add(objNewMember)
        Else
            mCol.Add(objNewMember, sKey)
        End If
        'return the object created
        Add = objNewMember
        objNewMember = Nothing
        Exit Function
AllErrors:       DisplayError("SOLRAZO IMPORT", "Components Add")
    End Function

    ''' <summary>
    ''' By position (1 to Count) or by key. A key that is not there gives Nothing with no message,
    ''' which the PIN lines take as "no such component".
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As SOLRAZOComponent
        Get
            If TypeOf vntIndexKey Is String AndAlso Not mCol.Contains(vntIndexKey) Then
                Return Nothing
            End If
            On Error GoTo AllErrors
            Item = mCol.Item(vntIndexKey)
            Exit Property
AllErrors:       DisplayError("SOLRAZO IMPORT", "Components Get Item")
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            On Error GoTo AllErrors
            Count = mCol.Count()
            Exit Property
AllErrors:       DisplayError("SOLRAZO IMPORT", "Components Get Count")
        End Get
    End Property

    Public Sub New()
        mCol = New Collection
    End Sub

End Class
