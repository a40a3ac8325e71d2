''' <summary>
''' Ordered, 1-based list of SOLRAZOBoardType records, one per distinct BoardID, each holding its
''' own components, vias, test points, probes, fiducials and holes.
''' </summary>
Class BoardTypes

    Private mCol As Collection

    Public Function Add(ByRef BoardID As String, ByRef Components As Components, ByRef Vias As Vias, ByRef TestPoints As TestPoints, ByRef Probes As Probes, ByRef Fiducials As Fiducials, ByRef Holes As Holes, Optional ByRef sKey As String = "") As SOLRAZOBoardType
        'create a new object
        On Error GoTo AllErrors
        Dim objNewMember As SOLRAZOBoardType
        objNewMember = New SOLRAZOBoardType
        'set the properties passed into the method
        objNewMember.BoardID = BoardID
        objNewMember.Components = Components
        objNewMember.Vias = Vias
        objNewMember.TestPoints = TestPoints
        objNewMember.Probes = Probes
        objNewMember.Fiducials = Fiducials
        objNewMember.Holes = Holes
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
AllErrors:       DisplayError("SOLRAZO IMPORT", "Board Types Add")
    End Function

    Default Public ReadOnly Property Item(ByVal vntIndexKey As Integer) As SOLRAZOBoardType
        Get
            On Error GoTo AllErrors
            Item = mCol.Item(vntIndexKey)
            Exit Property
AllErrors:       DisplayError("SOLRAZO IMPORT", "Board Types Get Item")
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            On Error GoTo AllErrors
            Count = mCol.Count()
            Exit Property
AllErrors:       DisplayError("SOLRAZO IMPORT", "Board Types Get Count")
        End Get
    End Property

    Public Sub Remove(ByRef vntIndexKey As Integer)
        On Error GoTo AllErrors
        mCol.Remove(vntIndexKey)
        Exit Sub
AllErrors:       DisplayError("SOLRAZO IMPORT", "Board Types Remove")
    End Sub

    Public Sub New()
        mCol = New Collection
    End Sub

End Class
